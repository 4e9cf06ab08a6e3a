' Reads the process command line into lower-cased tokens, shows the raw line and the runtime's
' argument array in the window, and scans the tokens for known switches when the window loads.
' GetCommandLineArgs does the tokenising and writes to the text box, so the window's controls must
' already exist.
Imports System.Windows
Partial Public Class Window_CommandLine

    Private Sub Window_CommandLine_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            Dim CommandLineParams As New List(Of String)
            ' Tokens arrive lower-cased and without the executable path, so switch matching here
            ' ignores case.
            CommandLineParams = GetCommandLineArgs()
            Dim args() As String = System.Environment.GetCommandLineArgs()
            Me.ListBox_Args.ItemsSource = args
            For Each CommandLineParam As String In CommandLineParams
                Select Case CommandLineParam
                    Case "-ist"
                        ' IndexOf returns the first match, so with a repeated -ist every pass
                        ' reads the token after the first one.
                        Dim i As Integer = CommandLineParams.IndexOf(CommandLineParam)
                        ' The bound check keeps a trailing -ist with no value from indexing past
                        ' the end of the list.
                        If i + 1 < CommandLineParams.Count Then
                            Dim ParameterName As String = CommandLineParams(i + 1)
                        End If
                    Case "-silent"

                End Select
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub


    Public Function GetCommandLineArgs() As List(Of String)
        Dim _commandLineParams As New List(Of String)
        Try
            Dim command As String = Environment.CommandLine

            TextBox_CommandLine.Text = command
            ' Splitting the string
            Dim strLine() As String = command.Split(""""c)
            Dim Zeile As Integer = 0
            For n As Integer = 0 To strLine.Length - 1
                ' Segments at even positions lie outside quotes and hold space-separated tokens.
                Dim parts() As String = If(n Mod 2 = 0, strLine(n).Split(" "c), New String() {strLine(n)})
                For Each item As String In parts
                    item = item.Trim(" "c)
                    If Not String.IsNullOrEmpty(item) Then
                        ' Zeile counts the non-empty tokens. The first one is the executable path
                        ' and is skipped.
                        If Zeile > 0 Then
                            _commandLineParams.Add(item.ToLower)
                        End If
                        Zeile += 1
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, NameOf(GetCommandLineArgs), MessageBoxButton.OK)
        End Try
        Return _commandLineParams
    End Function

End Class
