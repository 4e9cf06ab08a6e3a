' Display-name attribute whose key is translated into the selected language at construction.
Imports System.ComponentModel

Namespace Datenschicht
<AttributeUsage(AttributeTargets.Property)>
Public Class LocDisplayname
    Inherits DisplayNameAttribute
    Public Sub New(ByVal sCatkey As String)
        MyBase.New(StringRes.Read_ResX(My.Settings.SelectedLanguage, sCatkey))
    End Sub
End Class
End Namespace
