' Stand-in for Xceed.Wpf.Toolkit (PropertyGrid.Attributes): the value lists a property grid offers in a combo box.
Namespace Xceed.Wpf.Toolkit.PropertyGrid.Attributes

    Public Interface IItemsSource
        Function GetValues() As ItemCollection
    End Interface

    Public Class Item
        Public Property Value As Object
        Public Property DisplayName As String
    End Class

    Public Class ItemCollection
        Inherits List(Of Item)

        Public Overloads Sub Add(value As Object, displayName As String)
            Add(New Item With {.Value = value, .DisplayName = displayName})
        End Sub
    End Class

    ''' <summary>Names the IItemsSource class whose values the grid offers for this property.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class ItemsSourceAttribute
        Inherits Attribute

        Public ReadOnly Property Type As Type

        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

End Namespace
