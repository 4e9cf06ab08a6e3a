' A message that carries the culture for a language switch. An unknown culture name throws in the
' constructor, before anything is sent.
Namespace Messages

    Public Class SwitchLanguageMessage

        Public Sub New(_CultureString As String)
            CultureInfo = New System.Globalization.CultureInfo(_CultureString)
        End Sub

        Public Property CultureInfo As System.Globalization.CultureInfo

    End Class

End Namespace
