' A description attribute whose text is looked up at read time for the current thread's language,
' using the constructor's description as the resource key. A failed lookup yields an empty string
' instead of an error.
Imports System.ComponentModel


Namespace FriendlyEnumValues

    <AttributeUsage(AttributeTargets.All, Inherited:=False, AllowMultiple:=True)>
    Public NotInheritable Class LocalizableDescriptionAttribute
        Inherits DescriptionAttribute

        Private ReadOnly _resourcesType As Type
        Private _isLocalized As Boolean


        Public Sub New(description As String, resourcesType As Type)
            MyBase.New(description)
            _resourcesType = resourcesType
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Dim _LanguageString = String.Empty
                Try
                    ' Example: a thread culture of de-DE gives the language key "de".
                    Dim CurrentLanguage As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                    Dim ShortLanguage = CurrentLanguage.TwoLetterISOLanguageName
                    _LanguageString = StringRes.Read_ResX(ShortLanguage, DescriptionValue)
                Catch ex As Exception

                End Try

                Return _LanguageString
            End Get
        End Property
    End Class

End Namespace
