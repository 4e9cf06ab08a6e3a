' Category attribute for properties that treats its argument as a resource key and translates it
' into the language selected in the settings.
Imports System.ComponentModel
Imports GalraTix.Module_GlobalDeclarations

Namespace Datenschicht
<AttributeUsage(AttributeTargets.Property)>
Public Class LocCategory
    Inherits CategoryAttribute
    Public Sub New(ByVal strCatkey As String)
        MyBase.New(strCatkey)
    End Sub

    Protected Overloads Overrides Function GetLocalizedString(value As String) As String
        Return StringRes.Read_ResX(My.Settings.SelectedLanguage, value)
    End Function
End Class
End Namespace
