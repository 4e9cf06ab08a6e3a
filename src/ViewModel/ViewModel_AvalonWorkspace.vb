' Holds the single shared workspace model for the docking layout: the open editor files, the
' active one, and the selected theme. Files live in the public _files collection and are shown to
' bindings through a read-only wrapper. Close asks whether to save a dirty file, Save writes its
' text and clears IsDirty, and Close removes the file only when it is no longer dirty or the user
' chose not to save. The two theme commands set AvalonTheme on the shared instance, and that
' setter writes the whole object to XML before notifying.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Xceed.Wpf.Toolkit.PropertyGrid
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Namespace ViewModel
    ''' <summary>
    ''' Hauptinstanz des AvalonDock Workspace 
    ''' </summary>
    <Serializable()>
    Public Class ViewModel_AvalonWorkspace
        Implements INotifyPropertyChanged

        'Singleton Instance
        Private Shared _VM_AvalonWorkspace As ViewModel_AvalonWorkspace = New ViewModel_AvalonWorkspace()
        ''' <summary>
        ''' Every caller gets the one instance built by the shared field initializer. The theme
        ''' commands also go through this property rather than Me.
        ''' </summary>
        Public Shared ReadOnly Property VM_AvalonWorkspace As ViewModel_AvalonWorkspace
            Get
                Return _VM_AvalonWorkspace
            End Get
        End Property

        Private _AvalonTheme As ENUM_AVALONTHEME
        Private DI As IO.DirectoryInfo
        ''' <summary>
        ''' Target file for the save in the AvalonTheme setter. If it is Nothing when the theme
        ''' changes, reading FullName throws, so neither the save nor the notification happens,
        ''' although the new value is already stored.
        ''' </summary>
        Private FIAvalonWS As IO.FileInfo

        Public Enum ENUM_AVALONTHEME
            AERO
            VS2010
        End Enum

        Public Property AvalonTheme As ENUM_AVALONTHEME
            Get
                Return _AvalonTheme
            End Get
            Set(value As ENUM_AVALONTHEME)
                ' The order is store, save, notify. If XMLSerialize throws, the new theme stays in
                ' the field but no PropertyChanged is raised.
                _AvalonTheme = value
                XMLSerialize(FIAvalonWS.FullName)
                OnPropertyChanged("AvalonTheme")

            End Set
        End Property

        Private _activeDocument As ViewModel_AvalonFile = Nothing
        Public Property ActiveDocument() As ViewModel_AvalonFile
            Get
                Return _activeDocument
            End Get
            Set(ByVal value As ViewModel_AvalonFile)
                ' This is a reference comparison, so assigning the same file again raises nothing.
                ' PropertyChanged fires before ActiveDocumentChanged.
                If _activeDocument IsNot value Then
                    _activeDocument = value
                    Me.OnPropertyChanged(NameOf(ActiveDocument))
                    RaiseEvent ActiveDocumentChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' This collection is public and can be changed directly. Files only wraps it, so any such
        ''' change is also seen through Files.
        ''' </summary>
        Public _files As New ObservableCollection(Of Object)

        Private _readonyFiles As ReadOnlyObservableCollection(Of Object) = Nothing

        Public Event ActiveDocumentChanged As EventHandler

        ''' <summary>
        ''' The wrapper is created on first use over _files itself, not over a copy, so it reflects
        ''' later adds and removes and passes on their change notifications.
        ''' </summary>
        Public ReadOnly Property Files() As ReadOnlyObservableCollection(Of Object)
            Get
                If _readonyFiles Is Nothing Then
                    _readonyFiles = New ReadOnlyObservableCollection(Of Object)(_files)
                End If

                Return _readonyFiles
            End Get
        End Property

        Friend Sub Close(ByVal fileToClose As ViewModel_AvalonFile)
            If fileToClose.IsDirty Then
                ' Yes saves and then removes, No removes without saving, and Cancel keeps the file
                ' open. For example, a dirty file with no path gets Yes, and the save dialog is
                ' then cancelled, so IsDirty stays True and the check below returns.
                Dim res As MessageBoxResult = MessageBox.Show(String.Format("Save changes for file '{0}'?", fileToClose.FileName), "AvalonDock Test App", MessageBoxButton.YesNoCancel)
                If res = MessageBoxResult.Cancel Then
                    Return
                ElseIf res = MessageBoxResult.Yes Then
                    Save(fileToClose)
                    If fileToClose.IsDirty Then
                        Return
                    End If
                End If
            End If

            ' This is skipped when Save returned early because its dialog was dismissed.
            _files.Remove(fileToClose)
        End Sub

        ''' <summary>
        ''' The dialog is shown only when the file has no path yet or Save As is requested.
        ''' Otherwise the existing path is overwritten with TextContent.
        ''' </summary>
        Friend Sub Save(ByVal fileToSave As ViewModel_AvalonFile, Optional ByVal saveAsFlag As Boolean = False)
            If fileToSave.FilePath Is Nothing OrElse saveAsFlag Then
                'Can'tuse this way: use CommonSaveFileDialog from WindowsAPICodePack.Dialogs

                Dim dlg As New CommonSaveFileDialog()

                ' Dismissing the dialog leaves FilePath and IsDirty unchanged, and Close relies on
                ' that to keep the file open.
                If Not dlg.ShowDialog() = CommonFileDialogResult.Ok Then
                    Return
                End If

                fileToSave.FilePath = dlg.FileName
            End If

            ' If the write throws, IsDirty stays True and the exception goes to the caller,
            ' because Save has no handler of its own.
            System.IO.File.WriteAllText(fileToSave.FilePath, fileToSave.TextContent)
            'Markiere den Textinhalt von einem Editor als nicht verändert.
            fileToSave.IsDirty = False

        End Sub

        'Command Beschreibung
        Private _Command_ThemeAero As RelayCommand

        Public ReadOnly Property Command_ThemeAero As RelayCommand
            Get
                If _Command_ThemeAero Is Nothing Then
                    ' The command is created on first access and then reused. Its can-execute
                    ' predicate always returns True, so the command is always enabled.
                    _Command_ThemeAero = New RelayCommand(AddressOf OnClickExecute_ThemeAero, AddressOf OnClickCanExecute_ThemeAero)
                End If
                Return _Command_ThemeAero
            End Get
        End Property

        Private Function OnClickCanExecute_ThemeAero() As Boolean
            Trace.Write("")
            Return True
        End Function

        Private Sub OnClickExecute_ThemeAero()
            Try
                Trace.Write("OnClickExecute_ThemeAero")

                VM_AvalonWorkspace.AvalonTheme = ENUM_AVALONTHEME.AERO
            Catch ex As Exception
                MessageBox.Show(ex.Message, "OnClickExecute_ThemeAero", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        'Command Beschreibung
        Private _Command_ThemeVS2012 As RelayCommand

        Public ReadOnly Property Command_ThemeVS2012 As RelayCommand
            Get
                If _Command_ThemeVS2012 Is Nothing Then
                    ' The same lazy pattern applies here. This command selects the VS2010 value of
                    ' the enum.
                    _Command_ThemeVS2012 = New RelayCommand(AddressOf OnClickExecute_ThemeVS2012, AddressOf OnClickCanExecute_ThemeVS2012)
                End If
                Return _Command_ThemeVS2012
            End Get
        End Property

        Private Function OnClickCanExecute_ThemeVS2012() As Boolean
            Trace.Write("")
            Return True
        End Function

        Private Sub OnClickExecute_ThemeVS2012()
            Try
                Trace.Write("OnClickExecute_ThemeVS2012")
                VM_AvalonWorkspace.AvalonTheme = ENUM_AVALONTHEME.VS2010
            Catch ex As Exception
                MessageBox.Show(ex.Message, "OnClickExecute_ThemeVS2012", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

#Region "XML_SERIALIZATION"

        Public Sub XMLSerialize(ByVal Dateiname As String)

            ' XmlSerializer writes the public read/write properties and public fields of this
            ' instance. The StreamWriter creates the file or replaces what is in it.
            Dim Controller As New Xml.Serialization.XmlSerializer(GetType(ViewModel_AvalonWorkspace))
            Dim objFiles As IO.StreamWriter = Nothing
            objFiles = New IO.StreamWriter(Dateiname)
            Controller.Serialize(objFiles, Me)
            objFiles.Flush()
            objFiles.Close()

        End Sub

        Public Shared Function XmlDeserialize(ByVal Dateiname As String) As ViewModel_AvalonWorkspace

            Dim Controller As New Xml.Serialization.XmlSerializer(GetType(ViewModel_AvalonWorkspace))
            Dim objFiles As IO.StreamReader = Nothing
            ' The reader is opened before the Try, so a missing file throws from here. Once it is
            ' open, Finally closes it even when Deserialize throws.
            objFiles = New IO.StreamReader(Dateiname)
            Try
                ' The result is a new instance built by the serializer, not the shared singleton,
                ' so the caller must decide what to do with it.
                XmlDeserialize = Controller.Deserialize(objFiles)
            Finally
                objFiles.Close()
            End Try

        End Function

#End Region 'XML_SERIALIZATION

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            ' Whatever name is passed is raised unchecked. The AvalonTheme setter passes a literal
            ' string, so it must stay equal to the property name.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub


    End Class

End Namespace
