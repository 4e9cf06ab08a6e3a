' Restricts what users can type into the header-data text boxes of this WPF user control, in two
' stages. PreviewTextInput handlers run before a typed character is inserted and cancel it by
' setting Handled when the shared validator rejects it, with '.' and ':' let through for the date
' and time boxes. TextChanged handlers run after the text has changed and compare the new length
' with a fixed limit per box, passing overlong changes to the validator's restore method. Every
' handler catches its own exceptions and shows them in a message box, so no error leaves the
' event. Some boxes are wired to more than one length handler.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection

Imports GalraTix.Helper
Imports Common.BasisKlassen

Imports ValidateControls_VB.ValidateControls

Partial Public Class UserControl_Kopfdaten

    ''' <summary>
    ''' One validator instance serves every handler below, so any state it keeps between calls is
    ''' common to all text boxes of the control.
    ''' </summary>
    Private ValidateTextInControl As CheckControlsForValidInput = New CheckControlsForValidInput

    ''' <summary>
    ''' erlaubt nur Zahlen eingabe
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_PreviewTextInput(sender As System.Object, e As System.Windows.Input.TextCompositionEventArgs) Handles _
        TextBox_SachNrTeil.PreviewTextInput, TextBox_SachNrMAFM.PreviewTextInput, TextBox_Versionsnummer.PreviewTextInput, TextBox_LieferantenNr.PreviewTextInput, TextBox_Fertigungszustand.PreviewTextInput
        ' Setting Handled on PreviewTextInput stops WPF from inserting the typed text, and leaving
        ' it False lets the character through. Pasted text does not raise this event, so pasted
        ' input reaches only the TextChanged length checks below.
        Try

            ' These boxes use IsTextANumber, a different rule from the positive-integer check used
            ' for the date and time boxes.
            If ValidateTextInControl.IsTextANumber(CType(e, System.Windows.Input.TextCompositionEventArgs).Text) = False Then
                CType(e, System.Windows.Input.TextCompositionEventArgs).Handled = True
            End If

        Catch ex As Exception
            ' If the check throws, Handled is never set, so the character is still inserted after
            ' the message closes.
            MessageBox.Show(ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Date box: the separator '.' is always accepted, and any other character is kept only if
    ''' IsTextAPositiveIntNumber accepts it.
    ''' </summary>
    Private Sub Datum_PreviewTextInput(sender As System.Object, e As System.Windows.Input.TextCompositionEventArgs) Handles _
           TextBox_Datum.PreviewTextInput
        Try
            ' Returning early leaves Handled False, so '.' is inserted any number of times and at
            ' any position.
            If CType(e, System.Windows.Input.TextCompositionEventArgs).Text = "." Then Exit Sub

            If ValidateTextInControl.IsTextAPositiveIntNumber(CType(e, System.Windows.Input.TextCompositionEventArgs).Text) = False Then
                CType(e, System.Windows.Input.TextCompositionEventArgs).Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Datum_PreviewTextInput", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Time box: same scheme as the date box, with ':' as the separator that is always accepted.
    ''' </summary>
    Private Sub Uhrzeit_PreviewTextInput(sender As System.Object, e As System.Windows.Input.TextCompositionEventArgs) Handles _
           TextBox_Uhrzeit.PreviewTextInput
        Try

            ' Returning early leaves Handled False, so ':' is inserted any number of times and at
            ' any position.
            If CType(e, System.Windows.Input.TextCompositionEventArgs).Text = ":" Then Exit Sub

            If ValidateTextInControl.IsTextAPositiveIntNumber(CType(e, System.Windows.Input.TextCompositionEventArgs).Text) = False Then
                CType(e, System.Windows.Input.TextCompositionEventArgs).Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Uhrzeit_PreviewTextInput", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Eingabe von Zahlen mit 2 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_2Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Versionsnummer.TextChanged, TextBox_Fertigungszustand.TextChanged
        ' TextChanged runs after the edit is already in the box; marking Handled only stops the
        ' routed event from bubbling to parent elements and does not undo the edit.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Whatever this call returns, the length test below still runs.
            ValidateTextInControl.IsValidFloatNumberInCurrentTextBox(sender, e)

            ' Example: Versionsnummer holds "12" and the user types "3", so Text is "123" with
            ' length 3 > 2 and the previous value is requested back.
            If TextBox1.Text.Length > 2 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox_SachNrTeil_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Eingabe von Ziffern mit 4 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_4Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Protokollnummer.TextChanged
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ValidateTextInControl.IsValidFloatNumberInCurrentTextBox(sender, e)

            ' Example: a fifth digit makes Length 5 > 4, which triggers the restore.
            If TextBox1.Text.Length > 4 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox_SachNrTeil_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Eingabe von Ziffern mit 7 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_7Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_SachNrTeil.TextChanged, TextBox_SachNrMAFM.TextChanged
        ' SachNrTeil and SachNrMAFM share this 7-character limit.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ValidateTextInControl.IsValidFloatNumberInCurrentTextBox(sender, e)

            ' Example: an eighth digit makes Length 8 > 7, which triggers the restore.
            If TextBox1.Text.Length > 7 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox_SachNrTeil_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Eingabe von Ziffern bis 8 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_8Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_WENr.TextChanged
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ValidateTextInControl.IsValidFloatNumberInCurrentTextBox(sender, e)

            ' WENr may hold up to 8 characters; a ninth triggers the restore.
            If TextBox1.Text.Length > 8 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox_SachNrTeil_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Eingabe von Ziffern bis 10 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Nummer_10Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_LieferantenNr.TextChanged
        ' Unlike the other numeric handlers, this one nests the length test inside the float
        ' check.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' When the float check returns False, the length is not tested in this handler at all.
            If ValidateTextInControl.IsValidFloatNumberInCurrentTextBox(sender, e) Then
                ' Example: 10 characters pass, while an 11th makes Length 11 > 10 and triggers the
                ' restore.
                If TextBox1.Text.Length > 10 Then

                    ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                    e.Handled = True

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Nummer_10Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 2 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_2Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Massart.TextChanged
        ' No character filter here: any text is kept as long as it stays within the length limit.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Example: "AB" passes, while "ABC" has length 3 > 2 and triggers the restore.
            If TextBox1.Text.Length > 2 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 5 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_5Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Ausstattung.TextChanged
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Ausstattung may hold up to 5 characters of any kind.
            If TextBox1.Text.Length > 5 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 6 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_6Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_AendIndex.TextChanged,
        TextBox_ObjectCode.TextChanged
        ' AendIndex and ObjectCode share this 6-character limit.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            If TextBox1.Text.Length > 6 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 8 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_8Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Aenderungsnummer.TextChanged,
        TextBox_Stichwort.TextChanged,
        TextBox_Abteilung.TextChanged
        ' Aenderungsnummer and Stichwort are also wired to the 10-character handler below, so each
        ' change to them runs both length tests.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Example: 9 characters fail this test even though they would pass the 10-character
            ' one.
            If TextBox1.Text.Length > 8 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 10 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_10Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Aenderungsnummer.TextChanged,
        TextBox_Stichwort.TextChanged,
        TextBox_TeileID.TextChanged,
        TextBox_Baugruppe.TextChanged,
        TextBox_UserID.TextChanged,
        TextBox_Messgruppe.TextChanged,
        TextBox_Auftragsnummer.TextChanged


        ' UserID is also wired to the 20-character handler, so each change to it runs both the 10
        ' and 20 tests.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Example: an 11-character text has length 11 > 10 and triggers the restore here.
            If TextBox1.Text.Length > 10 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Telefon may hold up to 14 characters of any kind, with no character filter.
    ''' </summary>
    Private Sub Alphanumerisch_14Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_Telefon.TextChanged
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            If TextBox1.Text.Length > 14 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 20 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_20Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_NamePruefer.TextChanged,
        TextBox_Fertigungsanlagen.TextChanged,
        TextBox_UserID.TextChanged

        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            ' Example: a 21st character makes Length 21 > 20, which triggers the restore.
            If TextBox1.Text.Length > 20 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Alphanumerisch_6Stellig_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Max laenge der alphanumerischen Eingabe 40 Stellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Alphanumerisch_40Stellig_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles _
        TextBox_BenennungTeil.TextChanged, TextBox_BenennungFM.TextChanged, TextBox_Lieferant.TextChanged

        ' BenennungTeil, BenennungFM and Lieferant share the longest limit in this class, 40
        ' characters.
        Try
            Dim TextBox1 As TextBox = CType(sender, System.Windows.Controls.TextBox)

            If TextBox1.Text.Length > 40 Then
                ValidateTextInControl.RestorePerviousTextboxValue(sender, e)
                e.Handled = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBox_BenennungTeil_TextChanged", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

End Class
