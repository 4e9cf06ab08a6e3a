' Description attribute for properties whose key is looked up in the selected language's resources
' once, when the attribute is constructed.
Imports System.ComponentModel
Imports GalraTix.Module_GlobalDeclarations

Namespace Datenschicht
<AttributeUsage(AttributeTargets.Property)>
Public Class LocDescription
    Inherits DescriptionAttribute
    Public Sub New(ByVal sCatkey As String)
        DescriptionValue = StringRes.Read_ResX(My.Settings.SelectedLanguage, sCatkey)
    End Sub
End Class
End Namespace
