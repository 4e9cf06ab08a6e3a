' Stand-in for AutoCompleteTextBox (Editors): a text box that lists a provider's suggestions in a popup; choosing one sets SelectedItem.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media

Namespace AutoCompleteTextBox.Editors

    Public Interface ISuggestionProvider
        ''' <summary>The suggestions for the typed text; Nothing or empty for none.</summary>
        Function GetSuggestions(filter As String) As System.Collections.IEnumerable
    End Interface

    Public Class AutoCompleteTextBox
        Inherits Control

        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(AutoCompleteTextBox),
            New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(AutoCompleteTextBox),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly ProviderProperty As DependencyProperty = DependencyProperty.Register("Provider", GetType(ISuggestionProvider), GetType(AutoCompleteTextBox))
        Public Shared ReadOnly DisplayMemberProperty As DependencyProperty = DependencyProperty.Register("DisplayMember", GetType(String), GetType(AutoCompleteTextBox))
        Public Shared ReadOnly WatermarkProperty As DependencyProperty = DependencyProperty.Register("Watermark", GetType(String), GetType(AutoCompleteTextBox))

        Private ReadOnly _root As New Grid()
        Private ReadOnly _textBox As New TextBox()
        Private ReadOnly _list As New ListBox With {.MaxHeight = 300}
        Private ReadOnly _popup As New Popup With {.StaysOpen = False, .Placement = PlacementMode.Bottom}
        Private _committing As Boolean

        Public Sub New()
            Dim watermark As New TextBlock With {.Foreground = Brushes.Gray, .IsHitTestVisible = False, .Margin = New Thickness(4, 0, 0, 0),
                .VerticalAlignment = VerticalAlignment.Center}
            watermark.SetBinding(TextBlock.TextProperty, New Binding("Watermark") With {.Source = Me})
            watermark.SetBinding(VisibilityProperty, New Binding("Text") With {.Source = _textBox, .Converter = New EmptyToVisibleConverter()})
            _textBox.SetBinding(TextBox.TextProperty, New Binding("Text") With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            _list.SetBinding(ItemsControl.DisplayMemberPathProperty, New Binding("DisplayMember") With {.Source = Me})
            _popup.PlacementTarget = _textBox
            _popup.Child = _list
            _popup.SetBinding(WidthProperty, New Binding("ActualWidth") With {.Source = _textBox})
            _root.Children.Add(_textBox)
            _root.Children.Add(watermark)
            _root.Children.Add(_popup)
            AddVisualChild(_root)
            AddHandler _textBox.TextChanged, AddressOf OnTextChanged
            AddHandler _textBox.PreviewKeyDown, AddressOf OnTextKeyDown
            AddHandler _list.PreviewMouseLeftButtonUp, Sub() If _list.SelectedItem IsNot Nothing Then Commit(_list.SelectedItem)
        End Sub

        Public Property Text As String
            Get
                Return CStr(GetValue(TextProperty))
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property

        Public Property Provider As ISuggestionProvider
            Get
                Return CType(GetValue(ProviderProperty), ISuggestionProvider)
            End Get
            Set(value As ISuggestionProvider)
                SetValue(ProviderProperty, value)
            End Set
        End Property

        ''' <summary>Property of a suggestion shown in the list and put into the box when chosen.</summary>
        Public Property DisplayMember As String
            Get
                Return CStr(GetValue(DisplayMemberProperty))
            End Get
            Set(value As String)
                SetValue(DisplayMemberProperty, value)
            End Set
        End Property

        Public Property Watermark As String
            Get
                Return CStr(GetValue(WatermarkProperty))
            End Get
            Set(value As String)
                SetValue(WatermarkProperty, value)
            End Set
        End Property

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return _root
        End Function

        Protected Overrides Function MeasureOverride(constraint As Size) As Size
            _root.Measure(constraint)
            Return _root.DesiredSize
        End Function

        Protected Overrides Function ArrangeOverride(arrangeBounds As Size) As Size
            _root.Arrange(New Rect(arrangeBounds))
            Return arrangeBounds
        End Function

        Private Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
            If _committing Then Return
            ' Asks the provider at once, on the UI thread, on every text change. The library
            ' control waits a delay after typing and fetches suggestions on a background thread.
            Dim suggestions As System.Collections.IEnumerable = If(Provider Is Nothing OrElse _textBox.Text = "", Nothing, Provider.GetSuggestions(_textBox.Text))
            _list.ItemsSource = suggestions
            _popup.IsOpen = suggestions IsNot Nothing AndAlso suggestions.GetEnumerator().MoveNext()
        End Sub

        ''' <summary>Down/Up move through the list, Enter chooses the marked (or first) suggestion, Escape closes it.</summary>
        Private Sub OnTextKeyDown(sender As Object, e As KeyEventArgs)
            If Not _popup.IsOpen Then Return
            Select Case e.Key
                Case Key.Down
                    _list.SelectedIndex = Math.Min(_list.SelectedIndex + 1, _list.Items.Count - 1)
                Case Key.Up
                    _list.SelectedIndex = Math.Max(_list.SelectedIndex - 1, 0)
                Case Key.Enter
                    Commit(If(_list.SelectedItem, _list.Items(0)))
                Case Key.Escape
                    _popup.IsOpen = False
                Case Else
                    Return
            End Select
            If _list.SelectedItem IsNot Nothing Then _list.ScrollIntoView(_list.SelectedItem)
            e.Handled = True
        End Sub

        Private Sub Commit(item As Object)
            _committing = True
            Dim member = If(String.IsNullOrEmpty(DisplayMember), Nothing, TypeDescriptor.GetProperties(item)(DisplayMember))
            _textBox.Text = If(member Is Nothing, item?.ToString(), member.GetValue(item)?.ToString())
            _textBox.CaretIndex = _textBox.Text.Length
            _committing = False
            _popup.IsOpen = False
            SelectedItem = item
        End Sub

        Private Class EmptyToVisibleConverter
            Implements IValueConverter

            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
                Return If(String.IsNullOrEmpty(CStr(value)), Visibility.Visible, Visibility.Collapsed)
            End Function

            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
                Throw New NotSupportedException()
            End Function
        End Class
    End Class

End Namespace
