''' <summary>
''' Declares the status bar control's code-behind class, which adds no members here.
''' </summary>
Public Class UserControl_Statusbar

End Class
