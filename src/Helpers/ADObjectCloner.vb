' Copies an object by serializing it to JSON with System.Text.Json and deserializing the result
' into a new object graph.
Imports System.Text.Json
Imports System.Windows

Namespace Helpers
    Public Class ADObjectCloner

        Public Shared Function DeepCopy(Of T)(ByVal [Object] As T) As T
            Try
                ' With IncludeFields, public fields are copied as well as public properties;
                ' non-public state is not carried over.
                Dim jsonSerializerOptions As New JsonSerializerOptions With {
                    .IncludeFields = True
                }

                Return JsonSerializer.Deserialize(Of T)(
                     JsonSerializer.Serialize(Of T)([Object], jsonSerializerOptions),
                     jsonSerializerOptions
                 )
            Catch ex As Exception
                MessageBox.Show(ex.Message, NameOf(ADObjectCloner) & " - " & NameOf(ADObjectCloner.DeepCopy) & "()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            ' Reached only after an exception; the caller then gets the original instance back,
            ' not a copy.
            Return [Object]
        End Function

    End Class
End Namespace
