' Stand-in for TaskDialogInterop: a task dialog with up to two command buttons shown through System.Windows.MessageBox.
Imports System.Windows

Namespace TaskDialogInterop

    Public Enum VistaTaskDialogIcon
        None
        Warning
    End Enum

    Public Enum TaskDialogCommonButtons
        None
    End Enum

    Public Class TaskDialogOptions
        Public Owner As Window
        Public Title As String
        Public MainInstruction As String
        Public Content As String
        Public ExpandedInfo As String
        Public CommandButtons As String()
        Public MainIcon As VistaTaskDialogIcon
        Public CommonButtons As TaskDialogCommonButtons
    End Class

    Public Class TaskDialogResult
        ' Index of the chosen command button; Nothing when the dialog was cancelled.
        Public Property CommandButtonResult As Integer?
    End Class

    Public NotInheritable Class TaskDialog

        ' One command button is OK, two are Yes and No; Cancel chooses none.
        Public Shared Function Show(options As TaskDialogOptions) As TaskDialogResult
            Dim buttons As String() = If(options.CommandButtons, New String() {})
            ' This stub throws NotSupportedException for three or more command buttons. It shows
            ' one or two only as OK or Yes/No, with their texts written into the message. The
            ' TaskDialogInterop dialog shows each command button itself.
            If buttons.Length > 2 Then Throw New NotSupportedException("A message box offers at most two command buttons.")
            Dim labels As String() = If(buttons.Length = 1, {"OK"}, {"Yes", "No"})
            Dim parts As New List(Of String)
            For Each part In {options.MainInstruction, options.Content, options.ExpandedInfo}
                If Not String.IsNullOrEmpty(part) Then parts.Add(part)
            Next
            For i = 0 To buttons.Length - 1
                parts.Add(labels(i) & ": " & buttons(i))
            Next
            Dim text As String = String.Join(Environment.NewLine & Environment.NewLine, parts)
            Dim kind = If(buttons.Length = 0, MessageBoxButton.OK, If(buttons.Length = 1, MessageBoxButton.OKCancel, MessageBoxButton.YesNoCancel))
            Dim icon = If(options.MainIcon = VistaTaskDialogIcon.Warning, MessageBoxImage.Warning, MessageBoxImage.None)
            Dim choice = If(options.Owner Is Nothing,
                MessageBox.Show(text, options.Title, kind, icon),
                MessageBox.Show(options.Owner, text, options.Title, kind, icon))
            Dim result As New TaskDialogResult
            If buttons.Length > 0 AndAlso (choice = MessageBoxResult.OK OrElse choice = MessageBoxResult.Yes) Then result.CommandButtonResult = 0
            If choice = MessageBoxResult.No Then result.CommandButtonResult = 1
            Return result
        End Function

    End Class

End Namespace
