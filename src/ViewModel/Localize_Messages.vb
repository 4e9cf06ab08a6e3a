' Supplies message-box texts in the language given to the constructor. Each property calls
' StringRes.Read_ResX with that language and a fixed resource key on every read, so nothing is
' cached here. A few getters add punctuation after the looked-up text.
Namespace ViewModel
Public Class Localize_Messages

    Public Sub New(SelectedLanguage As String)
        i_sLanguage = SelectedLanguage
    End Sub

    ''' <summary>
    ''' Language identifier passed to every lookup. It is set only by the constructor and never
    ''' changed in this class.
    ''' </summary>
    Protected i_sLanguage As String


    Public ReadOnly Property IPDFileIsMissing_Message As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Message_IPDFileIsMissing.Message")
        End Get
    End Property
    Public ReadOnly Property IPDFileIsMissing_Caption As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Message_IPDFileIsMissing.Caption")
        End Get
    End Property
    Public ReadOnly Property ISTDateiWurdeGeschrieben() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Message_ISTDateiWurdeGeschrieben.Message")
        End Get
    End Property
    Public ReadOnly Property NumberOfFeaturesThatWereWritten() As String
        Get
            ' Appends " : " so the caller can put the count straight after the text.
            Return StringRes.Read_ResX(i_sLanguage, "Message_NumberOfFeaturesThatWereWritten.Message") & " : "
        End Get
    End Property
    Public ReadOnly Property KeinBMWNMessElementVorhanden() As String
        Get
            ' Appends a period, so the resource entry itself should not end with one.
            Return StringRes.Read_ResX(i_sLanguage, "Message_KeinBMWNMessElementVorhanden.Message") & "."
        End Get
    End Property
    Public ReadOnly Property UnsupportedFeatureType() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Message_UnsupportedFeatureType")
        End Get
    End Property
    Public ReadOnly Property FeatureExistsMoreThanOnceInSOLFile() As String
        Get
            Return StringRes.Read_ResX(i_sLanguage, "Message_FeatureExistsMoreThanOnceInSOLFile")
        End Get
    End Property
End Class
End Namespace
