''' <summary>
''' Constructs the control, loading its XAML-defined layout through InitializeComponent on creation.
''' </summary>
Public Class UserControl_DataGridMessElement

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
