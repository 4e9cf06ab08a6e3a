Imports Xceed.Wpf.AvalonDock

''' <summary>
''' Interaction logic for UserControl_XCTDockingManager.xaml
''' </summary>
Partial Public Class UserControl_XCTDockingManager
    Inherits System.Windows.Controls.UserControl

    '-- Constructor
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
