' Provides WPF binding validation rules for header-data text fields: two required fields with
' length limits, a plain required field, a DD.MM.YY date and an HH:MM time. Each rule's Validate
' casts the bound value to a String and returns the first failing check as an invalid
' ValidationResult with a German message. If every check passes, it returns ValidResult. The
' classes share no state and can be attached in any order. When the cast or a check throws, the
' exception text is shown in a warning MessageBox and the default ValidResult is returned, so that
' input is accepted.
Imports System.Windows
Imports System.Windows.Controls

Namespace KopfdatenDataValidation
    Public Class ValidationRule_Typ
        Inherits ValidationRule
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' A Nothing value compares equal to "" in Visual Basic, so a null binding fails the
        ''' required check before Length is read. For example, "ABCDEFGHI" has 9 characters and
        ''' fails the 8-character limit, while "ABCDEFGH" passes.
        ''' </summary>
        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As ValidationResult
            Dim Result As ValidationResult = ValidationResult.ValidResult
            Try


                Dim sTyp = CType(value, String)

                If sTyp = "" Then
                    Result = New ValidationResult(False, "Typ - Dieses Feld muss ausgefüllt sein")
                    Return Result
                End If

                If sTyp.Length > 8 Then
                    Result = New ValidationResult(False, "Typ - Dieses Feld kann nicht mehr als 8 Zeichen haben")
                    Return Result
                End If

                Result = ValidationResult.ValidResult

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Validate ValidationRule_Typ", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return Result

        End Function
    End Class

    Public Class ValidationRule_SachnummerTeil
        Inherits ValidationRule
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Same checks as the Typ rule but with a limit of 7 characters: "1234567" passes and
        ''' "12345678" fails.
        ''' </summary>
        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As ValidationResult
            Dim Result As ValidationResult = ValidationResult.ValidResult
            Try


                Dim sSachnummerTeil = CType(value, String)

                If sSachnummerTeil = "" Then
                    Result = New ValidationResult(False, "Sachnummer Teil - Dieses Feld muss ausgefüllt sein")
                    Return Result
                End If

                If sSachnummerTeil.Length > 7 Then
                    Result = New ValidationResult(False, "Sachnummer Teil - Dieses Feld kann nicht mehr als 7 Zeichen haben")
                    Return Result
                End If

                Result = ValidationResult.ValidResult

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "Validate ValidationRule_SachnummerTeil", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try

            Return Result

        End Function
    End Class

    Public Class ValidationRule_MussGefuelltSein
        Inherits ValidationRule
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Only emptiness is checked, so whitespace such as " " passes because it is not equal to
        ''' "", and any text of any length is accepted.
        ''' </summary>
        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult
            Dim Result As ValidationResult = ValidationResult.ValidResult
            Try


                Dim sInputValue = CType(value, String)

                If sInputValue = "" Then
                    Result = New ValidationResult(False, "Dieses Feld muss ausgefüllt sein")
                    Return Result
                End If

                Result = ValidationResult.ValidResult

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "ValidationRule_MussGefuelltSein", MessageBoxButton.OK, MessageBoxImage.Warning)

            End Try

            Return Result

        End Function
    End Class

    Public Class ValidationRule_IXVIVANMessDatum
        Inherits ValidationRule
        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As ValidationResult
            Dim Result As ValidationResult = ValidationResult.ValidResult
            Try


                Dim sMessDatum = CType(value, String)

                ' In a Like pattern the dot is a literal character and each bracket matches
                ' exactly one digit from its range, and the whole string must match. So the input
                ' must be two digits, dot, two digits, dot, two digits; "5.7.23" or "15.07.2023"
                ' fails here.
                If Not sMessDatum Like "[0-3][0-9].[0-1][0-9].[0-9][0-9]" Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einem IXVIVANMess Datum ausgefüllt sein")
                    Return Result
                End If

                ' The pattern guarantees two digits at offsets 0 and 3, so CInt always succeeds;
                ' "05.11.24" yields day 5 and month 11.
                Dim iTag As System.Int32 = CInt(sMessDatum.Substring(0, 2))

                ' The pattern admits days 00 to 39, so 00 and 32 to 39 are rejected here.
                If iTag > 31 OrElse iTag = 0 Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einem gültigen Tag ausgefüllt sein")
                    Return Result
                End If

                ' The month pattern admits 00 to 19, so 00 and 13 to 19 are rejected next. The day
                ' is not checked against the month's length and the year is not checked, so
                ' "31.02.24" passes.
                Dim iMonat As System.Int32 = CInt(sMessDatum.Substring(3, 2))

                If iMonat > 12 OrElse iMonat = 0 Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einem gültigen Monat ausgefüllt sein")
                    Return Result
                End If

                Result = ValidationResult.ValidResult

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "ValidationRule_MussGefuelltSein", MessageBoxButton.OK, MessageBoxImage.Warning)

            End Try

            Return Result

        End Function
    End Class

    Public Class ValidationRule_IXVIVANMessUhrzeit
        Inherits ValidationRule
        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As ValidationResult
            Dim Result As ValidationResult = ValidationResult.ValidResult
            Try


                Dim sMessUhrzeit = CType(value, String)

                ' The hour pattern admits 00 to 29 and the minute pattern 00 to 59, each exactly
                ' two digits around a literal colon, so "7:30" fails the shape while "07:30"
                ' matches.
                If Not sMessUhrzeit Like "[0-2][0-9]:[0-5][0-9]" Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einem IXVIVANMess Datum ausgefüllt sein")
                    Return Result
                End If

                ' Hours 24 to 29 pass the pattern and are rejected by the following check: "24:00"
                ' fails while "23:59" passes.
                Dim iStunde As Int32 = CInt(sMessUhrzeit.Substring(0, 2))

                If iStunde > 23 Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einer gültigen Stunden ausgefüllt sein")
                    Return Result
                End If

                Dim iMinute As Int32 = CInt(sMessUhrzeit.Substring(3, 2))

                If iMinute > 59 Then
                    Result = New ValidationResult(False, "Dieses Feld muss mit einer gültigen Minute ausgefüllt sein")
                    Return Result
                End If

                Result = ValidationResult.ValidResult

            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, "ValidationRule_IXVIVANMessUhrzeit", MessageBoxButton.OK, MessageBoxImage.Warning)

            End Try

            Return Result

        End Function
    End Class
End Namespace
