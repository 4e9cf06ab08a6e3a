Imports System.ComponentModel
Imports System.Windows
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Common.BasisKlassen
Imports Common.BasisKlassen.CollectionAttributeHelper
Imports Common.ProcessIPDFile

Namespace IXVIVANMessData
    ''' <summary>
    ''' Element collection that also carries file-level lists: SNRs, header, change history and
    ''' general info.
    ''' </summary>
    <Serializable>
    <Browsable(True)>
    Public Class IXVIVANMessElements : Inherits Common.MTObservableCollection.MTObservableCollection(Of IXVIVANMessElement)


#Region "Properties"

        ''' <summary>
        ''' Starts as an empty list, so callers can add to it right away; the setter stores the
        ''' caller's list reference itself, and setting Nothing makes the getter return Nothing.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _SNRs As List(Of OneSNR) = New List(Of OneSNR)
        Public Property SNRs As List(Of OneSNR)
            Get
                Return _SNRs
            End Get
            Set(value As List(Of OneSNR))
                _SNRs = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as SNRs: an empty list at first, and the setter replaces the reference.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _Header As List(Of String) = New List(Of String)
        Public Property Header As List(Of String)
            Get
                Return _Header
            End Get
            Set(value As List(Of String))
                _Header = value
            End Set
        End Property

        ''' <summary>
        ''' False until it is set; nothing in this class sets it.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _IsChangeDetected As Boolean
        Public Property IsChangeDetected() As Boolean
            Get
                Return _IsChangeDetected
            End Get
            Set(value As Boolean)
                ' Raised on every set, even when the value is unchanged. The list properties raise
                ' no change notification when replaced.
                _IsChangeDetected = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(IsChangeDetected)))
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the other file-level lists: an empty list that a setter can replace.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _AenderungsHistorie As List(Of String) = New List(Of String)
        Public Property AenderungsHistorie As List(Of String)
            Get
                Return _AenderungsHistorie
            End Get
            Set(value As List(Of String))
                _AenderungsHistorie = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the other file-level lists.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _AllgInfo As List(Of String) = New List(Of String)
        Public Property AllgInfo As List(Of String)
            Get
                Return _AllgInfo
            End Get
            Set(value As List(Of String))
                _AllgInfo = value
            End Set
        End Property

#End Region
        ''' <summary>
        ''' Linear search returning the first element whose Adresse.FinalName matches sID exactly,
        ''' ordinal and case-sensitive; Nothing when none matches.
        ''' </summary>
        Public Function FindByID(sID As String) As IXVIVANMessElement
            Dim ixviVanMessElement As IXVIVANMessElement = Nothing
            ' An exception here, such as an element whose Adresse is Nothing, can only happen
            ' before a match is stored, because a match leaves the loop at once; the function then
            ' shows the dialog and returns Nothing.
            Try
                For Each oIXVIVANMessElement As IXVIVANMessElement In Me
                    ' Shared String.Equals treats two Nothing values as equal, so a Nothing sID
                    ' matches an element whose FinalName is Nothing; "A1" does not match "a1".
                    If String.Equals(oIXVIVANMessElement.Adresse.FinalName, sID) Then
                        ixviVanMessElement = oIXVIVANMessElement
                        ' Leaving here keeps the first match when several elements share a
                        ' FinalName.
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' The WPF dialog is modal and blocks the calling thread; its title reads
                ' "IXVIVANMessElements - FindByID()".
                MessageBox.Show(ex.Message, NameOf(IXVIVANMessElements) & " - " & NameOf(FindByID) & "()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            ' Nothing here means either no match or a caught exception, and the caller cannot tell
            ' which.
            Return ixviVanMessElement
        End Function
    End Class

End Namespace
