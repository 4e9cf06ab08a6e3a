' Static checks used before working with measurement identifiers and a command collection. Each
' check catches any exception, shows its message in a message box captioned with the class and
' method name, and then returns False.
Imports PCDLRN
Imports System.Text.RegularExpressions
Imports System.Windows

Public Class VerifyIf

    Const ConstClassName As String = "VerifyIf"


    Public Shared Function IsValidIXVIVANMessID(ByVal sID As String) As Boolean

        Dim blnReturnValue As Boolean = False
        Dim sProcedure As String = String.Format("{0} - {1}", ConstClassName, "IsValidIXVIVANMessID")
        Try
            Dim ObjMatches As MatchCollection = Nothing

            ' The ID is valid only when the pattern matches exactly once and that match starts at
            ' the first character. Two matches, or one match at index 3, give False. The match
            ' need not reach the end of the string.
            ObjMatches = m_regexNORDEVIKMessFeature.Matches(sID)


            If ObjMatches.Count = 1 Then
                If ObjMatches.Item(0).Index = 0 Then
                    blnReturnValue = True
                End If
            End If


        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, sProcedure, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return blnReturnValue
    End Function


    ''' <summary>
    ''' Prüft ob PF bzw FeatureID im kommando vorkommt.
    ''' Beim PMK gibt es immer nur ein Kommando mit der Bezeichnung PF bzw FeatureID.
    ''' </summary>
    ''' <param name="sFeatureID"></param>
    ''' <param name="cmds"></param>
    ''' <returns></returns>
    Public Shared Function IsFeatureAlreadyPresentInPP(ByVal sFeatureID As String, ByVal cmds As Commands) As Boolean

        Dim blnReturnValue As Boolean = False
        Dim sProcedure As String = String.Format("{0} - {1}", ConstClassName, "IsFeatureAlreadyPresentInPP")
        Try
            ' In VB, Nothing compares equal to "", so a Nothing or empty ID returns False before
            ' cmds is queried. Otherwise the feature counts as present when cmds.Item finds a
            ' command under that name.
            If sFeatureID <> "" AndAlso Not (cmds.Item(sFeatureID) Is Nothing) Then
                blnReturnValue = True
            End If

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, sProcedure, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
        Return blnReturnValue
    End Function


End Class
