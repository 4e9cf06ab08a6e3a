' Moves IXVIVANMessElement items between the SOL grid (ucSOL) and the program grid (ucPP), with
' one shared handler per direction. The "this SNR" buttons first select every row of the source
' grid, so the whole list moves. Each move reads both grids' ItemsSource as lists, shifts the
' eligible selected items by their status flags, and rebinds both grids.
Imports System.Windows
Imports System.Windows.Controls

Public Class UserControl_PPvsSOL


    Private Sub Button_MoveSelectedToLeft_Click(sender As Object, e As RoutedEventArgs) Handles Button_MoveSelectedToLeft.Click, Button_MoveThisSNRToLeft.Click

        Try

            ' The sender is converted to Button implicitly, so a sender that is not a Button
            ' throws and lands in the message box below.
            Dim curButton As Button = sender
            ' Only the this-SNR button needs extra work; the move-selected button goes straight to
            ' the move with the current selection.
            Select Case curButton.Name

                Case NameOf(Button_MoveThisSNRToLeft)
                    ' Selecting all rows turns this into a move of the whole SOL list: for
                    ' example, five rows with two flagged blInPPundDatei move three.
                    ucSOL.dgvMessElement.SelectAllCells()

            End Select

            MoveMesselementToPPList(Me)

        Catch exp As Exception

            MessageBox.Show(exp.Message, "Button_MoveSelectedToLeft_Click", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Sub

    Private Sub Button_MoveSelectedToRight_Click(sender As Object, e As RoutedEventArgs) Handles Button_MoveSelectedToRight.Click, Button_MoveThisSNRToRight.Click

        Try

            Dim curButton As Button = sender
            Select Case curButton.Name

                Case NameOf(Button_MoveThisSNRToRight)
                    ' Same as the left move, but every row of the program grid is selected first.
                    ucPP.dgvMessElement.SelectAllCells()

            End Select

            MoveMesselementToSOLList(Me)

        Catch exp As Exception

            MessageBox.Show(exp.Message, "Button_MoveSelectedToRight_Click", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Sub

    Private Sub Button_MoveAllSNRToLeft_Click(sender As Object, e As RoutedEventArgs) Handles Button_MoveAllSNRToLeft.Click

    End Sub

    Private Sub Button_MoveAllSNRToRight_Click(sender As Object, e As RoutedEventArgs) Handles Button_MoveAllSNRToRight.Click

    End Sub

    ''' <summary>
    ''' Moves the selected SOL rows into the program list, skipping elements flagged blInPPundDatei.
    ''' Both ItemsSource values must be List(Of IXVIVANMessElement), otherwise the cast throws and
    ''' the error is shown.
    ''' </summary>
    Private Sub MoveMesselementToPPList(ByRef curPPvsSOL As UserControl_PPvsSOL)

        Try

            Dim lstSOL As List(Of IXVIVANMessData.IXVIVANMessElement) = DirectCast(curPPvsSOL.ucSOL.dgvMessElement.ItemsSource, List(Of IXVIVANMessData.IXVIVANMessElement))
            Dim lstPP As List(Of IXVIVANMessData.IXVIVANMessElement) = DirectCast(curPPvsSOL.ucPP.dgvMessElement.ItemsSource, List(Of IXVIVANMessData.IXVIVANMessElement))

            For Each curMessElement As IXVIVANMessData.IXVIVANMessElement In curPPvsSOL.ucSOL.dgvMessElement.SelectedItems

                If Not curMessElement.Status.blInPPundDatei Then
                    lstSOL.Remove(curMessElement)
                    lstPP.Add(curMessElement)
                End If

            Next

            ' The bound lists are plain List objects that raise no change events, so each grid is
            ' cleared and then rebound to make it re-read its items. Reassigning the same list
            ' without clearing would not refresh the grid.
            curPPvsSOL.ucSOL.dgvMessElement.ItemsSource = Nothing
            curPPvsSOL.ucPP.dgvMessElement.ItemsSource = Nothing

            curPPvsSOL.ucSOL.dgvMessElement.ItemsSource = lstSOL
            curPPvsSOL.ucPP.dgvMessElement.ItemsSource = lstPP

        Catch exp As Exception

            MessageBox.Show(exp.Message, "MoveMesselementToPPList", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Sub
    ''' <summary>
    ''' Mirror of MoveMesselementToPPList from the program grid to the SOL grid, with the same
    ''' requirement that both ItemsSource values are List(Of IXVIVANMessElement).
    ''' </summary>
    Private Sub MoveMesselementToSOLList(ByRef curPPvsSOL As UserControl_PPvsSOL)

        Try

            Dim lstSOL As List(Of IXVIVANMessData.IXVIVANMessElement) = DirectCast(curPPvsSOL.ucSOL.dgvMessElement.ItemsSource, List(Of IXVIVANMessData.IXVIVANMessElement))
            Dim lstPP As List(Of IXVIVANMessData.IXVIVANMessElement) = DirectCast(curPPvsSOL.ucPP.dgvMessElement.ItemsSource, List(Of IXVIVANMessData.IXVIVANMessElement))

            For Each curMessElement As IXVIVANMessData.IXVIVANMessElement In curPPvsSOL.ucPP.dgvMessElement.SelectedItems

                ' Elements flagged blAusPP also stay in the program list: from five selected rows
                ' with one flagged blInPPundDatei and another flagged blAusPP, three move.
                If Not curMessElement.Status.blInPPundDatei AndAlso Not curMessElement.Status.blAusPP Then
                    lstPP.Remove(curMessElement)
                    lstSOL.Add(curMessElement)
                End If

            Next

            ' Rebinds both grids as in MoveMesselementToPPList so they show the changed lists.
            curPPvsSOL.ucSOL.dgvMessElement.ItemsSource = Nothing
            curPPvsSOL.ucPP.dgvMessElement.ItemsSource = Nothing

            curPPvsSOL.ucSOL.dgvMessElement.ItemsSource = lstSOL
            curPPvsSOL.ucPP.dgvMessElement.ItemsSource = lstPP

        Catch exp As Exception

            MessageBox.Show(exp.Message, "MoveMesselementToSOLList", MessageBoxButton.OK, MessageBoxImage.Exclamation)

        End Try

    End Sub

End Class
