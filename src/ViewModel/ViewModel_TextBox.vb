' Holds the text and visibility of one text box for data binding, raising PropertyChanged on every
' assignment to either property.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace ViewModel

<Serializable>
Public Class ViewModel_TextBox
    Implements INotifyPropertyChanged

    Private i_VM_Workspace As ViewModel_Workspace

#Region "INotifyPropertyChanged-Member"

    ''' <summary>
    ''' Standardimplementierung von INotifyPropertyChanged
    ''' Formular-Controls und Code können Daten-Änderungen erfahren, indem sie auf das 
    ''' PropertyChanged-Ereignis achten
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    '################################################################################################

    Public Sub New(ByRef VM_Workspace As ViewModel_Workspace)

        Try

            ' Stored only; no member of this class reads the workspace reference.
            i_VM_Workspace = VM_Workspace
            ' Overrides the Collapsed field initializer, which runs before this constructor body,
            ' so every new instance starts out Visible.
            _Visibility = Visibility.Visible

        Catch ex As Exception
            ' If these assignments fail, the box shows a warning and the object is still created.
            MessageBox.Show(ex.Message, "ViewModel_StatusBar - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

#Region "Properties/Member"
    ''' <summary>
    ''' Standard-Implementierung von Iteminfoproperties
    ''' </summary>
    Protected _Text As String = String.Empty

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            ' Any value, including Nothing, is stored as given, and the notification fires even
            ' when the value is unchanged.
            _Text = value
            OnPropertyChanged("Text")
        End Set
    End Property

    Protected _Visibility As Visibility = Visibility.Collapsed

    Public Property Visibility() As Visibility
        Get
            Return _Visibility
        End Get
        Set(ByVal value As Visibility)
            _Visibility = value
            OnPropertyChanged("Visibility")
        End Set
    End Property

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="propertyName">The name of the changed property.</param>
    Protected Overridable Overloads Sub OnPropertyChanged(ByVal propertyName As String)

        ' Raises the event with the name passed in, so callers must pass the exact property name
        ' for bindings to refresh.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

#End Region

End Class

End Namespace
