' Stand-in for Microsoft.WindowsAPICodePack.Dialogs: common file dialogs handing on to WPF's Microsoft.Win32 file dialogs.
Imports System.Collections.ObjectModel

Namespace Microsoft.WindowsAPICodePack.Dialogs

    Public Enum CommonFileDialogResult
        Ok = 1
        Cancel = 2
    End Enum

    Public Class CommonFileDialogFilter
        Private ReadOnly _displayName As String
        Private ReadOnly _patterns As String

        ' extensionList: e.g. "*.SOL", ".sol" or "sol;txt".
        Public Sub New(displayName As String, extensionList As String)
            _displayName = displayName
            _patterns = String.Join(";", extensionList.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(x) x.Trim()).Select(Function(x) If(x.StartsWith("*"), x, "*." & x.TrimStart("."c))))
        End Sub

        Friend ReadOnly Property FilterText As String
            Get
                Return String.Format("{0} ({1})|{1}", _displayName, _patterns)
            End Get
        End Property
    End Class

    Public MustInherit Class CommonFileDialog
        Implements IDisposable

        Public Property Title As String
        Public Property InitialDirectory As String
        Public Property DefaultFileName As String
        Public Property DefaultExtension As String
        Public Property EnsureFileExists As Boolean
        Public Property EnsurePathExists As Boolean
        ' The WPF dialogs always show the places list.
        Public Property ShowPlacesList As Boolean
        Public ReadOnly Property Filters As New Collection(Of CommonFileDialogFilter)
        ''' <summary>
        ''' In this stub, FileName is Nothing until a dialog is accepted, and it keeps the earlier
        ''' name after a cancel. The Windows API Code Pack dialog throws InvalidOperationException
        ''' when FileName is read before the dialog has closed or after a cancel.
        ''' </summary>
        Public ReadOnly Property FileName As String

        Protected MustOverride Function CreateDialog() As Global.Microsoft.Win32.FileDialog

        Public Function ShowDialog() As CommonFileDialogResult
            Dim dlg = CreateDialog()
            dlg.Title = Title
            dlg.InitialDirectory = InitialDirectory
            dlg.FileName = DefaultFileName
            dlg.DefaultExt = DefaultExtension
            dlg.CheckFileExists = EnsureFileExists
            dlg.CheckPathExists = EnsurePathExists
            dlg.Filter = String.Join("|", Filters.Select(Function(f) f.FilterText))
            If dlg.ShowDialog() <> True Then Return CommonFileDialogResult.Cancel
            _FileName = dlg.FileName
            Return CommonFileDialogResult.Ok
        End Function

        ' The WPF dialog holds nothing after ShowDialog returns.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CommonOpenFileDialog
        Inherits CommonFileDialog

        Protected Overrides Function CreateDialog() As Global.Microsoft.Win32.FileDialog
            Return New Global.Microsoft.Win32.OpenFileDialog()
        End Function
    End Class

    Public Class CommonSaveFileDialog
        Inherits CommonFileDialog

        ' The WPF save dialog is always shown expanded.
        Public Property IsExpandedMode As Boolean

        Protected Overrides Function CreateDialog() As Global.Microsoft.Win32.FileDialog
            Return New Global.Microsoft.Win32.SaveFileDialog()
        End Function
    End Class

End Namespace
