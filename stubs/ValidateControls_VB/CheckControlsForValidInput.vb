' Stand-in for ValidateControls_VB (CheckControlsForValidInput): number checks for text input and rollback of a text box to its last accepted text.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Namespace ValidateControls_VB.ValidateControls

    Public Class CheckControlsForValidInput

        ' Per text box: (0) its text before the latest change, (1) its current text. Kept by a class
        ' handler, which runs before the handlers of the box itself.
        Private Shared ReadOnly History As New ConditionalWeakTable(Of TextBox, String())
        Private _restoring As TextBox

        Shared Sub New()
            EventManager.RegisterClassHandler(GetType(TextBox), TextBoxBase.TextChangedEvent, New TextChangedEventHandler(AddressOf OnTextChanged), True)
        End Sub

        Private Shared Function Entry(box As TextBox) As String()
            Return History.GetValue(box, Function(b) New String() {"", ""})
        End Function

        Private Shared Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
            Dim box = TryCast(sender, TextBox)
            If box Is Nothing OrElse box IsNot e.OriginalSource Then Return
            Dim h = Entry(box)
            h(0) = h(1)
            h(1) = box.Text
        End Sub

        Public Function IsTextANumber(text As String) As Boolean
            Dim value As Double
            Return Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, value)
        End Function

        ' Digits only, e.g. one typed character.
        Public Function IsTextAPositiveIntNumber(text As String) As Boolean
            Return Not String.IsNullOrEmpty(text) AndAlso text.All(Function(c) c >= "0"c AndAlso c <= "9"c)
        End Function

        ' An empty box holds no invalid number.
        Public Function IsValidFloatNumberInCurrentTextBox(sender As Object, e As TextChangedEventArgs) As Boolean
            Dim text As String = CType(sender, TextBox).Text
            Return text.Length = 0 OrElse IsTextANumber(text)
        End Function

        ' Puts back the text the box had before this change; the caret stays where the change began.
        Public Sub RestorePerviousTextboxValue(sender As Object, e As TextChangedEventArgs)
            Dim box = CType(sender, TextBox)
            If box Is _restoring Then Return
            Dim h = Entry(box)
            Dim previous As String = h(0)
            Dim caret As Integer = box.CaretIndex - e.Changes.Sum(Function(c) c.AddedLength - c.RemovedLength)
            _restoring = box
            Try
                box.Text = previous
            Finally
                _restoring = Nothing
            End Try
            h(0) = previous
            box.CaretIndex = Math.Max(0, Math.Min(caret, previous.Length))
        End Sub

    End Class

End Namespace
