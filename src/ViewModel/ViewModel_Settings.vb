' Supplies the settings for binding. SelectedFilterSource gives a property-grid dropdown its
' ENUM_FILTER choices, with labels read from resources in the current language. ViewModel_Settings
' wraps the IXVIVANMessProperties settings object and My.Settings. Its constructor fills the
' workspace with the last imported SOL file and the last exported IST file. Setters write through
' in one of two ways: to the settings object, which is then serialized to XML at once, or to
' My.Settings followed by Save. Setting iSelectedLanguage also restarts the application.
Imports System.ComponentModel.DataAnnotations
Imports System.Windows
Imports AvalonDock.Presentation.ViewModel
Imports GalraTix.IXVIVANMessData
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Namespace ViewModel
    Public Class SelectedFilterSource
        Implements IItemsSource

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Walks GetValues in list order and returns the zero-based position of the first item
        ''' whose enum value equals that of itemToFind; for example ENUM_FILTER.REGION gives 2. Any
        ''' exception is shown in a message box.
        ''' </summary>
        Public Function GetIndex(ByRef itemToFind As Item) As Integer
            Dim index As Integer = -1
            Try
                For Each listItem As Item In GetValues()
                    index += 1
                    ' DirectCast throws if either Value is not a boxed ENUM_FILTER; the catch
                    ' turns that into a message box.
                    If DirectCast(listItem.Value, ENUM_FILTER) = DirectCast(itemToFind.Value, ENUM_FILTER) Then
                        Return index
                    End If
                Next
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "SelectedFilterSource - FindItemByIndex()")
            End Try
            Return index
        End Function

        ''' <summary>
        ''' Builds a new collection on every call. The labels follow My.Settings.SelectedLanguage at
        ''' the time of the call. The fixed order AUS, BEREICH, REGION, TEIL, TYP determines the
        ''' positions that GetIndex returns.
        ''' </summary>
        Public Function GetValues() As ItemCollection Implements IItemsSource.GetValues
            Dim values As New ItemCollection()
            Try
                ' If a resource read throws, this assignment never completes, and the empty
                ' collection created above is returned.
                values = New ItemCollection() From {
                    {ENUM_FILTER.AUS, Module_GlobalDeclarations.StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_FILTER_AUS")},
                    {ENUM_FILTER.BEREICH, Module_GlobalDeclarations.StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_FILTER_BEREICH")},
                    {ENUM_FILTER.REGION, Module_GlobalDeclarations.StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_FILTER_REGION")},
                    {ENUM_FILTER.TEIL, Module_GlobalDeclarations.StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_FILTER_TEIL")},
                    {ENUM_FILTER.TYP, Module_GlobalDeclarations.StringRes.Read_ResX(My.Settings.SelectedLanguage, "ENUM_FILTER_TYP")}
                }
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "OuputCase - GetValues()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
            Return values
        End Function
    End Class

    Public Class ViewModel_Settings
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The path is the roaming application-data folder plus the company and product names from
        ''' the assembly info. Constructing a DirectoryInfo does not create the folder.
        ''' </summary>
        Dim DI As New System.IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Application.AssemblyInfo.CompanyName & "\" & Application.AssemblyInfo.ProductName)
        ''' <summary>
        ''' Leaves IXVIVANMessSettings as Nothing, so every property that reads through it throws on
        ''' this instance.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The settings object is stored first because everything after it reads
        ''' IXVIVANMessSettings. SettingsReader must exist before FileNameIST is assigned, because
        ''' that setter serializes to SettingsReader.FilePath.
        ''' </summary>
        Public Sub New(ByRef _Settings As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties, ByRef _VM_Workspace As ViewModel_Workspace)
            Try
                _IXVIVANMessSettings = _Settings
                i_VM_Workspace = _VM_Workspace

                IXVIVANMessPropertiesPresenter = New ViewModel_IXVIVANMessProperties(IXVIVANMessSettings, _VM_Workspace)

                ' Fills the backing field directly, so the theme is neither written back to
                ' My.Settings nor announced.
                _AvalonTheme = My.Settings.AvalonTheme

                SettingsReader = New GalraTix.DataAccess.ClsSettingsReader

                ' The SOL FileInfo and its ViewModel_FileInfo are created without checking that
                ' the file exists.
                If Not String.IsNullOrEmpty(Me.IXVIVANMessSettings.LastImportedSOLFile) Then
                    i_VM_Workspace.RecentSOLfileFileInfo = New IO.FileInfo(Me.IXVIVANMessSettings.LastImportedSOLFile)
                    i_VM_Workspace.VM_RecentSOLfile = New ViewModel_FileInfo(i_VM_Workspace.RecentSOLfileFileInfo, _VM_Workspace)
                End If

                If Not String.IsNullOrEmpty(Me.IXVIVANMessSettings.LastExportedISTFile) Then
                    i_VM_Workspace.ISTfileFileInfo = New IO.FileInfo(Me.IXVIVANMessSettings.LastExportedISTFile)

                    ' The IST path is adopted only if the file still exists. Assigning it through
                    ' FileNameIST writes it back into the settings and serializes them again.
                    If i_VM_Workspace.ISTfileFileInfo.Exists Then
                        Me.FileNameIST = i_VM_Workspace.ISTfileFileInfo.FullName
                    End If
                End If


            Catch ex As Exception
                ' An exception in any step skips all later steps; for example, a failure in the
                ' SOL block leaves the IST file unloaded.
                System.Windows.MessageBox.Show(ex.Message, "ViewModel_Settings - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        Protected _IXVIVANMessSettings As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties
        Public ReadOnly Property IXVIVANMessSettings As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties
            Get
                Return _IXVIVANMessSettings
            End Get
        End Property


        Protected i_VM_Workspace As ViewModel_Workspace

        Protected SettingsReader As DataAccess.ClsSettingsReader

        Protected _IXVIVANMessPropertiesPresenter As ViewModel_IXVIVANMessProperties
        Public Property IXVIVANMessPropertiesPresenter As ViewModel_IXVIVANMessProperties
            Set(ByVal value As ViewModel_IXVIVANMessProperties)
                _IXVIVANMessPropertiesPresenter = value
                OnPropertyChanged("IXVIVANMessPropertiesPresenter")
            End Set
            Get
                Return _IXVIVANMessPropertiesPresenter
            End Get
        End Property

        ''' <summary>
        ''' IsPCDVisible and IsWriteGroups have no backing field and store nothing themselves. A
        ''' change stays in the settings object until another setter serializes it.
        ''' </summary>
        Public Property IsPCDVisible As Boolean
            Set(ByVal value As Boolean)
                Me.IXVIVANMessSettings.PCDVisibleJaNein = value
                OnPropertyChanged("IsPCDVisible")
            End Set
            Get
                Return Me.IXVIVANMessSettings.PCDVisibleJaNein
            End Get
        End Property

        Public Property IsWriteGroups As Boolean
            Set(ByVal value As Boolean)
                Me.IXVIVANMessSettings.GroupFeatures = value
                OnPropertyChanged("IsWriteGroups")
            End Set
            Get
                Return Me.IXVIVANMessSettings.GroupFeatures
            End Get
        End Property

        ''' <summary>
        ''' Saved to My.Settings immediately. The values used are the codes "gb" and "de" set by
        ''' iSelectedLanguage.
        ''' </summary>
        Public Property SelectedLanguage As String
            Set(ByVal value As String)
                My.Settings.SelectedLanguage = value
                My.Settings.Save()
                OnPropertyChanged("SelectedLanguage")
            End Set
            Get
                Return My.Settings.SelectedLanguage
            End Get
        End Property


#Region "Export To IST"

        ''' <summary>
        ''' This flag, IsExportToISTFromUI and IsExportSilent are held only in memory and are never
        ''' persisted.
        ''' </summary>
        Protected _IsExportToIST As Boolean = False
        Public Property IsExportToIST As Boolean
            Set(ByVal value As Boolean)
                _IsExportToIST = value
                OnPropertyChanged("IsExportToIST")
            End Set
            Get
                Return _IsExportToIST
            End Get
        End Property

        Protected _IsExportToISTFromUI As Boolean = False
        Public Property IsExportToISTFromUI As Boolean
            Set(ByVal value As Boolean)
                _IsExportToISTFromUI = value
                OnPropertyChanged("IsExportToISTFromUI")
            End Set
            Get
                Return _IsExportToISTFromUI
            End Get
        End Property

        Protected _IsExportSilent As Boolean
        Public Property IsExportSilent As Boolean
            Set(ByVal value As Boolean)
                _IsExportSilent = value
                OnPropertyChanged("IsExportSilent")
            End Set
            Get
                Return _IsExportSilent
            End Get
        End Property

        Protected _FileNameIST As String
        ''' <summary>
        ''' Updates the field and LastExportedISTFile, then writes the whole settings object to
        ''' SettingsReader.FilePath. If serialization throws, PropertyChanged is not raised.
        ''' </summary>
        Public Property FileNameIST As String
            Set(ByVal value As String)
                _FileNameIST = value
                Me.IXVIVANMessSettings.LastExportedISTFile = value
                Me.IXVIVANMessSettings.XMLSerialize(SettingsReader.FilePath)

                OnPropertyChanged("FileNameIST")
            End Set
            Get
                Return _FileNameIST
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Maps 0 to "gb" and 1 to "de"; any other value also gives "gb", but the raw number is
        ''' still stored, so 5 stores 5 while the language is "gb". The setter saves the settings,
        ''' informs the user, and restarts the application.
        ''' </summary>
        Public Property iSelectedLanguage As Integer
            Set(ByVal value As Integer)
                ' iSelectedLanguage = 0 = gb
                ' iSelectedLanguage = 1 = de
                Select Case value
                    Case 0
                        SelectedLanguage = "gb"
                    Case 1
                        SelectedLanguage = "de"
                    Case Else
                        SelectedLanguage = "gb"
                End Select
                IXVIVANMessSettings.iSelectedLanguage = value

                Try
                    ' Serializes only when the workspace knows the settings file and it already
                    ' exists, so no new file is created here. Other setters write to
                    ' SettingsReader.FilePath instead.
                    If Not i_VM_Workspace.SettingsfileFileInfo Is Nothing Then
                        If i_VM_Workspace.SettingsfileFileInfo.Exists Then
                            IXVIVANMessSettings.XMLSerialize(i_VM_Workspace.SettingsfileFileInfo.FullName)
                        End If
                    End If
                Catch ex As Exception
                    ' The original exception is replaced by one with a fixed message; the message
                    ' box and restart below then do not run.
                    Throw New Exception("Can't serialize settings to file")
                End Try

                ' Both texts are read in the language returned by the workspace's
                ' VM_Settings.SelectedLanguage.
                System.Windows.MessageBox.Show(
                    Module_GlobalDeclarations.StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MessageBox.Text_ApplicationWillRestart"),
                    Module_GlobalDeclarations.StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "MessageBox.Caption_ApplicationWillRestart"),
                    MessageBoxButton.OK, MessageBoxImage.Information)

                ' A new instance is started from the entry assembly's location before this one
                ' shuts down. Shutdown runs only after the user has closed the message box.
                Process.Start(System.Windows.Application.ResourceAssembly.Location)
                Application.Current.Shutdown()
            End Set
            Get
                Return IXVIVANMessSettings.iSelectedLanguage
            End Get
        End Property

        ''' <summary>
        ''' The enum value is stored in SeletetedFilterIndex and the settings file is rewritten at
        ''' once, before PropertyChanged is raised.
        ''' </summary>
        Public Property SelectedFilterItem As ENUM_FILTER
            Set(ByVal value As ENUM_FILTER)
                Me.IXVIVANMessSettings.SeletetedFilterIndex = value
                Me.IXVIVANMessSettings.XMLSerialize(SettingsReader.FilePath)
                OnPropertyChanged("SelectedFilterItem")
            End Set
            Get
                Return Me.IXVIVANMessSettings.SeletetedFilterIndex
            End Get
        End Property

        ''' <summary>
        ''' Stored in My.Settings.sLastSOLFile, separate from LastImportedSOLFile, which the
        ''' constructor reads from the settings object.
        ''' </summary>
        Public Property SOLFileName As String
            Set(ByVal value As String)
                My.Settings.sLastSOLFile = value
                My.Settings.Save()
                OnPropertyChanged("SOLFileName")
            End Set
            Get
                Return My.Settings.sLastSOLFile
            End Get
        End Property

        Protected _AvalonTheme As ENUM_AVALONTHEME
        Public Property AvalonTheme As ENUM_AVALONTHEME
            Set(ByVal value As ENUM_AVALONTHEME)
                ' My.Settings is saved before the field changes, so a failing Save leaves the old
                ' theme in place and raises no notification.
                My.Settings.AvalonTheme = value
                My.Settings.Save()
                _AvalonTheme = value
                OnPropertyChanged("AvalonTheme")
            End Set
            Get
                Return _AvalonTheme
            End Get
        End Property

        ''' <summary>
        ''' These read-only pass-throughs raise no PropertyChanged, so bound views do not refresh if
        ''' the underlying settings change.
        ''' </summary>
        Public ReadOnly Property IsAutoLoadSOL As Boolean
            Get
                Return Me.IXVIVANMessSettings.IsAutoLoadSOL
            End Get
        End Property

        Public ReadOnly Property InsertAtLabel As String
            Get
                Return Me.IXVIVANMessSettings.InsertAtLabel
            End Get
        End Property

        Public ReadOnly Property IsAutoAssignArmEnvironment As Boolean
            Get
                Return Me.IXVIVANMessSettings.IsAutoAssignArmEnvironment
            End Get
        End Property

        Public ReadOnly Property IsWriteTip As Boolean
            Get
                Return Me.IXVIVANMessSettings.IsWriteTip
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
