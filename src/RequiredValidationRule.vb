' Validation rule that fails with "Required!" only when the bound value is Nothing or DBNull.
' Every other value passes, including an empty string.
Imports System.Globalization
Imports System.Windows.Controls

Public Class RequiredValidationRule
    Inherits ValidationRule

    Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult
        Dim result As ValidationResult = New ValidationResult(True, Nothing)

        If value Is Nothing OrElse value Is DBNull.Value Then
            result = New ValidationResult(False, "Required!")
        End If

        Return result
    End Function
End Class
