' Declares the main toolbar control's code-behind class, which adds no members here.
Imports System.Windows.Controls.Primitives

Public Class UserControl_MainToolbar

End Class
