' Holds the header block of one measurement data record as bindable string properties and converts
' between those properties and the header's fixed-column text lines, in both directions. Text
' comes in either from Read_HeaderFromPP, which collects prefixed comment lines from a PCDLRN
' part-program command chain, or as a list handed to the list constructor, which cuts rows 2 to 19
' at 1-based columns 20 and 52 through GetSubstring. Create_Header writes the same 22-row layout
' from the current property values, so a list it builds can be parsed again by the list
' constructor. Next to every data property sit a Boolean change flag and a reason text; outside
' code sets the flags, IsChangeOnHeader ORs them through Get_IsChangeStatus, and
' Reset_IsChangeStatus clears them. Every setter raises PropertyChanged, and Localize works only
' once VM_Workspace has been set.
Imports System.Collections.Generic
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows

Imports PCDLRN

Imports GalraTix.ViewModel


Namespace IXVIVANMessData
''' <summary>
''' Exceptions in the constructors and methods are caught and shown in a warning message box rather
''' than passed to the caller. Callers therefore get default, preset or partly filled values back
''' instead of an exception, and must check results such as an empty list or a False return
''' themselves.
''' </summary>
Public Class IXVIVANMessKopfdaten

    Implements System.ComponentModel.INotifyPropertyChanged


#Region "Data"
    ''' <summary>
    ''' Workspace view model handed to the constructors. Localize reads and writes through it, so it
    ''' must be set before Localize is touched. The attribute hides this field and the other marked
    ''' fields from debugger variable windows, where the matching public properties still show the
    ''' values.
    ''' </summary>
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _VM_Workspace As ViewModel.ViewModel_Workspace

    ''' <summary>
    ''' Raw header lines. This is either the list passed to the list constructor, kept by reference,
    ''' or the list most recently built by Create_Header, which replaces whatever was held before.
    ''' </summary>
    Protected _Header As List(Of String)

    ''' <summary>
    ''' These four fields carry no debugger attribute, so unlike the rest they show in debugger
    ''' windows. Every data string starts as an empty string, so Create_Header can pad them even
    ''' when nothing was ever parsed or set.
    ''' </summary>
    Protected _Typ As String = ""
    Protected _Stichwort As String = ""
    Protected _SachNrTeil As String = ""
    Protected _BenennungTeil As String = ""

    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _SachNrMAFM As String = ""
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _BenennungFM As String = ""
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Lieferant As String = ""
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _LieferantNr As String = String.Empty
    ''' <summary>
    ''' Numeric form of _LieferantNr, written by the LieferantNr setter. It stays 0 until a supplier
    ''' number is set, and also becomes 0 when the text does not parse as an integer.
    ''' </summary>
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _iLieferantNr As Int32 = 0
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _AenderungsNr As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _AenderungsIndex As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _VersionsNr As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Massart As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _ObjectCode As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _TeileID As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _WENr As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _NamePruefer As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _UserID As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Abteilung As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Telefon As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Datum As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Uhrzeit As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _ProtokollNr As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _AuftragsNr As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Fertigungszustand As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Ausstattungsvariante As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Fertigungsanlagen As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Baugruppe As String = String.Empty
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _Messgruppe As String = String.Empty

    ''' <summary>
    ''' Each data field below has a pair: a Boolean flag marking it as changed, and a free-text
    ''' reason. The flags start False. The reasons start as Nothing, not as empty strings, until
    ''' Reset_IsChangeStatus sets all of them to String.Empty.
    ''' </summary>
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTyp As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTyp_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnStichwort As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnStichwort_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnSachNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnSachNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBenennungTeil As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBenennungTeil_Reason As String

    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnSachNrMAFM As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnSachNrMAFM_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBenennungFM As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBenennungFM_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAenderungsNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAenderungsNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAenderungsIndex As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAenderungsIndex_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnVersionNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnVersionNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnMassart As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnMassart_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnObjectCode As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnObjectCode_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnLieferant As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnLieferant_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnLieferantNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnLieferantNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnWENr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnWENr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTeileID As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTeileID_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnProtokollNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnProtokollNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAuftragsNr As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAuftragsNr_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBaugruppe As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnBaugruppe_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnMessgruppe As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnMessgruppe_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnFertigungszustand As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnFertigungszustand_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAusstattungsvariante As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAusstattungsvariante_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnFertigungsanlagen As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnFertigungsanlagen_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnNamePruefer As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnNamePruefer_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnUserID As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnUserID_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTelefon As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnTelefon_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAbteilung As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnAbteilung_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnDatum As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnDatum_Reason As String
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnUhrzeit As Boolean
    <DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)>
    Protected _IsChangeOnUhrzeit_Reason As String

#End Region 'Data

#Region "Event"
    ''' <summary>
    ''' Listeners such as WPF bindings re-read a property when its name arrives through this event.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


    ''' <summary>
    ''' Raises PropertyChanged with the given name. The string must match the public property name
    ''' exactly, because listeners compare by name; for example, the VersionNr setter passes
    ''' "VersionNr", not the name of its field _VersionsNr. When no handler is attached, RaiseEvent
    ''' does nothing.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal Info As String)

        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(Info))

    End Sub
#End Region 'Event

#Region "Constructor [ 0 ]"
    ''' <summary>
    ''' Leaves VM_Workspace and Header as Nothing and every data string empty. VM_Workspace has to
    ''' be assigned before Localize is read or written, or Localize throws.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region 'Constructor

#Region "Constructor [ ViewModel_Workspace ]"
    ''' <summary>
    ''' Stores only the workspace. The data fields keep their empty defaults until they are set
    ''' through the properties or Create_Header is used.
    ''' </summary>
    Public Sub New(ByRef _ViewModel_Workspace As ViewModel.ViewModel_Workspace)

        Try
            ' --- View-Model ---
            _VM_Workspace = _ViewModel_Workspace

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Sub
#End Region 'Constructor [ ViewModel_Workspace ]

#Region "Constructor [ List(Of String) , ViewModel_Workspace ]"
    ''' <summary>
    ''' Builds the object from raw header lines, such as the list returned by Read_HeaderFromPP or
    ''' by Create_Header. Header keeps the caller's list by reference, so later edits to that list
    ''' show through Header until Create_Header replaces it. The setters raise PropertyChanged while
    ''' parsing runs, but no handler can be attached before the constructor returns.
    ''' </summary>
    Public Sub New(ByRef IXVIVANMessList As List(Of String), ByRef _ViewModel_Workspace As ViewModel.ViewModel_Workspace)

        ' A Nothing list is stored as Header and then throws at Count. The catch turns this into a
        ' warning box, leaving an object that has the workspace and a Nothing Header but empty
        ' data fields.
        Try
            ' --- View-Model ---
            _VM_Workspace = _ViewModel_Workspace
            ' --- IXVIVAN-Header ---
            Header = IXVIVANMessList

            ' Lists with 20 or fewer lines are skipped and leave every field empty. With more
            ' lines, indices 0 to 20 are visited, but only 2 to 19 hold data: 0 and 1 are the
            ' title and star lines, and 20 is the closing star line, matching the layout
            ' Create_Header writes. Entries past index 20, such as the closing "$$" row, are never
            ' read.
            If IXVIVANMessList.Count > 20 Then
                For ii As Integer = 0 To 20
                    ' Line is the 0-based row. GetSubstring takes 1-based columns, so column 20 is
                    ' string index 19, right after the 19-character label Create_Header pads.
                    ' Column 52 is index 51, the position after the label, the 16-character first
                    ' value and the 16-character second label (19+16+16 = 51).
                    Dim Line As String = IXVIVANMessList(ii)
                    ' A Nothing entry in the list throws here, before its row is parsed. The
                    ' exception ends the loop, and fields filled from earlier rows keep their
                    ' values.
                    Dim Spalte() As Char = Line.ToCharArray()

                    ' Read widths are narrower than the widths Create_Header pads to. For example,
                    ' Typ is written into 16 columns but only 8 are read back, so a 10-character
                    ' Typ returns cut to its first 8 characters. Trim then removes the padding
                    ' spaces.
                    Select Case ii
                        Case 2
                            ' --- Typ / Stichwort ---
                            Typ = GetSubstring(Line, 20, 8).Trim
                            ' Reading from column 52 lines up only when the first value on this
                            ' row fitted its 16 columns. A longer first value pushes the second
                            ' label and value to the right, and this read then returns a shifted
                            ' slice.
                            Stichwort = GetSubstring(Line, 52, 8).Trim

                        Case 3
                            ' --- Sach-Nr. Teil ---
                            SachNrTeil = GetSubstring(Line, 20, 7).Trim

                        Case 4
                            ' --- Benennung Teil ---
                            BenennungTeil = GetSubstring(Line, 20, 40).Trim

                        Case 5
                            ' --- Sach-Nr. MAFM ---
                            SachNrMAFM = GetSubstring(Line, 20, 7).Trim

                        Case 6
                            ' --- Benennung FM ---
                            BenennungFM = Mid(Line, 20, 40).Trim

                        Case 7
                            ' --- AenderungsNr. / ---Aend.-Index ---
                            AenderungsNr = GetSubstring(Line, 20, 8).Trim
                            AenderungsIndex = GetSubstring(Line, 52, 6).Trim

                        Case 8
                            ' --- Versions-Nr. / ---
                            VersionNr = GetSubstring(Line, 20, 2).Trim

                        Case 9
                            ' --- Massart / Object-Code ---
                            Massart = GetSubstring(Line, 20, 2).Trim
                            ObjectCode = GetSubstring(Line, 52, 6).Trim

                        Case 10
                            ' --- Lieferant ---
                            Lieferant = GetSubstring(Line, 20, 40).Trim

                        Case 11
                            ' --- Lieferanten-Nr. / ---WE-Nr. ---
                            LieferantNr = GetSubstring(Line, 20, 10).Trim
                            WENr = GetSubstring(Line, 52, 8).Trim

                        Case 12
                            ' --- Teile-ID ---
                            TeileID = GetSubstring(Line, 20, 10).Trim

                        Case 13
                            ' --- Protokollnummer / Auftragsnummer ---
                            ProtokollNr = GetSubstring(Line, 20, 4).Trim
                            ' AuftragsNr is read 10 wide while Create_Header writes it into 11
                            ' columns, so an 11-character value comes back without its last
                            ' character.
                            AuftragsNr = GetSubstring(Line, 52, 10).Trim

                        Case 14
                            ' --- Baugruppe / Messgruppe ---
                            Baugruppe = GetSubstring(Line, 20, 10).Trim
                            Messgruppe = GetSubstring(Line, 52, 10).Trim

                        Case 15
                            ' --- Fertigungszustand / Auzsstattung ---
                            Fertigungszustand = GetSubstring(Line, 20, 2).Trim
                            ' Ausstattungsvariante is read 5 wide, so values longer than 5
                            ' characters written by Create_Header come back shortened.
                            Ausstattungsvariante = GetSubstring(Line, 52, 5).Trim

                        Case 16
                            ' --- Fertigungsanlagen ---
                            Fertigungsanlagen = GetSubstring(Line, 20, 20).Trim

                        Case 17
                            ' --- Name Pruefer / UserID ---
                            NamePruefer = GetSubstring(Line, 20, 20).Trim
                            UserID = GetSubstring(Line, 52, 10).Trim

                        Case 18
                            ' --- Telefon / Abteilung ---
                            Telefon = GetSubstring(Line, 20, 14).Trim
                            Abteilung = GetSubstring(Line, 52, 8).Trim

                        Case 19
                            ' --- Datum / Uhrzeit ---
                            Datum = GetSubstring(Line, 20, 8).Trim
                            ' Index 19 is the last data row. Datum and Uhrzeit are kept as text
                            ' exactly as cut from the line; no date or time parsing takes place.
                            Uhrzeit = GetSubstring(Line, 52, 5).Trim

                    End Select

                Next

            End If

        Catch ex As Exception
            ' Any exception stops parsing at the current row. The rows already handled keep their
            ' values, and the object is still returned to the caller.
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Sub
#End Region 'Constructor [ List(Of String) ]

#Region "Methods - GetSubstring"
    ''' <summary>
    ''' Returns up to Lenght characters of source, starting at the 1-based column start, without
    ''' throwing on short lines. There are three cases: a source shorter than start gives
    ''' String.Empty; a source that reaches column start + Lenght - 1 gives exactly Lenght
    ''' characters; otherwise it returns the rest of the line from start. Example: a 25-character
    ''' line with start 20 and Lenght 8 fails the test 25 &gt;= 27, so it returns Substring(19, 6),
    ''' the last 6 characters.
    ''' </summary>
    Private Function GetSubstring(ByVal source As String, ByVal start As Integer, ByVal Lenght As Integer) As String

        ' Preset result. The empty string is returned whenever no branch returns, including after
        ' the catch, for example when source is Nothing and its Length throws.
        GetSubstring = String.Empty

        Try
            If source.Length >= start Then
                If source.Length >= (start + Lenght - 1) Then
                    Return source.Substring(start - 1, Lenght)
                Else
                    Return source.Substring(start - 1, source.Length - start + 1)
                End If
            End If

        Catch ex As Exception
            ' The box caption is the executing assembly's name, and the method name is appended to
            ' the message text instead.
            Windows.MessageBox.Show(ex.Message & vbNewLine + vbNewLine + "IXVIVANMessKopfdaten - GetSubstring()", System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function
#End Region 'Methods - GetSubstring

#Region "Properties - Localize"
    ''' <summary>
    ''' Passes straight through to VM_Workspace. With no workspace set, both get and set throw
    ''' NullReferenceException. No PropertyChanged is raised here, not even when the value is set.
    ''' </summary>
    Public Property Localize As ViewModel.Localize
        Get
            Return VM_Workspace.Localize
        End Get
        Set(ByVal value As ViewModel.Localize)
            VM_Workspace.Localize = value
        End Set
    End Property
#End Region 'Properties - Localize

#Region "Properties - VM_Workspace"
    ''' <summary>
    ''' Setting raises only "VM_Workspace". Listeners bound to Localize are not told when the
    ''' workspace is swapped, even though Localize now reads from the new one.
    ''' </summary>
    Public Property VM_Workspace As ViewModel.ViewModel_Workspace
        Get
            Return _VM_Workspace
        End Get

        Set(ByVal value As ViewModel.ViewModel_Workspace)
            _VM_Workspace = value
            NotifyPropertyChanged("VM_Workspace")
        End Set
    End Property
#End Region 'Properties - VM_Workspace

#Region "Properties - Header"
    ''' <summary>
    ''' Holds the list reference itself, not a copy. Create_Header assigns a new list here before
    ''' filling it.
    ''' </summary>
    Public Property Header As List(Of String)
        Get
            Return _Header
        End Get
        Set(ByVal value As List(Of String))
            _Header = value
            NotifyPropertyChanged("Header")
        End Set
    End Property
#End Region 'Properties - Header

#Region "Properties - Typ / Stichwort"
    ''' <summary>
    ''' All data properties follow one pattern: store the value as given, then raise PropertyChanged
    ''' with their own name. They do not set their IsChangeOn flag. A Nothing stored in any of them
    ''' makes Create_Header throw at PadRight.
    ''' </summary>
    Public Property Typ As String
        Get
            Return _Typ
        End Get
        Set(value As String)
            _Typ = value
            NotifyPropertyChanged("Typ")
        End Set
    End Property

    Public Property Stichwort As String
        Get
            Return _Stichwort
        End Get
        Set(value As String)
            _Stichwort = value
            NotifyPropertyChanged("Stichwort")
        End Set
    End Property

#End Region 'Properties - Typ / Stichwort

#Region "Properties - Sach-Nr. Teil"
    Public Property SachNrTeil As String
        Get
            Return _SachNrTeil
        End Get
        Set(value As String)
            _SachNrTeil = value
            NotifyPropertyChanged("SachNrTeil")
        End Set
    End Property
#End Region 'Properties - Sach-Nr. Teil

#Region "Properties - Benennung Teil"
    Public Property BenennungTeil As String
        Get
            Return _BenennungTeil
        End Get
        Set(value As String)
            _BenennungTeil = value
            NotifyPropertyChanged("BenennungTeil")
        End Set
    End Property
#End Region 'Properties - Benennung Teil

#Region "Properties - Sach-Nr. MAFM"
    Public Property SachNrMAFM As String
        Get
            Return _SachNrMAFM
        End Get
        Set(value As String)
            _SachNrMAFM = value
            NotifyPropertyChanged("SachNrMAFM")
        End Set
    End Property
#End Region 'Properties - Sach-Nr. MAFM

#Region "Properties - Benennung FM"
    Public Property BenennungFM As String
        Get
            Return _BenennungFM
        End Get
        Set(value As String)
            _BenennungFM = value
            NotifyPropertyChanged("BenennungFM")
        End Set
    End Property
#End Region 'Properties - Benennung FM

#Region "Properties - Lieferant / LieferantNr"
    Public Property Lieferant As String
        Get
            Return _Lieferant
        End Get
        Set(value As String)
            _Lieferant = value
            NotifyPropertyChanged("Lieferant")
        End Set
    End Property

    ''' <summary>
    ''' Keeps the text form as given and refreshes iLieferantNr. iLieferantNr is passed ByRef to
    ''' TryParse, and VB passes a property ByRef by copying its value into a temporary and writing
    ''' that back through the setter after the call. iLieferantNr is therefore set either way:
    ''' "00123" becomes 123, while "12A", an empty string or Nothing becomes 0, because TryParse
    ''' outputs 0 on failure.
    ''' </summary>
    Public Property LieferantNr As String
        Get
            Return _LieferantNr
        End Get
        Set(value As String)
            _LieferantNr = value

            If Integer.TryParse(value, iLieferantNr) Then
                ' On success the text is converted again with CInt and assigned. The iLieferantNr
                ' setter and its notification therefore run a second time, with the same number.
                iLieferantNr = CInt(value)
            End If

            ' LieferantNr is announced after iLieferantNr, so a listener reacting to LieferantNr
            ' already sees the new numeric value.
            NotifyPropertyChanged("LieferantNr")
        End Set
    End Property

    ''' <summary>
    ''' Retrieves or sets the index value representing the supplier number for the IXVIVAN-Mess-Data-Header (IXVIVANMessKopfdaten).
    ''' </summary>
    Public Property iLieferantNr As Int32
        Get
            Return _iLieferantNr
        End Get
        Set(value As Int32)
            ' Writing iLieferantNr directly does not update LieferantNr. The two stay in step only
            ' when the text property is the one that is set.
            _iLieferantNr = value
            NotifyPropertyChanged("iLieferantNr")
        End Set
    End Property
#End Region 'Properties - Lieferant / LieferantNr

#Region "Properties - AenderungsNr. / AenderungsIndex / Versions-Nr."
    Public Property AenderungsNr As String
        Get
            Return _AenderungsNr
        End Get
        Set(value As String)
            _AenderungsNr = value
            NotifyPropertyChanged("AenderungsNr")

        End Set
    End Property

    Public Property AenderungsIndex As String
        Get
            Return _AenderungsIndex
        End Get
        Set(value As String)
            _AenderungsIndex = value
            NotifyPropertyChanged("AenderungsIndex")
        End Set
    End Property

    ''' <summary>
    ''' The public name is VersionNr while the backing field is _VersionsNr. The parser and
    ''' Create_Header both go through this property.
    ''' </summary>
    Public Property VersionNr As String
        Get
            Return _VersionsNr
        End Get
        Set(value As String)
            _VersionsNr = value
            NotifyPropertyChanged("VersionNr")
        End Set
    End Property
#End Region 'Properties - AenderungsNr. / AenderungsIndex / Versions-Nr.

#Region "Properties - Massart / Object-Code"
    Public Property Massart As String
        Get
            Return _Massart
        End Get
        Set(value As String)
            _Massart = value
            NotifyPropertyChanged("Massart")
        End Set
    End Property

    Public Property ObjectCode As String
        Get
            Return _ObjectCode
        End Get
        Set(value As String)
            _ObjectCode = value
            NotifyPropertyChanged("ObjectCode")
        End Set
    End Property
#End Region 'Properties - Massart / Object-Code

#Region "Properties - Teile-ID"
    Public Property TeileID As String
        Get
            Return _TeileID
        End Get
        Set(value As String)
            _TeileID = value
            NotifyPropertyChanged("TeileID")
        End Set
    End Property
#End Region 'Properties - Teile-ID

#Region "Properties - WE-Nr."
    Public Property WENr As String
        Get
            Return _WENr
        End Get
        Set(value As String)
            _WENr = value
            NotifyPropertyChanged("WENr")
        End Set
    End Property
#End Region 'Properties - WE-Nr.

#Region "Properties - Name Pruefer / UserID"
    Public Property NamePruefer As String
        Get
            Return _NamePruefer
        End Get
        Set(value As String)
            _NamePruefer = value
            NotifyPropertyChanged("NamePruefer")
        End Set
    End Property

    Public Property UserID As String
        Get
            Return _UserID
        End Get
        Set(value As String)
            _UserID = value
            NotifyPropertyChanged("UserID")
        End Set
    End Property
#End Region 'Properties - Name Pruefer / UserID

#Region "Properties - Telefon / Abteilung"
    Public Property Abteilung As String
        Get
            Return _Abteilung
        End Get
        Set(value As String)
            _Abteilung = value
            NotifyPropertyChanged("Abteilung")
        End Set
    End Property

    Public Property Telefon As String
        Get
            Return _Telefon
        End Get
        Set(value As String)
            _Telefon = value
            NotifyPropertyChanged("Telefon")
        End Set
    End Property
#End Region 'Properties - Telefon / Abteilung

#Region "Properties - Datum / Uhrzeit"
    Public Property Datum As String
        Get
            Return _Datum
        End Get
        Set(value As String)
            _Datum = value
            NotifyPropertyChanged("Datum")
        End Set
    End Property

    Public Property Uhrzeit As String
        Get
            Return _Uhrzeit
        End Get
        Set(value As String)
            _Uhrzeit = value
            NotifyPropertyChanged("Uhrzeit")
        End Set
    End Property
#End Region 'Properties - Datum / Uhrzeit

#Region "Properties - ProtokollNummer / AuftragsNummer"
    Public Property ProtokollNr As String
        Get
            Return _ProtokollNr
        End Get
        Set(value As String)
            _ProtokollNr = value
            NotifyPropertyChanged("ProtokollNr")
        End Set
    End Property

    Public Property AuftragsNr As String
        Get
            Return _AuftragsNr
        End Get
        Set(value As String)
            _AuftragsNr = value
            NotifyPropertyChanged("AuftragsNr")
        End Set
    End Property
#End Region 'Properties - ProtokollNummer / AuftragsNummer

#Region "Properties - Fertigungszustand / Ausstattungsvariante"
    Public Property Fertigungszustand As String
        Get
            Return _Fertigungszustand
        End Get
        Set(value As String)
            _Fertigungszustand = value
            NotifyPropertyChanged("Fertigungszustand")
        End Set
    End Property

    Public Property Ausstattungsvariante As String
        Get
            Return _Ausstattungsvariante
        End Get
        Set(value As String)
            _Ausstattungsvariante = value
            NotifyPropertyChanged("Ausstattungsvariante")
        End Set
    End Property
#End Region 'Properties - Fertigungszustand / Ausstattungsvariante

#Region "Properties - Fertigungsanlagen"
    Public Property Fertigungsanlagen As String
        Get
            Return _Fertigungsanlagen
        End Get
        Set(value As String)
            _Fertigungsanlagen = value
            NotifyPropertyChanged("Fertigungsanlagen")
        End Set
    End Property
#End Region 'Properties - Fertigungsanlagen

#Region "Properties - Baugruppe / Messgruppe"
    Public Property Baugruppe As String
        Get
            Return _Baugruppe
        End Get
        Set(value As String)
            _Baugruppe = value
            NotifyPropertyChanged("Baugruppe")
        End Set
    End Property

    Public Property Messgruppe As String
        Get
            Return _Messgruppe
        End Get
        Set(value As String)
            _Messgruppe = value
            NotifyPropertyChanged("Messgruppe")
        End Set
    End Property
#End Region 'Properties - Baugruppe / Messgruppe

#Region "IsChange"
    ''' <summary>
    ''' Computed on every read from the 28 flags. It has no setter, so its change notice comes from
    ''' the flag setters, each of which raises "IsChangeOnHeader" right after its own name.
    ''' </summary>
    Public ReadOnly Property IsChangeOnHeader As Boolean
        Get
            Return Get_IsChangeStatus() ' Has at least one Property a chang'ed Value?
        End Get
    End Property

    ''' <summary>
    ''' Every flag setter follows this pattern: store the value, announce the flag, then announce
    ''' IsChangeOnHeader so that a binding to it re-reads Get_IsChangeStatus. Setting the same value
    ''' again still raises both notices.
    ''' </summary>
    Public Property IsChangeOnTyp As Boolean
        Get
            Return _IsChangeOnTyp
        End Get
        Set(value As Boolean)
            _IsChangeOnTyp = value
            NotifyPropertyChanged("IsChangeOnTyp")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    ''' <summary>
    ''' Reason setters announce only their own name. A reason does not affect IsChangeOnHeader, and
    ''' nothing here ties a reason text to its flag being True.
    ''' </summary>
    Public Property IsChangeOnTyp_Reason As String
        Get
            Return _IsChangeOnTyp_Reason
        End Get
        Set(value As String)
            _IsChangeOnTyp_Reason = value
            NotifyPropertyChanged("IsChangeOnTyp_Reason")
        End Set
    End Property

    Public Property IsChangeOnStichwort As Boolean
        Get
            Return _IsChangeOnStichwort
        End Get
        Set(value As Boolean)
            _IsChangeOnStichwort = value
            NotifyPropertyChanged("IsChangeOnStichwort")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnStichwort_Reason As String
        Get
            Return _IsChangeOnStichwort_Reason
        End Get
        Set(value As String)
            _IsChangeOnStichwort_Reason = value
            NotifyPropertyChanged("IsChangeOnStichwort_Reason")
        End Set
    End Property

    ''' <summary>
    ''' This flag belongs to the SachNrTeil property; flag names do not always repeat the data
    ''' property names exactly.
    ''' </summary>
    Public Property IsChangeOnSachNr As Boolean
        Get
            Return _IsChangeOnSachNr
        End Get
        Set(value As Boolean)
            _IsChangeOnSachNr = value
            NotifyPropertyChanged("IsChangeOnSachNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnSachNr_Reason As String
        Get
            Return _IsChangeOnSachNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnSachNr_Reason = value
            NotifyPropertyChanged("IsChangeOnSachNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnBenennungTeil As Boolean
        Get
            Return _IsChangeOnBenennungTeil
        End Get
        Set(value As Boolean)
            _IsChangeOnBenennungTeil = value
            NotifyPropertyChanged("IsChangeOnBenennungTeil")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnBenennungTeil_Reason As String
        Get
            Return _IsChangeOnBenennungTeil_Reason
        End Get
        Set(value As String)
            _IsChangeOnBenennungTeil_Reason = value
            NotifyPropertyChanged("IsChangeOnBenennungTeil_Reason")
        End Set
    End Property

    Public Property IsChangeOnSachNrMAFM As Boolean
        Get
            Return _IsChangeOnSachNrMAFM
        End Get
        Set(value As Boolean)
            _IsChangeOnSachNrMAFM = value
            NotifyPropertyChanged("IsChangeOnSachNrMAFM")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnSachNrMAFM_Reason As String
        Get
            Return _IsChangeOnSachNrMAFM_Reason
        End Get
        Set(value As String)
            _IsChangeOnSachNrMAFM_Reason = value
            NotifyPropertyChanged("IsChangeOnSachNrMAFM_Reason")
        End Set
    End Property

    ''' <summary>
    ''' This flag belongs to BenennungFM. It is separate from the flag for BenennungTeil, even
    ''' though both are name fields.
    ''' </summary>
    Public Property IsChangeOnBenennungFM As Boolean
        Get
            Return _IsChangeOnBenennungFM
        End Get
        Set(value As Boolean)
            _IsChangeOnBenennungFM = value
            NotifyPropertyChanged("IsChangeOnBenennungFM")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnBenennungFM_Reason As String
        Get
            Return _IsChangeOnBenennungFM_Reason
        End Get
        Set(value As String)
            _IsChangeOnBenennungFM_Reason = value
            NotifyPropertyChanged("IsChangeOnBenennungFM_Reason")
        End Set
    End Property

    Public Property IsChangeOnAenderungsNr As Boolean
        Get
            Return _IsChangeOnAenderungsNr
        End Get
        Set(value As Boolean)
            _IsChangeOnAenderungsNr = value
            NotifyPropertyChanged("IsChangeOnAenderungsNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnAenderungsNr_Reason As String
        Get
            Return _IsChangeOnAenderungsNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnAenderungsNr_Reason = value
            NotifyPropertyChanged("IsChangeOnAenderungsNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnAenderungsIndex As Boolean
        Get
            Return _IsChangeOnAenderungsIndex
        End Get
        Set(value As Boolean)
            _IsChangeOnAenderungsIndex = value
            NotifyPropertyChanged("IsChangeOnAenderungsIndex")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnAenderungsIndex_Reason As String
        Get
            Return _IsChangeOnAenderungsIndex_Reason
        End Get
        Set(value As String)
            _IsChangeOnAenderungsIndex_Reason = value
            NotifyPropertyChanged("IsChangeOnAenderungsIndex_Reason")
        End Set
    End Property

    Public Property IsChangeOnVersionNr As Boolean
        Get
            Return _IsChangeOnVersionNr
        End Get
        Set(value As Boolean)
            _IsChangeOnVersionNr = value
            NotifyPropertyChanged("IsChangeOnVersionNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnVersionNr_Reason As String
        Get
            Return _IsChangeOnVersionNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnVersionNr_Reason = value
            NotifyPropertyChanged("IsChangeOnVersionNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnMassart As Boolean
        Get
            Return _IsChangeOnMassart
        End Get
        Set(value As Boolean)
            _IsChangeOnMassart = value
            NotifyPropertyChanged("IsChangeOnMassart")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnMassart_Reason As String
        Get
            Return _IsChangeOnMassart_Reason
        End Get
        Set(value As String)
            _IsChangeOnMassart_Reason = value
            NotifyPropertyChanged("IsChangeOnMassart_Reason")
        End Set
    End Property

    Public Property IsChangeOnObjectCode As Boolean
        Get
            Return _IsChangeOnObjectCode
        End Get
        Set(value As Boolean)
            _IsChangeOnObjectCode = value
            NotifyPropertyChanged("IsChangeOnObjectCode")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnObjectCode_Reason As String
        Get
            Return _IsChangeOnObjectCode_Reason
        End Get
        Set(value As String)
            _IsChangeOnObjectCode_Reason = value
            NotifyPropertyChanged("IsChangeOnObjectCode_Reason")
        End Set
    End Property

    Public Property IsChangeOnLieferant As Boolean
        Get
            Return _IsChangeOnLieferant
        End Get
        Set(value As Boolean)
            _IsChangeOnLieferant = value
            NotifyPropertyChanged("IsChangeOnLieferant")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnLieferant_Reason As String
        Get
            Return _IsChangeOnLieferant_Reason
        End Get
        Set(value As String)
            _IsChangeOnLieferant_Reason = value
            NotifyPropertyChanged("IsChangeOnLieferant_Reason")
        End Set
    End Property

    ''' <summary>
    ''' This flag covers the text property LieferantNr. There is no separate flag for iLieferantNr.
    ''' </summary>
    Public Property IsChangeOnLieferantNr As Boolean
        Get
            Return _IsChangeOnLieferantNr
        End Get
        Set(value As Boolean)
            _IsChangeOnLieferantNr = value
            NotifyPropertyChanged("IsChangeOnLieferantNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnLieferantNr_Reason As String
        Get
            Return _IsChangeOnLieferantNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnLieferantNr_Reason = value
            NotifyPropertyChanged("IsChangeOnLieferantNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnWENr As Boolean
        Get
            Return _IsChangeOnWENr
        End Get
        Set(value As Boolean)
            _IsChangeOnWENr = value
            NotifyPropertyChanged("IsChangeOnWENr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnWENr_Reason As String
        Get
            Return _IsChangeOnWENr_Reason
        End Get
        Set(value As String)
            _IsChangeOnWENr_Reason = value
            NotifyPropertyChanged("IsChangeOnWENr_Reason")
        End Set
    End Property

    Public Property IsChangeOnTeileID As Boolean
        Get
            Return _IsChangeOnTeileID
        End Get
        Set(value As Boolean)
            _IsChangeOnTeileID = value
            NotifyPropertyChanged("IsChangeOnTeileID")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnTeileID_Reason As String
        Get
            Return _IsChangeOnTeileID_Reason
        End Get
        Set(value As String)
            _IsChangeOnTeileID_Reason = value
            NotifyPropertyChanged("IsChangeOnTeileID_Reason")
        End Set
    End Property

    Public Property IsChangeOnProtokollNr As Boolean
        Get
            Return _IsChangeOnProtokollNr
        End Get
        Set(value As Boolean)
            _IsChangeOnProtokollNr = value
            NotifyPropertyChanged("IsChangeOnProtokollNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnProtokollNr_Reason As String
        Get
            Return _IsChangeOnProtokollNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnProtokollNr_Reason = value
            NotifyPropertyChanged("IsChangeOnProtokollNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnAuftragsNr As Boolean
        Get
            Return _IsChangeOnAuftragsNr
        End Get
        Set(value As Boolean)
            _IsChangeOnAuftragsNr = value
            NotifyPropertyChanged("IsChangeOnAuftragsNr")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnAuftragsNr_Reason As String
        Get
            Return _IsChangeOnAuftragsNr_Reason
        End Get
        Set(value As String)
            _IsChangeOnAuftragsNr_Reason = value
            NotifyPropertyChanged("IsChangeOnAuftragsNr_Reason")
        End Set
    End Property

    Public Property IsChangeOnBaugruppe As Boolean
        Get
            Return _IsChangeOnBaugruppe
        End Get
        Set(value As Boolean)
            _IsChangeOnBaugruppe = value
            NotifyPropertyChanged("IsChangeOnBaugruppe")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnBaugruppe_Reason As String
        Get
            Return _IsChangeOnBaugruppe_Reason
        End Get
        Set(value As String)
            _IsChangeOnBaugruppe_Reason = value
            NotifyPropertyChanged("IsChangeOnBaugruppe_Reason")
        End Set
    End Property

    ''' <summary>
    ''' This flag belongs to Messgruppe, the second value on the Baugruppe row, and is separate from
    ''' the Baugruppe flag.
    ''' </summary>
    Public Property IsChangeOnMessgruppe As Boolean
        Get
            Return _IsChangeOnMessgruppe
        End Get
        Set(value As Boolean)
            _IsChangeOnMessgruppe = value
            NotifyPropertyChanged("IsChangeOnMessgruppe")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnMessgruppe_Reason As String
        Get
            Return _IsChangeOnMessgruppe_Reason
        End Get
        Set(value As String)
            _IsChangeOnMessgruppe_Reason = value
            NotifyPropertyChanged("IsChangeOnMessgruppe_Reason")
        End Set
    End Property

    Public Property IsChangeOnFertigungszustand As Boolean
        Get
            Return _IsChangeOnFertigungszustand
        End Get
        Set(value As Boolean)
            _IsChangeOnFertigungszustand = value
            NotifyPropertyChanged("IsChangeOnFertigungszustand")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnFertigungszustand_Reason As String
        Get
            Return _IsChangeOnFertigungszustand_Reason
        End Get
        Set(value As String)
            _IsChangeOnFertigungszustand_Reason = value
            NotifyPropertyChanged("IsChangeOnFertigungszustand_Reason")
        End Set
    End Property

    Public Property IsChangeOnAusstattungsvariante As Boolean
        Get
            Return _IsChangeOnAusstattungsvariante
        End Get
        Set(value As Boolean)
            _IsChangeOnAusstattungsvariante = value
            NotifyPropertyChanged("IsChangeOnAusstattungsvariante")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnAusstattungsvariante_Reason As String
        Get
            Return _IsChangeOnAusstattungsvariante_Reason
        End Get
        Set(value As String)
            _IsChangeOnAusstattungsvariante_Reason = value
            NotifyPropertyChanged("IsChangeOnAusstattungsvariante_Reason")
        End Set
    End Property

    Public Property IsChangeOnFertigungsanlagen As Boolean
        Get
            Return _IsChangeOnFertigungsanlagen
        End Get
        Set(value As Boolean)
            _IsChangeOnFertigungsanlagen = value
            NotifyPropertyChanged("IsChangeOnFertigungsanlagen")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnFertigungsanlagen_Reason As String
        Get
            Return _IsChangeOnFertigungsanlagen_Reason
        End Get
        Set(value As String)
            _IsChangeOnFertigungsanlagen_Reason = value
            NotifyPropertyChanged("IsChangeOnFertigungsanlagen_Reason")
        End Set
    End Property

    Public Property IsChangeOnNamePruefer As Boolean
        Get
            Return _IsChangeOnNamePruefer
        End Get
        Set(value As Boolean)
            _IsChangeOnNamePruefer = value
            NotifyPropertyChanged("IsChangeOnNamePruefer")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnNamePruefer_Reason As String
        Get
            Return _IsChangeOnNamePruefer_Reason
        End Get
        Set(value As String)
            _IsChangeOnNamePruefer_Reason = value
            NotifyPropertyChanged("IsChangeOnNamePruefer_Reason")
        End Set
    End Property

    Public Property IsChangeOnUserID As Boolean
        Get
            Return _IsChangeOnUserID
        End Get
        Set(value As Boolean)
            _IsChangeOnUserID = value
            NotifyPropertyChanged("IsChangeOnUserID")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnUserID_Reason As String
        Get
            Return _IsChangeOnUserID_Reason
        End Get
        Set(value As String)
            _IsChangeOnUserID_Reason = value
            NotifyPropertyChanged("IsChangeOnUserID_Reason")
        End Set
    End Property

    Public Property IsChangeOnTelefon As Boolean
        Get
            Return _IsChangeOnTelefon
        End Get
        Set(value As Boolean)
            _IsChangeOnTelefon = value
            NotifyPropertyChanged("IsChangeOnTelefon")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnTelefon_Reason As String
        Get
            Return _IsChangeOnTelefon_Reason
        End Get
        Set(value As String)
            _IsChangeOnTelefon_Reason = value
            NotifyPropertyChanged("IsChangeOnTelefon_Reason")
        End Set
    End Property

    Public Property IsChangeOnAbteilung As Boolean
        Get
            Return _IsChangeOnAbteilung
        End Get
        Set(value As Boolean)
            _IsChangeOnAbteilung = value
            NotifyPropertyChanged("IsChangeOnAbteilung")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnAbteilung_Reason As String
        Get
            Return _IsChangeOnAbteilung_Reason
        End Get
        Set(value As String)
            _IsChangeOnAbteilung_Reason = value
            NotifyPropertyChanged("IsChangeOnAbteilung_Reason")
        End Set
    End Property

    Public Property IsChangeOnDatum As Boolean
        Get
            Return _IsChangeOnDatum
        End Get
        Set(value As Boolean)
            _IsChangeOnDatum = value
            NotifyPropertyChanged("IsChangeOnDatum")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnDatum_Reason As String
        Get
            Return _IsChangeOnDatum_Reason
        End Get
        Set(value As String)
            _IsChangeOnDatum_Reason = value
            NotifyPropertyChanged("IsChangeOnDatum_Reason")
        End Set
    End Property

    ''' <summary>
    ''' This is the last of the 28 flags. A flag counts toward IsChangeOnHeader only if it appears
    ''' in the Get_IsChangeStatus condition, and it is cleared only if Reset_IsChangeStatus lists
    ''' it.
    ''' </summary>
    Public Property IsChangeOnUhrzeit As Boolean
        Get
            Return _IsChangeOnUhrzeit
        End Get
        Set(value As Boolean)
            _IsChangeOnUhrzeit = value
            NotifyPropertyChanged("IsChangeOnUhrzeit")
            NotifyPropertyChanged("IsChangeOnHeader")
        End Set
    End Property
    Public Property IsChangeOnUhrzeit_Reason As String
        Get
            Return _IsChangeOnUhrzeit_Reason
        End Get
        Set(value As String)
            _IsChangeOnUhrzeit_Reason = value
            NotifyPropertyChanged("IsChangeOnUhrzeit_Reason")
        End Set
    End Property

    ''' <summary>
    ''' Clears all 28 flags to False and all reasons to String.Empty through the properties, so
    ''' every step raises its notices: 28 IsChangeOnHeader notices plus one per flag and one per
    ''' reason, 84 in total. Returns True once everything is cleared. If a handler throws during a
    ''' notice, the flags not yet reached keep their values, a warning box is shown and False is
    ''' returned.
    ''' </summary>
    Public Function Reset_IsChangeStatus() As Boolean

        ' Preset, so the function returns False whenever it leaves through the catch.
        Reset_IsChangeStatus = False

        Try
            IsChangeOnTyp = False
            IsChangeOnTyp_Reason = String.Empty
            IsChangeOnStichwort = False
            IsChangeOnStichwort_Reason = String.Empty
            IsChangeOnSachNr = False
            IsChangeOnSachNr_Reason = String.Empty
            IsChangeOnBenennungTeil = False
            IsChangeOnBenennungTeil_Reason = String.Empty
            IsChangeOnSachNrMAFM = False
            IsChangeOnSachNrMAFM_Reason = String.Empty
            IsChangeOnBenennungFM = False
            IsChangeOnBenennungFM_Reason = String.Empty
            IsChangeOnAenderungsNr = False
            IsChangeOnAenderungsNr_Reason = String.Empty
            IsChangeOnAenderungsIndex = False
            IsChangeOnAenderungsIndex_Reason = String.Empty
            IsChangeOnVersionNr = False
            IsChangeOnVersionNr_Reason = String.Empty
            IsChangeOnMassart = False
            IsChangeOnMassart_Reason = String.Empty
            IsChangeOnObjectCode = False
            IsChangeOnObjectCode_Reason = String.Empty
            IsChangeOnLieferant = False
            IsChangeOnLieferant_Reason = String.Empty
            IsChangeOnLieferantNr = False
            IsChangeOnLieferantNr_Reason = String.Empty
            IsChangeOnWENr = False
            IsChangeOnWENr_Reason = String.Empty
            IsChangeOnTeileID = False
            IsChangeOnTeileID_Reason = String.Empty
            IsChangeOnProtokollNr = False
            IsChangeOnProtokollNr_Reason = String.Empty
            IsChangeOnAuftragsNr = False
            IsChangeOnAuftragsNr_Reason = String.Empty
            IsChangeOnBaugruppe = False
            IsChangeOnBaugruppe_Reason = String.Empty
            IsChangeOnMessgruppe = False
            IsChangeOnMessgruppe_Reason = String.Empty
            IsChangeOnFertigungszustand = False
            IsChangeOnFertigungszustand_Reason = String.Empty
            IsChangeOnAusstattungsvariante = False
            IsChangeOnAusstattungsvariante_Reason = String.Empty
            IsChangeOnFertigungsanlagen = False
            IsChangeOnFertigungsanlagen_Reason = String.Empty
            IsChangeOnNamePruefer = False
            IsChangeOnNamePruefer_Reason = String.Empty
            IsChangeOnUserID = False
            IsChangeOnUserID_Reason = String.Empty
            IsChangeOnTelefon = False
            IsChangeOnTelefon_Reason = String.Empty
            IsChangeOnAbteilung = False
            IsChangeOnAbteilung_Reason = String.Empty
            IsChangeOnDatum = False
            IsChangeOnDatum_Reason = String.Empty
            IsChangeOnUhrzeit = False
            IsChangeOnUhrzeit_Reason = String.Empty

            Return True

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Reset_IsChangeStatus()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function

    ''' <summary>
    ''' Returns True if at least one flag is set. OrElse stops at the first True, so the order only
    ''' changes how many flags are read, not the result. When every flag is False, the preset False
    ''' is returned.
    ''' </summary>
    Public Function Get_IsChangeStatus() As Boolean

        Get_IsChangeStatus = False

        Try
            If IsChangeOnTyp OrElse IsChangeOnStichwort OrElse IsChangeOnSachNr OrElse IsChangeOnBenennungTeil OrElse IsChangeOnSachNrMAFM OrElse
               IsChangeOnBenennungFM OrElse IsChangeOnAenderungsNr OrElse IsChangeOnAenderungsIndex OrElse IsChangeOnVersionNr OrElse IsChangeOnMassart OrElse
               IsChangeOnObjectCode OrElse IsChangeOnLieferant OrElse IsChangeOnLieferantNr OrElse IsChangeOnWENr OrElse IsChangeOnTeileID OrElse
               IsChangeOnProtokollNr OrElse IsChangeOnAuftragsNr OrElse IsChangeOnBaugruppe OrElse IsChangeOnMessgruppe OrElse IsChangeOnFertigungszustand OrElse
               IsChangeOnAusstattungsvariante OrElse IsChangeOnFertigungsanlagen OrElse IsChangeOnNamePruefer OrElse IsChangeOnUserID OrElse IsChangeOnTelefon OrElse
               IsChangeOnAbteilung OrElse IsChangeOnDatum OrElse IsChangeOnUhrzeit Then

                Return True
            End If

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Get_IsChangeStatus()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function
#End Region 'IsChange

#Region "Functions"
    ''' <summary>
    ''' Rebuilds the 22 text rows from the current property values, stores them in Header in place
    ''' of the previous list, and returns that same list. Each data row is at least 62 characters
    ''' wide: 19 for the label plus either 43 for a single value, or 16 + 16 + 11 for a value, a
    ''' second label and a second value. PadRight never truncates, so a value longer than its width
    ''' widens the row and moves the second value away from column 52, where the list constructor
    ''' reads it.
    ''' </summary>
    Public Function Create_Header() As List(Of String)

        ' Preset to an empty list. If a property is Nothing, PadRight throws, and the caller gets
        ' this empty list while Header keeps the rows added before the failure.
        Create_Header = New List(Of String)

        ' Rows are added in the order the list constructor expects: index 0 is row 01, so row 03
        ' lands at index 2, which the parser handles in Case 2. Example for row 03 with Typ "A12"
        ' and Stichwort "K1": "Typ" plus 16 spaces, "A12" plus 13 spaces, "Stichwort" plus 7
        ' spaces, then "K1" plus 9 spaces, giving 62 characters with "A12" at column 20 and "K1"
        ' at column 52.
        Try
            ' Create Row...
            Header = New List(Of String)

            ' [ Row: 01 ]
            Header.Add(" B M W M E S S  -   Verwaltung u. Auswertung von Messdaten")
            ' [ Row: 02 ]
            Header.Add("*************************************************************")
            ' [ Row: 03 ]
            Header.Add("Typ".PadRight(19, " "c) + Typ.PadRight(16, " "c) + "Stichwort".PadRight(16, " "c) + Stichwort.PadRight(11, " "c))
            ' [ Row: 04 ]
            Header.Add("Sach-Nr. Teil".PadRight(19, " "c) + SachNrTeil.PadRight(7, " "c) + String.Empty.PadRight(36, " "c))
            ' [ Row: 05 ]
            Header.Add("Benennung Teil".PadRight(19, " "c) + BenennungTeil.PadRight(43, " "c))
            ' [ Row: 06 ]
            Header.Add("Sach-Nr. MA/FM".PadRight(19, " "c) + SachNrMAFM.PadRight(43, " "c))
            ' [ Row: 07 ]
            Header.Add("Benennung FM".PadRight(19, " "c) + BenennungFM.PadRight(43, " "c))
            ' [ Row: 08 ]
            Header.Add("Aenderungs-Nr.".PadRight(19, " "c) + AenderungsNr.PadRight(16, " "c) + "Aend.-Index".PadRight(16, " "c) + AenderungsIndex.PadRight(11, " "c))
            ' [ Row: 09 ]
            Header.Add("Versions-Nr.".PadRight(19, " "c) + VersionNr.PadRight(43, " "c))
            ' [ Row: 10 ]
            Header.Add("Massart".PadRight(19, " "c) + Massart.PadRight(16, " "c) + "Object-Code".PadRight(16, " "c) + ObjectCode.PadRight(11, " "c))
            ' [ Row: 11 ]
            Header.Add("Lieferant".PadRight(19, " "c) + Lieferant.PadRight(43, " "c))
            ' [ Row: 12 ]
            Header.Add("LieferantenNr.".PadRight(19, " "c) + LieferantNr.PadRight(16, " "c) + "WE-Nr.".PadRight(16, " "c) + WENr.PadRight(11, " "c))
            ' [ Row: 13 ]
            Header.Add("Teile-ID".PadRight(19, " "c) + TeileID.PadRight(43, " "c))
            ' [ Row: 14 ]
            Header.Add("Protokollnummer".PadRight(19, " "c) + ProtokollNr.PadRight(16, " "c) + "Auftragsnummer".PadRight(16, " "c) + AuftragsNr.PadRight(11, " "c))
            ' [ Row: 15 ]
            Header.Add("Baugruppe".PadRight(19, " "c) + Baugruppe.PadRight(16, " "c) + "Messgruppe".PadRight(16, " "c) + Messgruppe.PadRight(11, " "c))
            ' [ Row: 16 ]
            Header.Add("Fertigungszustand".PadRight(19, " "c) + Fertigungszustand.PadRight(16, " "c) + "Ausstattung".PadRight(16, " "c) + Ausstattungsvariante.PadRight(11, " "c))
            ' [ Row: 17 ]
            Header.Add("Fertigungsanlagen".PadRight(19, " "c) + Fertigungsanlagen.PadRight(43, " "c))
            ' [ Row: 18 ]
            Header.Add("Name Pruefer".PadRight(19, " "c) + NamePruefer.PadRight(32, " "c) + UserID.PadRight(11, " "c))
            ' [ Row: 19 ]
            Header.Add("Telefon".PadRight(19, " "c) + Telefon.PadRight(16, " "c) + "Abteilung".PadRight(16, " "c) + Abteilung.PadRight(11, " "c))
            ' [ Row: 20 ]
            Header.Add("Datum".PadRight(19, " "c) + Datum.PadRight(16, " "c) + "Uhrzeit".PadRight(16, " "c) + Uhrzeit.PadRight(11, " "c))
            ' [ Row: 21 ]
            Header.Add("*************************************************************")
            ' [ Row: 22 ]
            Header.Add("$$")

            ' The returned list is the same object now held in Header, so later edits to it also
            ' change Header.
            Return Header

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Create_Header()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function

    ''' <summary>
    ''' Shared: reads raw header text from a PCDLRN part program, starting at the command after Cmd,
    ''' without touching any instance. The list constructor parses the result only when it holds
    ''' more than 20 lines. Prefixed comments are collected in program order, so the rows must
    ''' appear in the program in the order Create_Header writes them.
    ''' </summary>
    Public Shared Function Read_HeaderFromPP(ByVal Cmd As PCDLRN.Command) As List(Of String)

        ' Lines are added to this preset list directly, so after an exception the lines collected
        ' so far are returned.
        Read_HeaderFromPP = New List(Of String)

        Try
            ' Coll counts loop passes and caps the scan at 100 commands. A program without the end
            ' marker therefore stops after 100 commands rather than running to its end.
            Dim Coll As Integer = 0

            Do

                Coll += 1

                ' Next is called before the first check, so the command passed in is never
                ' examined itself. The loop re-reads Cmd after each call, relying on Next to move
                ' Cmd to the following command, and the caller's Cmd is left wherever the scan
                ' stopped. An exception from Next ends the scan.
                Try
                    ' --- Get next Command ---
                    CType(Cmd, PCDLRN.ICommand).Next()

                Catch ex As Exception
                    ' --- End Of Program reached ---
                    Exit Do

                End Try

                ' Only comment commands are examined, and only the first line of each comment,
                ' through GetLine(1).
                If CType(Cmd, PCDLRN.ICommand).IsComment Then
                    ' The end-marker ID check runs only after the current command has been
                    ' handled, so a prefixed comment on the end-marker command itself is still
                    ' added.
                    Dim sLine As String = CType(CType(Cmd, PCDLRN.ICommand).CommentCommand, PCDLRN.IComment).GetLine(1)

                    ' The prefix is 16 characters long: the 12-character tag, two spaces, a colon
                    ' and a space. The substring keeps everything after it, so "IXVIVAN-MESS  :
                    ' Typ" gives "Typ". A comment whose spacing differs from this prefix is
                    ' skipped.
                    If sLine.StartsWith("IXVIVAN-MESS  : ") Then

                        ' ----------------------------------
                        Dim Ms As String = sLine.Substring(16, (sLine.Length) - 16)
                        ' ----------------------------------
                        Read_HeaderFromPP.Add(Ms)
                        ' ----------------------------------

                    End If

                End If

                ' --- Exit Loop ?  ---
            Loop Until CType(Cmd, PCDLRN.ICommand).ID = "BMWMESS_KOPFDATEN_E" OrElse Coll = 100

        Catch ex As Exception
            ' An error from the command API outside the Next call lands here; the lines already
            ' collected are still returned.
            Windows.MessageBox.Show(ex.Message, "IXVIVANMessKopfdaten - Read_HeaderFromPP()", MessageBoxButton.OK, MessageBoxImage.Warning)

        End Try

    End Function
#End Region 'Functions
End Class
End Namespace
