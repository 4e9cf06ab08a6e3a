' Wraps an IO.FileInfo so it can be bound in the UI. The constructor copies the file's name and
' full path into properties that raise change notifications, and flags files with a .bfc or .prg
' extension as binary. It keeps the workspace view model, through which the commands and
' localization objects are reached. Constructor errors are shown in a message box instead of being
' thrown, so a partly initialized object can still be returned.
Imports System.Windows
Imports AvalonDock.Layout
Imports Common.ProcessIPDFile

Namespace ViewModel
    Public Class ViewModel_FileInfo
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' If _FileInfo is Nothing, the first member access throws and only a message box is shown;
        ''' the new object then has every field at its default, including VM_Workspace.
        ''' </summary>
        Public Sub New(_FileInfo As IO.FileInfo, _WorkspaceView As ViewModel_Workspace)
            Dim s_caption As String = String.Format("{0} - Sub New()", "ViewModel_FileInfo")
            Try
                Me.FileInfoObject = _FileInfo
                ' The backing fields are written directly rather than through the setters, so no
                ' PropertyChanged is raised during construction.
                Me._FileName = _FileInfo.Name
                Me._FullName = _FileInfo.FullName

                VM_Workspace = _WorkspaceView

                ' The extension is lowercased before matching, so "DATA.PRG" gives ".prg" and is
                ' flagged binary, while "data.txt" keeps the default False.
                Select Case _FileInfo.Extension.ToLower
                    Case ".bfc", ".prg"
                        _IsFileBinary = True
                End Select

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, s_caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


        ''' <summary>
        ''' FileName and FullName are copies taken at construction and are not refreshed if this
        ''' FileInfo object is changed or replaced.
        ''' </summary>
        Public Property FileInfoObject As IO.FileInfo
        Public Property FileName As String
            Set(ByVal value As String)
                _FileName = value
                OnPropertyChanged("FileName")
            End Set
            Get
                Return _FileName
            End Get
        End Property
        Protected _FileName As String


        Public Property FullName As String
            Set(ByVal value As String)
                _FullName = value
                OnPropertyChanged("FullName")
            End Set
            Get
                Return _FullName
            End Get
        End Property
        Protected _FullName As String

        Public Property IsFileBinary As Boolean
            Set(ByVal value As Boolean)
                _IsFileBinary = value
                OnPropertyChanged("IsFileBinary")
            End Set
            Get
                Return _IsFileBinary
            End Get
        End Property
        Protected _IsFileBinary As Boolean = False


        Public Property VM_Workspace As ViewModel_Workspace

        ''' <summary>
        ''' Both pass-throughs read VM_Workspace on every access and throw NullReferenceException if
        ''' it was never set.
        ''' </summary>
        Public ReadOnly Property VM_Commands As ViewModel_Commands
            Get
                Return VM_Workspace.VM_Commands
            End Get
        End Property

        Public ReadOnly Property Localize As Localize
            Get
                Return VM_Workspace.Localize
            End Get
        End Property


#Region "INotifyPropertyChanged Members"

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Bindings update only when the name passed here exactly matches the property's name.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

    End Class
End Namespace
