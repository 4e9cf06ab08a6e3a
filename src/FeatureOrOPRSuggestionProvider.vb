' Supplies autocomplete suggestions by matching the typed text against the feature IDs of the
' workspace view model. GetSuggestions gets the workspace through ResolveWorkspace, which returns
' m_VM_Workspace when it is set and otherwise reads the main window's DataContext on the UI
' thread. It then filters a copied list of the workspace's features. An empty filter, a missing
' workspace, missing features or an exception is traced and returns Nothing rather than an empty
' list.
Imports System.Windows
Imports AutoCompleteTextBox.Editors
Imports GalraTix.ViewModel

''' <summary>
''' Featuresuche für Autocompletebox
''' </summary>
Public Class FeatureOrOPRSuggestionProvider
    Implements ISuggestionProvider

    Public Function GetSuggestions(filter As String) As System.Collections.IEnumerable Implements ISuggestionProvider.GetSuggestions
        Try
            ' An empty or null filter returns Nothing, so no suggestions are offered until
            ' something is typed.
            If String.IsNullOrEmpty(filter) Then Return Nothing

            Dim workspace As ViewModel_Workspace = ResolveWorkspace()
            If workspace Is Nothing Then
                Trace.WriteLine($"{NameOf(FeatureOrOPRSuggestionProvider)}.{NameOf(GetSuggestions)} - Workspace konnte nicht aufgelöst werden")
                Return Nothing
            End If

            If workspace.VM_Features Is Nothing Then
                Trace.WriteLine($"{NameOf(FeatureOrOPRSuggestionProvider)}.{NameOf(GetSuggestions)} - workspace.VM_Features ist Nothing")
                Return Nothing
            End If

            'Snapshot listen, damit keine ObservableCollection-CollectionChanged-Ausnahme entsteht.
            Dim snapshot As List(Of ViewModel_Feature) = workspace.VM_Features.ToList()
            Dim treffer As List(Of ViewModel_Feature) = snapshot.Where(
                Function(f)
                    ' This is a case-insensitive substring match: filter "ab" matches IDs "AB-12"
                    ' and "xAbc". Entries that are Nothing or have an empty ID are skipped.
                    Return f IsNot Nothing AndAlso
                           Not String.IsNullOrEmpty(f.ID) AndAlso
                           f.ID.IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0
                End Function).ToList()
            Trace.WriteLine($"{NameOf(FeatureOrOPRSuggestionProvider)}.{NameOf(GetSuggestions)} - filter='{filter}', snapshot={snapshot.Count}, treffer={treffer.Count}")
            Return treffer
        Catch ex As Exception
            Trace.WriteLine($"{NameOf(FeatureOrOPRSuggestionProvider)}.{NameOf(GetSuggestions)} - {ex.GetBaseException().Message}")
            Return Nothing
        End Try
    End Function

    Private Shared Function ResolveWorkspace() As ViewModel_Workspace
        If m_VM_Workspace IsNot Nothing Then
            Return m_VM_Workspace
        End If

        Dim app As Application = Application.Current
        If app Is Nothing Then Return Nothing

        Dim resultWorkspace As ViewModel_Workspace = Nothing

        ' The lambda fills resultWorkspace through the closure, so the same code can run directly
        ' or through the dispatcher.
        Dim work = Sub()
                       Dim mainWin As Window = app.MainWindow
                       If mainWin IsNot Nothing Then
                           resultWorkspace = TryCast(mainWin.DataContext, ViewModel_Workspace)
                       End If
                   End Sub

        ' MainWindow and DataContext belong to the UI thread. From another thread the read goes
        ' through a synchronous Invoke, so resultWorkspace is filled before it is returned.
        If app.Dispatcher.CheckAccess() Then
            work()
        Else
            app.Dispatcher.Invoke(CType(work, Action))
        End If

        Return resultWorkspace
    End Function

End Class
