Imports System.Windows.Controls


Public Class UserControl_Features
    Inherits UserControl

    ''' <summary>
    ''' Code touching elements named in the XAML must follow InitializeComponent, which creates
    ''' them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
