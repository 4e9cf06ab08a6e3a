Imports System.Runtime.CompilerServices

''' <summary>
''' Extension methods the project calls on library types.
''' </summary>
Public Module Module_IXVIVANMessExtensions

    ''' <summary>
    ''' Adds the pair only when the key is new; returns False when the key exists already.
    ''' </summary>
    <Extension>
    Public Function TryAdd(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), key As TKey, value As TValue) As Boolean
        If dict.ContainsKey(key) Then Return False
        dict.Add(key, value)
        Return True
    End Function

    <Extension>
    Public Function ToPCDPointData(p As Common.Math.WAI.Point) As PCDLRN.PointData
        Return Common.Math.WAI.Structures.Point3.CreatePointData(p)
    End Function

End Module
