Imports System.Collections.ObjectModel
''' <summary>
''' A collection of <see cref="LocationDimensionClass"/> objects.
''' </summary>
<Serializable()> Public Class LocationDimensionsClass
    Inherits ObservableCollection(Of LocationDimensionClass)

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializing constructor.
    ''' </summary>
    ''' <param name="collection">An <see cref="System.Collections.Generic.ICollection"/> whos items should be added to the collection.</param>
    Public Sub New(ByVal collection As System.Collections.Generic.ICollection(Of LocationDimensionClass))
        MyBase.New(collection)
    End Sub
    ''' <summary>
    ''' Returns the first dimension whose Feat1 equals ID, or Nothing. VB's = treats Nothing and an
    ''' empty string as equal, so either one matches both.
    ''' </summary>
    Public Function FindBy_Feat1(ID As String) As LocationDimensionClass
        For Each _Dim As LocationDimensionClass In Me
            If _Dim.Feat1 = ID Then
                Return _Dim 'found
            End If
        Next
        Return Nothing
    End Function
End Class
