''' <summary>
''' Lists the features of the part program that were not measured; OK goes on with the IST file.
''' </summary>
Public Class Window_NotMeasuredFeatures

    Public Sub New(ByVal VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace)
        InitializeComponent()
        Me.DataContext = VM_Workspace
        Dim sLang As String = My.Settings.SelectedLanguage
        Me.Title = StringRes.Read_ResX(sLang, "FormListTheNotMarkedElements.Text")
        lbl_NotMeasuredFeatures.Text = StringRes.Read_ResX(sLang, "lbl_NotMeasuredFeatures.Text")
        lbl_CreateIST.Text = StringRes.Read_ResX(sLang, "lbl_CreateIST.Text")
    End Sub

    Private Sub Button_Ok_Click(sender As Object, e As RoutedEventArgs) Handles Button_Ok.Click
        Me.DialogResult = True
    End Sub

End Class
