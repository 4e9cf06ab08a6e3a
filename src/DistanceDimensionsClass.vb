' Observable list of DistanceDimensionClass objects, so bound views see adds and removals, with a
' lookup by first feature name.
Imports System.Collections.ObjectModel
<Serializable()> Public Class DistanceDimensionsClass
    Inherits ObservableCollection(Of DistanceDimensionClass)
    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(collection As ICollection(Of DistanceDimensionClass))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Returns the first item in collection order whose Feat1 equals ID, or Nothing when none
    ''' matches or the list is empty.
    ''' </summary>
    Public Function FindBy_Feat1(ID As String) As DistanceDimensionClass
        Dim returnValue As DistanceDimensionClass = Nothing
        For Each DistanceDimension As DistanceDimensionClass In Me
            If DistanceDimension.Feat1 = ID Then
                returnValue = DistanceDimension
                Exit For
            End If
        Next
        Return returnValue
    End Function
End Class
