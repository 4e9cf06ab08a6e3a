' Stand-in for the maker's Common.ProcessIPDFile: reads the IPD technology file into the default
' parameters of each auto feature type and writes them into a newly added feature.
' IPD file format (plain text, one default per line; empty lines and lines starting with # or ' are skipped):
'   <Section>;<Field>;<Index>;<TEXT|TOGGLE>;<Value>     e.g.  DefAutoCircle;FIELD_NOM_ANGLE;1;TEXT;90
'   Section: DefAutoSurfacePoint, DefAutoCircle, DefAutoRoundSlot, DefAutoSquareSlot, DefAutoEdge, DefLaserCircle,
'   DefLaserRoundSlot, DefLaserSquareSlot, DefLaserSurfacePoint or DefLaserEdgePoint. Field: a PCDLRN.ENUM_FIELD_TYPES
'   name or number. TEXT writes Command.PutText(Value, Field, Index), TOGGLE Command.SetToggleString(CInt(Value), Field, Index).
Imports System.Diagnostics
Imports System.IO

Namespace Common.ProcessIPDFile

    Public Class ProcessIPDFile

        ''' <summary>The default parameters of one auto feature type, in file order.</summary>
        Public Class FeatureDefaults
            Public ReadOnly Property Fields As New List(Of FieldDefault)

            Public Sub Write_Defaults(cmd As PCDLRN.Command)
                For Each f In Fields
                    If f.IsToggle Then
                        cmd.SetToggleString(CInt(f.Value), f.Field, f.Index)
                    Else
                        cmd.PutText(f.Value, f.Field, f.Index)
                    End If
                Next
            End Sub
        End Class

        Public Class FieldDefault
            Public Property Field As PCDLRN.ENUM_FIELD_TYPES
            Public Property Index As Integer
            Public Property IsToggle As Boolean
            Public Property Value As String
        End Class

        Public Class IPDDefaults
            Public Enum ENUM_IPDFILE
                IPDFILE_OK
                NO_IPDFILE
                IPDFILE_ERROR
            End Enum

            Public Property DefAutoSurfacePoint As New FeatureDefaults
            Public Property DefAutoCircle As New FeatureDefaults
            Public Property DefAutoRoundSlot As New FeatureDefaults
            Public Property DefAutoSquareSlot As New FeatureDefaults
            Public Property DefAutoEdge As New FeatureDefaults
            Public Property DefLaserCircle As New FeatureDefaults
            Public Property DefLaserRoundSlot As New FeatureDefaults
            Public Property DefLaserSquareSlot As New FeatureDefaults
            Public Property DefLaserSurfacePoint As New FeatureDefaults
            Public Property DefLaserEdgePoint As New FeatureDefaults

            ''' <summary>
            ''' Reads the IPD file into new defaults given back in d. A missing file gives NO_IPDFILE, a
            ''' faulty line IPDFILE_ERROR (d is then left as it was); both are told in a message box.
            ''' </summary>
            Public Shared Function ImportIPDFileAndManageAllConditions(ByRef d As IPDDefaults, ipdPath As String, windowTitle As String) As ENUM_IPDFILE
                If String.IsNullOrEmpty(ipdPath) OrElse Not File.Exists(ipdPath) Then
                    Tell($"IPD file not found: {ipdPath}", windowTitle)
                    Return ENUM_IPDFILE.NO_IPDFILE
                End If
                Dim n = 0
                Try
                    Dim r As New IPDDefaults
                    For Each line In File.ReadAllLines(ipdPath)
                        n += 1
                        Dim s = line.Trim()
                        If s = "" OrElse s.StartsWith("#") OrElse s.StartsWith("'") Then Continue For
                        Dim p = s.Split({";"c}, 5)
                        If p.Length < 5 Then Throw New FormatException("5 fields expected")
                        Dim section = TryCast(GetType(IPDDefaults).GetProperty(p(0).Trim())?.GetValue(r), FeatureDefaults)
                        If section Is Nothing Then Throw New FormatException($"unknown section {p(0)}")
                        Dim kind = p(3).Trim().ToUpperInvariant()
                        If kind <> "TEXT" AndAlso kind <> "TOGGLE" Then Throw New FormatException($"unknown kind {p(3)}")
                        Dim f As New FieldDefault With {
                            .Field = CType([Enum].Parse(GetType(PCDLRN.ENUM_FIELD_TYPES), p(1).Trim(), True), PCDLRN.ENUM_FIELD_TYPES),
                            .Index = Integer.Parse(p(2).Trim()),
                            .IsToggle = kind = "TOGGLE",
                            .Value = p(4)}
                        If f.IsToggle Then Integer.Parse(f.Value.Trim())
                        section.Fields.Add(f)
                    Next
                    d = r
                    Return ENUM_IPDFILE.IPDFILE_OK
                Catch ex As Exception
                    Tell($"IPD file {ipdPath}, line {n}: {ex.Message}", windowTitle)
                    Return ENUM_IPDFILE.IPDFILE_ERROR
                End Try
            End Function

            Private Shared Sub Tell(text As String, caption As String)
                Trace.WriteLine(text)
                Try
                    ShowMessage(text, caption)
                Catch ex As Exception
                    ' No WPF here (e.g. a test): the trace line above is the message.
                End Try
            End Sub

            Private Shared Sub ShowMessage(text As String, caption As String)
                System.Windows.MessageBox.Show(text, caption, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            End Sub
        End Class

    End Class

End Namespace
