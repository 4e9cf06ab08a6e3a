' Central view model of a WPF application. The constructor stores the instance in a shared field,
' so other code reaches this one workspace through the Workspace property. It then builds the
' settings, messages, features, map-structure, main-window and command view models, reads
' command-line switches, and either runs an IST export straight away or prepares the language
' commands and the docking pane collections. Two DispatcherTimers poll the connection view model
' in VM_PCD every three seconds and update visibility flags, the active part program view model
' and the status-bar LED, then requery every command. Loading the window starts another timer,
' which takes over the DispatcherTimer_PCD property, and may auto-load a SOL file. License checks
' fill PCDInfo and the license module properties when they are called.
Imports System
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports GalraTix.DataAccess
Imports GalraTix.Messages
Imports GalraTix.ViewModel
Imports Common.PCDConnect.ViewModel
Imports Common.GlobalDeclarationsVB6
Imports System.Reflection
Imports CommunityToolkit.Mvvm.Messaging
Imports Common.Localization
Imports Common.PCDConnect
Imports Common.PCDInfo
Imports Common.HexagonLicensing
Imports Common.HexagonLicensing.Enums
Imports Common.HexagonLicensing.Events
Imports Common.HexagonLicensingPresenter.ViewModel

Imports RecentFileListLib_NS.Common

Namespace ViewModel
''' <summary>
''' Implements INotifyPropertyChanged so bound views refresh through OnPropertyChanged. The setters
''' of the view model and window properties raise it. Plain holders such as the timers, license
''' modules, file infos and Localize do not, so views see new values of those only when they read
''' them again.
''' </summary>
Public Class ViewModel_Workspace : Implements INotifyPropertyChanged

    ''' <summary>
    ''' Written as the first step of the parameterized constructor, so it refers to the most
    ''' recently constructed instance. The parameterless constructor never writes it.
    ''' </summary>
    Private Shared _Workspace As ViewModel_Workspace
    Private _DispatcherTimer_PCD As DispatcherTimer
    Private _DispatcherTimer_PP As DispatcherTimer

    ''' <summary>
    ''' Created only by the parameterized constructor. An instance built with the parameterless
    ''' constructor returns Nothing from MessageListener.
    ''' </summary>
    Private _MessageListener As ClsMessageListener

    ''' <summary>
    ''' Prefix for the captions of the error message boxes, formatted as "ViewModel_Workspace -
    ''' &lt;member&gt;".
    ''' </summary>
    Private Const ConstClassName As String = "ViewModel_Workspace"

    ''' <summary>
    ''' Shared by every instance: the folder and file Application writes the log to, in the common
    ''' documents folder of the machine, not the user's profile.
    ''' </summary>
    Private Shared __LogfileFolderDirectoryInfo As System.IO.DirectoryInfo = Application.DILogfileFolder
    ''' <summary>
    ''' Built once when the type initializes, from Application.LogfileName. It is shared by every
    ''' instance and can be replaced through the shared _LogfileFileInfo property.
    ''' </summary>
    Private Shared __LogfileFileInfo As FileInfo = New FileInfo(Application.LogfileName)

    Public Property DispatcherTimer_PCD() As DispatcherTimer
        Get
            Return _DispatcherTimer_PCD
        End Get
        Set(value As DispatcherTimer)
            _DispatcherTimer_PCD = value
        End Set
    End Property

    Public Property DispatcherTimer_PP() As DispatcherTimer
        Get
            Return _DispatcherTimer_PP
        End Get
        Set(value As DispatcherTimer)
            _DispatcherTimer_PP = value
        End Set
    End Property

    Public ReadOnly Property MessageListener() As ClsMessageListener
        Get
            Return _MessageListener
        End Get
    End Property

    ''' <summary>
    ''' Runs only the field initializers: new settings and element holders, a default VM_PCD, a
    ''' not-measured features list and a recent-file list. It starts no timers, creates no child
    ''' view models and leaves the shared Workspace field untouched.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Order matters. Settings and localization are assigned before any child view model receives
    ''' Me, and VM_Settings exists before ExamineEnvironmentCommandLine and SetIDTypeFromAttribute
    ''' write into it. Any exception skips every remaining step and only shows a warning, so later
    ''' properties such as VM_MainWindow or the language commands can stay Nothing.
    ''' </summary>
    Public Sub New(ByVal _IXVIVANMessSettings As IXVIVANMessProperties.IXVIVANMessProperties,
                   ByVal _SettingsReader As ClsSettingsReader,
                   ByVal _Localize As Localize)
        Dim sMethodeName As String = String.Format("{0} - Sub New()", ConstClassName)
        Try
            ' Registers before anything else, so the shared Workspace property already returns
            ' this instance while the child view models below are being constructed.
            _Workspace = Me
            Me.IXVIVANMessSettings = _IXVIVANMessSettings
            Me.Localize = _Localize
            _MessageListener = New ClsMessageListener
            ' Replaces the default ViewModel_PCDConnect from the field initializer. Both timer
            ' handlers read VM_PCD on every tick.
            _VM_PCD = New ViewModel_PCDConnect(True, False)
            ' DispatcherTimer ticks run on the dispatcher of the creating thread, so neither
            ' handler can run before this constructor returns and that dispatcher processes its
            ' queue. By then VM_MainWindow, which the handlers dereference, has been assigned.
            Start_DispatcherTimer_PP()
            Start_DispatcherTimer_PCD()

            Me.SettingsfileFileInfo = New FileInfo(_SettingsReader.FilePath)
            ' The settings folder is always the directory that contains the settings file given by
            ' the reader.
            Me.SettingsfileFolderDirectoryInfo = Me.SettingsfileFileInfo.Directory

            ' Wiederherstellen der Sprache aus der application settings 
            My.Settings.SelectedLanguage = IXVIVANMessSettings.SelectedLanguage

            Me.VM_Settings = New ViewModel_Settings(Me.IXVIVANMessSettings, Me)
            Me.VM_ErrorWarningMessages = New ViewModel_ErrorWarningMessages(Me)

            ' Two independent ViewModel_Features instances are created with Me: one for the
            ' PP-only list and one for the main feature list. VM_Features_NotMeasured instead
            ' comes from the parameterless constructor.
            Me.VM_FeaturesPPOnly = New ViewModel_Features(Me)
            Me.VM_Features = New ViewModel_Features(Me)

            Me.VM_MapStructure = New ViewModel_MapStructure(Me)

            Me.VM_MainWindow = New ViewModel_MainWindow(Me)
            Me._VM_Commands = New ViewModel_Commands(Me)

            ' Fills the shared m_Image_ fields before anything displays features. A bitmap that
            ' fails to convert leaves its field Nothing and does not stop the others.
            InitImages()
            ' Must run before the IsExportToIST test below, because it is the step that sets
            ' IsExportToIST, IsExportSilent and FileNameIST from the command line.
            ExamineEnvironmentCommandLine()
            SetIDTypeFromAttribute()

            Trace.WriteLine(Me.Localize.DocumentTitle.MainWindow)
            Trace.WriteLine(Now)

            ' In export mode only the export runs. The language commands stay Nothing and no
            ' docking panes are added, so bindings to SelectGermanLanguageCommand or Anchorables
            ' find no command and no pane.
            If Me.VM_Settings.IsExportToIST Then
                Module_ExportIST.Create_MesselementeFromPP_FromBackgroundWorker(Me)
            Else
                Me._SelectGermanLanguageCommand = New RelayCommand(AddressOf SelectGermanLanguage)
                Me._SelectEnglishLanguageCommand = New RelayCommand(AddressOf SelectEnglishLanguage)

                ' Both pane collections are cleared before the add, so the properties presenter
                ' becomes the only anchorable and Documents starts empty.
                Me._Anchorables.Clear()
                Me._Documents.Clear()

                ' Docking with AvalonDock
                Me._Anchorables.Add(Me.VM_Settings.IXVIVANMessPropertiesPresenter)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whatever the parameterized constructor last stored. It is Nothing until one has run.
    ''' </summary>
    Public Shared ReadOnly Property Workspace() As ViewModel_Workspace
        Get
            Return ViewModel_Workspace._Workspace
        End Get
    End Property

    ''' <summary>
    ''' Shared setter: assigning it changes the log folder seen by every instance, including the
    ''' instance property LogfileFolderDirectoryInfo.
    ''' </summary>
    Public Shared Property _LogfileFolderDirectoryInfo() As DirectoryInfo
        Get
            Return ViewModel_Workspace.__LogfileFolderDirectoryInfo
        End Get
        Set(ByVal value As DirectoryInfo)
            ViewModel_Workspace.__LogfileFolderDirectoryInfo = value
        End Set
    End Property

    Public Shared Property _LogfileFileInfo() As FileInfo
        Get
            Return ViewModel_Workspace.__LogfileFileInfo
        End Get
        Set(ByVal value As FileInfo)
            ViewModel_Workspace.__LogfileFileInfo = value
        End Set
    End Property

#Region "LicenseModuleCSV"

    ''' <summary>
    ''' Assigned by IsMTAConverterLizensePresent on each call. It is Nothing until that method has
    ''' run.
    ''' </summary>
    Private _LicenseModuleCSV As HexagonLicensingClass

    Public Property LicenseModuleCSV As HexagonLicensingClass
        Get
            Return _LicenseModuleCSV
        End Get
        Set(value As HexagonLicensingClass)
            _LicenseModuleCSV = value
        End Set
    End Property

#End Region

#Region "LicenseModuleIXVIVAN"

    ''' <summary>
    ''' Assigned by IsIXVIVANConverterLizensePresent on each call. It is Nothing until that method
    ''' has run.
    ''' </summary>
    Private _LicenseModuleIXVIVAN As HexagonLicensingClass

    Public Property LicenseModuleIXVIVAN As HexagonLicensingClass
        Get
            Return _LicenseModuleIXVIVAN
        End Get
        Set(value As HexagonLicensingClass)
            _LicenseModuleIXVIVAN = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Ready-to-use view model for Hull licensing.
    ''' </summary>
    Private _HullLicensePresenter As HullLicenseViewModel

    ''' <summary>
    ''' Gets or sets the <see cref="HexagonLicensing.HullLicenseViewModel"/> instance.
    ''' </summary>
    Public Property HullLicensePresenter As HullLicenseViewModel
        Get
            ' Set by IsHullAutoMessLizensePresent, and only when hull licensing is in use.
            ' Otherwise it keeps its earlier value or Nothing.
            Return Me._HullLicensePresenter
        End Get
        Set(ByVal value As HullLicenseViewModel)
            Me._HullLicensePresenter = value
        End Set
    End Property

#Region "ClsPCDInfo"

    Private _PCDInfo As ClsPCDInfo

    Public Property PCDInfo As ClsPCDInfo
        Get
            ' Set by IsHullAutoMessLizensePresent and IsMTAConverterLizensePresent, which take
            ' VM_PCD.PCDInfo when available or a new ClsPCDInfo. IsIXVIVANConverterLizensePresent
            ' uses a local variable and leaves this property unchanged.
            Return _PCDInfo
        End Get
        Set(value As ClsPCDInfo)
            _PCDInfo = value
        End Set
    End Property

#End Region

#Region "ClsLicenceInformationView"

    Private _LicenseInformationView As ClsLicenceInformationView

    Public Property LicenseInformationView As ClsLicenceInformationView
        Get
            Return _LicenseInformationView
        End Get
        Set(value As ClsLicenceInformationView)
            _LicenseInformationView = value
        End Set
    End Property

#End Region

#Region "Language Localization with CommunityToolKit"

    Public ReadOnly Property SelectEnglishLanguageCommand As RelayCommand
        Get
            ' Created by the constructor only outside export mode, so it returns Nothing when the
            ' program was started with -Ist.
            Return _SelectEnglishLanguageCommand
        End Get
    End Property
    Private WithEvents _SelectEnglishLanguageCommand As RelayCommand

    Public ReadOnly Property SelectGermanLanguageCommand As RelayCommand
        Get
            Return _SelectGermanLanguageCommand
        End Get
    End Property
    Private WithEvents _SelectGermanLanguageCommand As RelayCommand

    Private Sub SelectGermanLanguage()
        ' Both language commands go through SwitchLanguage with a culture name that SwitchLanguage
        ' maps back to ENUM_LANGUAGE.
        SwitchLanguage("de-DE")
    End Sub

    Private Sub SelectEnglishLanguage()
        SwitchLanguage("en-US")
    End Sub

    Public ReadOnly Property SelectedCultureInfo As CultureInfo
        Get
            ' Read fresh on every access and never announced through PropertyChanged.
            ' SwitchLanguage reads it after sending its message, so it reports whatever culture
            ' the current thread holds at that moment.
            Return System.Threading.Thread.CurrentThread.CurrentCulture
        End Get
    End Property

#End Region

#Region "IO.Directory"

    ''' <summary>
    ''' Ordnerbezeichnung für die Logfiles 
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property LogfileFolderDirectoryInfo As DirectoryInfo
        Get
            ' Returns the shared value, so a change made through the shared
            ' _LogfileFolderDirectoryInfo setter shows here for every instance.
            Return _LogfileFolderDirectoryInfo
        End Get
    End Property

    ''' <summary>
    ''' Dateibezeichnung für das Logfile 
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property LogfileFileInfo As FileInfo
        Get
            Return _LogfileFileInfo
        End Get
    End Property

    Private _SettingsfileFolderDirectoryInfo As DirectoryInfo

    Public Property SettingsfileFolderDirectoryInfo As DirectoryInfo
        Get
            ' Assigned by the constructor from the directory of the settings file.
            Return _SettingsfileFolderDirectoryInfo
        End Get
        Set(ByVal value As DirectoryInfo)
            _SettingsfileFolderDirectoryInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Config-Dateibezeichnung
    ''' </summary>
    Private _SettingsfileFileInfo As FileInfo

    Public Property SettingsfileFileInfo As FileInfo
        Get
            Return Me._SettingsfileFileInfo
        End Get
        Set(ByVal value As FileInfo)
            Me._SettingsfileFileInfo = value
        End Set
    End Property

    Private _ISTfileFileInfo As FileInfo

    Public Property ISTfileFileInfo As FileInfo
        Get
            ' Nothing until another part of the program assigns it. This class never sets it.
            Return Me._ISTfileFileInfo
        End Get
        Set(value As FileInfo)
            Me._ISTfileFileInfo = value
        End Set
    End Property

#End Region

#Region "VM_MainWindow"
    Protected _VM_MainWindow As ViewModel_MainWindow
    ''' <summary>
    ''' Setters from here on raise PropertyChanged with the property name as a literal string. The
    ''' string must match the property name exactly, or bindings will not refresh.
    ''' </summary>
    Public Property VM_MainWindow As ViewModel_MainWindow
        Get
            Return Me._VM_MainWindow
        End Get
        Set(value As ViewModel_MainWindow)
            Me._VM_MainWindow = value
            OnPropertyChanged("VM_MainWindow")
        End Set
    End Property
#End Region

#Region "IXVIVANMessSettings"
    Protected _IXVIVANMessSettings As New GalraTix.IXVIVANMessProperties.IXVIVANMessProperties

    Public Property IXVIVANMessSettings As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties
        Get
            ' The field initializer creates a default instance, which the parameterized
            ' constructor replaces with the settings it is given.
            Return Me._IXVIVANMessSettings
        End Get
        Set(value As GalraTix.IXVIVANMessProperties.IXVIVANMessProperties)
            Me._IXVIVANMessSettings = value
            OnPropertyChanged("IXVIVANMessSettings")
        End Set
    End Property
#End Region

#Region "VM_Settings"

    ''' <summary>
    ''' DebuggerBrowsable Never hides the backing field from debugger variable windows, so only the
    ''' public property is shown there.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_Settings As ViewModel_Settings

    Public Property VM_Settings As ViewModel_Settings
        Get
            Return Me._VM_Settings
        End Get
        Set(value As ViewModel_Settings)
            Me._VM_Settings = value
            OnPropertyChanged("VM_Settings")
        End Set
    End Property

#End Region

#Region "Kopfdaten"

    Protected _KopfdatenPresenter As ViewModel_Kopfdaten

    Public Property KopfdatenPresenter As ViewModel_Kopfdaten
        Get
            ' Setting the presenter does not copy the current header into it. Only
            ' IXVIVANMessKopfdaten assignments made after the presenter exists reach it.
            Return Me._KopfdatenPresenter
        End Get
        Set(value As ViewModel_Kopfdaten)
            Me._KopfdatenPresenter = value
            OnPropertyChanged("KopfdatenPresenter")
        End Set
    End Property

#End Region

#Region "VM_MapStructure"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_MapStructure As ViewModel_MapStructure

    Public Property VM_MapStructure As ViewModel_MapStructure
        Get
            Return Me._VM_MapStructure
        End Get
        Set(value As ViewModel_MapStructure)
            Me._VM_MapStructure = value
            OnPropertyChanged("VM_MapStructure")
        End Set
    End Property

#End Region
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _MainWindow As MainWindow
    Public Property MainWindow As MainWindow
        Get
            Return Me._MainWindow
        End Get
        Set(value As MainWindow)
            Me._MainWindow = value
            OnPropertyChanged("MainWindow")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _HeaderDialog As Window_Header
    Public Property HeaderDialog As Window_Header
        Get
            Return Me._HeaderDialog
        End Get
        Set(value As Window_Header)
            Me._HeaderDialog = value
            OnPropertyChanged("HeaderDialog")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _Dialog_NotMeasuredFeatures As Window_NotMeasuredFeatures
    Public Property Dialog_NotMeasuredFeatures As Window_NotMeasuredFeatures
        Get
            Return Me._Dialog_NotMeasuredFeatures
        End Get
        Set(value As Window_NotMeasuredFeatures)
            Me._Dialog_NotMeasuredFeatures = value
            OnPropertyChanged("Dialog_NotMeasuredFeatures")
        End Set
    End Property

#Region "VM_Features"
    Protected _VM_Features As ViewModel_Features
    Public Property VM_Features As ViewModel_Features
        Get
            Return Me._VM_Features
        End Get
        Set(value As ViewModel_Features)
            Me._VM_Features = value
            OnPropertyChanged("VM_Features")
        End Set
    End Property
#End Region

#Region "VM_Features PPOnly"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_FeaturesPPOnly As ViewModel_Features
    Public Property VM_FeaturesPPOnly As ViewModel_Features
        Get
            ' The PP-only feature list, kept separate from VM_Features. Both were constructed with
            ' Me.
            Return Me._VM_FeaturesPPOnly
        End Get
        Set(value As ViewModel_Features)
            Me._VM_FeaturesPPOnly = value
            OnPropertyChanged("VM_FeaturesPPOnly")
        End Set
    End Property

#End Region

#Region "IXVIVANMessElements"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IXVIVANMessElements As New GalraTix.IXVIVANMessData.IXVIVANMessElements

    Public Property IXVIVANMessElements As GalraTix.IXVIVANMessData.IXVIVANMessElements
        Get
            Return Me._IXVIVANMessElements
        End Get
        Set(value As GalraTix.IXVIVANMessData.IXVIVANMessElements)
            Me._IXVIVANMessElements = value
            OnPropertyChanged("IXVIVANMessElements")
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IXVIVANMessElementsPP As New GalraTix.IXVIVANMessData.IXVIVANMessElements

    Public Property IXVIVANMessElementsPP As GalraTix.IXVIVANMessData.IXVIVANMessElements
        Get
            ' Second element collection, filled separately from IXVIVANMessElements and starting
            ' as a new empty instance.
            Return Me._IXVIVANMessElementsPP
        End Get
        Set(value As GalraTix.IXVIVANMessData.IXVIVANMessElements)
            Me._IXVIVANMessElementsPP = value
            OnPropertyChanged("IXVIVANMessElementsPP")
        End Set
    End Property
#End Region

#Region "VM_Features_NotMeasured"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_Features_NotMeasured As New ViewModel_Features
    Public Property VM_Features_NotMeasured As ViewModel_Features
        Get
            ' Unlike the two feature lists built in the constructor, this one comes from the
            ' parameterless ViewModel_Features constructor, so it receives no workspace reference.
            Return Me._VM_Features_NotMeasured
        End Get
        Set(value As ViewModel_Features)
            Me._VM_Features_NotMeasured = value
            OnPropertyChanged("VM_Features_NotMeasured")
        End Set
    End Property
#End Region

#Region "IXVIVANMessKopfdaten"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IXVIVANMessKopfdaten As GalraTix.IXVIVANMessData.IXVIVANMessKopfdaten
    Public Property IXVIVANMessKopfdaten As GalraTix.IXVIVANMessData.IXVIVANMessKopfdaten
        Get
            ' The setter also forwards the header to KopfdatenPresenter when one exists, so a
            ' header assigned here reaches that pane only if the presenter is already set.
            Return Me._IXVIVANMessKopfdaten
        End Get
        Set(value As GalraTix.IXVIVANMessData.IXVIVANMessKopfdaten)
            Me._IXVIVANMessKopfdaten = value
            OnPropertyChanged("IXVIVANMessKopfdaten")
            ' The Kopfdaten pane shows the header that stands here now.
            If Me._KopfdatenPresenter IsNot Nothing Then Me._KopfdatenPresenter.Kopfdaten = value
        End Set
    End Property
#End Region

#Region "ViewModel_PCDConnect"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_PCD As New ViewModel_PCDConnect

    Public ReadOnly Property VM_PCD As ViewModel_PCDConnect
        Get
            ' Read-only from outside. The constructor is the only place that replaces it.
            Return Me._VM_PCD
        End Get
    End Property

#End Region

#Region "ViewModel_Commands"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_Commands As ViewModel_Commands

    Public ReadOnly Property VM_Commands As ViewModel_Commands
        Get
            Return Me._VM_Commands
        End Get
    End Property

#End Region

#Region "VM_ErrorWarningMessages"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _VM_ErrorWarningMessages As ViewModel_ErrorWarningMessages

    Public Property VM_ErrorWarningMessages As ViewModel_ErrorWarningMessages
        Get
            Return Me._VM_ErrorWarningMessages
        End Get
        Set(value As ViewModel_ErrorWarningMessages)
            Me._VM_ErrorWarningMessages = value
            OnPropertyChanged("VM_ErrorWarningMessages")
        End Set
    End Property

#End Region

#Region "VM_RecentFiles"
    Private _VM_RecentFiles As New RecentFileList

    Public Property VM_RecentFiles As RecentFileList
        Get
            Return Me._VM_RecentFiles
        End Get
        Set(value As RecentFileList)
            Me._VM_RecentFiles = value
            OnPropertyChanged("VM_RecentFiles")
        End Set
    End Property

    Private _RecentSOLfileFileInfo As FileInfo

    Public Property RecentSOLfileFileInfo As FileInfo
        Get
            Return _RecentSOLfileFileInfo
        End Get
        Set(ByVal value As FileInfo)
            _RecentSOLfileFileInfo = value
        End Set
    End Property

    Private _VM_RecentSOLfile As ViewModel_FileInfo

    Public Property VM_RecentSOLfile As ViewModel_FileInfo
        Get
            Return _VM_RecentSOLfile
        End Get
        Set(ByVal value As ViewModel_FileInfo)
            _VM_RecentSOLfile = value
            OnPropertyChanged("VM_RecentSOLfile")
        End Set
    End Property

    Private _VM_ActivePartProgram As ViewModel_FileInfo

    Public Property VM_ActivePartProgram As ViewModel_FileInfo
        Get
            ' Maintained by the PP timer. It is cleared when no part program is active and rebuilt
            ' only when the active program's full name changes.
            Return _VM_ActivePartProgram
        End Get
        Set(ByVal value As ViewModel_FileInfo)
            _VM_ActivePartProgram = value
            OnPropertyChanged("VM_ActivePartProgram")
        End Set
    End Property

#End Region

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _IsPCDVisible As Boolean

    Public Property IsPCDVisible As Boolean
        Get
            ' The workspace's own flag. The PCD timer writes VM_PCD.IsPCDVisible instead and does
            ' not touch this one.
            Return Me._IsPCDVisible
        End Get
        Set(value As Boolean)
            Me._IsPCDVisible = value
            OnPropertyChanged("IsPCDVisible")
        End Set
    End Property

#Region "RichTextBoxStyles"

    Private _SOLRichTextBoxStyles As RichTextBoxStyles

    Public Property SOLRichTextBoxStyles As RichTextBoxStyles
        Get
            Return _SOLRichTextBoxStyles
        End Get
        Set(value As RichTextBoxStyles)
            _SOLRichTextBoxStyles = value
            OnPropertyChanged("SOLRichTextBoxStyles")
        End Set
    End Property

#End Region

#Region "AvalonDock"

    Private _activeDocument As Object = Nothing

    Public Property ActiveDocument As Object
        Get
            Return _activeDocument
        End Get
        Set(ByVal value As Object)
            ' Compares references, so assigning the same object again raises nothing. A real
            ' change raises PropertyChanged first and ActiveDocumentChanged second.
            If _activeDocument IsNot value Then
                _activeDocument = value
                OnPropertyChanged("ActiveDocument")
                RaiseEvent ActiveDocumentChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Event ActiveDocumentChanged As EventHandler

    ''' <summary>
    ''' Public mutable backing list. Code adds and removes documents here, while bindings use the
    ''' read-only Documents wrapper.
    ''' </summary>
    Public _Documents As New ObservableCollection(Of Object)

    Private _ReadOnlyDocuments As ReadOnlyObservableCollection(Of Object) = Nothing

    Public ReadOnly Property Documents As ReadOnlyObservableCollection(Of Object)
        Get
            ' The wrapper is created once on first access and reused. Because it wraps _Documents
            ' instead of copying it, later adds and removes show through it, including their
            ' change notifications.
            If _ReadOnlyDocuments Is Nothing Then
                _ReadOnlyDocuments = New ReadOnlyObservableCollection(Of Object)(Me._Documents)
            End If
            Return _ReadOnlyDocuments
        End Get
    End Property

    Public _Anchorables As New ObservableCollection(Of Object)

    Private _ReadonyAnchorables As ReadOnlyObservableCollection(Of Object) = Nothing

    Public ReadOnly Property Anchorables As ReadOnlyObservableCollection(Of Object)
        Get
            If _ReadonyAnchorables Is Nothing Then
                ' Same lazy wrapper pattern as Documents, over _Anchorables, which the constructor
                ' fills with the settings presenter.
                _ReadonyAnchorables = New ReadOnlyObservableCollection(Of Object)(Me._Anchorables)
            End If
            Return _ReadonyAnchorables
        End Get
    End Property

#End Region

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ScaleTransform As New ScaleTransform
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Protected _ScaleValue As Double = 100

    Public Property ScaleTransform As ScaleTransform
        Get
            Return Me._ScaleTransform
        End Get
        Set(value As ScaleTransform)
            Me._ScaleTransform = value
            OnPropertyChanged("ScaleTransform")
        End Set
    End Property

    Public Property ScaleValue As Double
        Get
            ' Percent value: the default of 100 means a scale of 1.0.
            Return Me._ScaleValue
        End Get
        Set(value As Double)
            ' Example: assigning 150 sets ScaleX and ScaleY to 1.5.
            Me._ScaleValue = value
            Me.ScaleTransform.ScaleX = value / 100
            Me.ScaleTransform.ScaleY = value / 100

            ' FindResource throws when the key "AppScaleTransform" is absent, so that resource
            ' must be defined before this setter runs. The resource is replaced with a new
            ' ScaleTransform instead of having the existing one modified.
            If TryCast(Application.Current.FindResource("AppScaleTransform"), ScaleTransform) IsNot Nothing Then
                Application.Current.Resources("AppScaleTransform") = New ScaleTransform(Me.ScaleTransform.ScaleX, Me.ScaleTransform.ScaleY)
            End If
            ' ScaleTransform is announced even though the same object was only modified, so
            ' bindings read its new scale values again.
            OnPropertyChanged("ScaleTransform")
            OnPropertyChanged("ScaleValue")
        End Set
    End Property

    Protected _Localize As Localize

    Public Property Localize As Localize
        Get
            ' Set once by the constructor. The constructor reads DocumentTitle from it for its
            ' trace output.
            Return _Localize
        End Get
        Set(value As Localize)
            _Localize = value
        End Set
    End Property

    Private Sub RecentFileList_dMenuClick(sender As Object,
                                          e As RecentFileList.MenuClickEventArgs)
        Try
            Dim filepath As String = e.Filepath
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Avalon_Window - RecentFileList_dMenuClick()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private Sub PGB1_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

    End Sub

    ''' <summary>
    ''' SwitchLanguage maps "de-DE" to GERMAN and "en-US" to ENGLISH and stores the result in
    ''' VM_Settings.iSelectedLanguage. Without explicit values, ENGLISH is 0 and GERMAN is 1.
    ''' </summary>
    Enum ENUM_LANGUAGE
        ENGLISH
        GERMAN
    End Enum

    Private Sub Start_DispatcherTimer_PCD()
        Me.DispatcherTimer_PCD = New DispatcherTimer()
        ' Ticks every 3.000 seconds. The PP timer uses 3.010 seconds.
        Me.DispatcherTimer_PCD.Interval = New TimeSpan(0, 0, 0, 3, 0)
        AddHandler Me.DispatcherTimer_PCD.Tick, AddressOf DispatcherTimer_PCD_Tick
        Me.DispatcherTimer_PCD.IsEnabled = True
    End Sub

    ''' <summary>
    ''' True until a tick finds a connection, and set back to True on every tick without one, so
    ''' each new connection is treated as a first connect again.
    ''' </summary>
    Private IsFirstConnect As Boolean = True

    ''' <summary>
    ''' Example sequence: tick 1 finds no PCD and sets IsFirstConnect True. Tick 2 finds a PCD: it
    ''' clears the flag, forces IsPCDVisible True and empties the status-bar main activity text.
    ''' Tick 3 copies PCD.Visible into IsPCDVisible. Exceptions are swallowed without a message, so
    ''' the timer keeps ticking.
    ''' </summary>
    Private Sub DispatcherTimer_PCD_Tick(sender As Object, e As EventArgs)
        Try
            If Me.VM_PCD.PCD IsNot Nothing Then

                If Me.IsFirstConnect Then
                    Me.IsFirstConnect = False
                    Me.VM_PCD.IsPCDVisible = True
                    Me.VM_MainWindow.VM_StatusBar.Hauptaktivität.Text = String.Empty
                Else
                    Me.VM_PCD.IsPCDVisible = Me.VM_PCD.PCD.Visible
                End If
            Else
                Me.IsFirstConnect = True
            End If

            ' After every tick the request flag is the negation of VM_PCD.IsPCDVisible. This holds
            ' even when no connection exists and IsPCDVisible keeps its last value.
            If Not Me.VM_PCD.IsPCDVisible Then
                Me.VM_PCD.IsTurnOnPCDVisibilityRequested = True
            Else
                Me.VM_PCD.IsTurnOnPCDVisibilityRequested = False
            End If

            ' Copies the change flag from PCDConnect into the view model on each tick, so bindings
            ' see it with a delay of up to one interval.
            Me.VM_PCD.IsChangeOnPPDetected = PCDConnect.IsChangeOnPPDetected

            ' Makes WPF re-evaluate the CanExecute of every command, so buttons follow the flags
            ' set above without waiting for user input.
            CommandManager.InvalidateRequerySuggested()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Start_DispatcherTimer_PP()
        Me.DispatcherTimer_PP = New DispatcherTimer()
        ' Interval of 3 seconds and 10 milliseconds, slightly longer than the PCD timer's
        ' interval.
        Me.DispatcherTimer_PP.Interval = New TimeSpan(0, 0, 0, 3, 10)
        AddHandler Me.DispatcherTimer_PP.Tick, AddressOf DispatcherTimer_PP_Tick
        Me.DispatcherTimer_PP.IsEnabled = True

    End Sub

    ''' <summary>
    ''' Three outcomes. With no connection it only requeries commands. With a connection but no
    ''' active part program it marks the program inaccessible, clears VM_ActivePartProgram and
    ''' leaves early. With a program it marks it accessible, keeps or rebuilds the file view model
    ''' and switches the LED off. Exceptions are swallowed silently.
    ''' </summary>
    Private Sub DispatcherTimer_PP_Tick(sender As Object, e As EventArgs)
        Try

            If Me.VM_PCD.PCD IsNot Nothing Then

                If Me.VM_PCD.PCD.ActivePartProgram Is Nothing Then
                    Me.VM_PCD.IsPPAccessible = False
                    Me.VM_ActivePartProgram = Nothing
                    Me.VM_MainWindow.VM_StatusBar.BlinkStatus = UserControl_BlinkLed.ENUM_BLINK_STATUS.BLINK_YELLOW
                    ' The LED status left after this tick is BLINK_GREEN, the later of the two
                    ' assignments.
                    Me.VM_MainWindow.VM_StatusBar.BlinkStatus = UserControl_BlinkLed.ENUM_BLINK_STATUS.BLINK_GREEN

                    ' Requery is repeated here because Exit Sub skips the requery at the end of
                    ' the handler.
                    CommandManager.InvalidateRequerySuggested()
                    Exit Sub
                Else
                    Me.VM_PCD.IsPPAccessible = True
                    ' The part program view model is created when none exists or when PC-DMIS has
                    ' switched to another part program.
                    If Me.VM_ActivePartProgram Is Nothing OrElse Not String.Equals(Me.VM_ActivePartProgram.FullName, Me.VM_PCD.PCD.ActivePartProgram.FullName) Then
                        ' String.Equals compares ordinally and case-sensitively. For example,
                        ' "C:\a.PRG" against "c:\a.prg" counts as a change and builds a new view
                        ' model.
                        Me.VM_ActivePartProgram = New ViewModel_FileInfo(New FileInfo(Me.VM_PCD.PCD.ActivePartProgram.FullName), Me)
                    End If
                    Me.VM_MainWindow.VM_StatusBar.BlinkStatus = UserControl_BlinkLed.ENUM_BLINK_STATUS.BLINK_OFF
                End If
            End If

            CommandManager.InvalidateRequerySuggested()
        Catch

        End Try
    End Sub

#Region "RelayCommands"

    Public ReadOnly Property Command_LoadedEvent As RelayCommand
        Get
            ' Created lazily on first access, so it exists even in export mode. It can always
            ' execute and runs Window_LoadedEvent.
            If Me._Command_LoadedEvent Is Nothing Then
                Me._Command_LoadedEvent = New RelayCommand(AddressOf Window_LoadedEvent,
                                                            Function()
                                                                Return True
                                                            End Function)
            End If
            Return Me._Command_LoadedEvent
        End Get
    End Property
    Private WithEvents _Command_LoadedEvent As RelayCommand

    Public ReadOnly Property Command_ClosingEvent As RelayCommand
        Get
            If Me._Command_ClosingEvent Is Nothing Then
                Me._Command_ClosingEvent = New RelayCommand(Sub()
                                                                Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "Command_ClosingEvent")
                                                                Try
                                                                    ' When a debugger is attached, Stop breaks into it
                                                                    ' on window closing. Without a debugger the command
                                                                    ' does nothing.
                                                                    If Debugger.IsAttached Then Stop
                                                                Catch ex As Exception
                                                                    MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                End Try
                                                            End Sub,
                                                            Function()
                                                                Return True
                                                            End Function)
            End If
            Return Me._Command_ClosingEvent
        End Get
    End Property
    Private WithEvents _Command_ClosingEvent As RelayCommand

#End Region

#Region "Avalon Dock"
    ''' <summary>
    ''' Wraps the timer created in Start_DispatcherTimer_UpdateUserInterface. That method enables
    ''' the timer through this wrapper, not on the timer itself.
    ''' </summary>
    Public Property DispatcherTimerPCDView As DispatcherTimerView

#End Region

#Region "Start_DispatcherTimer_UpdateUserInterface"

    Private Sub Start_DispatcherTimer_UpdateUserInterface()
        ' Reassigns DispatcherTimer_PCD, so after loading, the property refers to this timer. The
        ' timer started in the constructor is not stopped here and keeps its own tick handler.
        Me.DispatcherTimer_PCD = New DispatcherTimer()
        Me.DispatcherTimer_PCD.Interval = New TimeSpan(0, 0, 0, 3, 0)
        AddHandler Me.DispatcherTimer_PCD.Tick, AddressOf DispatcherTimer_UpdateUserInterface
        Me.DispatcherTimerPCDView = New DispatcherTimerView(Me, Me.DispatcherTimer_PCD)
        Me.DispatcherTimerPCDView.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Zyklisch die Userinterface aktualisieren und PCD beim ersten Verbinden sichtbar schalten
    ''' </summary>
    Private Sub DispatcherTimer_UpdateUserInterface(sender As Object, e As EventArgs)
        ' The caption of the message box uses "ViewModel_AvalonWorkspace" rather than
        ' ConstClassName.
        Dim sMethodeName As String = String.Format("{0} - {1}", "ViewModel_AvalonWorkspace", "DispatcherTimer_UpdateUserInterface")
        Try
            If Me.VM_PCD.PCD IsNot Nothing Then
                ' One-shot action: makes the PCD window visible if it is hidden, then clears the
                ' flag, so later ticks leave PCD.Visible alone until the flag is set again.
                If Me.VM_PCD.IsPCDAvailabilityHasChangedTheFirstTime Then
                    If Not Me.VM_PCD.PCD.Visible Then
                        Me.VM_PCD.PCD.Visible = True
                    End If
                    Me.VM_PCD.IsPCDAvailabilityHasChangedTheFirstTime = False
                End If
            End If

            CommandManager.InvalidateRequerySuggested()
        Catch ex As Exception
            ' Unlike the other two tick handlers, this one shows a message box for an exception,
            ' and it does so again on every tick that fails.
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Prüfung der Lizenz für automatische Messelemententsprechung
    ''' </summary>
    ''' <returns> pruefung war ohne Fehler </returns>
    Public Function IsHullAutoMessLizensePresent() As Boolean
        ' Returns False when hull licensing is not in use or when any step throws. Each call
        ' replaces PCDInfo.Licensing with a new ClsLizensing. When hull licensing applies, the
        ' call also rebuilds HullLicensePresenter with the same feature names and result, so the
        ' view matches the last check.
        Dim bIsLicenseCanberead = False

        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "IsHullAutoMessLizensePresent")
        Try
            Trace.WriteLine(sMethodeName)

            If Me.VM_PCD IsNot Nothing AndAlso Me.VM_PCD.PCDInfo IsNot Nothing Then
                Me.PCDInfo = Me.VM_PCD.PCDInfo
            Else
                Me.PCDInfo = New ClsPCDInfo
            End If
            Me.PCDInfo.Licensing = New ClsLizensing(Me.PCDInfo)

            If Me.PCDInfo.Licensing.UseHullLicensing Then
                Dim sHullBaseProductFeature As String = HullLicenseHelper.HullBaseProductFeature
                Dim oHullAutoMessFeature As Object = HullLicenseHelper.HullAutoMessFeature
                ' Für Hull-Lizensierung im PCDInfo
                bIsLicenseCanberead = HullLicenseHelper.CheckHullLicense(sHullBaseProductFeature, CStr(oHullAutoMessFeature))
                ' Für Initialisierung vom View in Localizer
                HullLicensePresenter = New HullLicenseViewModel(sHullBaseProductFeature, CStr(oHullAutoMessFeature), bIsLicenseCanberead)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bIsLicenseCanberead
    End Function

    ''' <summary>
    ''' Prüfung der Lizenz für den MTAConverter
    ''' </summary>
    ''' <returns> pruefung war ohne Fehler </returns>
    Public Function IsMTAConverterLizensePresent() As Boolean
        ' Returns True only when the license read succeeded (ReadOk) and reported the license
        ' present. A failed read or an exception yields False. PCDInfo and LicenseModuleCSV are
        ' replaced on every call.
        Dim bIsLicenseCanberead = False

        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "IsMTAConverterLizensePresent")
        Try
            Trace.WriteLine(sMethodeName)

            Dim sPathNameReadLicense As String = "Common.ReadLicense.exe"
            If Me.VM_PCD IsNot Nothing AndAlso Me.VM_PCD.PCDInfo IsNot Nothing Then
                Me.PCDInfo = Me.VM_PCD.PCDInfo
            Else
                Me.PCDInfo = New ClsPCDInfo
            End If
            Me.PCDInfo.Licensing = New ClsLizensing(Me.PCDInfo)

            ' bIsLicenseCanberead is still False at this point, so this block runs on every call.
            If Not bIsLicenseCanberead Then
                Me.LicenseModuleCSV = New HexagonLicensingClass(127,
                                                   PCDInfo.Licensing.LmsLicenseServers,
                                                   sPathNameReadLicense,
                                                   ENUM_READ_LICENSE.READ_SYNCHRON)
                ' IsLicensePresent is consulted only after a successful read. Otherwise the result
                ' stays False.
                If Me.LicenseModuleCSV.ReadOk Then
                    bIsLicenseCanberead = Me.LicenseModuleCSV.IsLicensePresent
                End If

                ' Das Logfile wird nur beim ersten Aufruf angelegt ' 20.09.21
                Dim fiReadLicenseLogfile As FileInfo = Nothing
                ' Copies the license reader's log file into the trace output when a log path is
                ' set and the file exists.
                If Not String.IsNullOrEmpty(Common.ReadLicense.LogfileWriter.LogfileFullName) Then
                    fiReadLicenseLogfile = New FileInfo(Common.ReadLicense.LogfileWriter.LogfileFullName)
                    If fiReadLicenseLogfile.Exists Then
                        Dim sr As StreamReader = fiReadLicenseLogfile.OpenText()
                        Trace.WriteLine(sr.ReadToEnd())
                        sr.Close()
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bIsLicenseCanberead
    End Function

    ''' <summary>
    ''' Prüfung der Lizenz für den IXVIVANConverter
    ''' </summary>
    ''' <returns> pruefung war ohne Fehler </returns>
    Public Function IsIXVIVANConverterLizensePresent() As Boolean
        ' Same flow as IsMTAConverterLizensePresent with a different license constructor argument.
        ' Here PCDInfo is a local variable that shadows the property, so Me.PCDInfo is left
        ' unchanged and only LicenseModuleIXVIVAN is stored.
        Dim bIsLicensePresent As Boolean = False

        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "IsIXVIVANConverterLizensePresent")
        Try
            Dim sPathNameReadLicense As String = "Common.ReadLicense.exe"
            Dim PCDInfo As ClsPCDInfo
            If Me.VM_PCD IsNot Nothing AndAlso Me.VM_PCD.PCDInfo IsNot Nothing Then
                PCDInfo = Me.VM_PCD.PCDInfo
            Else
                PCDInfo = New ClsPCDInfo
            End If
            PCDInfo.Licensing = New ClsLizensing(PCDInfo)

            If Not bIsLicensePresent Then
                Me.LicenseModuleIXVIVAN = New HexagonLicensingClass(72,
                                                               PCDInfo.Licensing.LmsLicenseServers,
                                                               sPathNameReadLicense,
                                                               ENUM_READ_LICENSE.READ_SYNCHRON)
                ' A failed read leaves bIsLicensePresent False, whatever the module would report.
                If Me.LicenseModuleIXVIVAN.ReadOk Then
                    bIsLicensePresent = Me.LicenseModuleIXVIVAN.IsLicensePresent
                End If

                ' Das Logfile wird nur beim ersten Aufruf angelegt ' 20.09.21
                Dim fiReadLicenseLogfile As FileInfo = Nothing
                If Not String.IsNullOrEmpty(Common.ReadLicense.LogfileWriter.LogfileFullName) Then
                    fiReadLicenseLogfile = New FileInfo(Common.ReadLicense.LogfileWriter.LogfileFullName)
                    If fiReadLicenseLogfile.Exists Then
                        Dim sr As StreamReader = fiReadLicenseLogfile.OpenText()
                        Trace.WriteLine(sr.ReadToEnd())
                        sr.Close()
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return bIsLicensePresent
    End Function

    ''' <summary>
    ''' Steuerelement anpassen: Description des Headers
    ''' </summary>
    Private Sub SetIDTypeFromAttribute()
        ' Reads the Browsable attribute of the IDType property on ViewModel_IXVIVANMessProperties
        ' through TypeDescriptor. When that property is hidden from browsing, the presenter's
        ' IDType is forced to TYP_LONG. When it is browsable, the current IDType is kept.
        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "SetIDTypeFromAttribute")
        Try

            ' Lesen der Browseranzeige der Description im Header
            Dim xIsBowsable As Boolean

            ' Lesen der Browseranzeige im VMProperty 'IDType'
            Dim descriptor = System.ComponentModel.TypeDescriptor.GetProperties(GetType(ViewModel_IXVIVANMessProperties))("IDType")

            ' Lesen der Attibute im VMProperty 'IDType'
            Dim Attribute As System.ComponentModel.BrowsableAttribute = descriptor.Attributes(GetType(System.ComponentModel.BrowsableAttribute))

            ' Wert vom Attribute 'Browsable' ermitteln im VMProperty 'IDType'
            xIsBowsable = Attribute.Browsable

            ' Steuerelement anpassen: Description des Headers
            If xIsBowsable Then
            Else
                ' Runs only when the Browsable attribute is False.
                Me.VM_Settings.IXVIVANMessPropertiesPresenter.IDType = ENUM_ID_TYP.TYP_LONG
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Commandline prüfen und ggf. korrigieren
    ''' </summary>
    Private Sub ExamineEnvironmentCommandLine()
        ' Element 0 of GetCommandLineArgs is the program itself and matches no switch. Arguments
        ' are trimmed and lower-cased, so "-IST" and " -ist " are both accepted. For example, the
        ' arguments exe, -Ist, D:\data\map.sol, -silent give FileNameIST D:\data\map.ist, with
        ' IsExportToIST and IsExportSilent both True.
        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "ExamineEnvironmentCommandLine")
        Try
            Dim commandLine As String()
            commandLine = Environment.GetCommandLineArgs()

            Dim sFilename As String = String.Empty

            Trace.WriteLine("Environment.CommandLine: " & Environment.CommandLine)
            Trace.WriteLine("Environment.CurrentDirectory: " & Environment.CurrentDirectory)
            Trace.WriteLine("Environment.Version: " & Environment.Version.ToString)
            Dim sArgument As String = String.Empty
            For i = 0 To commandLine.Length - 1
                Trace.WriteLine("CommandLineArgs(" & i & ") = " & commandLine(i))

                sArgument = commandLine(i).Trim().ToLower()
                Select Case sArgument
                    ' After this case, IsExportToIST is set True even when no file name follows or
                    ' its folder does not exist. In that situation FileNameIST keeps its previous
                    ' value. The file name argument is visited again on the next loop pass but
                    ' matches no case.
                    Case "-Ist".ToLower
                        ' Filename folgt als nächstes Argument
                        If i + 1 < commandLine.Count Then
                            sFilename = commandLine(i + 1)
                            If Not String.IsNullOrEmpty(sFilename) Then
                                Trace.WriteLine("IsExportToIst: True")
                                Trace.WriteLine("Filename     : " & sFilename)
                                ' *.sol-Name in *.ist-Namen ändern
                                Dim sSolFileName = sFilename
                                Dim fi = New System.IO.FileInfo(sSolFileName)
                                If fi IsNot Nothing AndAlso fi.Directory IsNot Nothing Then
                                    If fi.Directory.Exists Then
                                        ' Removes the extension by length. For "map.sol" (7
                                        ' characters) with Extension ".sol" (4 characters) it
                                        ' keeps "map". A name without an extension has an empty
                                        ' Extension and is kept whole.
                                        Dim sISTName = fi.Name.Substring(0, fi.Name.Length - fi.Extension.Length)
                                        ' ändern von map.sol in map.ist
                                        sISTName = sISTName & ".ist"
                                        ' Zusammensetzung Pfad der Datei mit geändertem Namen
                                        Me.VM_Settings.FileNameIST = Path.Combine(fi.DirectoryName(), sISTName)
                                    End If
                                End If
                            End If
                        End If
                        ' die GalraTix.dll wurde mit -Ist aufgerufen
                        Me.VM_Settings.IsExportToIST = True
                    Case "-Silent".ToLower
                        ' die GalraTix.dll wurde mit -silent aufgerufen
                        Me.VM_Settings.IsExportSilent = True
                        Trace.WriteLine("IsSilentExport: " & Me.VM_Settings.IsExportSilent.ToString())
                    Case Else
                End Select
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each icon goes through Get_BitmapImageFromBitmap, which catches its own errors and returns
    ''' Nothing. A bad resource therefore leaves only its own field Nothing, and the remaining
    ''' conversions still run.
    ''' </summary>
    Private Sub InitImages()
        Dim sMethodeName As String = String.Format("{0} - {1}", ConstClassName, "InitImages")
        Try
            m_Image_Auto_Surface = Get_BitmapImageFromBitmap(My.Resources.auto_surface_feature)
            m_Image_Auto_Line = Get_BitmapImageFromBitmap(My.Resources.auto_line_feature)
            m_Image_Auto_Plane = Get_BitmapImageFromBitmap(My.Resources.auto_plane_feature)
            m_Image_Auto_Circle = Get_BitmapImageFromBitmap(My.Resources.auto_circle_feature)
            m_Image_Auto_Sphere = Get_BitmapImageFromBitmap(My.Resources.auto_sphere_feature)
            m_Image_Auto_Cylinder = Get_BitmapImageFromBitmap(My.Resources.auto_cylinder_feature)
            m_Image_Auto_Cone = Get_BitmapImageFromBitmap(My.Resources.auto_cone_feature)
            m_Image_Auto_RoundSlot = Get_BitmapImageFromBitmap(My.Resources.auto_roundslot_feature)
            m_Image_Auto_SquareSlot = Get_BitmapImageFromBitmap(My.Resources.auto_squareslot_feature)
            m_Image_Auto_Edge = Get_BitmapImageFromBitmap(My.Resources.auto_edge_feature)

            m_Image_Angle = Get_BitmapImageFromBitmap(My.Resources.Dimension_Angle)
            m_Image_Symmetry = Get_BitmapImageFromBitmap(My.Resources.SYMMETRY_small)
            m_Image_Parallelism = Get_BitmapImageFromBitmap(My.Resources.PARALLELISM_small)
            m_Image_Perpendicularity = Get_BitmapImageFromBitmap(My.Resources.PERPENDICULARITY_small)
            m_Image_Angularity = Get_BitmapImageFromBitmap(My.Resources.ANGULARITY_small)
            m_Image_Straightness = Get_BitmapImageFromBitmap(My.Resources.STRAIGHTNESS_small)
            m_Image_Flatness = Get_BitmapImageFromBitmap(My.Resources.FLATNESS_small)
            m_Image_Coaxiality = Get_BitmapImageFromBitmap(My.Resources.COAXIALITY_small)
            m_Image_Runout = Get_BitmapImageFromBitmap(My.Resources.RUNOUT_small)
            m_Image_TotalRunout = Get_BitmapImageFromBitmap(My.Resources.TOTAL_RUNOUT_small)
            m_Image_ProfileLine = Get_BitmapImageFromBitmap(My.Resources.PROFILE_LINE_small)
            m_Image_ProfileSurface = Get_BitmapImageFromBitmap(My.Resources.PROFILE_SURFACE_small)

            m_Image_Unknown = Get_BitmapImageFromBitmap(My.Resources.unkown_1)
            m_Image_Header = Get_BitmapImageFromBitmap(My.Resources.Header)
            m_Image_DimensionDistance = Get_BitmapImageFromBitmap(My.Resources.Dimension_Distance)
            m_Image_DimensionLocation = Get_BitmapImageFromBitmap(My.Resources.Dimension_Location)
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Umschaltung der Sprache  
    ''' </summary>
    ''' <param name="sCultureInfo"></param>
    Private Sub SwitchLanguage(ByVal sCultureInfo As String)
        ' Sends a SwitchLanguageMessage to all recipients registered with the default
        ' WeakReferenceMessenger, then reads the current thread culture. iSelectedLanguage is
        ' updated only when that culture is "de-DE" or "en-US" at that moment. Any other culture
        ' leaves the stored setting unchanged.
        Try
            ' Umschaltung der Sprache, abgerufen in allen Viewmodel.xaml durch Binding
            Dim switchLanguageMessage As New SwitchLanguageMessage(sCultureInfo)
            WeakReferenceMessenger.Default.Send(switchLanguageMessage)

            Select Case SelectedCultureInfo.Name
                Case "de-DE"
                    Me.VM_Settings.iSelectedLanguage = ENUM_LANGUAGE.GERMAN
                Case "en-US"
                    Me.VM_Settings.iSelectedLanguage = ENUM_LANGUAGE.ENGLISH
                Case Else
                    ' Ingnore
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "MainViewModel - Sub SwitchLanguage()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a GDI bitmap for WPF. It takes an HBITMAP, creates a BitmapSource from it, encodes
    ''' that as JPEG into memory, and loads the bytes into a BitmapImage. JPEG has no alpha channel,
    ''' so transparent areas of a resource do not carry over. On failure it returns Nothing after
    ''' showing a warning.
    ''' </summary>
    Private Function Get_BitmapImageFromBitmap(ByVal LocBitmap As System.Drawing.Bitmap) As BitmapImage
        Dim BI As BitmapImage = Nothing

        Dim sMethodeName As String = "ViewModel_Workspace" & " - " & "Get_BitmapImageFromBitmap()"
        Try
            Dim hBitmap = LocBitmap.GetHbitmap()

            Dim enc As New JpegBitmapEncoder()
            Dim bmpStream As New System.IO.MemoryStream()
            Dim bmpImage As New BitmapImage()

            enc.Frames.Add(BitmapFrame.Create(System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())))
            enc.Save(bmpStream)
            bmpImage.BeginInit()
            ' The image receives a new MemoryStream over a copy of the bytes, so closing bmpStream
            ' below does not remove the image's data.
            bmpImage.StreamSource = New System.IO.MemoryStream(bmpStream.ToArray())
            bmpImage.EndInit()
            bmpStream.Close()

            BI = bmpImage

        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
        Return BI
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the name it is given. The setters pass literal names, and a
    ''' misspelled name refreshes nothing.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Wird aufgerufen, nachdem das Fenster fertig geladen wurde
    ''' Start des zeitgesteuerten Aktualisierens der Oberfläche
    ''' </summary>
    Private Sub Window_LoadedEvent()
        ' Sets IsPCDConnectFromSwitch and starts the user-interface timer. Then, only when
        ' auto-load is enabled, a SOL file name is set and the file exists, it creates the
        ' measurement elements, verifies them and records the file in the recent-file list, in
        ' that order.
        Dim sMethodeName = String.Format("{0} - {1}", ConstClassName, "Command_LoadedEvent")
        Try
            ' Start DispatcherTimer_UpdateUserInterface
            Me._VM_PCD.IsPCDConnectFromSwitch = True
            ' Starts the timer that makes the PCD window visible on the first change in
            ' availability.
            Start_DispatcherTimer_UpdateUserInterface()

            ' Automatisches Einlesen vom Erzeugnis
            If Me.VM_Settings.IsAutoLoadSOL Then
                If Not String.IsNullOrEmpty(Me.VM_Settings.SOLFileName) Then
                    Dim fiSOL As FileInfo = New FileInfo(Me.VM_Settings.SOLFileName)
                    ' A missing SOL file skips the auto-load without any message.
                    If fiSOL.Exists Then
                        ' Messelemente aus der Structure erzeugen
                        Module_CreateMesselemente.Create_Messelemente_FromBackgroundWorker(Me)
                        ' Messelemente nachverarbeiten
                        Module_VerifyAll.VerifyAll_FromBackgroundWorker(Me, Nothing)

                        ' VM_RecentfileList aktualisieren
                        Me.VM_RecentFiles.InsertFile(Me.VM_Settings.SOLFileName)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, sMethodeName, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

End Class
End Namespace
