' Wraps one measurement element (IXVIVANMessElement) and its counterpart in a PCDLRN part program
' as a WPF view model, and raises PropertyChanged from most setters. A feature is built in one of
' three ways: from an existing element, from a part program command by parsing the marked comment
' lines after its _SK label, or from a command alone with only an icon;
' Initialize_VM_From_BWMMessFeature then creates the helper view models and the ordered
' SOLComments list. Read_Feature walks the labelled command range and fills PPFeature, its moves
' and its location dimension. Update_Feature writes each change flagged in VM_Status back into the
' program and ends with Read_Feature and Compare_Feature, so PPFeature is re-read after every
' write. Remove_Feature, Remove_CommentCommands and Write_CommentCommands edit the same labelled
' range, and the marking and mapping setters keep counters and MarkedItems on the shared workspace
' in step.
Imports GalraTix.IXVIVANMessData
Imports GalraTix.Module_IXVIVANMessExtensions
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports Common.Math.WAI.Structures
Imports Common.Math.WAI
Imports GalraTix.Module_GlobalDeclarations


Namespace ViewModel

    <Serializable()> Partial Public Class ViewModel_Feature

        Implements INotifyPropertyChanged, ICloneable, IDisposable

#Region "<Parameters>"
        ''' <summary>
        ''' Created through COM on the first PCDFeatCmd assignment and then reused as the buffer
        ''' that GetData fills on every later assignment, so one instance serves all center reads of
        ''' this feature.
        ''' </summary>
        Private PointDataObject As PCDLRN.PointData

        ''' <summary>
        ''' Zugeordnetes IXVIVANMessElement
        ''' </summary>
        Dim _IXVIVANMessFeature As GalraTix.IXVIVANMessData.IXVIVANMessElement

        ''' <summary>
        ''' Zugehöriges Workspace
        ''' </summary>
        <NonSerialized()>
        Dim i_VM_Workspace As ViewModel_Workspace

        ''' <summary>
        ''' The event, the worker, the workspace, the image and the localizer are NonSerialized, so
        ''' a serialized copy carries no handlers or workspace link and these fields come back as
        ''' Nothing after deserialization.
        ''' </summary>
        <NonSerialized()>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Replaced by a new worker on each F9 run unless the previous one is still busy; Dispose
        ''' disposes only the worker held here at that moment.
        ''' </summary>
        <NonSerialized()>
        Private i_AsyncWorker As BackgroundWorker

#End Region
#Region "<Command Parameters>"


        ''' <summary>
        ''' ID. Ist unabhängig von einer IXVIVANMessData.Name und muss eindeutig sein!
        ''' </summary>
        Protected _ID As String

        ''' <summary>
        ''' Grundlegender Befehl
        ''' </summary>
        Protected _PCDCmd As PCDLRN.Command


        ''' <summary>
        ''' Wird in Vergleich mit PP nicht verglichen!
        ''' </summary>
        Protected _PCDFeatCmd As PCDLRN.FeatCmd


        ''' <summary>
        ''' Starts as an empty list rather than Nothing, so reads before any assignment get a usable
        ''' list.
        ''' </summary>
        Protected _PCDFeatureMoves As New List(Of PCDLRN.Command)

        ''' <summary>
        ''' Theoretisches Zentrum des Features in PP.
        ''' </summary>
        Protected _TheoFeatureCenterPP As Common.Math.WAI.Point

        ''' <summary>
        ''' Dient zum Speichern des Change Status des Features
        ''' Oberes Dreieck
        ''' </summary>
        Protected _VM_Status As ViewModel_ChangeStatus

        ''' <summary>
        ''' Returned by Index only when there is no workspace feature list; otherwise Index computes
        ''' the position on every read and this value is ignored.
        ''' </summary>
        Protected _Index As Integer

        ''' <summary>
        ''' The four label commands are filled ByRef by GetLabels in Read_Feature and
        ''' Remove_Feature; Remove_CommentCommands and Write_CommentCommands use Label_SK and so
        ''' need one of those calls to have run first.
        ''' </summary>
        Protected _Label_S As PCDLRN.Command
        Protected _Label_SK As PCDLRN.Command
        Protected _Label_EK As PCDLRN.Command
        Protected _Label_E As PCDLRN.Command

#End Region
#Region "<Template Parameters>"

        ''' <summary>
        ''' A feature with no place in the part program keeps 99999; the command-based constructor
        ''' replaces it with the current feature count when an index other than -1 is passed.
        ''' </summary>
        Protected _IndexInPP As Integer = 99999

        ''' <summary>
        ''' Changed through IsMarkedToWrite so the workspace update counter, MarkedItems and
        ''' HasMarkedItems follow; writing the field directly skips that bookkeeping.
        ''' </summary>
        Protected _IsMarkedToWrite As Boolean
        ''' <summary>
        ''' Changed through IsMarkedForMapping so Counter_MappedAndMarked follows; the counter moves
        ''' only while _IsMappedFully is True.
        ''' </summary>
        Protected _IsMarkedForMapping As Boolean
        ''' <summary>
        ''' Set by MappedID when FindByID returns a feature and cleared, with the two flags below,
        ''' by Command_UndoMappen.
        ''' </summary>
        Protected _IsMappedFully As Boolean
        Protected _IsMappedByPunktnummer As Boolean
        Protected _IsMappedByKoordinaten As Boolean

        Protected _IsUseForMappingAlready As Boolean

        Protected _MappedBy As String = String.Empty

        ''' <summary>
        ''' Starts as UNMAPPED and returns to it in Command_UndoMappen; ToolTipAufMappenType shows
        ''' the enum member name of this value.
        ''' </summary>
        Protected _MappenCase As ENUM_MAPPEN = ENUM_MAPPEN.UNMAPPED

        ''' <summary>
        ''' Setting either flag below through its property also sets Status, and setting it True
        ''' clears IsMarkedToWrite.
        ''' </summary>
        Protected _IsVectorPointAlreadyPresentInPP As Boolean
        Protected _IsAlreadyPresentInPP As Boolean
        Protected _IsMarkedForFlipVector As Boolean

        ''' <summary>
        ''' Set True by the command-based constructor and by Mappen_Feature, both writing the field
        ''' directly; only the property also sets Status.
        ''' </summary>
        Protected _IsFoundInPPButNotPresentInSOL As Boolean

        Protected _HasStructureButNoFeatureCmd As Boolean

        ''' <summary>
        ''' Replaced by the constructors with an icon from the command type, from the K number or
        ''' with the remove image.
        ''' </summary>
        <NonSerialized()>
        Protected _Image As New BitmapImage

        Protected _IsSelectedItem As Boolean

#End Region
#Region "<FeatureToMap>"
        ''' <summary>
        ''' Chooses the replacement direction in Mappen_SOLComments: AUTO replaces the part program
        ''' values with the element's values, USER replaces the element's current values with the
        ''' ones the user picked.
        ''' </summary>
        Public Enum MAPPEN

            AUTO
            USER

        End Enum

        ''' <summary>
        ''' Backing values for the user's mapping choices; their setters rewrite SOLComments and
        ''' then write the choice into the element.
        ''' </summary>
        Dim _MappedSNR As String

        ''' <summary>
        ''' The candidate lists start empty, so a view bound to them shows no entries until they are
        ''' assigned.
        ''' </summary>
        Dim _SNRListToMap As New List(Of String)

        Dim _MappedRegion As String

        Dim _RegionListToMap As New List(Of String)

        Dim _MappedBereich As String

        Dim _BereichListToMap As New List(Of String)

        Dim _MappedMesspunktnummer As String
        Dim _MesspunktnummerListToMap As New List(Of String)

        Dim _MappedID As String
        Dim _UnMappedID As String

        Dim _IDListToMap As New List(Of String)

        ''' <summary>
        ''' Listen der verschiedenen korrespondierenden Features, die zueinander gematcht werden können.
        ''' </summary>
        Dim _VM_FeaturesToMap As New ViewModel_FeaturesToMap

        ''' <summary>
        ''' ViewModel des Features, das unter VM_FeaturesToMap, dem Feature als Mapping Kandidat zugeordnet wurde.
        ''' </summary>
        Protected _VM_MappedFeature As ViewModel_FeatureToMap

        ''' <summary>
        ''' Set to Me at the end of Initialize_VM_From_BWMMessFeature without going through the
        ''' setter, so it starts as the feature itself.
        ''' </summary>
        Protected _VM_FeatureToMap As ViewModel_Feature

#End Region
#Region "<SOLFeatureDefinition>"

        ''' <summary>
        ''' Overwritten with a new list from the element on every read of the matching property.
        ''' </summary>
        Private _Prozentkommentar As List(Of String)
        Private _Slashkommentar As List(Of String)

        ''' <summary>
        ''' Bildet die Vereinigung der Kommentare aus 
        ''' FMKName
        ''' Prozentkommentar
        ''' Slashkommenatr
        ''' aus der SOL
        ''' Dabei geht die Struktur des Kopfes verloren. Genutzt für Mapping
        ''' </summary>
        Private _SOLComments As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion)
        Private _MappedSOLComments As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion)

#End Region
#Region "<FeatureInPP>"
        ''' <summary>
        ''' Only the icon is set. _IXVIVANMessFeature and i_VM_Workspace stay Nothing, so ID, SNR
        ''' and the other element-backed members throw until they are assigned.
        ''' </summary>
        Sub New(ByVal cmd As PCDLRN.Command)
            ' Get_ImageFromCommand returns the unknown icon for Nothing, so cmd may be Nothing
            ' here without an exception.
            _Image = Get_ImageFromCommand(cmd)
        End Sub
        ''' <summary>
        ''' Values read from the part program: Read_Feature fills it, and Update_Feature uses its
        ''' still old CenterTheo to shift moves and its recorded dimensions to decide between
        ''' editing and adding. Only the command-based constructor creates one in this class.
        ''' </summary>
        Protected _PPFeature As GalraTix.IXVIVANMessData.FeatureData
#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Both references are stored before initialization because
        ''' Initialize_VM_From_BWMMessFeature and the properties it calls read the fields, not only
        ''' the parameters.
        ''' </summary>
        Sub New(ByRef IXVIVANMessFeature As GalraTix.IXVIVANMessData.IXVIVANMessElement, ByRef _ViewModelM_Workspace As ViewModel_Workspace)
#Enable Warning IDE1006 ' Naming Styles
            _IXVIVANMessFeature = IXVIVANMessFeature
            i_VM_Workspace = _ViewModelM_Workspace

            Initialize_VM_From_BWMMessFeature(_IXVIVANMessFeature, i_VM_Workspace)

        End Sub
        ''' <summary>
        ''' Dieser Konstruktor ist daftür gedacht, ein Feature zu erzeugen, das in PP noch nicht gematched wird. 
        ''' </summary>
        ''' <param name="cmd"></param>
        Sub New(ByRef cmd As PCDLRN.Command, ByRef _ViewModelM_Workspace As ViewModel_Workspace, Optional ByVal IndexInPP As Integer = -1)
            ' Read before the Try so the catch message can name the command even when a later step
            ' throws.
            Dim ID As String = cmd.ID
            Try
                i_VM_Workspace = _ViewModelM_Workspace
                ' Localize and VM_Status are created here and then replaced by
                ' Initialize_VM_From_BWMMessFeature once an element is found; when none is found
                ' these first ones stay.
                _Localize = New Localize_Feature(_ViewModelM_Workspace)
                _VM_Status = New ViewModel_ChangeStatus(Me, _ViewModelM_Workspace)

                ' PPFeature is created before the early exit, so even a command without label
                ' structure ends up with an empty FeatureData.
                PPFeature = New FeatureData

                Dim SOLDefinition As New List(Of String)
                ' Gets the stripped comment lines between the command's _SK label and the feature
                ' command, or Nothing when there is no _SK label.
                SOLDefinition = Get_SOLDefinitionFromCommand(cmd)

                ' Without an _SK label there is nothing to rebuild: the constructor stops here,
                ' leaving _IXVIVANMessFeature Nothing and _IsFoundInPPButNotPresentInSOL False.
                If SOLDefinition Is Nothing Then Exit Sub

                ' Two module-wide flags of Module_CreateMesselemente are reset before each scan of
                ' a command's lines.
                Module_CreateMesselemente.IstAenderungsHistorie = False
                Module_CreateMesselemente.IstErsterKommentarNachKopfdaten = False

                If SOLDefinition IsNot Nothing Then
                    ' Each line is passed to Find_IXVIVANMessFeature with the whole list and its
                    ' index; every line that yields an element overwrites _IXVIVANMessFeature and
                    ' is added to the workspace, so with several hits the fields end up describing
                    ' the last one.
                    For index As Integer = 0 To SOLDefinition.Count - 1
                        Dim IXVIVANMessFeature As IXVIVANMessElement = Module_CreateMesselemente.Find_IXVIVANMessFeature(SOLDefinition.Item(index), SOLDefinition, index, _ViewModelM_Workspace)
                        If IXVIVANMessFeature Is Nothing = False Then

                            _IXVIVANMessFeature = IXVIVANMessFeature

                            ' The element and this view model both get the remove image, in the
                            ' same path that later sets _IsFoundInPPButNotPresentInSOL.
                            _IXVIVANMessFeature.Image = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/remove.jpg"))

                            _Image = New BitmapImage(New Uri("pack://application:,,,/GalraTix;component/Images/remove.jpg"))

                            _PCDCmd = cmd

                            ' The _PP fields are filled directly, without change notifications,
                            ' from the element's values read through SNR, Bereich, Region and KNr;
                            ' KNr needs at least one numeric data entry.
                            _SNR_PP = SNR
                            _Bereich_PP = Bereich
                            _Region_PP = Region
                            _Messpunkt_PP = _IXVIVANMessFeature.Adresse.Messpunktnummer

                            _KNr_PP = KNr


                            ' The element takes the command's ID as its final name; ID returns it
                            ' unchanged only when the ID type setting is neither TYP_SHORT nor
                            ' TYP_LONG.
                            _IXVIVANMessFeature.Adresse.FinalName = cmd.ID


                            _ViewModelM_Workspace.IXVIVANMessElements.Add(IXVIVANMessFeature)

                            ' Runs after the element is registered in the workspace; it rebuilds
                            ' Localize and VM_Status for this element and fills SOLComments from
                            ' it.
                            Initialize_VM_From_BWMMessFeature(_IXVIVANMessFeature, i_VM_Workspace)

                            ' Mappen_Feature copies ID into _ID_PP and sets the not-in-SOL flag;
                            ' the other _PP values assigned above stay as they are.
                            Mappen_Feature()

                            'IndexInPP sollte sich für Features, die man hinzufügt, nach hinten im PPFeatureView einsortieren
                            If IndexInPP <> -1 Then
                                ' Any passed index other than -1 places the feature at the current
                                ' end of the workspace list, e.g. with 12 features present it gets
                                ' 12; the default -1 keeps 99999.
                                _IndexInPP = _ViewModelM_Workspace.VM_Features.Count
                            End If


                            ' SNR, Region and Bereich each get one ViewModel_IDMappen entry per
                            ' value in the workspace map structure; FindByID reuses an existing
                            ' entry, so a value seen by several features adds no second entry.
                            Dim SNRMap As ViewModel_IDMappen = i_VM_Workspace.VM_MapStructure.VM_SNRMappen.FindByID(SNR_PP)
                            If SNRMap Is Nothing Then
                                SNRMap = New ViewModel_IDMappen(SNR_PP, _ViewModelM_Workspace)
                                _ViewModelM_Workspace.VM_MapStructure.VM_SNRMappen.Add(SNRMap)
                            End If
                            Dim RegionMap As ViewModel_IDMappen = i_VM_Workspace.VM_MapStructure.VM_RegionMappen.FindByID(Region_PP)
                            If RegionMap Is Nothing Then
                                RegionMap = New ViewModel_IDMappen(Region_PP, _ViewModelM_Workspace)
                                _ViewModelM_Workspace.VM_MapStructure.VM_RegionMappen.Add(RegionMap)
                            End If
                            Dim BereichMap As ViewModel_IDMappen = i_VM_Workspace.VM_MapStructure.VM_BereichMappen.FindByID(Bereich_PP)
                            If BereichMap Is Nothing Then
                                BereichMap = New ViewModel_IDMappen(Bereich_PP, _ViewModelM_Workspace)
                                ' A new Bereich entry is pre-mapped when the same string occurs in
                                ' the SOL's Bereich list; repeated occurrences assign the same
                                ' value again.
                                For Each Bereich_In_SOL As String In _ViewModelM_Workspace.VM_MapStructure.BereichListSOL
                                    If String.Equals(Bereich_In_SOL, BereichMap.ID) Then BereichMap.MappedID = Bereich_In_SOL
                                Next
                                _ViewModelM_Workspace.VM_MapStructure.VM_BereichMappen.Add(BereichMap)
                            End If


                        End If

                    Next
                End If

                ' Also reached when no line produced an element, so the flag is set for every
                ' command that had an _SK label.
                _IsFoundInPPButNotPresentInSOL = True

            Catch ex As Exception
                ' Errors are reported per command in a message box; the constructor still returns
                ' the partly built instance.
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Sub New(1)", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


#End Region
#Region "<F9 Command>"


        ''' <summary>
        ''' Reads through the workspace, so it throws for an instance built without one.
        ''' </summary>
        ReadOnly Property IsPCDVisible() As Boolean
            Get
                Return i_VM_Workspace.VM_PCD.IsPCDVisible
            End Get
        End Property

        Private _F9 As RelayCommand
#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Built once on first read and cached in _F9; the can-execute function returns True, so
        ''' the command is always enabled.
        ''' </summary>
        ReadOnly Property F9() As RelayCommand
#Enable Warning IDE1006 ' Naming Styles
            Get
                If _F9 Is Nothing Then
                    _F9 = New RelayCommand(Sub(a)
                                               Try
                                                   ' Without a PCDLRN instance or an active part
                                                   ' program the key does nothing.
                                                   If i_VM_Workspace.VM_PCD.PCD Is Nothing OrElse i_VM_Workspace.VM_PCD.PCD.ActivePartProgram Is Nothing Then Exit Sub
                                                   Dim CMDs As PCDLRN.Commands = i_VM_Workspace.VM_PCD.PCD.ActivePartProgram.Commands

                                                   If CMDs Is Nothing Then Exit Sub
                                                   ' The _SK label is looked up under the long, short
                                                   ' and old final names in that order and then under
                                                   ' ID_PP, so a program written with any of these
                                                   ' naming forms is found; the first hit wins.
                                                   Dim cmd As PCDLRN.Command = CMDs.Item("BMWMESS_" & IXVIVANMessFeature.Adresse.FinalNameLong & "_SK")
                                                   If cmd Is Nothing Then cmd = CMDs.Item("BMWMESS_" & IXVIVANMessFeature.Adresse.FinalNameShort & "_SK")
                                                   If cmd Is Nothing Then cmd = CMDs.Item("BMWMESS_" & IXVIVANMessFeature.Adresse.FinalNameOld & "_SK")
                                                   Dim FIRSTCMD As PCDLRN.Command = CMDs.Item(ID)
                                                   If cmd Is Nothing And String.IsNullOrEmpty(ID_PP) = False Then cmd = CMDs.Item("BMWMESS_" & ID_PP & "_SK")

                                                   ' A second F9 while the previous worker still runs
                                                   ' is ignored, not queued.
                                                   If i_AsyncWorker IsNot Nothing AndAlso i_AsyncWorker.IsBusy Then Exit Sub
                                                   ' Each run gets a fresh worker with the three
                                                   ' handlers attached, so handlers never pile up on
                                                   ' one worker across runs.
                                                   i_AsyncWorker = New BackgroundWorker

                                                   AddHandler i_AsyncWorker.ProgressChanged, AddressOf BwAsync_ProgressChanged_F9
                                                   AddHandler i_AsyncWorker.RunWorkerCompleted, AddressOf BwAsync_RunWorkerCompleted_F9
                                                   AddHandler i_AsyncWorker.DoWork, AddressOf BwAsync_DoWork_F9

                                                   i_AsyncWorker.WorkerReportsProgress = True
                                                   If i_AsyncWorker.IsBusy Then
                                                       i_AsyncWorker.CancelAsync()
                                                   Else
                                                       ' The found label command, possibly Nothing, travels
                                                       ' as the work argument; DoWork skips a Nothing
                                                       ' argument.
                                                       i_AsyncWorker.RunWorkerAsync(cmd)
                                                   End If
                                               Catch ex As Exception
                                                   GenericExeptionMessage(ex, "OnClickExecute_F9")
                                               End Try

                                           End Sub, Function()
                                                        Trace.Write("")
                                                        Return True
                                                    End Function)
                End If

                Return _F9

            End Get

        End Property

#End Region
#Region "<Command_UndoMappen>"

        Private _Command_UndoMappen As RelayCommand
        ReadOnly Property Command_UndoMappen() As RelayCommand

            Get
                ' Clears IsMarkedForMapping before IsMappedFully, the order the counter rule
                ' needs: a fully mapped and marked feature lowers Counter_MappedAndMarked by one
                ' here.
                If _Command_UndoMappen Is Nothing Then _Command_UndoMappen = New RelayCommand(Sub(a)
                                                                                                  Try
                                                                                                      Trace.WriteLine("Command_UndoMappen")

                                                                                                      VM_MappedFeature = Nothing
                                                                                                      IsMarkedForMapping = False
                                                                                                      IsMappedFully = False
                                                                                                      IsMappedByPunktnummer = False
                                                                                                      IsMappedByKoordinaten = False

                                                                                                      ' MappenCase ends as UNMAPPED, the value a new
                                                                                                      ' feature starts with.
                                                                                                      MappenCase = ENUM_MAPPEN.UNMAPPED

                                                                                                  Catch ex As Exception
                                                                                                      GenericExeptionMessage(ex, "Command_UndoMappen")
                                                                                                  End Try
                                                                                              End Sub, Function()
                                                                                                           Trace.Write("")
                                                                                                           Return True
                                                                                                       End Function)
                Return _Command_UndoMappen
            End Get
        End Property

#End Region

        ReadOnly Property VM_Workspace As ViewModel_Workspace
            Get
                Return i_VM_Workspace
            End Get
        End Property
#Region "<Command Properties>"

        Property ID As String
            Get

                ' Reading ID also writes the element's FinalName: TYP_SHORT sets it to
                ' FinalNameShort, TYP_LONG to FinalNameLong, and any other ID type returns the
                ' stored FinalName. A name given through the setter is thus replaced on the next
                ' read under either of these two types.
                Select Case i_VM_Workspace.VM_Settings.IXVIVANMessPropertiesPresenter.IDType
                    Case ENUM_ID_TYP.TYP_SHORT
                        _IXVIVANMessFeature.Adresse.FinalName = _IXVIVANMessFeature.Adresse.FinalNameShort
                    Case ENUM_ID_TYP.TYP_LONG
                        _IXVIVANMessFeature.Adresse.FinalName = _IXVIVANMessFeature.Adresse.FinalNameLong
                End Select

                Return _IXVIVANMessFeature.Adresse.FinalName
            End Get
            Set(value As String)
                ' _ID keeps a copy, but the getter returns the element's FinalName and never reads
                ' _ID.
                _IXVIVANMessFeature.Adresse.FinalName = value
                _ID = value
                OnPropertyChanged("ID")
            End Set
        End Property


        Property PCDCmd As PCDLRN.Command
            Get
                Return _PCDCmd
            End Get
            Set(value As PCDLRN.Command)
                ' _PCDCmd is stored first because the PCDFeatCmd setter reads PCDCmd; a Nothing
                ' value throws at IsFeature.
                _PCDCmd = value
                ' Only feature commands pass their FeatureCommand on; for other commands
                ' PCDFeatCmd and TheoFeatureCenterPP keep their previous values.
                If _PCDCmd.IsFeature Then
                    PCDFeatCmd = _PCDCmd.FeatureCommand
                End If
                OnPropertyChanged("PCDCmd")
            End Set
        End Property


        Property PCDFeatCmd As PCDLRN.FeatCmd
            Get
                Return _PCDFeatCmd
            End Get
            Set(value As PCDLRN.FeatCmd)
                _PCDFeatCmd = value
                ' Uses the parent list of PCDCmd, so PCDCmd must be set before this; moving the
                ' insertion point after PCDCmd is a side effect that later Add calls on that list
                ' will see.
                Dim CommandsPP As PCDLRN.Commands = PCDCmd.Parent
                CommandsPP.InsertionPointAfter(PCDCmd)
                ' The center is requested in the coordinates of the alignment that is current in
                ' the list at this point.
                Dim CurrentAlignPP As String = CType(CommandsPP.CurrentAlignment, PCDLRN.ICommand).ID
                If PointDataObject Is Nothing Then
                    PointDataObject = CreateObject("PCDLRN.PointData")
                End If
                ' TheoFeatureCenterPP changes only when GetData succeeds; on failure it keeps its
                ' previous value.
                If CType(_PCDFeatCmd, PCDLRN.IFeatCmd).GetData(PointDataObject, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), CurrentAlignPP, CType(0, PCDLRN.ENUM_PLANE_TYPE)) Then
                    TheoFeatureCenterPP = New Common.Math.WAI.Point(PointDataObject)
                End If

                OnPropertyChanged("PCDFeatCmd")
            End Set
        End Property

        Property PCDFeatureMoves As List(Of PCDLRN.Command)
            Get
                Return _PCDFeatureMoves
            End Get
            Set(value As List(Of PCDLRN.Command))
                _PCDFeatureMoves = value
                OnPropertyChanged("PCDFeatureMoves")
            End Set
        End Property


        Property TheoFeatureCenterPP As Common.Math.WAI.Point
            Get
                Return _TheoFeatureCenterPP
            End Get
            Set(value As Common.Math.WAI.Point)
                _TheoFeatureCenterPP = value
                OnPropertyChanged("TheoFeatureCenterPP")
            End Set
        End Property

        ''' <summary>
        ''' Center, SurfaceVektor and RichtungsVektor read and write the element's feature data
        ''' directly; Update_Feature writes them into the part program when the matching change
        ''' flags are set.
        ''' </summary>
        Property Center() As Common.Math.WAI.Point
            Get
                Return _IXVIVANMessFeature.Feature.CenterTheo
            End Get
            Set(value As Common.Math.WAI.Point)
                _IXVIVANMessFeature.Feature.CenterTheo = value
                OnPropertyChanged("Center")
            End Set
        End Property

        Property SurfaceVektor() As Common.Math.WAI.Vektor3
            Get
                Return _IXVIVANMessFeature.Feature.SurfVector
            End Get
            Set(value As Common.Math.WAI.Vektor3)
                _IXVIVANMessFeature.Feature.SurfVector = value
                OnPropertyChanged("SurfaceVektor")
            End Set
        End Property


        Property RichtungsVektor() As Common.Math.WAI.Vektor3
            Get
                Return _IXVIVANMessFeature.Feature.RichtungsVektor
            End Get
            Set(value As Common.Math.WAI.Vektor3)
                _IXVIVANMessFeature.Feature.RichtungsVektor = value
                OnPropertyChanged("RichtungsVektor")
            End Set
        End Property

        Property VM_Status As ViewModel_ChangeStatus
            Get
                Return _VM_Status
            End Get
            Set(value As ViewModel_ChangeStatus)
                _VM_Status = value
                OnPropertyChanged("VM_Status")
            End Set
        End Property
        ''' <summary>
        ''' Reads through VM_Workspace and therefore throws when the workspace is Nothing.
        ''' </summary>
        ReadOnly Property ScaleTransform As Windows.Media.ScaleTransform
            Get
                Return VM_Workspace.ScaleTransform
            End Get
        End Property


        ''' <summary>
        ''' The Getter Property calculates the index of the Feature in VM_Features.
        ''' </summary>
        Property Index As Integer
            Get
                ' The position is 1-based: the first feature gives 1, and a feature not in
                ' VM_Features gives IndexOf -1 plus 1, which is 0.
                If i_VM_Workspace IsNot Nothing AndAlso i_VM_Workspace.VM_Features IsNot Nothing Then
                    Return i_VM_Workspace.VM_Features.IndexOf(Me) + 1
                Else
                    Return _Index
                End If
            End Get
            Set(value As Integer)
                _Index = value
            End Set
        End Property

        Property Label_S As PCDLRN.Command
            Get
                Return _Label_S
            End Get
            Set(value As PCDLRN.Command)
                _Label_S = value
            End Set
        End Property
        Property Label_SK As PCDLRN.Command
            Get
                Return _Label_SK
            End Get
            Set(value As PCDLRN.Command)
                _Label_SK = value
            End Set
        End Property
        Property Label_EK As PCDLRN.Command
            Get
                Return _Label_EK
            End Get
            Set(value As PCDLRN.Command)
                _Label_EK = value
            End Set
        End Property
        Property Label_E As PCDLRN.Command
            Get
                Return _Label_E
            End Get
            Set(value As PCDLRN.Command)
                _Label_E = value
            End Set
        End Property
#End Region
#Region "<Template Property>"

        Property IndexInPP As Integer
            Get
                Return _IndexInPP
            End Get
            Set(value As Integer)
                _IndexInPP = value
                OnPropertyChanged("IndexInPP")
            End Set
        End Property


        ''' <summary>
        ''' Stored on the element, so every view model sharing that element sees the same line
        ''' number.
        ''' </summary>
        Property LineNrInSOL As Integer
            Get
                Return _IXVIVANMessFeature.LineNrInSOL
            End Get
            Set(value As Integer)
                _IXVIVANMessFeature.LineNrInSOL = value
                OnPropertyChanged("LineNrInSOL")
            End Set
        End Property
        Property IXVIVANMessFeature As GalraTix.IXVIVANMessData.IXVIVANMessElement
            Get
                Return _IXVIVANMessFeature
            End Get
            Set(value As GalraTix.IXVIVANMessData.IXVIVANMessElement)
                _IXVIVANMessFeature = value
                OnPropertyChanged("IXVIVANMessFeature")
            End Set
        End Property

        Property IsMarkedToWrite As Boolean
            Get
                Return _IsMarkedToWrite
            End Get
            Set(value As Boolean)
                ' The update counter moves only for change features or features found only in the
                ' part program: a False to True step adds one, True to True leaves it, and each
                ' assignment of False subtracts one while the counter is above zero.
                If VM_Status.IsChangeFeature OrElse
                    IsFoundInPPButNotPresentInSOL Then
                    If value = True Then
                        If _IsMarkedToWrite = True Then
                            'it was already marked and stays marked.
                            Trace.WriteLine("")
                        Else
                            VM_Features.CounterMarkedUpdateFeatures += 1
                        End If
                    Else
                        If VM_Features.CounterMarkedUpdateFeatures > 0 Then VM_Features.CounterMarkedUpdateFeatures -= 1
                    End If
                End If

                ' The field is stored before MarkedItems is updated, so HasMarkedItems below
                ' reflects this assignment.
                _IsMarkedToWrite = value

                ' MarkedItems takes only features that are neither in PP already nor change
                ' features, each once. Every feature is removed from it on False.
                If IsAlreadyPresentInPP = False AndAlso VM_Status.IsChangeFeature = False Then
                    If value AndAlso Not VM_Features.MarkedItems.Contains(Me) Then VM_Features.MarkedItems.Add(Me)
                End If
                ' Removal on False applies to every feature, including change features that were
                ' never added; Remove on a missing item leaves the list unchanged.
                If value = False Then VM_Features.MarkedItems.Remove(Me)

                ' HasMarkedItems is recomputed from the list count after every assignment;
                ' removing the last marked feature sets it False.
                If VM_Features.MarkedItems.Count > 0 Then
                    VM_Features.HasMarkedItems = True
                Else
                    VM_Features.HasMarkedItems = False
                End If

                OnPropertyChanged("IsMarkedToWrite")
            End Set
        End Property

        Property IsMarkedForMapping As Boolean
            Get
                Return _IsMarkedForMapping
            End Get
            Set(value As Boolean)

                ' Counter_MappedAndMarked counts only fully mapped features. Set IsMappedFully
                ' before marking, and clear the mark before unsetting IsMappedFully, or the
                ' counter misses the change. Setting the mark it already has leaves the counter.

                'Just consider performance in Backend when a feature is marked for mapping and mapped already
                'Handle count
                If IsMappedFully AndAlso value <> _IsMarkedForMapping Then
                    If value Then
                        i_VM_Workspace.VM_MapStructure.Counter_MappedAndMarked += 1
                    Else
                        i_VM_Workspace.VM_MapStructure.Counter_MappedAndMarked -= 1
                    End If
                End If
                _IsMarkedForMapping = value

                OnPropertyChanged("IsMarkedForMapping")
            End Set
        End Property

        Property IsMappedFully As Boolean
            Get
                Return _IsMappedFully
            End Get
            Set(value As Boolean)
                ' Does not touch Counter_MappedAndMarked; the order rule on IsMarkedForMapping
                ' keeps the counter right.
                _IsMappedFully = value

                OnPropertyChanged("IsMappedFully")
            End Set
        End Property
        Property IsMappedByPunktnummer As Boolean
            Get
                Return _IsMappedByPunktnummer
            End Get
            Set(value As Boolean)
                _IsMappedByPunktnummer = value
                OnPropertyChanged("IsMappedByPunktnummer")
            End Set
        End Property

        Property IsMappedByKoordinaten As Boolean
            Get
                Return _IsMappedByKoordinaten
            End Get
            Set(value As Boolean)
                _IsMappedByKoordinaten = value
                OnPropertyChanged("IsMappedByKoordinaten")
            End Set
        End Property

        Property IsUseForMappingAlready As Boolean
            Get
                Return _IsUseForMappingAlready
            End Get
            Set(value As Boolean)
                _IsUseForMappingAlready = value
                OnPropertyChanged("IsUseForMappingAlready")
            End Set
        End Property

        Property MappedBy As String
            Get
                Return _MappedBy
            End Get
            Set(value As String)
                _MappedBy = value
                OnPropertyChanged("MappedBy")
            End Set
        End Property

        ''' <summary>
        ''' Returns the enum member name of the mapping case, e.g. UNMAPPED; no notification is
        ''' raised for it when MappenCase changes.
        ''' </summary>
        ReadOnly Property ToolTipAufMappenType As String
            Get
                Return _MappenCase.ToString
            End Get
        End Property
        Property MappenCase As ENUM_MAPPEN
            Get
                Return _MappenCase
            End Get
            Set(value As ENUM_MAPPEN)
                _MappenCase = value

                OnPropertyChanged("MappenCase")
            End Set

        End Property

        Property IsVectorPointAlreadyPresentInPP As Boolean
            Get
                Return _IsVectorPointAlreadyPresentInPP
            End Get
            Set(value As Boolean)
                _IsVectorPointAlreadyPresentInPP = value
                ' Status is set to IsVectorPointAlreadyPresentInPP whether the new value is True
                ' or False.
                Status = ENUM_FEATURE_STATUS.IsVectorPointAlreadyPresentInPP
                ' Clearing the write mark through the property also lowers the update counter
                ' where it applies and removes the feature from MarkedItems.
                If value Then IsMarkedToWrite = False

                OnPropertyChanged("IsVectorPointAlreadyPresentInPP")
            End Set
        End Property

        Property IsAlreadyPresentInPP As Boolean
            Get
                Return _IsAlreadyPresentInPP
            End Get
            Set(value As Boolean)

                ' The field is stored before clearing the write mark, so the IsMarkedToWrite
                ' setter already sees this feature as present in the part program.
                _IsAlreadyPresentInPP = value
                If value Then IsMarkedToWrite = False

                ' As with the vector point flag, Status is set regardless of the new value.
                Status = ENUM_FEATURE_STATUS.IsAlreadyPresentInPP
                OnPropertyChanged("IsAlreadyPresentInPP")
            End Set
        End Property

        Property IsPresentInPPWithOldName As Boolean
            Get
                ' Kept on the element's status, not in this view model, so it survives replacing
                ' the view model around the same element.
                Return IXVIVANMessFeature.Status.IsPresentInPPWithOldName
            End Get
            Set(value As Boolean)
                IXVIVANMessFeature.Status.IsPresentInPPWithOldName = value
                OnPropertyChanged("IsPresentInPPWithOldName")
            End Set
        End Property


        Property IsMarkedForFlipVector As Boolean
            Get
                Return _IsMarkedForFlipVector
            End Get
            Set(value As Boolean)
                _IsMarkedForFlipVector = value
                OnPropertyChanged("IsMarkedForFlipVector")
            End Set
        End Property

        ''' <summary>
        ''' Tritt nur bei Features aus IXVIVANMess auf, die keine Entsprechung in PP haben
        ''' </summary>
        Property IsFoundInPPButNotPresentInSOL As Boolean
            Get
                Return _IsFoundInPPButNotPresentInSOL
            End Get
            Set(value As Boolean)
                _IsFoundInPPButNotPresentInSOL = value
                ' Unlike the two flags above, Status changes only when this flag becomes True.
                If value Then Status = ENUM_FEATURE_STATUS.IsFoundInPPButNotPresentInSOL
                OnPropertyChanged("IsFoundInPPButNotPresentInSOL")
            End Set
        End Property

        ''' <summary>
        ''' Gibt an, ob ein Feature zwar eine Struktur, nicht aber ein Featurecommand besitzt
        ''' </summary>
        Property HasStructureButNoFeatureCmd As Boolean
            Get
                Return _HasStructureButNoFeatureCmd
            End Get
            Set(value As Boolean)
                _HasStructureButNoFeatureCmd = value
                OnPropertyChanged("HasStructureButNoFeatureCmd")
            End Set
        End Property


        Property Image As BitmapImage
            Get
                Return _Image
            End Get
            Set(value As BitmapImage)
                _Image = value
                OnPropertyChanged("Image")
            End Set
        End Property

#End Region
#Region "<MAPPEN>"

        ''' <summary>
        ''' SNR, Region, Bereich and Messpunktnummer read and write the element's part number and
        ''' address fields directly, so assigning them changes the element, not a copy.
        ''' </summary>
        Property SNR As String
            Get
                Return _IXVIVANMessFeature.SNR.TeilNr
            End Get
            Set(value As String)
                _IXVIVANMessFeature.SNR.TeilNr = value
                OnPropertyChanged("SNR")
            End Set
        End Property

        Property Region As String
            Get
                Return _IXVIVANMessFeature.Adresse.Messregion
            End Get
            Set(value As String)
                _IXVIVANMessFeature.Adresse.Messregion = value
                OnPropertyChanged("Region")
            End Set
        End Property

        Property Bereich As String
            Get
                Return _IXVIVANMessFeature.Adresse.Bereich
            End Get
            Set(value As String)
                _IXVIVANMessFeature.Adresse.Bereich = value
                OnPropertyChanged("Bereich")
            End Set
        End Property

        Property Messpunktnummer As String
            Get
                Return _IXVIVANMessFeature.Adresse.Messpunktnummer
            End Get
            Set(value As String)
                _IXVIVANMessFeature.Adresse.Messpunktnummer = value
                OnPropertyChanged("Messpunktnummer")
            End Set
        End Property

        ''' <summary>
        ''' Hält die Knr des Features, Falls diese übergeben werden kann.
        ''' </summary>
        Property KNr As String
            Get
                ' Uses the first numeric data entry, so an element without numeric data throws
                ' here.
                Return _IXVIVANMessFeature.NummerischeDaten(0).strK
            End Get


            Set(value As String)
                _IXVIVANMessFeature.NummerischeDaten(0).strK = value
                OnPropertyChanged("KNr")
            End Set
        End Property

        ReadOnly Property IsSupported As Boolean
            Get
                Return IXVIVANMessFeature.IsSupported
            End Get
        End Property

        Property IsSelectedItem As Boolean
            Get
                Return _IsSelectedItem
            End Get
            Set(value As Boolean)
                _IsSelectedItem = value
                OnPropertyChanged("IsSelectedItem")
            End Set
        End Property
        Property MappedSNR As String
            Get
                Return _MappedSNR
            End Get
            Set(value As String)
                ' Mappen_SOLComments(USER) runs before SNR changes, so it still sees the old
                ' value: with SNR A1 and new value B2, every comment containing A1 then contains
                ' B2, and only afterwards does SNR become B2.
                _MappedSNR = value
                Mappen_SOLComments(MAPPEN.USER)
                SNR = value

                OnPropertyChanged("MappedSNR")
            End Set
        End Property

        Property SNRListToMap As List(Of String)
            Get
                Return _SNRListToMap
            End Get
            Set(value As List(Of String))
                _SNRListToMap = value
                OnPropertyChanged("SNRListToMap")
            End Set
        End Property

        Property MappedRegion As String
            Get
                Return _MappedRegion
            End Get
            Set(value As String)
                _MappedRegion = value
                ' Same order as MappedSNR: the comments are rewritten with the old Region still in
                ' place, then Region takes the new value.
                Mappen_SOLComments(MAPPEN.USER)
                Region = value
                OnPropertyChanged("MappedRegion")
            End Set
        End Property

        Property RegionListToMap As List(Of String)
            Get
                Return _RegionListToMap
            End Get
            Set(value As List(Of String))
                _RegionListToMap = value
                OnPropertyChanged("RegionListToMap")
            End Set
        End Property

        Property MappedBereich As String
            Get
                Return _MappedBereich
            End Get
            Set(value As String)
                _MappedBereich = value
                ' Same order as MappedSNR: the comments are rewritten with the old Bereich still
                ' in place, then Bereich takes the new value.
                Mappen_SOLComments(MAPPEN.USER)
                Bereich = value
                OnPropertyChanged("MappedBereich")
            End Set
        End Property

        Property BereichListToMap As List(Of String)
            Get
                Return _BereichListToMap
            End Get
            Set(value As List(Of String))
                _BereichListToMap = value
                OnPropertyChanged("BereichListToMap")
            End Set
        End Property

        Property MappedMesspunktnummer As String
            Get
                Return _MappedMesspunktnummer
            End Get
            Set(value As String)
                ' Unlike the other Mapped setters this one does not rewrite SOLComments; it only
                ' changes the element's Messpunktnummer.
                _MappedMesspunktnummer = value
                Messpunktnummer = value
                OnPropertyChanged("MappedMesspunktnummer")
            End Set
        End Property

        Property MesspunktnummerListToMap As List(Of String)
            Get
                Return _MesspunktnummerListToMap
            End Get
            Set(value As List(Of String))
                _MesspunktnummerListToMap = value
                OnPropertyChanged("MesspunktnummerListToMap")
            End Set
        End Property

        Property MappedID As String
            Get
                Return _MappedID
            End Get
            Set(value As String)
                _MappedID = value
                ' VM_MappedFeature must already be assigned or this throws; IsMappedFully becomes
                ' True only when FindByID finds a feature, and a miss leaves the flag as it was.
                VM_MappedFeature.VM_Feature = VM_Features.FindByID(value)
                If Not VM_MappedFeature.VM_Feature Is Nothing Then IsMappedFully = True
                'Mapping by ID happens in Window itself


                OnPropertyChanged("MappedID")
            End Set
        End Property

        Property UnMappedID As String
            Get
                Return _UnMappedID
            End Get
            Set(value As String)
                _UnMappedID = value
                OnPropertyChanged("UnMappedID")
            End Set
        End Property

        ''' <summary>
        ''' Contains a list of IDs of all features 
        ''' </summary>
        Property IDListToMap As List(Of String)
            Get
                Return _IDListToMap
            End Get
            Set(value As List(Of String))
                _IDListToMap = value
                OnPropertyChanged("IDListToMap")
            End Set
        End Property

        ''' <summary>
        ''' Listen der verschiedenen korrespondierenden Features, die zueinander gematcht werden können.
        ''' </summary>
        Property VM_FeaturesToMap As ViewModel_FeaturesToMap
            Get
                Return _VM_FeaturesToMap
            End Get
            Set(value As ViewModel_FeaturesToMap)
                _VM_FeaturesToMap = value
                OnPropertyChanged("VM_FeaturesToMap")
            End Set
        End Property

        ''' <summary>
        ''' ViewModel des Features, das unter VM_FeaturesToMap, dem Feature als Mapping Kandidat zugeordnet wurde.
        ''' </summary>
        Property VM_MappedFeature As ViewModel_FeatureToMap
            Get
                Return _VM_MappedFeature
            End Get
            Set(value As ViewModel_FeatureToMap)
                _VM_MappedFeature = value
                OnPropertyChanged("VM_MappedFeature")
            End Set
        End Property

        Property VM_FeatureToMap As ViewModel_Feature
            Get
                Return _VM_FeatureToMap
            End Get
            Set(value As ViewModel_Feature)
                _VM_FeatureToMap = value
                ' Copies the target's element into this view model, so a Nothing value throws and
                ' afterwards both view models hold the same element reference.
                IXVIVANMessFeature = value.IXVIVANMessFeature
                OnPropertyChanged("VM_FeatureToMap")
            End Set
        End Property


#End Region
#Region "<SOLFeatureDefinition>"

        Property Prozentkommentar As List(Of String)
            Get
                ' Each read builds a new list from the element's current lines, so a list stored
                ' through the setter is replaced on the next read; an element without these lines
                ' gives an empty list, not Nothing.
                _Prozentkommentar = New List(Of String)
                If _IXVIVANMessFeature.Prozentkommentar IsNot Nothing Then
                    For Each Line As InLine In _IXVIVANMessFeature.Prozentkommentar.Item
                        _Prozentkommentar.Add(Line.Line)
                    Next
                End If

                Return _Prozentkommentar
            End Get
            Set(value As List(Of String))
                _Prozentkommentar = value
                OnPropertyChanged("Prozentkommentar")
            End Set
        End Property

        Property Slashkommentar As List(Of String)
            Get
                ' Rebuilt from the element on each read, in the same way as Prozentkommentar.
                _Slashkommentar = New List(Of String)
                If _IXVIVANMessFeature.Slashkommentar IsNot Nothing Then
                    For Each Line As InLine In _IXVIVANMessFeature.Slashkommentar.Item
                        _Slashkommentar.Add(Line.Line)
                    Next
                End If


                Return _Slashkommentar
            End Get
            Set(value As List(Of String))
                _Slashkommentar = value
                OnPropertyChanged("Slashkommentar")
            End Set
        End Property

        ''' <summary>
        ''' Filled by Initialize_VM_From_BWMMessFeature, changed in place by Mappen_SOLComments and
        ''' written out line by line by Write_CommentCommands, so its order is the order of the
        ''' comments in the part program.
        ''' </summary>
        Property SOLComments As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion)
            Get
                Return _SOLComments
            End Get
            Set(value As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion))
                _SOLComments = value
                OnPropertyChanged("SOLComments")
            End Set
        End Property

        Property MappedSOLComments As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion)
            Get
                Return _MappedSOLComments
            End Get
            Set(value As Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion))
                _MappedSOLComments = value
                OnPropertyChanged("MappedSOLComments")
            End Set
        End Property


#End Region
#Region "<Feature In PP>"

        Property PPFeature As FeatureData
            Get
                Return _PPFeature
            End Get
            Set(value As FeatureData)
                _PPFeature = value
                OnPropertyChanged("PPFeature")
            End Set
        End Property

        Protected _VM_FeatureInPP As ViewModel_FeatureInPP

        ''' <summary>
        ''' Dieses ViewModel greift insb. auf die Parameter des Features in PP zu.
        ''' </summary>
        Property VM_FeatureInPP As ViewModel_FeatureInPP
            Get
                Return _VM_FeatureInPP
            End Get
            Set(value As ViewModel_FeatureInPP)
                _VM_FeatureInPP = value
                OnPropertyChanged("VM_FeatureInPP")
            End Set
        End Property

        ''' <summary>
        ''' Holds the stripped comment lines that Read_Feature takes from the part program; starts
        ''' as an empty list.
        ''' </summary>
        Private _SOLDefinitionInPP As New List(Of String)

        Property SOLDefinitionInPP As List(Of String)
            Get
                Return _SOLDefinitionInPP
            End Get
            Set(value As List(Of String))
                _SOLDefinitionInPP = value
                OnPropertyChanged("SOLDefinitionInPP")
            End Set
        End Property

        Private _RelatedStartLocationList As New List(Of PCDLRN.Command)

        Property RelatedStartLocationList As List(Of PCDLRN.Command)
            Get
                Return _RelatedStartLocationList
            End Get
            Set(value As List(Of PCDLRN.Command))
                _RelatedStartLocationList = value
                OnPropertyChanged("RelatedStartLocationList")
            End Set
        End Property

        ''' <summary>
        ''' Written directly, without notifications, by the command-based constructor and
        ''' Mappen_Feature; Mappen_SOLComments(AUTO) uses SNR_PP, Region_PP and Bereich_PP as the
        ''' text to replace.
        ''' </summary>
        Protected _ID_PP As String
        Protected _SNR_PP As String
        Protected _Region_PP As String
        Protected _Bereich_PP As String
        Protected _Messpunkt_PP As String
        Protected _KNr_PP As String

        ''' <summary>
        ''' Hält die Feature ID des Features, die in der PP gefunden wird
        ''' </summary>
        Property ID_PP As String
            Get
                Return _ID_PP
            End Get
            Set(value As String)
                _ID_PP = value
                OnPropertyChanged("ID_PP")
            End Set
        End Property

        ''' <summary>
        ''' Hält die SNR des Features, die in der PP gefunden wird
        ''' </summary>
        Property SNR_PP As String
            Get
                Return _SNR_PP
            End Get
            Set(value As String)
                _SNR_PP = value
                OnPropertyChanged("SNR_PP")
            End Set
        End Property

        ''' <summary>
        ''' Hält die Region des Features, die in der PP gefunden wird
        ''' </summary>
        Property Region_PP As String
            Get
                Return _Region_PP
            End Get
            Set(value As String)
                _Region_PP = value
                OnPropertyChanged("Region_PP")
            End Set
        End Property


        ''' <summary>
        ''' Hält den Bereich des Features, der in der PP gefunden wird
        ''' </summary>
        Property Bereich_PP As String
            Get
                Return _Bereich_PP
            End Get
            Set(value As String)
                _Bereich_PP = value
                OnPropertyChanged("Bereich_PP")
            End Set
        End Property

        ''' <summary>
        ''' Hält die Messpunktnummer des Features, die in der PP gefunden wird
        ''' </summary>
        Property Messpunkt_PP As String
            Get
                Return _Messpunkt_PP
            End Get
            Set(value As String)
                _Messpunkt_PP = value
                OnPropertyChanged("Messpunkt_PP")
            End Set
        End Property

        ''' <summary>
        ''' Hält die Knr des Features, die in der PP gefunden wird
        ''' </summary>
        Property KNr_PP As String
            Get
                Return _KNr_PP
            End Get
            Set(value As String)
                _KNr_PP = value
                OnPropertyChanged("KNr_PP")
            End Set
        End Property

        ReadOnly Property VM_Features() As ViewModel_Features
            Get
                ' Throws when the feature was built without a workspace; IsMarkedToWrite, MappedID
                ' and Remove_Feature all go through it.
                Return i_VM_Workspace.VM_Features
            End Get
        End Property


        <NonSerialized()>
        Protected _Localize As Localize_Feature
        Property Localize As Localize_Feature
            Get
                Return _Localize
            End Get
            Set(value As Localize_Feature)
                _Localize = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as IsUnkown and is set by the status flag setters; the last flag set decides the
        ''' shown status.
        ''' </summary>
        Protected _Status As ENUM_FEATURE_STATUS = ENUM_FEATURE_STATUS.IsUnkown

        ''' <summary>
        ''' Sorgt dafür, dass sich der Status des Features bei dem Umsetzen gleich darstellt, wie die Integritäte, die überprüft wurden.
        ''' </summary>
        Property Status As ENUM_FEATURE_STATUS
            Get
                Return _Status
            End Get
            Set(value As ENUM_FEATURE_STATUS)
                _Status = value
                OnPropertyChanged("Status")
            End Set
        End Property

#End Region
#Region "<Constructor>"

        Public Sub New()
            ' Leaves element and workspace Nothing, so element-backed members and workspace-backed
            ' members throw until they are assigned.
            _Image = m_Image_Unknown
        End Sub

#End Region

#Region "<IXVIVANMessFeature>"

        ''' <summary>
        ''' Creates Localize, VM_Status and VM_FeatureInPP. It then builds SOLComments in this
        ''' order: Region, Bereich, SNR, Modals.sBS (empty without #BS), FMKName if present, Prozentkommentar,
        ''' Slashkommentar, InLines. Write_CommentCommands writes them in this same order.
        ''' </summary>
        Private Sub Initialize_VM_From_BWMMessFeature(ByRef IXVIVANMessFeature As IXVIVANMessElement, VM_Workspace As ViewModel_Workspace)
            Try

                'Initialize all ViewModels

                Localize = New Localize_Feature(VM_Workspace)
                ' VM_Status and ViewModel_FeatureInPP both receive this instance, so their state
                ' is bound to it and replaced whenever this method runs again.
                VM_Status = New ViewModel_ChangeStatus(Me, VM_Workspace)
                VM_FeatureInPP = New ViewModel_FeatureInPP(Me)

                Me._SOLComments = New Common.MTObservableCollection.MTObservableCollection(Of SOLDefintion) From {
                                                             New SOLDefintion(IXVIVANMessFeature.Region.Inline),
                                                             New SOLDefintion(IXVIVANMessFeature.Bereich.Inline),
                                                             New SOLDefintion(IXVIVANMessFeature.SNR.Inline),
                                                             New SOLDefintion(If(IXVIVANMessFeature.Modals.sBS, String.Empty))
                                                             }

                If IXVIVANMessFeature.FMKName.Present Then
                    SOLComments.Add(New SOLDefintion(IXVIVANMessFeature.FMKName.Zeile))
                End If

                If IXVIVANMessFeature.Prozentkommentar IsNot Nothing Then
                    For Each item As InLine In IXVIVANMessFeature.Prozentkommentar.Item
                        SOLComments.Add(New SOLDefintion(item.Line))
                    Next
                End If


                If IXVIVANMessFeature.Slashkommentar IsNot Nothing Then
                    For Each item As InLine In IXVIVANMessFeature.Slashkommentar.Item
                        SOLComments.Add(New SOLDefintion(item.Line))
                    Next
                End If

                If _IXVIVANMessFeature.InLines IsNot Nothing Then
                    For Each item As InLine In _IXVIVANMessFeature.InLines
                        SOLComments.Add(New SOLDefintion(item.Line))
                    Next
                End If

                ' The icon follows the first K number; an element without numeric data keeps the
                ' icon set before.
                If _IXVIVANMessFeature IsNot Nothing AndAlso
                _IXVIVANMessFeature.NummerischeDaten IsNot Nothing AndAlso
                _IXVIVANMessFeature.NummerischeDaten.Count > 0 Then
                    _Image = Get_ImageFromKnr(_IXVIVANMessFeature.NummerischeDaten(0).strK)
                End If

                'Iniialize Values
                _IXVIVANMessFeature.Feature.CenterTheo = IXVIVANMessFeature.Feature.CenterTheo
                _IXVIVANMessFeature.Feature.SurfVector = IXVIVANMessFeature.Feature.SurfVector
                _IXVIVANMessFeature.Feature.RichtungsVektor = IXVIVANMessFeature.Feature.RichtungsVektor


                ' _VM_FeatureToMap is set without the setter, so no notification is raised and the
                ' element is not copied again.
                _VM_FeatureToMap = Me

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_Feature - Initialize_VM_From_BWMMessFeature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        End Sub


        ''' <summary>
        ''' Folds one command of a location dimension block into CM_DimensionCmd: the start command
        ''' creates a new LocationDimensionClass for its Feat1, and each listed axis type copies
        ''' Plus as the upper and the negated Minus as the lower tolerance. Example: Plus 0.3 and
        ''' Minus 0.2 give UpTol 0.3 and LoTol -0.2. An axis command met while CM_DimensionCmd is
        ''' still Nothing throws and ends in the message box. The Boolean result stays False on
        ''' every path; the outputs are the ByRef arguments.
        ''' </summary>
        Private Shared Function Process_DimensionCommand(ByVal cmd As PCDLRN.Command,
                                                         ByRef CM_DimensionCmd As LocationDimensionClass,
                                                         ByRef IsDimensionInProcess As Boolean) As Boolean

            Dim result As Boolean = False

            Try
                Select Case cmd.Type
                    Case PCDLRN.OBTYPE.DIMENSION_START_LOCATION
                        'A new Dimension Locationstart Feature Command
                        IsDimensionInProcess = True
                        Dim Dimensiosstart_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        ' Every block built here is marked IsWrittenWithFeature and starts with no
                        ' axis data; the following axis commands fill it one by one.
                        CM_DimensionCmd = New LocationDimensionClass(cmd, Dimensiosstart_Location.Feat1) With {.DIMENSION_START_LOCATION =
                                                                                                            Dimensiosstart_Location, .IsWrittenWithFeature = True}


                    ' The axis type codes here are the same ones Update_Feature passes to Add when
                    ' it inserts a missing X, Y or Z dimension.
                    Case CType(1002, PCDLRN.OBTYPE)
                        Dim Dim_X_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        CM_DimensionCmd.X_UpTol = Dim_X_Location.Plus
                        CM_DimensionCmd.X_LoTol = -Dim_X_Location.Minus
                        CM_DimensionCmd.DIMENSION_X_LOCATION = Dim_X_Location


                    Case CType(1003, PCDLRN.OBTYPE)
                        Dim Dim_Y_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        CM_DimensionCmd.Y_UpTol = Dim_Y_Location.Plus
                        CM_DimensionCmd.Y_LoTol = -Dim_Y_Location.Minus
                        CM_DimensionCmd.DIMENSION_Y_LOCATION = Dim_Y_Location


                    Case CType(1004, PCDLRN.OBTYPE)
                        Dim Dim_Z_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        CM_DimensionCmd.Z_UpTol = Dim_Z_Location.Plus
                        CM_DimensionCmd.Z_LoTol = -Dim_Z_Location.Minus
                        CM_DimensionCmd.DIMENSION_Z_LOCATION = Dim_Z_Location


                    Case CType(1008, PCDLRN.OBTYPE)
                        Dim Dim_T_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand

                        CM_DimensionCmd.RT_UpTol = Dim_T_Location.Plus
                        CM_DimensionCmd.RT_LoTol = -Dim_T_Location.Minus
                        CM_DimensionCmd.DIMENSION_T_LOCATION = Dim_T_Location


                    Case CType(1014, PCDLRN.OBTYPE)
                        Dim Dim_RT_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand

                        CM_DimensionCmd.RT_UpTol = Dim_RT_Location.Plus
                        CM_DimensionCmd.RT_LoTol = -Dim_RT_Location.Minus
                        CM_DimensionCmd.DIMENSION_RT_LOCATION = Dim_RT_Location


                    Case CType(1005, PCDLRN.OBTYPE)
                        Dim Dim_D_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        CM_DimensionCmd.D_UpTol = Dim_D_Location.Plus
                        CM_DimensionCmd.D_LoTol = -Dim_D_Location.Minus
                        CM_DimensionCmd.DIMENSION_D_LOCATION = Dim_D_Location

                    Case CType(1012, PCDLRN.OBTYPE)
                        Dim Dim_L_Location As PCDLRN.DimensionCmd = cmd.DimensionCommand
                        CM_DimensionCmd.L_UpTol = Dim_L_Location.Plus
                        CM_DimensionCmd.L_LoTol = -Dim_L_Location.Minus
                        CM_DimensionCmd.DIMENSION_L_LOCATION = Dim_L_Location

                End Select

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Module_ChangeManagerVerify - Process_DimensionCommand()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' Overridable so derived view models can react to or change how property names are raised.
        ''' </summary>
        Public Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region

#Region "<Feature update>"
#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Writes each change flagged in VM_Status into the part program in a fixed order: labels
        ''' and ID, referenced features, surface vector, center with moves, direction vector, size
        ''' values, comments, then X, Y and Z dimensions, distance dimensions and location
        ''' dimensions. It ends with Read_Feature and Compare_Feature, so PPFeature and the change
        ''' status show the written state. True is returned only when every step ran; the first
        ''' exception skips all later steps and shows a message.
        ''' </summary>
        Public Function Update_Feature(ByRef cmds As PCDLRN.Commands) As Boolean
#Enable Warning IDE1006 ' Naming Styles
            Dim result As Boolean = False
            Try
                Dim Current As PCDLRN.Command
                Current = cmds.CurrentCommand

                Dim Label_Start As PCDLRN.Command = Nothing
                Dim Label_Group As PCDLRN.Command = Nothing
                Dim Label_Ende As PCDLRN.Command = Nothing

                Dim Label_Act As PCDLRN.Command = Nothing

                ' An ID change renames the four labels to the label prefix plus ID and the
                ' suffixes _S, _SK, _EK and _E, e.g. ID P1 gives names ending in P1_S, P1_SK,
                ' P1_EK and P1_E; the group command becomes P1_GROUP.
                If VM_Status.IsChangeOn_ID Then
                    If Module_ReadFromPPShortOrLong.GetLabels(Me.IXVIVANMessFeature,
                                                         cmds.CurrentCommand,
                                                         Label_Start,
                                                         Label_Group,
                                                         Label_Ende,
                                                         Label_Act,
                                                         Module_ReadFromPPShortOrLong.ENUM_READ_CASE.UPDATE) Then

                        Label_Start.ID = "BMWMESS_" & ID & "_S"
                        Label_Group.ID = "BMWMESS_" & ID & "_SK"
                        Label_Ende.ID = "BMWMESS_" & ID & "_EK"
                        Label_Act.ID = "BMWMESS_" & ID & "_E"
                    End If


                    Dim GroupCmd As PCDLRN.Command = Module_ReadFromPPShortOrLong.GetGroupCmd(Me, cmds, Module_ReadFromPPShortOrLong.ENUM_READ_CASE.UPDATE)
                    If GroupCmd IsNot Nothing Then GroupCmd.ID = ID & "_GROUP"

                    ' The feature command takes the new ID, and ReDraw refreshes it before its
                    ' dimensions are redrawn.
                    PCDCmd.FeatureCommand.ID = ID


                    '1.2.8. Wird ein Feature um ID Änderung durchgeführt, werden auch die Dimensionen neu gezeichnet

                    PCDCmd.ReDraw()

                    ' Dimensions are redrawn only when both Label_SK and Label_EK exist and a
                    ' location dimension lies between them.
                    If Label_Group IsNot Nothing AndAlso Label_Ende IsNot Nothing Then
                        Module_ReadFromPPShortOrLong.GetDimension(IXVIVANMessFeature, cmds.CurrentCommand, Label_Group, Label_Ende)?.ReDraw()
                    End If


                    ' InternalDimension is the block recorded by the last Read_Feature; the
                    ' command owning its start dimension is redrawn as well.
                    If PPFeature IsNot Nothing AndAlso
                        PPFeature.InternalDimension IsNot Nothing AndAlso
                        PPFeature.InternalDimension.DIMENSION_START_LOCATION IsNot Nothing Then
                        TryCast(PPFeature.InternalDimension.DIMENSION_START_LOCATION.Parent, PCDLRN.Command).ReDraw()

                    End If
                End If

                ' Each referenced ID goes into text field 3 at its 1-based position; IndexOf
                ' returns the first match, so for A, B field 1 gets A and field 2 gets B, while a
                ' repeated ID is written into its first slot again. Execute runs once after all
                ' fields are set.
                If VM_Status.IsChangeOn_RefFeat1 OrElse VM_Status.IsChangeOn_RefFeat2 Then
                    For Each fref As String In IXVIVANMessFeature.ReferencedFeatures
                        PCDCmd.PutText(fref, CType(3, PCDLRN.ENUM_FIELD_TYPES), IXVIVANMessFeature.ReferencedFeatures.IndexOf(fref) + 1)
                    Next
                    PCDCmd.Execute()
                End If


#Disable Warning IDE1006 ' Naming Styles
                If VM_Status.IsChangeOn_I OrElse
                    VM_Status.IsChangeOn_J OrElse
                    VM_Status.IsChangeOn_K Then
#Enable Warning IDE1006 ' Naming Styles

                    Dim CmdDataTheo As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

                    ' One point built from SurfaceVektor is written under three different data
                    ' type codes, all into dataset 2 with an empty alignment ID.
                    CmdDataTheo = Common.Math.WAI.Structures.Vektor3.CreatePointData(SurfaceVektor)
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataTheo, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataTheo, CType(33, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataTheo, CType(43, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                End If

#Disable Warning IDE1006 ' Naming Styles
                If VM_Status.IsChangeOn_X OrElse
                    VM_Status.IsChangeOn_Y OrElse
                    VM_Status.IsChangeOn_Z Then
#Enable Warning IDE1006 ' Naming Styles
                    Dim CmdDataTheo As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

                    ' Center is written twice with the same type code, into datasets 2 and 27, the
                    ' two datasets Read_Feature reads back as CenterTheo and CenterTarg.
                    CmdDataTheo = Common.Math.WAI.Structures.Point3.CreatePointData(Center)
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataTheo, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataTheo, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    ' The delta uses PPFeature.CenterTheo, which still holds the center read
                    ' before this write because Read_Feature runs only at the end; new center (11,
                    ' 0, 0) and old center (10, 0, 0) give (1, 0, 0).
                    Dim DeltaFeatureVector As Common.Math.WAI.Point = Center - PPFeature.CenterTheo

                    ' Adapt all internal move commands

                    For Each Move As InternalMove In PPFeature.InternalMoves
                        ' Only moves marked BEFORE_FEATURE or AFTER_FEATURE are shifted and
                        ' IS_FEATURE entries are skipped; moves built by Read_Feature keep the
                        ' default BEFORE_FEATURE.
                        Select Case Move.RelativeToFeature
                            Case ENUM_MOVE.BEFORE_FEATURE, ENUM_MOVE.AFTER_FEATURE
                                'Find Move
                                Dim CurrentMove As PCDLRN.Command = cmds.FindByUniqueID(Move.UID.Hi, Move.UID.Lo)

                                ' A move whose unique ID is no longer in the list, or whose
                                ' command is not a move, is skipped.
                                If CurrentMove IsNot Nothing AndAlso CurrentMove.IsMove Then
                                    Dim MoveCmd = CurrentMove.MoveCommand
                                    If MoveCmd IsNot Nothing Then
                                        ' The move's XYZ plus DeltaFeatureVector is written back
                                        ' to the move. Example: delta (1, 0, 0) and a move at
                                        ' (100, 0, 50) write (101, 0, 50). Each move is shifted by
                                        ' the same delta.
                                        Dim MoveX As Double = DeltaFeatureVector.X + MoveCmd.XYZ.X
                                        Dim MoveY As Double = DeltaFeatureVector.Y + MoveCmd.XYZ.Y
                                        Dim MoveZ As Double = DeltaFeatureVector.Z + MoveCmd.XYZ.Z
                                        ' The coordinates go back as text, formatted by
                                        ' Double.ToString with the current culture.
                                        CurrentMove.PutText(MoveX.ToString, CType(7, PCDLRN.ENUM_FIELD_TYPES), 1)
                                        CurrentMove.PutText(MoveY.ToString, CType(8, PCDLRN.ENUM_FIELD_TYPES), 1)
                                        CurrentMove.PutText(MoveZ.ToString, CType(9, PCDLRN.ENUM_FIELD_TYPES), 1)
                                    End If
                                End If

                        End Select
                    Next
                    Trace.WriteLine("")

                End If

#Disable Warning IDE1006 ' Naming Styles
                If VM_Status.IsChangeOn_I1 OrElse
                    VM_Status.IsChangeOn_J1 OrElse
                    VM_Status.IsChangeOn_K1 Then
#Enable Warning IDE1006 ' Naming Styles
                    Dim CmdDataVector As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

                    CmdDataVector = Common.Math.WAI.Structures.Vektor3.CreatePointData(RichtungsVektor)
                    ' The same direction vector is written under the two type codes Read_Feature
                    ' reads it from, one for K008 and K009 and one for K010.
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataVector, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataVector, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                End If

                If VM_Status.IsChangeOn_Durchmesser Then
                    Dim CmdDataD As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    ' The size travels in the X component of a point with Y and Z at 0; diameter
                    ' and Breite use the same type and dataset codes, Länge another type code.
                    CmdDataD.XYZ(IXVIVANMessFeature.NummerischeDaten(0).dblW, 0, 0)
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataD, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                End If

                If VM_Status.IsChangeOn_Breite Then
                    Dim CmdDataBreite As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    CmdDataBreite.XYZ(IXVIVANMessFeature.FolgeRekord.K102.dBreite, 0, 0)
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataBreite, CType(6, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                End If

                If VM_Status.IsChangeOn_Länge Then
                    Dim CmdDataLänge As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    CmdDataLänge.XYZ(IXVIVANMessFeature.FolgeRekord.K102.dLänge, 0, 0)
                    DirectCast(PCDCmd.FeatureCommand(), PCDLRN.IFeatCmd).PutData(CmdDataLänge, CType(14, PCDLRN.FDATA_TYPES), CType(100, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                End If

                '1.2.7.	Kommentare ergänzen und ändern
                'Diese Aufgabe entspricht dem Feature: "Kommentare-Update" (MB2K-3200)
                If VM_Status.IsChangeOnSOL_Comment Then

                    ' Old comment commands are removed before the new ones are written; both use
                    ' Label_SK as last set by Read_Feature or Remove_Feature, not the labels found
                    ' in this method.
                    Remove_CommentCommands(cmds)
                    Write_CommentCommands()

                End If

                ' K001 with the surface-point setting, or K010 with the edge-point setting, forces
                ' all three OTol flags on before the dimension blocks below, so X, Y and Z
                ' dimensions are rewritten even without a coordinate change; the flags stay set on
                ' VM_Status afterwards.
                If i_VM_Workspace.VM_Settings.IXVIVANMessSettings.UserWantsXYZForSurfacepoints Then
                    If String.Equals(IXVIVANMessFeature.NummerischeDaten(0).strK, "K001") Then

                        VM_Status.IsChangeOn_XAxis_OTol = True
                        VM_Status.IsChangeOn_YAxis_OTol = True
                        VM_Status.IsChangeOn_ZAxis_OTol = True

                    End If
                End If


                If i_VM_Workspace.VM_Settings.IXVIVANMessSettings.UserWantsXYZForEdgepoints Then

                    If String.Equals(IXVIVANMessFeature.NummerischeDaten(0).strK, "K010") Then

                        VM_Status.IsChangeOn_XAxis_OTol = True
                        VM_Status.IsChangeOn_YAxis_OTol = True
                        VM_Status.IsChangeOn_ZAxis_OTol = True
                    End If

                End If

                ' Reused by each axis block; it points either to an existing axis dimension or to
                ' one just added after PCDCmd.
                Dim DimensionCmd As PCDLRN.DimensionCmd = Nothing

                ' With no recorded dimension block, Write_DimensionCommand writes the whole
                ' dimension; each of the three axis blocks makes this call when its own flags are
                ' set.
                If VM_Status.IsChangeOn_X OrElse VM_Status.IsChangeOn_XAxis_OTol OrElse VM_Status.IsChangeOn_XAxis_UTol Then
                    If PPFeature IsNot Nothing Then
                        If PPFeature.InternalDimension Is Nothing Then
                            'Features, which have no dimension but a feature command, get their dimension written here
                            IXVIVANMessWrite.Write_DimensionCommand(Me, PCDCmd, i_VM_Workspace.VM_Settings)
                        Else
                            If PPFeature.InternalDimension.DIMENSION_X_LOCATION Is Nothing Then
                                ' A missing X axis is added right after the feature command using
                                ' the type code Process_DimensionCommand reads as the X axis.
                                cmds.InsertionPointAfter(PCDCmd)
                                DimensionCmd = cmds.Add(CType(1002, PCDLRN.OBTYPE), True).DimensionCommand
                            Else
                                'Modify this Dimension
                                DimensionCmd = PPFeature.InternalDimension.DIMENSION_X_LOCATION
                            End If

                            DimensionCmd.NOMINAL = Center.X
                            ' Minus gets the negated lower tolerance: UTol_X -0.5 becomes Minus
                            ' 0.5, which Process_DimensionCommand turns back into LoTol -0.5 on
                            ' the next read.
                            DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_X
                            DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_X

                        End If
                    End If


                End If


                If VM_Status.IsChangeOn_Y OrElse VM_Status.IsChangeOn_YAxis_OTol OrElse VM_Status.IsChangeOn_YAxis_UTol Then
                    If PPFeature IsNot Nothing Then
                        If PPFeature.InternalDimension Is Nothing Then
                            'Features, which have no dimension but a feature command, get their dimension written here
                            IXVIVANMessWrite.Write_DimensionCommand(Me, PCDCmd, i_VM_Workspace.VM_Settings)
                        Else
                            If PPFeature.InternalDimension.DIMENSION_Y_LOCATION Is Nothing Then

                                cmds.InsertionPointAfter(PCDCmd)
                                DimensionCmd = cmds.Add(CType(1003, PCDLRN.OBTYPE), True).DimensionCommand
                            Else
                                DimensionCmd = PPFeature.InternalDimension.DIMENSION_Y_LOCATION
                            End If
                            'Set Attributes
                            DimensionCmd.NOMINAL = Center.Y
                            ' Y follows the X rules: nominal from Center.Y, Plus from OTol_Y,
                            ' Minus from the negated UTol_Y.
                            DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_Y
                            DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_Y


                        End If
                    End If


                End If

                If VM_Status.IsChangeOn_Z OrElse VM_Status.IsChangeOn_ZAxis_OTol OrElse VM_Status.IsChangeOn_ZAxis_UTol Then

                    If PPFeature IsNot Nothing Then
                        If PPFeature.InternalDimension Is Nothing Then
                            'Features, which have no dimension but a feature command, get their dimension written here
                            IXVIVANMessWrite.Write_DimensionCommand(Me, PCDCmd, i_VM_Workspace.VM_Settings)

                        Else
                            If PPFeature.InternalDimension.DIMENSION_Z_LOCATION Is Nothing Then
                                cmds.InsertionPointAfter(PCDCmd)
                                DimensionCmd = cmds.Add(CType(1004, PCDLRN.OBTYPE), True).DimensionCommand
                            Else
                                DimensionCmd = PPFeature.InternalDimension.DIMENSION_Z_LOCATION
                            End If
                            'Set Attributes
                            DimensionCmd.NOMINAL = Center.Z
                            ' Z follows the X rules: nominal from Center.Z, Plus from OTol_Z,
                            ' Minus from the negated UTol_Z.
                            DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_Z
                            DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_Z


                        End If
                    End If

                End If


                'Distanzmaße updaten
                For Each distdim As ViewModel_DistanceDimensionClass In VM_FeatureInPP.VM_DistanceDimensions
                    ' For each flagged distance dimension the two feature IDs are written, the
                    ' flag and its reason are cleared, and both referenced features are compared
                    ' again so their change status reflects the new IDs.
                    Dim DistDimDetails As DistanceDimensionClass = distdim.DistanceDimension

                    If distdim.IsChangeOn_Dimension Then
                        DistDimDetails.DIMENSION_2D3D_DISTANCE.Feat2 = distdim.Feat2.ID
                        DistDimDetails.DIMENSION_2D3D_DISTANCE.Feat1 = distdim.Feat1.ID
                        distdim.IsChangeOn_Dimension = False
                        distdim.IsChangeOn_Dimension_Reason = String.Empty

                        Dim index As Integer
                        index = distdim.VM_Feature1.VM_FeatureInPP.VM_DistanceDimensions.IndexOf(distdim)
                        Dim temp As ViewModel_DistanceDimensionClass = distdim.VM_Feature1.VM_FeatureInPP.VM_DistanceDimensions(index)
                        Module_ChangeManagerCompare.Compare_Feature(distdim.VM_Feature1)

                        Dim index2 As Integer
                        index2 = distdim.VM_Feature2.VM_FeatureInPP.VM_DistanceDimensions.IndexOf(distdim)
                        Dim temp2 As ViewModel_DistanceDimensionClass = distdim.VM_Feature2.VM_FeatureInPP.VM_DistanceDimensions(index2)
                        Module_ChangeManagerCompare.Compare_Feature(distdim.VM_Feature2)

                    End If
                Next


                'Updates, die Location Dimensions betreffen.
                If PPFeature IsNot Nothing Then
                    ' Only dimensions flagged IsNeedsUpdate change; their nominals come from the
                    ' first numeric data's X, Y and Z converted into the dimension's own
                    ' coordinates, and a dimension whose command is gone from the list is skipped.
                    For Each LocationDimension As LocationDimensionClass In PPFeature.LocationDimensions

                        Dim Nominals As Common.Math.WAI.Point
                        If LocationDimension.IsNeedsUpdate Then
                            Nominals =
                        LocationDimension.Get_NominalsInDimensionCoordinates(IXVIVANMessFeature.NummerischeDaten(0).dblX,
                                                                             IXVIVANMessFeature.NummerischeDaten(0).dblY,
                                                                             IXVIVANMessFeature.NummerischeDaten(0).dblZ)

                            Dim Cmd As PCDLRN.Command = cmds.FindByUniqueID(LocationDimension.Uid.Hi, LocationDimension.Uid.Lo)

                            If Cmd IsNot Nothing Then

                                'X Koordinate
                                If VM_Status.IsChangeOn_X OrElse VM_Status.IsChangeOn_XAxis_OTol OrElse VM_Status.IsChangeOn_XAxis_UTol Then
                                    ' A missing axis is inserted after the location dimension's
                                    ' command, otherwise its existing axis dimension is edited;
                                    ' tolerances use the same sign rule as above.
                                    If LocationDimension.DIMENSION_X_LOCATION Is Nothing Then

                                        cmds.InsertionPointAfter(Cmd)
                                        DimensionCmd = cmds.Add(CType(1002, PCDLRN.OBTYPE), True).DimensionCommand
                                    Else
                                        DimensionCmd = LocationDimension.DIMENSION_X_LOCATION
                                    End If
                                    DimensionCmd.NOMINAL = Nominals.X
                                    Dim IsDimensionWrittenWithFeature As Boolean = LocationDimension.IsWrittenWithFeature
                                    DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_X
                                    DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_X

                                End If

                                If VM_Status.IsChangeOn_Y OrElse VM_Status.IsChangeOn_YAxis_OTol OrElse VM_Status.IsChangeOn_YAxis_UTol Then
                                    If LocationDimension.DIMENSION_Y_LOCATION Is Nothing Then

                                        cmds.InsertionPointAfter(Cmd)
                                        DimensionCmd = cmds.Add(CType(1003, PCDLRN.OBTYPE), True).DimensionCommand
                                    Else
                                        DimensionCmd = LocationDimension.DIMENSION_Y_LOCATION
                                    End If
                                    DimensionCmd.NOMINAL = Nominals.Y
                                    Dim IsDimensionWrittenWithFeature As Boolean = LocationDimension.IsWrittenWithFeature
                                    DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_Y
                                    DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_Y


                                End If

                                If VM_Status.IsChangeOn_Z OrElse VM_Status.IsChangeOn_ZAxis_OTol OrElse VM_Status.IsChangeOn_ZAxis_UTol Then
                                    Dim IsDimensionWrittenWithFeature As Boolean = LocationDimension.IsWrittenWithFeature
                                    If LocationDimension.DIMENSION_Z_LOCATION Is Nothing Then

                                        cmds.InsertionPointAfter(Cmd)

                                        DimensionCmd = cmds.Add(CType(1004, PCDLRN.OBTYPE), True).DimensionCommand
                                    Else
                                        DimensionCmd = LocationDimension.DIMENSION_Z_LOCATION
                                    End If
                                    DimensionCmd.NOMINAL = Nominals.Z
                                    Dim tempo As Boolean = LocationDimension.IsWrittenWithFeature
                                    DimensionCmd.Plus = IXVIVANMessFeature.ToleranzRekord.K701.OTol_Z
                                    DimensionCmd.Minus = -IXVIVANMessFeature.ToleranzRekord.K702.UTol_Z

                                End If
                            End If
                        End If
                    Next
                End If

                ' Re-reading and comparing last makes PPFeature and the change status match what
                ' was just written; an exception earlier skips both.
                Read_Feature(cmds)
                Module_ChangeManagerCompare.Compare_Feature(Me)
                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Update_Feature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function
#End Region
#Region "<Feature removement>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Deletes the feature's command block, starting at its group command or, without a group,
        ''' at Label_S, and stops at the group end or at Label_E, after at most 100 steps. Move
        ''' commands inside the block are kept, and for each feature with an automove toggle a new
        ''' move is added after the feature. Returns False with a message when the feature or its
        ''' labels are not found.
        ''' </summary>
        Public Function Remove_Feature(ByRef cmds As PCDLRN.Commands) As Boolean
#Enable Warning IDE1006 ' Naming Styles
            Dim result As Boolean = False
            Try

                Dim Feature As PCDLRN.Command = Module_ReadFromPPShortOrLong.GetFeature(IXVIVANMessFeature,
                                                                                        cmds.CurrentCommand,
                                                                                        Module_ReadFromPPShortOrLong.ENUM_READ_CASE.REMOVE,
                                                                                        Nothing)

                If Feature Is Nothing Then
                    Throw New Exception("Can't find command with ID: " & ID)
                End If

                Dim isDimensionInProcess As Boolean = False
                ' The group command decides the walk: with a group the walk ends only at the group
                ' end, without one it ends at Label_E.
                Dim GroupCmd As PCDLRN.Command = Module_ReadFromPPShortOrLong.GetGroupCmd(Me, cmds, Module_ReadFromPPShortOrLong.ENUM_READ_CASE.REMOVE)

                If Not Module_ReadFromPPShortOrLong.GetLabels(Me.IXVIVANMessFeature,
                                                              cmds.CurrentCommand,
                                                              Label_S,
                                                              Label_SK,
                                                              Label_EK,
                                                              Label_E,
                                                              Module_ReadFromPPShortOrLong.ENUM_READ_CASE.REMOVE) Then
                    Throw New Exception("Can't find labels for feature with ID: " & ID)
                End If

                Dim Featuremoves As New List(Of InternalMove)

                Dim currentNode As PCDLRN.Command = Nothing
                If GroupCmd IsNot Nothing Then
                    ' The group is hidden first and the walk starts at it; isDimensionInProcess
                    ' here only records that a group exists, which disables the Label_E stop.
                    GroupCmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.FLD_TYPE_TF_VISIBLE, 0)
                    currentNode = GroupCmd
                    isDimensionInProcess = True
                End If
                If isDimensionInProcess = False AndAlso Label_S IsNot Nothing AndAlso Label_E IsNot Nothing Then
                    currentNode = Label_S
                End If


                Dim ii As Integer = 0
                ' Prev before the loop and Next at its top make the first pass land on the start
                ' node itself.
                currentNode.Prev()
                Do
                    ii += 1
                    currentNode.Next()
                    Select Case currentNode.Type
                        ' A command of type 60 is stepped over with an extra Next, so the checks
                        ' below apply to the command after it.
                        Case CType(60, PCDLRN.OBTYPE)
                            currentNode.Next()
                        ' Reaching the group end removes it and ends the walk; with a group
                        ' present this and the 100-step cap are the only ends.
                        Case PCDLRN.OBTYPE.pcdTypeGroupEndLang
                            currentNode.Remove()
                            Exit Do
                    End Select
                    'Stop-Kriterium (Abbruch wenn Label_E Erreicht)
                    If String.Equals(currentNode.ID, Label_E.ID) AndAlso isDimensionInProcess = False Then
                        currentNode.Remove()
                        Exit Do
                    End If

                    ' Verarbeitung sonstiger Kommandos        
                    If currentNode.IsFeature Then
                        Dim cmd_FeatCmdTemp As PCDLRN.FeatCmd = currentNode.FeatureCommand
                        ' The toggle at field type 45 is read as ENUM_AUTOMOVE; BEFORE, AFTER and
                        ' BOTH each add one move after Feature, while NO adds none.
                        Dim ToggleState As ENUM_AUTOMOVE = currentNode.GetToggleValue(CType(45, PCDLRN.ENUM_FIELD_TYPES), 1)
                        Select Case ToggleState
                            Case ENUM_AUTOMOVE.BEFORE, ENUM_AUTOMOVE.AFTER, ENUM_AUTOMOVE.BOTH
                                Dim AutoMoveDistance As Double = cmd_FeatCmdTemp.AutoMoveDistance
                                cmds.InsertionPointAfter(Feature)
                                Dim CmdMove_1 As PCDLRN.Command = cmds.Add(CType(150, PCDLRN.OBTYPE), True)
                                Dim CmdTemp_1 As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                                Dim CmdTemp_2 As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                                cmd_FeatCmdTemp.GetData(CmdTemp_2, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), cmds.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))
                                cmd_FeatCmdTemp.GetData(CmdTemp_1, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), cmds.CurrentAlignment.ID, CType(0, PCDLRN.ENUM_PLANE_TYPE))

                                Dim FeatCenter As Common.Math.WAI.Point = New Common.Math.WAI.Point(CmdTemp_1)

                                Dim FeatNormal As Common.Math.WAI.Point = New Common.Math.WAI.Point(CmdTemp_2)

                                ' The move goes to center plus AutoMoveDistance times the normal:
                                ' center (10, 0, 0), normal (0, 0, 1) and distance 5 give (10, 0,
                                ' 5). Each new move is inserted right after Feature, so a later
                                ' one lands before an earlier one.
                                FeatCenter = FeatCenter + AutoMoveDistance * FeatNormal
                                CmdMove_1.MoveCommand.XYZ = FeatCenter.ToPCDPointData

                        End Select
                    End If

                    ' Non-move commands are removed and the cursor steps back, so the next Next
                    ' reaches the command that followed; move commands stay in the program.
                    If currentNode.IsMove = False Then
                        currentNode.Remove()
                        currentNode.Prev()
                    End If


                Loop Until ii = 100

                'Das Feature wird auch aus markierten Items entfernt
                VM_Features.MarkedItems.Remove(Me)

                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_Feature - Remove_Feature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function
#End Region
#Region "<Feature Reader>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Fills PPFeature, its moves and location dimension, SOLDefinitionInPP and the four labels
        ''' from the part program. It starts from PCDCmd when set, otherwise from the list's current
        ''' command, and returns False at once when GetLabels finds no labels.
        ''' </summary>
        Public Function Read_Feature(ByVal cmds As PCDLRN.Commands) As Boolean
#Enable Warning IDE1006 ' Naming Styles

            Dim result As Boolean = False
            Try

                'Alte Daten
                Dim FeatureKnr As String = IXVIVANMessFeature.NummerischeDaten(0).strK
                ' The element's names are read before the search so the fallback below can try the
                ' other name form.
                Dim FeatureName As String = IXVIVANMessFeature.Adresse.FinalName
                Dim FeatureNameShort As String = IXVIVANMessFeature.Adresse.FinalNameShort
                Dim Current As PCDLRN.Command
                Current = If(PCDCmd Is Nothing, cmds.CurrentCommand, PCDCmd)

                If Module_ReadFromPPShortOrLong.GetLabels(IXVIVANMessFeature,
                         Current,
                         Label_S,
                         Label_SK,
                         Label_EK,
                         Label_E,
                         Module_ReadFromPPShortOrLong.ENUM_READ_CASE.UNDEFINED) = False Then Return False

                Dim id_type As ENUM_ID_TYP = VM_Workspace.IXVIVANMessSettings.IDTyp

                ' K041 elements are handled without a feature command: only their comment lines
                ' are read, from the list's current command.
                If FeatureKnr = "K041" Then
                    Me.SOLDefinitionInPP = Get_SOLDefinitionFromCommand(cmds.CurrentCommand)
                Else

                    ' Lookup order is the final name, then the other name form for the configured
                    ' ID type, then PCDCmd. Example: with TYP_SHORT configured and FinalName not
                    ' found, FinalNameLong is tried, and on success FeatureName becomes that long
                    ' name.
                    Dim cmd As PCDLRN.Command = cmds.Item(FeatureName)
                    Dim FeatureNameBuffer As String = FeatureName
                    If cmd Is Nothing Then

                        Select Case VM_Workspace.IXVIVANMessSettings.IDTyp
                            Case ENUM_ID_TYP.TYP_SHORT
                                FeatureNameBuffer = IXVIVANMessFeature.Adresse.FinalNameLong
                            Case ENUM_ID_TYP.TYP_LONG
                                FeatureNameBuffer = IXVIVANMessFeature.Adresse.FinalNameShort
                        End Select
                        cmd = cmds.Item(FeatureNameBuffer)
                        If cmd IsNot Nothing Then
                            FeatureName = FeatureNameBuffer
                        Else

                            If PCDCmd IsNot Nothing Then
                                cmd = PCDCmd
                                If String.IsNullOrEmpty(cmd.ID) = False Then
                                    FeatureName = cmd.ID
                                End If
                            End If
                        End If

                    End If


                    'Falls noch nicht gefunden
                    If cmd Is Nothing Then
                        ' The inner exception carries the names tried, and the catch below shows
                        ' the inner message.
                        Throw New Exception("ViewModel_Feature - Read_Feature()", New Exception("Can't find command with ID: " & FeatureName & " or " & FeatureNameBuffer))
                    End If

                    Dim isDimensionInProcess As Boolean = False
                    Dim CM_DimensionCmd As LocationDimensionClass = Nothing
                    Dim Featuremoves As New List(Of InternalMove)


                    ' The walk needs all four labels; without them no moves or dimensions are
                    ' collected and PPFeature gets an empty move list.
                    If Label_S IsNot Nothing AndAlso Label_SK IsNot Nothing AndAlso Label_E IsNot Nothing AndAlso Label_EK IsNot Nothing Then

                        Dim currentCmd = cmds.Item(Label_S.ID)
                        Dim ii = 1
                        Do
                            ' Next moves the command one step on each pass, so the Label_S command
                            ' itself is never examined; the walk stops at Label_E or after 100
                            ' steps.
                            currentCmd.Next()


                            'check whether the move belongs to the feature or not. 
                            If (String.Equals(currentCmd.ID, ID)) Then
                                ' A command whose ID equals ID is recorded as an InternalMove too,
                                ' so the feature command itself can appear in the move list.
                                Featuremoves.Add(New InternalMove(currentCmd))
                            End If

                            If String.Equals(currentCmd.ID, Label_EK.ID) Then
                                'Isolated Moves
                            End If
                            If String.Equals(currentCmd.ID, Label_E.ID) Then
                                Exit Do
                            End If


                            'Update von Moves im Featureplan
                            If currentCmd.IsMove Then
                                ' Moves anywhere between Label_S and Label_E are collected,
                                ' including those after Label_EK.
                                Featuremoves.Add(New InternalMove(currentCmd))
                            End If

                            ' Consecutive dimension commands build one LocationDimensionClass; any
                            ' other command ends the run, and a later start command replaces
                            ' CM_DimensionCmd, so only the last block reaches PPFeature.
                            If currentCmd.IsDimension Then
                                'Feature ist eine Location Dimension

                                'Verarbeitung von Dimensionen
                                Process_DimensionCommand(currentCmd, CM_DimensionCmd, isDimensionInProcess)

                            Else
                                'Feature ist keine Location Dimension. Also Anhängsel

                                If isDimensionInProcess Then
                                    isDimensionInProcess = False
                                End If
                            End If
                            ii += 1
                        Loop Until ii > 100

                    End If


                    'Aktualisieren der PP - Struktur
                    If PPFeature IsNot Nothing Then
                        ' The move list is replaced, not merged, on every read.
                        PPFeature.InternalMoves = Featuremoves

                        If CM_DimensionCmd IsNot Nothing Then
                            ' The last dimension block is kept only when its Feat1 names this
                            ' feature by its long name, short name or current ID; otherwise the
                            ' earlier InternalDimension stays.
                            If String.Equals(IXVIVANMessFeature.Adresse.FinalNameLong, CM_DimensionCmd.Feat1) OrElse
                            String.Equals(IXVIVANMessFeature.Adresse.FinalNameShort, CM_DimensionCmd.Feat1) OrElse
                            String.Equals(ID, CM_DimensionCmd.Feat1) Then
                                PPFeature.InternalDimension = CM_DimensionCmd
                            End If
                        End If
                    End If


                    Dim PPFeatureData As PCDLRN.FeatCmd = cmd.FeatureCommand

                    Dim CmdDataTheo_Center As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    Dim CmdDataTarg_Center As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    Dim CmdDataTheo_Vektor As PCDLRN.PointData = CreateObject("PCDLRN.PointData")
                    Dim CmdDataTheo_Richtungsvektor As PCDLRN.PointData = CreateObject("PCDLRN.PointData")

                    ' Center is read from datasets 2 and 27 and the surface vector from dataset 2,
                    ' each with an empty alignment ID, matching the codes Update_Feature writes.
                    PPFeatureData.GetData(CmdDataTheo_Center, CType(0, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                    PPFeatureData.GetData(CmdDataTarg_Center, CType(0, PCDLRN.FDATA_TYPES), CType(27, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    PPFeatureData.GetData(CmdDataTheo_Vektor, CType(1, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    ' A direction vector is read only for K008, K009 and K010; for other K numbers
                    ' RichtungsVektor is converted from a PointData that GetData did not fill.
                    Select Case IXVIVANMessFeature.NummerischeDaten(0).strK
                        Case "K008", "K009"
                            PPFeatureData.GetData(CmdDataTheo_Richtungsvektor, CType(2002, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))
                        Case "K010"

                            PPFeatureData.GetData(CmdDataTheo_Richtungsvektor, CType(19, PCDLRN.FDATA_TYPES), CType(2, PCDLRN.FDATA_DATASET), CType(13, PCDLRN.FDATA_COORDSYS), "", CType(0, PCDLRN.ENUM_PLANE_TYPE))

                    End Select

                    If Me.PPFeature IsNot Nothing Then

                        PPFeature.ID = cmd.ID

                        PPFeature.CenterTheo = Common.Math.WAI.Structures.Point3.ConvertPointData(CmdDataTheo_Center)
                        PPFeature.CenterTarg = Common.Math.WAI.Structures.Point3.ConvertPointData(CmdDataTarg_Center)
                        PPFeature.SurfVector = Common.Math.WAI.Structures.Vektor3.ConvertPointData(CmdDataTheo_Vektor)
                        PPFeature.RichtungsVektor = Common.Math.WAI.Structures.Vektor3.ConvertPointData(CmdDataTheo_Richtungsvektor)

                        ' Durchmesser and Breite are both taken from TheoDiam; Länge comes from
                        ' TheoLength.
                        PPFeature.Durchmesser = PPFeatureData.TheoDiam
                        PPFeature.Länge = PPFeatureData.TheoLength
                        PPFeature.Breite = PPFeatureData.TheoDiam

                    End If

                    'Distanzdimension zur PP - Structur hinzufügen
                    If cmd.Type = CType(513, PCDLRN.OBTYPE) Then
                        Dim ID_Feat1 As String
                        Dim ID_Feat2 As String
                        ' For this command type the first two field-3 texts become the referenced
                        ' features, replacing any earlier list; Get_ImageFromCommand gives the
                        ' same type the symmetry icon.
                        ID_Feat1 = cmd.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 1)
                        ID_Feat2 = cmd.GetText(CType(3, PCDLRN.ENUM_FIELD_TYPES), 2)

                        If PPFeature IsNot Nothing Then
                            PPFeature.ReferencedFeatures.Clear()
                            PPFeature.ReferencedFeatures.Add(ID_Feat1)
                            PPFeature.ReferencedFeatures.Add(ID_Feat2)
                        End If

                    End If

                    ' The comment lines are read from the found command, not from the list's
                    ' current command.
                    Me.SOLDefinitionInPP = Get_SOLDefinitionFromCommand(cmd)

                End If

            Catch ex As Exception
                MessageBox.Show(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message), "ViewModel_Feature - Read_Feature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

#End Region
#Region "<Comments>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Removes the comment commands between Label_SK and the feature command. Example: _SK, C1,
        ''' C2, Feature removes C1 through C2, while _SK directly before Feature removes nothing.
        ''' The feature must be found within 20 steps after _SK or nothing is removed; True is
        ''' returned either way unless an exception occurs.
        ''' </summary>
        Public Function Remove_CommentCommands(ByVal cmds As PCDLRN.Commands) As Boolean
#Enable Warning IDE1006 ' Naming Styles
            Dim result As Boolean = False
            Try

                ' This local ID hides the ID property for the rest of the method, including the
                ' catch message.
                Dim ID As String = Module_ReadFromPPShortOrLong.GetFeature(IXVIVANMessFeature, cmds.CurrentCommand, Module_ReadFromPPShortOrLong.ENUM_READ_CASE.REMOVE, Nothing).ID

                'Remove alle Kommentare

                Dim CmdStartComment As PCDLRN.Command = cmds.Item(Label_SK.ID)
                ' Both cursors start at the _SK label; the start cursor moves to the first command
                ' after it, the end cursor searches forward.
                Dim cmdEndComment As PCDLRN.Command = cmds.Item(Label_SK.ID)

                Dim cmdStartFirstComment As String = CmdStartComment.ID
                CmdStartComment.Next()
                ' When the _SK label's own ID equals the feature's ID there is no comment block to
                ' clear.
                If String.Equals(cmdStartFirstComment, ID) Then
                    Return True
                End If


                For index As Integer = 1 To 20

                    cmdEndComment.Next()

                    If String.Equals(cmdEndComment.ID, ID) Then

                        ' Steps back to the last command before the feature to close the range;
                        ' when that is the _SK label itself the range is empty and nothing is
                        ' removed.
                        cmdEndComment.Prev()

                        If Not String.Equals(cmdEndComment.ID, cmdStartFirstComment) Then

                            cmds.RemoveCommandRange(CmdStartComment, cmdEndComment)

                            Exit For
                        End If

                    End If

                Next
                result = True


            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Remove_CommentCommands()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Writes every SOLComments line through Write_CmdComment at Label_SK, each with the
        ''' comment marker that Get_SOLDefinitionFromCommand strips again, so written lines read
        ''' back unchanged. Label_SK must have been set by an earlier Read_Feature or
        ''' Remove_Feature.
        ''' </summary>
        Public Function Write_CommentCommands() As Boolean
#Enable Warning IDE1006 ' Naming Styles

            Dim result As Boolean = False
            Try

                Dim featureNameInPP As String = ID
                ' PPFeature must not be Nothing here, since its ID is read before anything is
                ' written.
                If PPFeature.ID IsNot Nothing Then
                    featureNameInPP = PPFeature.ID
                End If

                Dim cmd As PCDLRN.Command = Label_SK

                Dim CommentList As New List(Of String)

                For Each kommentar As SOLDefintion In SOLComments
                    ' A SOLComments line %ABC is written as the 16-character marker followed by
                    ' %ABC, keeping the list order.
                    CommentList.Add("IXVIVAN-MESS  : " & kommentar.SOLDefinitionLine)
                Next
                IXVIVANMessWrite.Write_CmdComment(CommentList, cmd)


                result = True

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Write_CommentCommands()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

#End Region
#Region "<Mapping>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Replaces text in every SOLComments line in place for SNR, Region and Bereich: AUTO swaps
        ''' the part program values for the element's, USER swaps the element's current values for
        ''' the user's mapped ones. A pair is skipped when the text to find is empty or the
        ''' replacement is Nothing. Example with AUTO, SNR_PP A1 and SNR B2: the line A1 X A1
        ''' becomes B2 X B2. Messpunktnummer is not mapped here.
        ''' </summary>
        Public Function Mappen_SOLComments(ByVal MapMode As MAPPEN) As Boolean
#Enable Warning IDE1006 ' Naming Styles
            Dim result As Boolean = False
            Try
                ' The locals hide the properties of the same names, so the property values are
                ' read through Me.
                Dim MappedSNR As String = String.Empty
                Dim SNR As String = String.Empty
                Dim MappedRegion As String = String.Empty
                Dim Region As String = String.Empty
                Dim MappedBereich As String = String.Empty
                Dim Bereich As String = String.Empty
                Dim MappedPunktnummer As String = String.Empty
                Dim Punktnummer As String = String.Empty


                Select Case MapMode
                    Case MAPPEN.AUTO
                        MappedSNR = SNR_PP
                        SNR = Me.SNR
                        MappedRegion = Region_PP
                        Region = Me.Region
                        MappedBereich = Bereich_PP
                        Bereich = Me.Bereich

                    Case MAPPEN.USER
                        MappedSNR = Me.SNR
                        SNR = Me.MappedSNR
                        MappedRegion = Me.Region
                        Region = Me.MappedRegion
                        MappedBereich = Me.Bereich
                        Bereich = Me.MappedBereich

                End Select

                'Mappe Kommentare
                For Each kommentar As SOLDefintion In SOLComments
                    'Mappen SOLComments
                    If Not String.IsNullOrEmpty(MappedSNR) AndAlso kommentar.SOLDefinitionLine.Contains(MappedSNR) AndAlso SNR IsNot Nothing Then
                        ' Replacements run in the order SNR, Region, Bereich on the same line, and
                        ' String.Replace changes every occurrence, so text inserted by an earlier
                        ' replacement can be matched by a later one.
                        kommentar.SOLDefinitionLine = kommentar.SOLDefinitionLine.Replace(MappedSNR, SNR)
                    End If

                    If Not String.IsNullOrEmpty(MappedRegion) AndAlso kommentar.SOLDefinitionLine.Contains(MappedRegion) AndAlso Region IsNot Nothing Then
                        kommentar.SOLDefinitionLine = kommentar.SOLDefinitionLine.Replace(MappedRegion, Region)
                    End If

                    If Not String.IsNullOrEmpty(MappedBereich) AndAlso kommentar.SOLDefinitionLine.Contains(MappedBereich) AndAlso Bereich IsNot Nothing Then
                        kommentar.SOLDefinitionLine = kommentar.SOLDefinitionLine.Replace(MappedBereich, Bereich)
                    End If
                Next

                result = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Mappen_SOLComments()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return result
        End Function

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Copies the current ID into _ID_PP and sets _IsFoundInPPButNotPresentInSOL without
        ''' notifications and without setting Status; the other _PP fields are assigned from their
        ''' own properties and keep their values. Reading ID here also rewrites FinalName per the ID
        ''' type setting.
        ''' </summary>
        Public Function Mappen_Feature() As Boolean
#Enable Warning IDE1006 ' Naming Styles
            Dim result As Boolean = False
            Try
                _ID_PP = ID
                _SNR_PP = SNR_PP
                _Bereich_PP = Bereich_PP
                _Region_PP = Region_PP
                _Messpunkt_PP = Messpunkt_PP
                _IsFoundInPPButNotPresentInSOL = True


                result = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Mappen_Feature()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return result
        End Function

#End Region
#Region "<Get Structures>"

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Collects the marked comment lines after the feature's _SK label: returns Nothing when
        ''' there is no _SK label, otherwise a list, possibly empty. The name searched for is the
        ''' element's FinalName when an element exists, else the command's ID.
        ''' </summary>
        Public Function Get_SOLDefinitionFromCommand(cmd As PCDLRN.Command) As List(Of String)
#Enable Warning IDE1006 ' Naming Styles
            Dim result As List(Of String) = Nothing
            Try
                Dim nameCmd As String = cmd.ID
                If IXVIVANMessFeature IsNot Nothing Then nameCmd = IXVIVANMessFeature.Adresse.FinalName

                With cmd.Parent

                    Dim cmdLabel_S As PCDLRN.Command = .Item("BMWMESS_" & nameCmd & "_S")
                    Dim cmdLabel_SK As PCDLRN.Command = .Item("BMWMESS_" & nameCmd & "_SK")
                    Dim cmdLabel_EK As PCDLRN.Command = .Item("BMWMESS_" & nameCmd & "_EK")
                    Dim cmdLabel_E As PCDLRN.Command = .Item("BMWMESS_" & nameCmd & "_E")


                    If cmdLabel_SK Is Nothing Then
                        'Dann ist es ein Feature ohne Struktur

                        result = Nothing
                        Exit Function
                    End If
                    ' Builds an oUID from the command; the loop below does not use it.
                    Dim VMFeature As New oUID(cmd)

                    Dim ii As Integer = 0
                    Dim IsAktHist As Boolean = False
                    Dim CommentList As New List(Of String)
                    ' The label command object itself is advanced with Next, and the loop ends
                    ' when its ID equals the feature name, that is on reaching the feature
                    ' command.
                    Do Until Not String.Compare(cmdLabel_SK.ID, nameCmd) <> 0
                        ii += 1

                        ' The 100th pass exits before advancing, so at most 99 commands after the
                        ' label are examined.
                        If ii = 100 Then

                            Exit Do
                        End If

                        cmdLabel_SK.Next()
                        ' Reaching the end of the list stops the scan with whatever lines were
                        ' collected so far.
                        If cmdLabel_SK Is Nothing Then Exit Do

                        If cmdLabel_SK.IsComment And IsAktHist = False Then

                            Dim temp As PCDLRN.Comment = cmdLabel_SK.CommentCommand
                            For i As Integer = 1 To 15
                                Dim hh As String = temp.GetLine(i)
                                ' Only lines starting with the 16-character marker are kept,
                                ' without it: the marker followed by %ABC yields %ABC.
                                If hh.StartsWith("IXVIVAN-MESS  : ") Then
                                    hh = hh.Substring(16)
                                    CommentList.Add(hh)

                                End If
                            Next
                        End If
                    Loop

                    If String.Equals(cmdLabel_SK.ID, nameCmd) Then IsAktHist = True

                    result = CommentList


                End With

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ID, "ViewModel_Feature - Get_SOLDefinitionFromCommand()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Maps a K number to a shared icon; K012, Nothing and any unlisted number give the unknown
        ''' icon. Several numbers share an icon, e.g. K029 and K030 give the runout icon, K001 and
        ''' K042 the surface icon, K021 and K044 the symmetry icon.
        ''' </summary>
        Public Shared Function Get_ImageFromKnr(Knr As String) As BitmapImage

            Dim result As New BitmapImage
            Try

                Dim value As New BitmapImage

                Select Case Knr

                    Case "K001"
                        result = m_Image_Auto_Surface
                    Case "K002"
                        result = m_Image_Auto_Line
                    Case "K003"
                        result = m_Image_Auto_Plane
                    Case "K004"
                        result = m_Image_Auto_Circle
                    Case "K005"
                        result = m_Image_Auto_Sphere
                    Case "K006"
                        result = m_Image_Auto_Cylinder
                    Case "K007"
                        result = m_Image_Auto_Cone
                    Case "K008"
                        result = m_Image_Auto_RoundSlot
                    Case "K009"
                        result = m_Image_Auto_SquareSlot
                    Case "K010"
                        result = m_Image_Auto_Edge

                        'Surface with cutting edge, four adjacent cutting
                        'Surface with cutting edge, three adjacent cutting
                        'Surface with cutting edge, three alternating cuts

                    Case "K012"
                        result = m_Image_Unknown 'MISSING
                    Case "K041"
                        result = m_Image_DimensionDistance
                    Case "K042"
                        result = m_Image_Auto_Surface 'Max material
                    Case "K043"
                        result = m_Image_Angle
                    Case "K044"
                        result = m_Image_Symmetry 'Symmetry
                    Case "K021"
                        result = m_Image_Symmetry    'Sehnennmaß
                    Case "K022"
                        result = m_Image_Parallelism
                    Case "K023"
                        result = m_Image_Perpendicularity
                    Case "K024"
                        result = m_Image_Angularity
                    Case "K025"
                        result = m_Image_Straightness
                    Case "K026"
                        result = m_Image_Flatness
                    Case "K028"
                        result = m_Image_Coaxiality
                    Case "K029", "K030"
                        result = m_Image_Runout
                    Case "K031", "K032"
                        result = m_Image_TotalRunout
                    Case "K037"
                        result = m_Image_ProfileLine
                    Case "K038"
                        result = m_Image_ProfileSurface
                    Case Else

                        result = m_Image_Unknown
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_Feature - Get_ImageFromKnr()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try


            Return result
        End Function

        ''' <summary>
        ''' Maps a command type code to the same icon set as Get_ImageFromKnr; Nothing and unlisted
        ''' types give the unknown icon, and each listed code maps to exactly one icon.
        ''' </summary>
        Public Shared Function Get_ImageFromCommand(ByVal cmd As PCDLRN.Command) As BitmapImage

            Dim result As New BitmapImage
            Try
                result = m_Image_Unknown

                If cmd Is Nothing Then
                    result = m_Image_Unknown
                Else

                    Dim value As New BitmapImage

                    Select Case cmd.Type

                        Case CType(602, PCDLRN.OBTYPE),
                        CType(603, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Surface
                        Case CType(614, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Line
                        Case CType(617, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Plane
                        Case CType(612, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Circle
                        Case CType(613, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Sphere
                        Case CType(616, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Cylinder

                        Case CType(615, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Cone
                        Case CType(618, PCDLRN.OBTYPE)
                            result = m_Image_Auto_RoundSlot
                        Case CType(619, PCDLRN.OBTYPE)
                            result = m_Image_Auto_SquareSlot
                        Case CType(604, PCDLRN.OBTYPE)
                            result = m_Image_Auto_Edge

                        Case PCDLRN.OBTYPE.CMD_DIMENSION_2DDISTANCE, PCDLRN.OBTYPE.CMD_DIMENSION_DISTANCE
                            result = m_Image_DimensionDistance


                        Case CType(1108, PCDLRN.OBTYPE), CType(1109, PCDLRN.OBTYPE)
                            result = m_Image_Angle

                        Case CType(513, PCDLRN.OBTYPE)
                            result = m_Image_Symmetry

                        Case CType(1104, PCDLRN.OBTYPE)
                            result = m_Image_Parallelism

                        Case CType(1103, PCDLRN.OBTYPE)
                            result = m_Image_Perpendicularity

                        Case CType(1112, PCDLRN.OBTYPE)
                            result = m_Image_Angularity

                        Case CType(1100, PCDLRN.OBTYPE)
                            result = m_Image_Straightness

                        Case CType(1102, PCDLRN.OBTYPE)
                            result = m_Image_Flatness

                        Case CType(1114, PCDLRN.OBTYPE)
                            result = m_Image_Coaxiality

                        Case CType(1110, PCDLRN.OBTYPE)
                            result = m_Image_Runout

                        Case CType(1118, PCDLRN.OBTYPE)
                            result = m_Image_ProfileLine

                        Case CType(1105, PCDLRN.OBTYPE)
                            result = m_Image_ProfileSurface

                        Case Else
                            result = m_Image_Unknown


                    End Select

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_Feature - Get_ImageFromCommand()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return result
        End Function

#End Region
#Region "<Copy>"

        ''' <summary>
        ''' MemberwiseClone copies fields shallowly: the clone shares the element, workspace, lists
        ''' and command references with this instance and also copies the PropertyChanged delegate
        ''' field with its subscribers.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return TryCast(Me.MemberwiseClone, ViewModel_Feature)
        End Function


#End Region
#Region "<Worker F9>"


        ''' <summary>
        ''' Runs on the worker's thread: moves the insertion point after the label command and opens
        ''' its dialog; a Nothing argument does nothing.
        ''' </summary>
        Public Sub BwAsync_DoWork_F9(sender As Object, e As DoWorkEventArgs)
            Try

                Dim tbt As PCDLRN.Command = e.Argument
                If tbt IsNot Nothing Then
                    DirectCast(tbt.Parent, PCDLRN.Commands).InsertionPointAfter(tbt)
                    tbt.Dialog()
                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "bwAsync_DoWork_F9", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try


        End Sub
        ''' <summary>
        ''' Only errors are shown; cancelled and normal completion need no action.
        ''' </summary>
        Public Sub BwAsync_RunWorkerCompleted_F9(sender As Object, e As RunWorkerCompletedEventArgs)
            Try

                If e.Error IsNot Nothing Then
                    MessageBox.Show(e.Error.Message)
                ElseIf e.Cancelled Then
                Else

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "bwAsync_RunWorkerCompleted_F9", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

        End Sub
        ''' <summary>
        ''' Attached as the progress handler; DoWork never calls ReportProgress, so this code does
        ''' not raise it.
        ''' </summary>
        Public Sub BwAsync_ProgressChanged_F9(sender As Object, e As ProgressChangedEventArgs)


        End Sub

#End Region
#Region "<Disposable>"


        Private disposedValue As Boolean
        ''' <summary>
        ''' The worker is disposed only on the first call with disposing True; disposedValue is set
        ''' afterwards either way, so later calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not Me.disposedValue Then
                If disposing Then
                    Trace.WriteLine("")
                    If i_AsyncWorker IsNot Nothing Then i_AsyncWorker.Dispose()
                End If
            End If
            Me.disposedValue = True

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' SuppressFinalize tells the runtime no finalizer run is needed after an explicit
            ' Dispose.
            System.GC.SuppressFinalize(Me)
        End Sub

#End Region

#Region "<InternalMove>"

        ''' <summary>
        ''' Records a move command by its unique ID so it can be found again later with
        ''' FindByUniqueID, as Update_Feature does when it shifts moves.
        ''' </summary>
        Public Class InternalMove
            ''' <summary>
            ''' Nothing for an enum is its zero value, BEFORE_FEATURE, so every new move starts as
            ''' BEFORE_FEATURE until RelativeToFeature is set.
            ''' </summary>
            Protected _RelativeToFeature As ENUM_MOVE = Nothing
            Protected _UID As UID

            Sub New(ByRef cmdMove As PCDLRN.Command)
                Try
                    ' When building the UID fails, the message is shown and UID stays Nothing.
                    Me.UID = New UID(cmdMove)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "ViewModel_Feature - InternalMove - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
                End Try

            End Sub

#Disable Warning IDE1006 ' Naming Styles
            Property RelativeToFeature As ENUM_MOVE
#Enable Warning IDE1006 ' Naming Styles
                Get
                    Return _RelativeToFeature
                End Get
                Set(value As ENUM_MOVE)
                    _RelativeToFeature = value

                End Set
            End Property
#Disable Warning IDE1006 ' Naming Styles
            Property UID() As UID
#Enable Warning IDE1006 ' Naming Styles
                Get
                    Return _UID
                End Get
                Set(value As UID)
                    _UID = value
                End Set
            End Property

        End Class
        ''' <summary>
        ''' BEFORE_FEATURE, AFTER_FEATURE and IS_FEATURE take the values 0, 1 and 2.
        ''' </summary>
        Public Enum ENUM_MOVE

            BEFORE_FEATURE
            AFTER_FEATURE
            IS_FEATURE

        End Enum
        ''' <summary>
        ''' NO starts at 1, so BOTH, BEFORE and AFTER are 2, 3 and 4; Remove_Feature matches the raw
        ''' toggle value read from the command against these numbers.
        ''' </summary>
        Public Enum ENUM_AUTOMOVE

            NO = 1
            BOTH
            BEFORE
            AFTER

        End Enum

#End Region


    End Class


End Namespace
