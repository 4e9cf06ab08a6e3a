' Holds one SOL definition line, a change flag and a list of change reasons, and raises
' PropertyChanged on every property assignment so bound controls refresh. The reason property
' works differently from the other two: assigning text adds to the list, assigning nothing empties
' it, and reading returns all entries as one string.
Imports System.ComponentModel
Imports GalraTix.IXVIVANMessData

Namespace IXVIVANMessData

  ''' <summary>
  ''' Klasse:                            SOLDefintion
  ''' Basisklasse:                       /
  ''' erbt von Klasse:                   INotifyPropertyChanged
  ''' Funktion:					     
  ''' Kommentar:                         ComboBox_SOLDefinition_Existierend.ItemSource
  ''' Funktion:   Get/Set:
  ''' Voraussetzung:                     /
  ''' Ergebnis:                          /
  ''' </summary>
  Public Class SOLDefintion
  Implements System.ComponentModel.INotifyPropertyChanged

  #Region "Var"
    Protected _SOLDefinitionLine As String
    Protected _IsChangeOn_SOLDefinitionLine As Boolean
    ''' <summary>
    ''' Reasons accumulate here; the Reason property setter appends to or clears this list and never
    ''' replaces it.
    ''' </summary>
    Protected _IsChangeOn_SOLDefinitionLine_Reason As New System.Collections.Generic.List(Of System.String)
  #End Region ' Var


  #Region "Konstruktor"
    ''' <summary>
    ''' New:
    ''' Funktion:					    Konstruktor der Klasse
    ''' Kommentar:                      /
    ''' Funktion:                       Die Membervariable SOLDefintion wird mit der Übergabedaten 'sSOLDefinitionLine' belegt.
    ''' Voraussetzung:                  String muss übergeben worden sein
    ''' Ergebnis:                       /
    ''' </summary> 
    Public Sub New(ByVal sSOLDefinitionLine As String)
      ' The field is set directly, so no PropertyChanged is raised for the initial value.
      Me._SOLDefinitionLine = sSOLDefinitionLine
    End Sub
  #End Region ' Konstruktor


  #Region "Properties"
    Public Property SOLDefinitionLine As String
      Get
        Return Me._SOLDefinitionLine
      End Get
      Set(ByVal value As String)
        Me._SOLDefinitionLine = value
        ' Raised on every assignment, even when the new value equals the old one.
        Me.OnPropertyChanged("SOLDefinitionLine")
      End Set
    End Property

    Public Property IsChangeOn_SOLDefinitionLine As Boolean
      Get
        Return Me._IsChangeOn_SOLDefinitionLine
      End Get
      Set(ByVal value As Boolean)
        Me._IsChangeOn_SOLDefinitionLine = value
        Me.OnPropertyChanged("IsChangeOn_SOLDefinitionLine")
      End Set
    End Property

    Public Property IsChangeOn_SOLDefinitionLine_Reason As String
      Get
        ' Entries are joined with vbNewLine, so stored reasons "a" and "b" read as "a", a line
        ' break, then "b". An empty list reads as an empty string.
        Return String.Join(vbNewLine, Me._IsChangeOn_SOLDefinitionLine_Reason)

      End Get
      Set(ByVal value As String)
        ' Assigning Nothing or "" clears all collected reasons. Any other value is appended, so
        ' assigning "x" twice leaves two "x" entries.
        If String.IsNullOrEmpty(value) Then
          Me._IsChangeOn_SOLDefinitionLine_Reason.Clear()
        Else
          Me._IsChangeOn_SOLDefinitionLine_Reason.Add(value)
        End If

        ' Raised after both a clear and an append, so bound views re-read the joined text either
        ' way.
        Me.OnPropertyChanged("IsChangeOn_SOLDefinitionLine_Reason")
      End Set
    End Property

  #End Region ' Properties


  #Region "PropertyChanged"
    ''' <summary>
    ''' using System.ComponentModel;
    ''' Interfaces für PropertyChanged
    ''' </summary>

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
      ' RaiseEvent does nothing when no handler is attached.
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
  #End Region  'PropertyChanged

End Class
End Namespace
