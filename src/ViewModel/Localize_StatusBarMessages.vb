' Supplies status-bar texts in the language fixed at construction, reading each one through
' StringRes.Read_ResX on every property access. Most keys share the "StatusBarMessage_" prefix,
' but Ready and Message_Of read keys outside that group. Getters for ongoing steps append "..." to
' the looked-up text, while the others return it unchanged.
Namespace ViewModel
Public Class Localize_StatusBarMessages

    Public Sub New(SelectedLanguage As String)
        i_sLanguage = SelectedLanguage
    End Sub

    ''' <summary>
    ''' Language identifier handed to every lookup; only the constructor assigns it.
    ''' </summary>
    Protected i_sLanguage As String

    Public ReadOnly Property ErstelleIXVIVANMessElemente As String
        Get
            ' The trailing "..." marks a step still running. The same suffix is added by
            ' SchreibeISTDatei, EinlesenSOLDatei, EinlesenMessProgramm and
            ' VerifyingPPWithChangeManager.
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_ErstelleIXVIVANMessElemente") & "..."
        End Get
    End Property
    Public ReadOnly Property SchreibeISTDatei As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_SchreibeISTDatei") & "..."
        End Get
    End Property
    Public ReadOnly Property EinlesenSOLDatei() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_EinlesenSOLDatei") & "..."
        End Get
    End Property
    Public ReadOnly Property EinlesenMessProgramm() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_EinlesenMessProgramm") & "..."
        End Get
    End Property
    Public ReadOnly Property Ready() As String
        Get
            ' Reads the "Activity_Ready" key rather than a "StatusBarMessage_" key.
            ' ViewModel_StatusBar shows this text as its first main activity.
            Return StringRes.Read_ResX(i_sLanguage, "Activity_Ready")
        End Get
    End Property
    Public ReadOnly Property Message_Of() As String
        Get
            ' Reads the "Message_Of" key, which comes from the message group rather than the
            ' status-bar group.
            Return StringRes.Read_ResX(i_sLanguage, "Message_Of")
        End Get
    End Property
    Public ReadOnly Property UpdatingPPWithMappedFeatures() As String
        Get
            ' No "..." is appended here, unlike VerifyingPPWithChangeManager below.
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_UpdatingPPWithMappedFeatures")
        End Get
    End Property
    Public ReadOnly Property VerifyingPPWithChangeManager() As String
        Get
            ' Among the four ChangeManager and PP properties, only this one appends "...".
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_VerifyingPPWithChangeManager") & "..."
        End Get
    End Property
    Public ReadOnly Property UpdatingPPWithChangeManager() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_UpdatingPPWithChangeManager")
        End Get
    End Property
    Public ReadOnly Property ComparingPPvsSOLWithChangeManager() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_ComparingPPvsSOLWithChangeManager")
        End Get
    End Property
    Public ReadOnly Property AddingFeatures() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_AddingFeatures")
        End Get
    End Property
    Public ReadOnly Property AddingHeader() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_AddingHeader")
        End Get
    End Property
    Public ReadOnly Property WritingVectorPointFor() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_WritingVectorPointFor")
        End Get
    End Property
    ''' <summary>
    ''' Reads the same key as WritingVectorPointFor, so both properties always return identical
    ''' text.
    ''' </summary>
    Public ReadOnly Property Activity_WritingVectorPointFor() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_WritingVectorPointFor")
        End Get
    End Property
    Public ReadOnly Property VerifyingSOLFeatures() As String
        Get
            ' Returns the resource text as is, with no suffix.
            Return StringRes.Read_ResX(i_sLanguage, "StatusBarMessage_VerifyingSOLFeatures")
        End Get
    End Property

End Class
End Namespace
