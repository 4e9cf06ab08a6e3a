' WPF user control whose code only loads its XAML-defined layout.
Imports System.Windows.Controls


Partial Public Class UserControl_FileInfo
    Inherits UserControl

    ''' <summary>
    ''' InitializeComponent must run before any access to named XAML elements.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
