''' <summary>
''' Declares the class with no members here, so it adds no state or behavior.
''' </summary>
Public Class UCKoftdatenTest
End Class
