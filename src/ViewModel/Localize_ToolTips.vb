' Supplies tooltip texts in the language chosen at construction. Every property calls
' StringRes.Read_ResX with that language and a fixed key on each read, so nothing is cached. Most
' keys are "Button_" names ending in ".ToolTipText". Some carry another prefix or none, and the
' last six end in ".ToolTip" instead. A renamed resource entry therefore has to match these
' literal strings exactly.
Namespace ViewModel
Public Class Localize_ToolTips

    Public Sub New(SelectedLanguage As String)

        i_sLanguage = SelectedLanguage

    End Sub

    ''' <summary>
    ''' Language identifier passed with each lookup; the constructor is the only place in this class
    ''' that sets it.
    ''' </summary>
    Protected i_sLanguage As String

    Public ReadOnly Property SOLDateiEinlesen As String
        Get
            ' Key pattern used by most buttons: "Button_" plus a name plus ".ToolTipText".
            Return StringRes.Read_ResX(i_sLanguage, "Button_SOLDateiEinlesen.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property AddGroupCommands As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_AddGroupCommands.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property DeleteAllGroupCommands As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_DeleteAllGroupCommands.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ExpandAllGroupCommands As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_ExpandAllGroupCommands.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property CollapseAllGroupCommands As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_CollapseAllGroupCommands.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property AutomationImportToPCD As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_AutomationImportToPCD.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property SelectByLikeOperator As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_SelectByLikeOperator.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property VerifyTheSelectedFeatures As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_VerifyTheSelectedFeatures.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ChangeManagerVerify As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_ChangeManagerVerify.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ChangeManagerUpdate As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_ChangeManagerUpdate.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property PCDVisible As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_PCDVisible.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property AuswahlISTDatei As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_AuswahlISTDatei.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property Header_UserID As String
        Get
            ' Key starts with "Header_" rather than "Button_", but keeps the ".ToolTipText"
            ' suffix.
            Return StringRes.Read_ResX(i_sLanguage, "Header_UserID.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property OpenSKLabelDialog As String
        Get
            ' Key has no prefix, only the ".ToolTipText" suffix.
            Return StringRes.Read_ResX(i_sLanguage, "OpenSKLabelDialog.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property KopfdatenAusMessprogramm As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_KopfdatenAusMessprogramm.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property StrukturMappen As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_StrukturMappen.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property AutoMappen_PunktNummer As String
        Get
            ' The key reads "AutoMappenPunktnummer", which differs from the property name, so a
            ' search for the property name will not find the resource entry.
            Return StringRes.Read_ResX(i_sLanguage, "Button_AutoMappenPunktnummer.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property AutoMappen_FeatureByPunktNummer As String
        Get
            ' Here too the key is written without the underscore of the property name.
            Return StringRes.Read_ResX(i_sLanguage, "Button_AutoMappenFeatureByPunktNummer.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property UpdatePPWithMappedFeatures As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Button_UpdatePPWithMappedFeatures.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property MarkFeatureToWrite As String
        Get
            ' Checkbox tooltips use the "CheckBox_" prefix instead of "Button_".
            Return StringRes.Read_ResX(i_sLanguage, "CheckBox_MarkFeatureToWrite.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property MarkFeatureToMap As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "CheckBox_MarkFeatureToMap.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property DeletionCandidate As String
        Get
            ' DeletionCandidate, MappingCandidate, MappedByCoordinates and MappedByPunktnummer all
            ' use bare keys with only the ".ToolTipText" suffix.
            Return StringRes.Read_ResX(i_sLanguage, "DeletionCandidate.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property MappingCandidate As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "MappingCandidate.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property MappedByCoordinates As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "MappedByCoordinates.ToolTipText")

        End Get
    End Property
    Public ReadOnly Property MappedByPunktnummer As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "MappedByPunktnummer.ToolTipText")
        End Get
    End Property

    Public ReadOnly Property CommentlineIsMissingInPartProgramm As String
        Get
            ' The key repeats the spelling "PartProgramm" exactly as the property name does.
            Return StringRes.Read_ResX(i_sLanguage, "CommentlineIsMissingInPartProgramm.ToolTipText")
        End Get
    End Property
    ''' <summary>
    ''' Declared As Object although the lookup result is a string. Code that needs a String has to
    ''' convert it, while a binding still shows the text.
    ''' </summary>
    Public ReadOnly Property WritePOVectorPoints As Object
        Get
            Return StringRes.Read_ResX(i_sLanguage, "WritePOVectorPoints.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ImportSOL As String
        Get
            ' ImportSOL and ExportIST use bare keys with the ".ToolTipText" suffix.
            Return StringRes.Read_ResX(i_sLanguage, "ImportSOL.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ExportIST As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "ExportIST.ToolTipText")
        End Get
    End Property
    Public ReadOnly Property ImportRecent_ToolTip As String
        Get
            ' From here to the end of the class, keys end in ".ToolTip" rather than
            ' ".ToolTipText". This one also carries a "MenuItem_" prefix.
            Return StringRes.Read_ResX(i_sLanguage, "MenuItem_ImportRecent.ToolTip")
        End Get
    End Property
    Public ReadOnly Property Select_Language As String
        Get
            ' Select_Language, Anwendung_Beenden, IPD_Datei, ElementFilter and Logfile all use
            ' bare keys with the short ".ToolTip" suffix.
            Return StringRes.Read_ResX(i_sLanguage, "Select_Language.ToolTip")
        End Get
    End Property
    Public ReadOnly Property Anwendung_Beenden As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Anwendung_Beenden.ToolTip")
        End Get
    End Property
    Public ReadOnly Property IPD_Datei As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "IPD_Datei.ToolTip")
        End Get
    End Property
    Public ReadOnly Property ElementFilter As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "ElementFilter.ToolTip")
        End Get
    End Property
    Public ReadOnly Property Logfile As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Logfile.ToolTip")
        End Get
    End Property
End Class
End Namespace
