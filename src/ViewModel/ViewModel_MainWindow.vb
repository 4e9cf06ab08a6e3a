' Backs the main window with a bindable title, status-bar view model and cursor. The constructor
' keeps the workspace and builds a ViewModel_StatusBar on that same workspace. It then sets the
' title from the workspace's localised main-window document title. Each setter raises
' PropertyChanged with its property name as a literal string, so a rename must update that string
' too.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Namespace ViewModel
<Serializable()>
Public Class ViewModel_MainWindow
    Implements INotifyPropertyChanged

    Private i_VM_Workspace As ViewModel_Workspace

    ''' <summary>
    ''' Any exception here is shown as a warning instead of being thrown. A caller can therefore get
    ''' an instance whose status bar or title is still Nothing.
    ''' </summary>
    Public Sub New(ByRef VM_Workspace As ViewModel_Workspace)

        Try

            i_VM_Workspace = VM_Workspace
            ' The status bar is created before Title is set, so a failure while building the title
            ' still leaves the status bar in place.
            _VM_StatusBar = New ViewModel_StatusBar(i_VM_Workspace)

            ' The title setter raises PropertyChanged, but no view is listening yet during
            ' construction.
            Title = Common.BasisKlassen.SharedMethods.WindowTitle.GetWindowTitle(VM_Workspace.Localize.DocumentTitle.MainWindow, True)


        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "ViewModel_MainWindow - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        ' Raised on every set, even when the new value equals the old one.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Protected _Title As String
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
            OnPropertyChanged("Title")
        End Set
    End Property
    Protected _VM_StatusBar As ViewModel_StatusBar
    Public Property VM_StatusBar() As ViewModel_StatusBar
        Get
            Return _VM_StatusBar
        End Get
        Set(ByVal value As ViewModel_StatusBar)
            _VM_StatusBar = value
            OnPropertyChanged("VM_StatusBar")
        End Set
    End Property

    ''' <summary>
    ''' Kept out of serialization because the class is marked Serializable. After deserialization,
    ''' Cursor is Nothing until it is set again.
    ''' </summary>
    <NonSerialized>
    Protected _Cursor As Cursor
    Public Property Cursor() As Cursor
        Get
            Return _Cursor
        End Get
        Set(ByVal value As Cursor)
            _Cursor = value
            OnPropertyChanged("Cursor")
        End Set
    End Property
End Class
End Namespace
