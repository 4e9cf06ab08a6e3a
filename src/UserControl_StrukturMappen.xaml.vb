Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Controls.Primitives
Imports GalraTix.ViewModel

Partial Public Class UserControl_StrukturMappen

    Private Sub DGV_SelectedCellsChanged(sender As Object, e As SelectedCellsChangedEventArgs) Handles DGV.SelectedCellsChanged
        ' Bidirectional binding sometimes fails, so we handle it manually. The grid selects whole
        ' rows, so a click on a row adds one cell per column; the clicked row's item is taken.
        Dim dgv As DataGrid = TryCast(sender, DataGrid)
        If e.AddedCells.Count = dgv.Columns.Count Then
            Dim sortedItem = e.AddedCells(0).Item
            Dim VMMapStructe = TryCast(dgv.DataContext, ViewModel_MapStructure)
            ' The clicked row item is looked up again in the FeaturesOnlyInPP view, so the view
            ' model receives the instance from its own view.
            Dim lcvFeatures As ListCollectionView = VMMapStructe.CollectionView_FeaturesOnlyInPP
            Dim FBaseIndex As Integer = lcvFeatures.IndexOf(sortedItem)
            'War noch nicht in SortBy gefiltert oder sortiert? Jetzt erst.
            Dim foundItem As ViewModel_Feature = DirectCast(lcvFeatures.GetItemAt(FBaseIndex), ViewModel_Feature)
            VMMapStructe.SelectedItem = foundItem
        End If
    End Sub

    Private Sub DGV_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles DGV.SelectionChanged
        Try
            Dim dgv As DataGrid = TryCast(sender, DataGrid)
            If dgv Is Nothing Then Exit Sub
            Dim VMMapStructe = TryCast(dgv.DataContext, ViewModel_MapStructure)
            If VMMapStructe Is Nothing Then Exit Sub

            ' Set again on every selection change so the view model always receives the grid's
            ' current selection.
            VMMapStructe.SelectedItems_OnlyPPFeatures = dgv.SelectedItems
        Catch ex As Exception
            MessageBox.Show(ex.Message, $"{NameOf(UserControl_StrukturMappen)} - {NameOf(DGV_SelectionChanged)}()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub


End Class
