' Stand-in for Xceed.Wpf.Toolkit (PropertyGrid): lists and edits the browsable properties of SelectedObject, one Expander per category.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes

Namespace Xceed.Wpf.Toolkit.PropertyGrid

    ''' <summary>
    ''' Rows are grouped by category; each group is a GroupItem holding an Expander. Categories
    ''' and rows keep the order in which the type declares its properties.
    ''' </summary>
    Public Class PropertyGrid
        Inherits ItemsControl

        Public Shared ReadOnly SelectedObjectProperty As DependencyProperty = DependencyProperty.Register("SelectedObject", GetType(Object), GetType(PropertyGrid),
            New PropertyMetadata(Nothing, Sub(d, e) DirectCast(d, PropertyGrid).Rebuild()))

        ''' <summary>
        ''' The toolkit's PropertyGrid also shows a title bar, a search box, sort buttons and a
        ''' description panel; this template is only a scroll viewer around the grouped rows, with
        ''' horizontal scrolling turned off.
        ''' </summary>
        Public Sub New()
            Dim scroll As New FrameworkElementFactory(GetType(ScrollViewer))
            scroll.SetValue(ScrollViewer.HorizontalScrollBarVisibilityProperty, ScrollBarVisibility.Disabled)
            scroll.AppendChild(New FrameworkElementFactory(GetType(ItemsPresenter)))
            Template = New ControlTemplate(GetType(ItemsControl)) With {.VisualTree = scroll}

            Dim expanderFactory As New FrameworkElementFactory(GetType(Expander))
            expanderFactory.SetBinding(Expander.HeaderProperty, New Binding("Name"))
            expanderFactory.SetValue(Expander.IsExpandedProperty, True)
            expanderFactory.AppendChild(New FrameworkElementFactory(GetType(ItemsPresenter)))
            Dim groupContainer As New Style(GetType(GroupItem))
            groupContainer.Setters.Add(New Setter(TemplateProperty, New ControlTemplate(GetType(GroupItem)) With {.VisualTree = expanderFactory}))
            Me.GroupStyle.Add(New GroupStyle With {.ContainerStyle = groupContainer})
        End Sub

        Public Property SelectedObject As Object
            Get
                Return GetValue(SelectedObjectProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedObjectProperty, value)
            End Set
        End Property

        Private Sub Rebuild()
            Dim target = SelectedObject
            Dim rows As New List(Of PropertyItem)
            If target IsNot Nothing Then
                For Each descriptor As PropertyDescriptor In TypeDescriptor.GetProperties(target)
                    If descriptor.IsBrowsable Then rows.Add(New PropertyItem(target, descriptor))
                Next
            End If
            ' Rows are not sorted here, whereas the toolkit's PropertyGrid by default sorts
            ' categories and, within each category, properties by PropertyOrder and then by
            ' display name.
            Dim view = New ListCollectionView(rows)
            view.GroupDescriptions.Add(New CategoryGroup())
            ItemsSource = view
        End Sub

        Private Class CategoryGroup
            Inherits GroupDescription

            Public Overrides Function GroupNameFromItem(item As Object, level As Integer, culture As CultureInfo) As Object
                Return DirectCast(item, PropertyItem).Category
            End Function
        End Class
    End Class

    ''' <summary>One row: the display name and an editor bound to the property (read-only if it can't be written).</summary>
    Friend Class PropertyItem
        Inherits Grid

        Public ReadOnly Property Category As String
        Public ReadOnly Property DisplayName As String

        Public Sub New(target As Object, descriptor As PropertyDescriptor)
            Category = descriptor.Category
            DisplayName = descriptor.DisplayName
            ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(2, GridUnitType.Star)})
            ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(3, GridUnitType.Star)})
            Margin = New Thickness(4, 1, 4, 1)
            ToolTip = If(String.IsNullOrEmpty(descriptor.Description), Nothing, descriptor.Description)

            Dim readOnlyValue = descriptor.IsReadOnly
            Dim valueBinding As New Binding(descriptor.Name) With {.Source = target, .Mode = If(readOnlyValue, BindingMode.OneWay, BindingMode.TwoWay)}
            Dim source = TryCast(descriptor.Attributes(GetType(ItemsSourceAttribute)), ItemsSourceAttribute)
            Dim valueType = If(Nullable.GetUnderlyingType(descriptor.PropertyType), descriptor.PropertyType)
            Dim editor As Control
            If source IsNot Nothing Then
                Dim values = DirectCast(Activator.CreateInstance(source.Type), IItemsSource).GetValues()
                editor = New ComboBox With {.ItemsSource = values, .DisplayMemberPath = "DisplayName", .SelectedValuePath = "Value"}
                editor.SetBinding(Primitives.Selector.SelectedValueProperty, valueBinding)
            ElseIf valueType.IsEnum Then
                editor = New ComboBox With {.ItemsSource = [Enum].GetValues(valueType)}
                editor.SetBinding(Primitives.Selector.SelectedItemProperty, valueBinding)
            ElseIf valueType Is GetType(Boolean) Then
                editor = New CheckBox With {.VerticalAlignment = VerticalAlignment.Center}
                editor.SetBinding(Primitives.ToggleButton.IsCheckedProperty, valueBinding)
            Else
                editor = New TextBox With {.IsReadOnly = readOnlyValue}
                editor.SetBinding(TextBox.TextProperty, valueBinding)
            End If
            If readOnlyValue AndAlso TypeOf editor IsNot TextBox Then editor.IsEnabled = False
            SetColumn(editor, 1)
            Children.Add(New TextBlock With {.Text = DisplayName, .VerticalAlignment = VerticalAlignment.Center, .TextTrimming = TextTrimming.CharacterEllipsis})
            Children.Add(editor)
        End Sub
    End Class

End Namespace
