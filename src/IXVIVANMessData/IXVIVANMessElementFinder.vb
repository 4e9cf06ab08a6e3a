' Looks up, at construction, the first list element whose Adresse.FinalName equals the given text
' and exposes it as Found.
Namespace IXVIVANMessData
    <Serializable>
    Public Class IXVIVANMessElementFinder
        Public Found As IXVIVANMessElement
        Private mToFind As String

        Public Sub New(lst As List(Of IXVIVANMessElement), tofind As String)
            mToFind = tofind
            ' List.Find returns Nothing when no element matches.
            Found = lst.Find(AddressOf find)
        End Sub

        Private Function find(Element As IXVIVANMessElement) As Boolean
            Return Element.Adresse.FinalName = mToFind
        End Function

    End Class
End Namespace
