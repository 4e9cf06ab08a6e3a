' Exposes the stored measurement settings as a dockable tool pane whose public properties a
' property grid edits. Each property's category, caption and description come from localized
' resource keys. Most properties read straight from the Settings object given to the constructor.
' Every setter writes the value into Settings, raises PropertyChanged, and then has
' SerializeSettings write the whole settings object to the file named by the workspace. Some
' setters do more: the all-points flag cascades to the two point flags, the ID type rewrites every
' feature ID and reruns verification, and the last SOL file rebuilds the workspace's recent-file
' entry.
Imports GalraTix.Datenschicht
Imports GalraTix.IXVIVANMessProperties
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes
Imports Xceed.Wpf.Toolkit.PropertyGrid

Imports AvalonDock
Imports AvalonDock.Layout
Imports AvalonDock.Themes
Imports System.Xml.Serialization
Imports System.IO
Imports System.ComponentModel
Imports System.Windows

Namespace ViewModel
    <DisplayName("")>
    Public Class ViewModel_IXVIVANMessProperties
        Inherits AvalonDock.Presentation.ViewModel.ToolViewModel

        '1-PCDMIS
        Private ReadOnly Settings As IXVIVANMessProperties.IXVIVANMessProperties
        Private VM_Workspace As ViewModel_Workspace

        Public Sub New(ByRef _Settings As IXVIVANMessProperties.IXVIVANMessProperties, ByRef _VM_Workspace As ViewModel_Workspace)

            Try

                ' Both references are assigned before the localized title is read. If VM_Workspace
                ' or its Localize text is Nothing, a warning is shown and the object still exists
                ' with both fields set but no title.
                Settings = _Settings
                VM_Workspace = _VM_Workspace

                Me.Title = VM_Workspace.Localize.DocumentTitle.Eigenschaften
                Me.IsVisible = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_IXVIVANMessProperties - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub

        '1-PCDMIS
        <Datenschicht.LocCategory("Category_PCDMIS")>
        <Datenschicht.LocDisplayname("Displayname_PCDVisibleJaNein")>
        <LocDescription("Description_PCDVisibleJaNein")>
        <System.ComponentModel.Browsable(False)>
        Public Overridable Property PCDVisibleJaNein As Boolean
            Get
                ' The getter returns False whatever was stored, while the setter still writes the
                ' value to Settings and to the file. The property is hidden from the grid.
                Return False
            End Get
            Set(value As Boolean)
                ' This is the pattern every setter here follows: change Settings first, notify the
                ' grid, then write the settings file, so a failed write does not undo the change
                ' in memory.
                Settings.PCDVisibleJaNein = value
                OnPropertyChanged(NameOf(PCDVisibleJaNein))
                SerializeSettings(NameOf(PCDVisibleJaNein)) 'save property afterwards

            End Set
        End Property


        '2-Merkmale 
        <LocCategory("Category_Merkmale")>
        <LocDisplayname("Displayname_UserWantsXYZForEdgepointsJaNein")>
        <System.ComponentModel.Browsable(False)>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Bindable(False)>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.DesignOnly(False)>
        <LocDescription("Description_UserWantsXYZForEdgepointsJaNein")>
        Public Overridable Property UserWantsXYZForEdgepoints As Boolean
            Get
                ' The edge-point and surface-point flags are hidden from the grid (Browsable
                ' False), so in the grid they change only through UserWantsXYZForAllPoints.
                Return Settings.UserWantsXYZForEdgepoints
            End Get
            Set(value As Boolean)
                Settings.UserWantsXYZForEdgepoints = value
                OnPropertyChanged(NameOf(UserWantsXYZForEdgepoints))
                SerializeSettings(NameOf(UserWantsXYZForEdgepoints)) 'save property afterwards

            End Set
        End Property

        <LocCategory("Category_Merkmale")>
        <LocDisplayname("Displayname_UserWantsXYZForSurfacepointsJaNein")>
        <System.ComponentModel.Browsable(False)>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Bindable(False)>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.DesignOnly(False)>
        <LocDescription("Description_UserWantsXYZForSurfacepointsJaNein")>
        Public Overridable Property UserWantsXYZForSurfacepoints As Boolean
            Get
                Return Settings.UserWantsXYZForSurfacepoints
            End Get
            Set(value As Boolean)
                Settings.UserWantsXYZForSurfacepoints = value
                OnPropertyChanged(NameOf(UserWantsXYZForSurfacepoints))
                SerializeSettings(NameOf(UserWantsXYZForSurfacepoints)) 'save property afterwards

            End Set
        End Property


        <LocCategory("Category_Merkmale")>
        <LocDisplayname("Displayname_UserWantsXYZForAllPointsJaNein")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Bindable(False)>
        <System.ComponentModel.DefaultValue(True)>
        <System.ComponentModel.DesignOnly(False)>
        <LocDescription("Description_UserWantsXYZForAllPointsJaNein")>
        Public Overridable Property UserWantsXYZForAllPoints As Boolean
            Get
                Return Settings.UserWantsXYZForAllPoints
            End Get
            Set(value As Boolean)
                Settings.UserWantsXYZForAllPoints = value
                ' These assignments go through the other two setters, so each one raises its own
                ' notification and writes the file. Setting this to True therefore writes the
                ' settings file three times. Changing either sub-flag alone does not update this
                ' flag.
                UserWantsXYZForSurfacepoints = value
                UserWantsXYZForEdgepoints = value
                OnPropertyChanged(NameOf(UserWantsXYZForAllPoints))
                SerializeSettings(NameOf(UserWantsXYZForAllPoints)) 'save property afterwards

            End Set
        End Property


        '3-Eigenschaften 
        <LocCategory("Category_Merkmale")>
        <LocDisplayname("Displayname_OutputCase")>
        <LocDescription("Description_OutputCase")>
        <ItemsSource(GetType(OuputCaseSource))>
        Public Overridable Property OuputCase As ENUM_OUTPUT
            Get
                ' The grid takes its choices for this value from OuputCaseSource, named in the
                ' ItemsSource attribute above.
                Return Settings.OuputCase
            End Get
            Set(value As ENUM_OUTPUT)
                Settings.OuputCase = value
                OnPropertyChanged(NameOf(OuputCase))
                SerializeSettings(NameOf(OuputCase)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("Displayname_GroupFeatures")>
        <LocDescription("Description_GroupFeatures")>
        Public Overridable Property GroupFeatures As Boolean
            Get
                Return Settings.GroupFeatures
            End Get
            Set(value As Boolean)
                Settings.GroupFeatures = value
                OnPropertyChanged(NameOf(GroupFeatures))
                SerializeSettings(NameOf(GroupFeatures)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property


        <System.ComponentModel.Browsable(False)>
        <System.ComponentModel.ReadOnly(True)>
        Public Overridable Property IPDFileName As String
            Get
                Return Settings.IPDFileName
            End Get
            Set(value As String)
                Settings.IPDFileName = value
                ' IPDFileNameShort is derived from the same setting, so it is notified too.
                ' Without this, the grid would keep showing the old short name.
                OnPropertyChanged("IPDFileNameShort")
                OnPropertyChanged(NameOf(IPDFileName))
                SerializeSettings(NameOf(IPDFileName)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("Displayname_IPDFile")>
        <LocDescription("Description_IPDFile")>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.ReadOnly(True)>
        Public Overridable ReadOnly Property IPDFileNameShort As String
            Get
                ' Only the name part of the path is returned, for example "C:\Data\part.ipd" gives
                ' "part.ipd". Nothing or an empty string is returned unchanged.
                If String.IsNullOrEmpty(Settings.IPDFileName) = False Then
                    Dim fileinfo As New FileInfo(Settings.IPDFileName)
                    If fileinfo Is Nothing = False Then
                        Return fileinfo.Name
                    End If
                End If
                Return Settings.IPDFileName
            End Get
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("Displayname_AddTips")>
        <LocDescription("Description_AddTips")>
        <System.ComponentModel.Browsable(True)>
        Public Property IsWriteTip As Boolean
            Get
                Return Settings.IsWriteTip
            End Get
            Set(value As Boolean)
                Settings.IsWriteTip = value
                OnPropertyChanged(NameOf(IsWriteTip))
                SerializeSettings(NameOf(IsWriteTip)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("DisplayName_InsertAtLabel")>
        <LocDescription("Description_InsertAtLabel")>
        <System.ComponentModel.Browsable(True)>
        Public Property InsertAtLabel As String
            Get
                Return Settings.InsertAtLabel
            End Get
            Set(value As String)
                Settings.InsertAtLabel = value
                OnPropertyChanged(NameOf(InsertAtLabel))
                SerializeSettings(NameOf(InsertAtLabel)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("DisplayName_PointCloudID")>
        <LocDescription("Description_PointCloudID")>
        <System.ComponentModel.Browsable(True)>
        Public Property PointCloudID As String
            Get
                Return Settings.PointCloudID
            End Get
            Set(value As String)
                Settings.PointCloudID = value
                OnPropertyChanged(NameOf(PointCloudID))
                SerializeSettings(NameOf(PointCloudID)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        ''' <summary>
        ''' This property is hidden from the grid but still saves the settings file when it is set
        ''' from code.
        ''' </summary>
        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("DisplayName_AutoAssignArms")>
        <LocDescription("Description_AutoAssignArms")>
        <System.ComponentModel.Browsable(False)>
        Public Property IsAutoAssignArmEnvironment As Boolean
            Get
                Return Settings.IsAutoAssignArmEnvironment
            End Get
            Set(value As Boolean)
                Settings.IsAutoAssignArmEnvironment = value
                OnPropertyChanged(NameOf(IsAutoAssignArmEnvironment))
                SerializeSettings(NameOf(IsAutoAssignArmEnvironment)) 'save changed
            End Set
        End Property

        <LocCategory("Category_WriteOptions")>
        <LocDisplayname("DisplayName_IDTyp")>
        <LocDescription("Description_IDTyp")>
        <ItemsSource(GetType(IDTyp))>
        <System.ComponentModel.Browsable(True)>
        Public Property IDType As ENUM_ID_TYP
            Get
                ' The stored setting is called IDTyp, while this property is called IDType.
                Return Settings.IDTyp
            End Get
            Set(value As ENUM_ID_TYP)

                'ComboboxBoxItems have to be set according to ENUM_ID_TYP below:
                Settings.IDTyp = value

                'change IDs to show in Treeview and Table
                If VM_Workspace Is Nothing = False Then
                    If VM_Workspace.VM_Features Is Nothing = False Then
                        ' Each feature's displayed ID is replaced by the long or short final name
                        ' of its address. A value other than the two listed cases leaves the IDs
                        ' as they are.
                        For Each item In VM_Workspace.VM_Features
                            Select Case value
                                Case ENUM_ID_TYP.TYP_LONG
                                    item.ID = item.IXVIVANMessFeature.Adresse.FinalNameLong
                                Case ENUM_ID_TYP.TYP_SHORT
                                    item.ID = item.IXVIVANMessFeature.Adresse.FinalNameShort
                            End Select
                        Next
                        ' Verification is called directly here with Nothing as its second
                        ' argument, so it runs inside this setter before the notification below.
                        Module_VerifyAll.VerifyAll_FromBackgroundWorker(VM_Workspace, Nothing)
                    End If
                End If

                OnPropertyChanged(NameOf(IDType))
                ' The literal differs from the property name. SerializeSettings uses the name only
                ' for a trace line when the write fails, so the mismatch does not change what is
                ' saved.
                SerializeSettings("IDTyp") 'save changed AND FIRE CHANGED EVENT!

            End Set
        End Property

        <LocCategory("Category_Others")>
        <LocDisplayname("Displayname_IsAutoLoadSOL")>
        <LocDescription("Description_IsAutoLoadSOL")>
        Public Property IsAutoLoadSOL As Boolean
            Get
                Return Settings.IsAutoLoadSOL
            End Get
            Set(value As Boolean)
                Settings.IsAutoLoadSOL = value
                OnPropertyChanged(NameOf(IsAutoLoadSOL))
                SerializeSettings(NameOf(IsAutoLoadSOL)) 'save changed 
            End Set
        End Property

        ''' <summary>
        ''' The three thresholds are kept as text exactly as entered, with no parsing or range check
        ''' here. Treshold_Mappen below is stored as a Double.
        ''' </summary>
        <LocCategory("Category_Änderungsmanager")>
        <LocDisplayname("Displayname_Treshold_XYZ")>
        <LocDescription("Description_Treshold_XYZ")>
        Public Property Treshold_XYZ As String
            Get
                Return Settings.Treshold_XYZ
            End Get
            Set(value As String)
                Settings.Treshold_XYZ = value
                OnPropertyChanged(NameOf(Treshold_XYZ))
                SerializeSettings(NameOf(Treshold_XYZ))
            End Set
        End Property


        <LocCategory("Category_Änderungsmanager")>
        <LocDisplayname("Displayname_Treshold_IJK")>
        <LocDescription("Description_Treshold_IJK")>
        Public Property Treshold_IJK As String
            Get
                Return Settings.Treshold_IJK
            End Get
            Set(value As String)
                Settings.Treshold_IJK = value
                OnPropertyChanged(NameOf(Treshold_IJK))
                SerializeSettings(NameOf(Treshold_IJK))
            End Set
        End Property

        <LocCategory("Category_Änderungsmanager")>
        <LocDisplayname("Displayname_Treshold_TOL")>
        <LocDescription("Description_Treshold_TOL")>
        Public Property Treshold_TOL As String
            Get
                Return Settings.Treshold_TOL
            End Get
            Set(value As String)
                Settings.Treshold_TOL = value
                OnPropertyChanged(NameOf(Treshold_TOL))
                SerializeSettings(NameOf(Treshold_TOL))
            End Set
        End Property

        <LocCategory("Category_Änderungsmanager")>
        <LocDisplayname("Displayname_Treshold_Mappen")>
        <LocDescription("Description_Treshold_Mappen")>
        Public Property Treshold_Mappen As Double
            Get
                Return Settings.Treshold_Mappen
            End Get
            Set(value As Double)
                Settings.Treshold_Mappen = value
                OnPropertyChanged(NameOf(Treshold_Mappen))
                SerializeSettings(NameOf(Treshold_Mappen))
            End Set
        End Property


        ''' <summary>
        ''' This property is hidden from the grid and is set from code after an import.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public Overridable Property LastImportedSOLFile As String
            Get
                Return Settings.LastImportedSOLFile
            End Get
            Set(value As String)
                Settings.LastImportedSOLFile = value
                ' FileInfo throws on a Nothing or empty value after Settings has already changed,
                ' so neither the notification nor the save runs. This setter also needs
                ' VM_Workspace to be set, because it uses it without a check.
                VM_Workspace.RecentSOLfileFileInfo = New FileInfo(value)
                ' A new file view model is built from the FileInfo just stored, so the recent-file
                ' entry always matches the last value set here.
                VM_Workspace.VM_RecentSOLfile = New ViewModel_FileInfo(VM_Workspace.RecentSOLfileFileInfo, VM_Workspace)
                OnPropertyChanged(NameOf(LastImportedSOLFile))
                SerializeSettings(NameOf(LastImportedSOLFile)) 'save changed AND FIRE CHANGED EVENT!
            End Set
        End Property

        ''' <summary>
        ''' The whole Settings object is written, not only the named property. The name is used only
        ''' for the trace line, and the result is False on every path, so the setters ignore it.
        ''' </summary>
        Private Function SerializeSettings(ByVal propertyName As String) As Boolean
            Dim result As Boolean = False
            Try
                ' When the workspace has no settings file, nothing is written and no message
                ' appears. When VM_Workspace itself is Nothing, the outer handler shows a warning.
                Dim settingsfileFI = VM_Workspace.SettingsfileFileInfo
                If settingsfileFI Is Nothing = False Then
                    If settingsfileFI.Exists = False Then
                        ' Create returns an open stream, and disposing it right away leaves an
                        ' empty file that XMLSerialize can then open and write.
                        settingsfileFI.Create().Dispose()
                    End If
                    Try
                        Settings.XMLSerialize(settingsfileFI.FullName)
                    Catch ex As Exception
                        ' A failed write is only traced with the property name and is not shown to
                        ' the user. The new value stays in memory but not in the file.
                        Trace.WriteLine(propertyName)
                    End Try
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_IXVIVANMessProperties - SerializeSettings()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

    End Class
End Namespace
