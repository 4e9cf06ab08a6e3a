Imports System.Windows
Imports System.Windows.Controls

Public Class Window_StrukturMappen

    ''' <summary>
    ''' The caller's workspace view model, kept by the window as its binding source.
    ''' </summary>
    Protected i_VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace


    Public Sub New(ByRef VM_Workspace As GalraTix.ViewModel.ViewModel_Workspace)
        InitializeComponent()
        i_VM_Workspace = VM_Workspace
        Me.DataContext = i_VM_Workspace
        ' The caption comes from resources, in the language currently selected in the workspace
        ' settings.
        Button_Close.Content = StringRes.Read_ResX(i_VM_Workspace.VM_Settings.SelectedLanguage, "btn_Abbruch.Text")
    End Sub

#Region "Eventhandler"

    Private Sub Button_Ok_Click(sender As Object, e As RoutedEventArgs) Handles Button_Ok.Click
        Try
            ' Setting DialogResult closes the window; it throws if the window was not opened with
            ' ShowDialog.
            Me.DialogResult = True
        Catch ex As Exception
            ' On failure the window stays open, and the message box uses the handler's name as its
            ' caption.
            MessageBox.Show(ex.Message, "Button_Ok_Click", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private Sub Button_Close_Click(sender As Object, e As RoutedEventArgs) Handles Button_Close.Click
        ' ShowDialog then returns False to its caller.
        Me.DialogResult = False
    End Sub

#End Region 'Eventhandler

End Class
