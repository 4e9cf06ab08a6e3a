''' <summary>
''' Code-behind whose constructor only builds the control from its XAML markup via
''' InitializeComponent.
''' </summary>
Public Class UcKopfdaten

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
