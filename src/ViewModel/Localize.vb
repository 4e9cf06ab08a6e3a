' Supplies translated user-interface text to the view models, grouped by kind: tool tips, headers,
' document titles, messages, status-bar messages, buttons and menu items. Localize builds one
' object of each group from the same language code and hands them out through properties.
' Localize_Buttons, Localize_DocumentTitle, Localize_Header and Localize_MenuItems keep that code.
' On every property read they call StringRes.Read_ResX with it and a fixed resource key, so
' nothing is cached. Localize_Feature instead holds a ViewModel_Workspace and reads the language
' from its VM_Settings on each access; part of its text is copied from, or forwarded to, the
' workspace's Localize.ToolTip, so that Localize must exist before a Localize_Feature is built.
Option Explicit On
Option Strict On


Namespace ViewModel
    ''' <summary>
    ''' The shown group classes fix their language when they are built. To change language, build a
    ''' new Localize or replace groups through the setters. Localize raises no change notification,
    ''' so views bound to a replaced group are not told about it.
    ''' </summary>
    Public Class Localize

        ''' <summary>
        ''' Backing fields for the group properties. The constructor fills all eight from one
        ''' language code; afterwards they change only through the setters or a subclass.
        ''' </summary>
        Protected _Text As Localize_Text
        Protected _ToolTips As Localize_ToolTips
        Protected _Header As Localize_Header
        Protected _DocumentTitle As Localize_DocumentTitle
        Protected _Messages As Localize_Messages
        Protected _StatusBarMessages As Localize_StatusBarMessages
        Protected _Buttons As Localize_Buttons
        Protected _MenuItems As Localize_MenuItems

        'Constructor
        Sub New(ByVal SelectedLanguage As String)

            ' SelectedLanguage is passed on unchanged and unchecked, so whatever code arrives is
            ' first used when a group property calls StringRes.Read_ResX.
            _ToolTips = New Localize_ToolTips(SelectedLanguage)
            _Header = New Localize_Header(SelectedLanguage)
            _DocumentTitle = New Localize_DocumentTitle(SelectedLanguage)
            _Messages = New Localize_Messages(SelectedLanguage)
            _StatusBarMessages = New Localize_StatusBarMessages(SelectedLanguage)
            _Buttons = New Localize_Buttons(SelectedLanguage)
            _MenuItems = New Localize_MenuItems(SelectedLanguage)

            _Text = New Localize_Text(SelectedLanguage)

        End Sub

        Public Property Text As Localize_Text
            Get
                Return Me._Text
            End Get
            Set(value As Localize_Text)
                _Text = value
            End Set
        End Property

        ''' <summary>
        ''' Named ToolTip although the field and type are plural. Localize_Feature reads
        ''' MarkFeatureToWrite, OpenSKLabelDialog, MarkFeatureToMap, DeletionCandidate and
        ''' MappingCandidate through this property.
        ''' </summary>
        Public Property ToolTip As Localize_ToolTips
            Get
                Return Me._ToolTips
            End Get
            Set(value As Localize_ToolTips)
                _ToolTips = value
            End Set
        End Property

        Public Property Header As Localize_Header
            Get
                Return Me._Header
            End Get
            Set(value As Localize_Header)
                _Header = value
            End Set
        End Property

        ''' <summary>
        ''' ViewModel_ErrorWarningMessages takes its pane title from
        ''' DocumentTitle.Title_ErrorWarningMessages through this property.
        ''' </summary>
        Public Property DocumentTitle As Localize_DocumentTitle
            Get
                Return Me._DocumentTitle
            End Get
            Set(value As Localize_DocumentTitle)
                _DocumentTitle = value
            End Set
        End Property
        ''' <summary>
        ''' Übersetzte Benutzertexte
        ''' </summary>
        Public Property Messages As Localize_Messages
            Get
                Return Me._Messages
            End Get
            Set(value As Localize_Messages)
                _Messages = value
            End Set
        End Property

        Public Property StatusBarMessages As Localize_StatusBarMessages
            Get
                Return Me._StatusBarMessages
            End Get
            Set(value As Localize_StatusBarMessages)
                _StatusBarMessages = value
            End Set
        End Property

        Public Property Buttons As Localize_Buttons
            Get
                Return Me._Buttons
            End Get
            Set(value As Localize_Buttons)
                _Buttons = value
            End Set
        End Property

        Public Property MenuItems As Localize_MenuItems
            Get
                Return Me._MenuItems
            End Get
            Set(value As Localize_MenuItems)
                _MenuItems = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Button captions for the language fixed at construction; the text is looked up again on every
    ''' read instead of being cached.
    ''' </summary>
    Public Class Localize_Buttons
        ''' <summary>
        ''' Only the constructor assigns this in the shown code; every getter of the class passes it
        ''' as the language argument.
        ''' </summary>
        Protected i_sLanguage As String

        'Constructor
        Sub New(ByVal SelectedLanguage As String)
            i_sLanguage = SelectedLanguage
        End Sub

        Public ReadOnly Property SchreibeISTDatei As String
            Get
                ' The caption comes from the resource key StatusBarMessage_SchreibeISTDatei, so
                ' editing that entry changes this button text and every other text that uses the
                ' same key.
                Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_SchreibeISTDatei")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Titles for dock panes, documents and the main window. Keys have the form element name plus
    ''' .Title, except ISTDateiSchreiben, which reads DockableContent_Kopfdaten.ISTDateiSchreiben.
    ''' </summary>
    Public Class Localize_DocumentTitle
        Protected i_sLanguage As String

        Sub New(SelectedLanguage As String)

            i_sLanguage = SelectedLanguage

        End Sub

        ''' <summary>
        ''' Benutzertext for DocumentTitle "MainWindow"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property MainWindow As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MainWindow.Title")
            End Get
        End Property

        ''' <summary>
        ''' Benutzertext for DocumentTitle "Properties"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property Properties As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "LayoutAnchorable_Properties.Title")
            End Get
        End Property

        ''' <summary>
        ''' Benutzertext for DocumentTitle "ErrorWarningMessages"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property Title_ErrorWarningMessages As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "LayoutAnchorable_ErrorWarningMessages.Title")
            End Get
        End Property

        ''' <summary>
        ''' Benutzertext for DocumentTitle "OrderedByGroupedLists"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property OrderedByGroupedLists As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "LayoutDocument_OrderedByGroupedLists.Title")
            End Get
        End Property

        ''' <summary>
        ''' Benutzertext for DocumentTitle "Features"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property Features As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "LayoutDocument_Features.Title")
            End Get
        End Property


        ''' <summary>
        ''' Benutzertext for DocumentTitle "Kopfdaten"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property Kopfdaten As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "DockableContent_Kopfdaten.Title")
            End Get
        End Property


        ''' <summary>
        ''' Benutzertext for DocumentTitle "ISTDateiSchreiben"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property ISTDateiSchreiben As String
            Get
                ' Shares the DockableContent_Kopfdaten prefix with Kopfdaten but reads a separate
                ' key, so the two texts are maintained independently.
                Return StringRes.Read_ResX(i_sLanguage, "DockableContent_Kopfdaten.ISTDateiSchreiben")
            End Get
        End Property


        ''' <summary>
        ''' Benutzertext for DocumentTitle "Eigenschaften"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property Eigenschaften As String
            Get
                ' Properties and Eigenschaften read different keys,
                ' LayoutAnchorable_Properties.Title and DockableContent_Properties.Title, so they
                ' can return different texts for the same language.
                Return StringRes.Read_ResX(i_sLanguage, "DockableContent_Properties.Title")
            End Get
        End Property


        ''' <summary>
        ''' Benutzertext for DocumentTitle "StrukturMappen"
        ''' Readonly
        ''' </summary>
        Public ReadOnly Property StrukturMappen As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "DockableContent_StrukturMappen.Title")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Texts for the feature views. This class is tied to a workspace rather than a fixed language:
    ''' most getters pass _VM_Workspace.VM_Settings.SelectedLanguage to StringRes.Read_ResX on every
    ''' read, so a language change in the settings appears on the next read.
    ''' </summary>
    Public Class Localize_Feature
        Protected _VM_Workspace As ViewModel_Workspace
        ''' <summary>
        ''' Holds a copy taken in the constructor, not a live link to the tool-tip group.
        ''' </summary>
        Protected _MarkFeatureToWrite As String

        ''' <summary>
        ''' Replacing the workspace redirects the live getters. MarkFeatureToWrite and
        ''' Tooltip_OpenSKLabelDialog keep the values copied from the old workspace, and no change
        ''' notification is raised.
        ''' </summary>
        Public Property VM_Workspace As ViewModel_Workspace
            Get
                Return Me._VM_Workspace
            End Get
            Set(value As ViewModel_Workspace)
                _VM_Workspace = value
            End Set
        End Property


        ''' <summary>
        ''' The workspace's Localize and its ToolTip group must already exist, because both are read
        ''' immediately. A Nothing workspace fails at the first dereference. The ByRef argument is
        ''' only read and stored.
        ''' </summary>
        Sub New(ByRef VM_Workspace As ViewModel_Workspace)

            _VM_Workspace = VM_Workspace

            ' These two texts are copied once. MarkFeatureToMap, DeletionCandidate and
            ' MappingCandidate forward to the tool-tip group on each read, so the copies keep the
            ' old text if that group is later swapped.
            MarkFeatureToWrite = VM_Workspace.Localize.ToolTip.MarkFeatureToWrite
            Tooltip_OpenSKLabelDialog = VM_Workspace.Localize.ToolTip.OpenSKLabelDialog

        End Sub

        Public ReadOnly Property ButtonReset_ToolTip As String
            Get
                ' Like every language-dependent getter here, this reads SelectedLanguage from the
                ' workspace settings on each call, so VM_Settings must be set before any of them
                ' is read.
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "ButtonReset.ToolTip")
            End Get
        End Property

        Public Property TextBlock_ProzentKommentar_Text As String
            Get
                ' The empty setter discards any assigned value and the getter keeps recomputing.
                ' For a resource text T this returns "% T".
                Return "% " & StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Kommentar.Text")
            End Get
            Set(value As String)
                'Notwendig für die Expander im DET
            End Set
        End Property

        Public Property TextBlock_SlashKommentar_Text As String
            Get
                ' Same pattern with a "/ " prefix. All three Kommentar properties read
                ' TextBlock_Kommentar.Text, so they differ only in the prefix.
                Return "/ " & StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Kommentar.Text")
            End Get
            Set(value As String)
                'Notwendig für die Expander im DET
            End Set
        End Property

        Public Property TextBlock_Kommentar_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Kommentar.Text")
            End Get
            Set(value As String)
                'Notwendig für die Expander im DET
            End Set
        End Property

        Public ReadOnly Property TextBlock_Länge_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Länge.Text")
            End Get
        End Property

        Public ReadOnly Property TextBlock_Breite_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Breite.Text")
            End Get
        End Property


        Public ReadOnly Property TextBlock_Rundheit_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Rundheit.Text")
            End Get
        End Property

        Public ReadOnly Property TextBlock_Zylinderform_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Zylinderform.Text")
            End Get
        End Property

        Public ReadOnly Property TextBlock_PositionToleranz_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_PositionToleranz.Text")
            End Get
        End Property

        Public ReadOnly Property TextBlock_Konzentrizität_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Konzentrizität.Text")
            End Get
        End Property

        ''' <summary>
        ''' The number is appended after a space and is not localized: a resource text M gives "M
        ''' 121". The 122 variant differs only in the number.
        ''' </summary>
        Public ReadOnly Property TextBlock_Messpunkt_121_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Messpunkt.Text") & " 121"
            End Get
        End Property

        Public ReadOnly Property TextBlock_Messpunkt_122_Text As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "TextBlock_Messpunkt.Text") & " 122"
            End Get
        End Property

        ''' <summary>
        ''' Expander headers read keys ending in .Header, while the TextBlock texts read keys ending
        ''' in .Text.
        ''' </summary>
        Public ReadOnly Property Expander_Merkmal_Header As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Expander_Merkmal.Header")
            End Get
        End Property

        Public ReadOnly Property Expander_SOLDefinition_Header As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Expander_SOLDefinition.Header")
            End Get
        End Property

        Public ReadOnly Property Expander_ReferencedDimensions_Header As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Expander_ReferencedDimensions.Header")
            End Get
        End Property


        Public ReadOnly Property Message_FeatureLabelFehlt As String
            Get
                ' The two resources are joined with no separator, so any space or break between
                ' them must be part of the resource texts.
                Dim sMessage As String = StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Message_LabelFehlt.String")
                sMessage &= StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Message_FehlerStrukturierungMesselement.String")
                Return sMessage
            End Get
        End Property

        Public ReadOnly Property Message_HeaderLabelFehlt As String
            Get
                Dim sMessage As String = StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Message_LabelFehlt.String")
                ' Same first resource as Message_FeatureLabelFehlt; only the second part differs,
                ' and it is joined the same way.
                sMessage &= StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Message_FehlerStrukturierungKopfdaten.String")
                Return sMessage
            End Get
        End Property


        Public ReadOnly Property Messelement As String
            Get
                ' Messelement, Merkmal, MerkmalFehlt and MerkmalachseFehlt come straight from
                ' Tooltip_ resources on each read, unlike the three candidate texts at the end,
                ' which come from the workspace's tool-tip group.
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Tooltip_Messelement.String")
            End Get
        End Property

        Public ReadOnly Property Merkmal As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Tooltip_Merkmal.String")
            End Get
        End Property

        Public ReadOnly Property MerkmalFehlt As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Tooltip_MerkmalFehlt.String")
            End Get
        End Property

        Public ReadOnly Property MerkmalachseFehlt As String
            Get
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "Tooltip_MerkmalachseFehlt.String")
            End Get
        End Property

        Public ReadOnly Property Achse As String
            Get
                ' Reuses the key ChangeManager_Axis.ToolTip, so it shows the same text as any
                ' other element bound to that key.
                Return StringRes.Read_ResX(_VM_Workspace.VM_Settings.SelectedLanguage, "ChangeManager_Axis.ToolTip")
            End Get
        End Property

        ''' <summary>
        ''' Assigned in the constructor from the tool-tip group; it is writable afterwards but
        ''' raises no change notification.
        ''' </summary>
        Public Property Tooltip_OpenSKLabelDialog As String

        Public Property MarkFeatureToWrite As String
            Get
                Return _MarkFeatureToWrite
            End Get
            Set(value As String)
                _MarkFeatureToWrite = value
            End Set
        End Property

        Public ReadOnly Property MarkFeatureToMap As String
            Get
                ' Reads through the workspace's current Localize each time, so it follows a
                ' replaced Localize or ToolTip group.
                Return _VM_Workspace.Localize.ToolTip.MarkFeatureToMap
            End Get

        End Property

        Public ReadOnly Property DeletionCandidate As String
            Get
                Return _VM_Workspace.Localize.ToolTip.DeletionCandidate
            End Get
        End Property

        Public ReadOnly Property MappingCandidate As String
            Get
                Return _VM_Workspace.Localize.ToolTip.MappingCandidate
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Menu-item and grid-column header texts for the language fixed at construction.
    ''' </summary>
    Public Class Localize_Header
        Protected i_sLanguage As String

        Sub New(ByVal SelectedLanguage As String)
            i_sLanguage = SelectedLanguage
        End Sub

        Public ReadOnly Property VerifyMarkedFeatures As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_VerifyMarkedFeatures.Header")
            End Get
        End Property

        Public ReadOnly Property Datei As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_Datei.Header")
            End Get
        End Property


        Public ReadOnly Property ImportSOL As String
            Get
                ' Appends "..." with no space: a resource text X gives "X...". IPD_Datei appends "
                ' ..." and gives "X ...".
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_ImportSOL.Header") & "..."
            End Get
        End Property


        Public ReadOnly Property ExportIST As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_ExportIST.Header") & "..."
            End Get
        End Property

        Public ReadOnly Property Beenden As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_Beenden.Header")
            End Get
        End Property

        Public ReadOnly Property Ansicht As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_Ansicht.Header")
            End Get
        End Property

        Public ReadOnly Property Einstellungen As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_Einstellungen.Header")
            End Get
        End Property


        Public ReadOnly Property IPD_Datei As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "MenuItem_IPD_Datei.Header") & " ..."
            End Get
        End Property

        Public ReadOnly Property Einzelteil As String
            Get
                ' Einzelteil reads the key GridViewColumn_SNR.Header, not a key named after
                ' itself; Region and Bereich also read GridViewColumn_ keys.
                Return StringRes.Read_ResX(i_sLanguage, "GridViewColumn_SNR.Header")
            End Get
        End Property

        Public ReadOnly Property Region As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "GridViewColumn_Region.Header")
            End Get
        End Property


        Public ReadOnly Property Bereich As String
            Get
                Return StringRes.Read_ResX(i_sLanguage, "GridViewColumn_Bereich.Header")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Menu texts for a fixed language. The four Gruppen entries read keys ending in .Text, and the
    ''' remaining entries read keys ending in .Header.
    ''' </summary>
    Public Class Localize_MenuItems

        ''' <summary>
        ''' Same role as i_sLanguage in the other groups, under a different name.
        ''' </summary>
        Protected sLanguage As String

        'Constructor
        Sub New(ByVal SelectedLanguage As String)
            sLanguage = SelectedLanguage
        End Sub

        Public ReadOnly Property GruppenErstellen As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_GruppenErstellen.Text")
            End Get
        End Property

        Public ReadOnly Property GruppenEntfernen As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_GruppenEntfernen.Text")
            End Get
        End Property

        Public ReadOnly Property GruppenÖffnen As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_GruppenÖffnen.Text")
            End Get
        End Property

        Public ReadOnly Property GruppenSchliessen As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_GruppenSchliessen.Text")
            End Get
        End Property

        Public ReadOnly Property ImportRecent_Header As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_ImportRecent.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenFile As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_OpenFile.Header")
            End Get
        End Property


        Public ReadOnly Property MenuItem_OpenFolder As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_OpenFolder.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_Logfile As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_Logfile.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenLogfile As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_OpenLogfile.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenLogfileFolder As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_OpenLogfileFolder.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_OpenSettingsFolder As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_OpenSettingsFolder.Header")
            End Get
        End Property

        Public ReadOnly Property MenuItem_LicenseInfo As String
            Get
                Return StringRes.Read_ResX(sLanguage, "MenuItem_LicenseInfo.Header")
            End Get
        End Property
    End Class

End Namespace
