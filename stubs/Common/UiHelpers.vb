' Stand-in for the maker's Common.WpfCustomControlLib.CustomMessageBox and
' Common.Helper.ElementTreeComparison.VisualTreeDumper (WPF helpers).
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Media

Namespace Common.WpfCustomControlLib

    Public Class CustomMessageBox
        Public Shared Function Show(owner As Window, msg As String, caption As String, button As MessageBoxButton, image As MessageBoxImage) As MessageBoxResult
            Return MessageBox.Show(owner, msg, caption, button, image)
        End Function

        Public Shared Function Show(msg As String, caption As String, button As MessageBoxButton, image As MessageBoxImage) As MessageBoxResult
            Return MessageBox.Show(msg, caption, button, image)
        End Function
    End Class

End Namespace

Namespace Common.Helper.ElementTreeComparison

    Public Class VisualTreeDumper
        ''' <summary>Traces the visual tree below root, one indented line per element.</summary>
        Public Shared Sub Dump(root As DependencyObject, Optional depth As Integer = 0)
            If root Is Nothing Then Return
            Trace.WriteLine(New String(" "c, depth * 2) & root.GetType().Name & If(TypeOf root Is FrameworkElement, " " & CType(root, FrameworkElement).Name, ""))
            For i = 0 To VisualTreeHelper.GetChildrenCount(root) - 1
                Dump(VisualTreeHelper.GetChild(root, i), depth + 1)
            Next
        End Sub

        ''' <summary>All visual descendants of type T, depth first.</summary>
        Public Shared Iterator Function FindVisualChildren(Of T As DependencyObject)(root As DependencyObject) As IEnumerable(Of T)
            If root Is Nothing Then Return
            For i = 0 To VisualTreeHelper.GetChildrenCount(root) - 1
                Dim child = VisualTreeHelper.GetChild(root, i)
                If TypeOf child Is T Then Yield CType(child, T)
                For Each c In FindVisualChildren(Of T)(child)
                    Yield c
                Next
            Next
        End Function

        ''' <summary>The first visual descendant of type T, or Nothing.</summary>
        Public Shared Function GetChildOfType(Of T As DependencyObject)(root As DependencyObject) As T
            Return FindVisualChildren(Of T)(root).FirstOrDefault()
        End Function
    End Class

End Namespace
