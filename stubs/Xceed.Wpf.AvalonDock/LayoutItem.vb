' Stand-in for Xceed.Wpf.AvalonDock (LayoutItem): the tab that shows one document or tool; item styles set its properties.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports Xceed.Wpf.AvalonDock.Layout

Namespace Xceed.Wpf.AvalonDock

    ''' <summary>
    ''' A tab whose DataContext is itself, so item styles bind to the view model as "Model.X".
    ''' IsSelected and Visibility are the tab's own.
    ''' </summary>
    Public Class LayoutItem
        Inherits TabItem

        Public Shared ReadOnly TitleProperty As DependencyProperty = DependencyProperty.Register("Title", GetType(String), GetType(LayoutItem))
        Public Shared ReadOnly IconSourceProperty As DependencyProperty = DependencyProperty.Register("IconSource", GetType(ImageSource), GetType(LayoutItem))
        Public Shared ReadOnly ContentIdProperty As DependencyProperty = DependencyProperty.Register("ContentId", GetType(String), GetType(LayoutItem))
        Public Shared ReadOnly CanCloseProperty As DependencyProperty = DependencyProperty.Register("CanClose", GetType(Boolean), GetType(LayoutItem), New PropertyMetadata(True))
        ''' <summary>
        ''' With no binding this stays Nothing, so the header's close button gets no command and
        ''' does nothing; AvalonDock's LayoutItem falls back to its own built-in close command when
        ''' none is set.
        ''' </summary>
        Public Shared ReadOnly CloseCommandProperty As DependencyProperty = DependencyProperty.Register("CloseCommand", GetType(ICommand), GetType(LayoutItem))
        Public Shared ReadOnly IsActiveProperty As DependencyProperty = DependencyProperty.Register("IsActive", GetType(Boolean), GetType(LayoutItem),
            New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnIsActiveChanged))
        Public Shared ReadOnly ModelProperty As DependencyProperty = DependencyProperty.Register("Model", GetType(Object), GetType(LayoutItem))

        ''' <summary>
        ''' AvalonDock's LayoutItem is a plain FrameworkElement that draws nothing and builds no
        ''' header; here the item is itself the tab, and its header is an icon, the title and a
        ''' close button, each bound to this item's own properties.
        ''' </summary>
        Public Sub New()
            Dim icon As New Image With {.MaxWidth = 16, .MaxHeight = 16, .Margin = New Thickness(0, 0, 4, 0)}
            icon.SetBinding(Image.SourceProperty, New Binding("IconSource") With {.Source = Me})
            Dim text As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center}
            text.SetBinding(TextBlock.TextProperty, New Binding("Title") With {.Source = Me})
            Dim close As New Button With {.Content = "x", .Padding = New Thickness(3, 0, 3, 0), .Margin = New Thickness(6, 0, 0, 0),
                .BorderThickness = New Thickness(0), .Background = Brushes.Transparent}
            close.SetBinding(Button.CommandProperty, New Binding("CloseCommand") With {.Source = Me})
            close.SetBinding(VisibilityProperty, New Binding("CanClose") With {.Source = Me, .Converter = New BooleanToVisibilityConverter()})
            Dim headerPanel As New StackPanel With {.Orientation = Orientation.Horizontal}
            headerPanel.Children.Add(icon)
            headerPanel.Children.Add(text)
            headerPanel.Children.Add(close)
            Header = headerPanel
        End Sub

        ''' <summary>The layout element (LayoutDocument or LayoutAnchorable) this tab shows.</summary>
        Public Property LayoutElement As LayoutContent

        Public Property Title As String
            Get
                Return CStr(GetValue(TitleProperty))
            End Get
            Set(value As String)
                SetValue(TitleProperty, value)
            End Set
        End Property

        Public Property IconSource As ImageSource
            Get
                Return CType(GetValue(IconSourceProperty), ImageSource)
            End Get
            Set(value As ImageSource)
                SetValue(IconSourceProperty, value)
            End Set
        End Property

        Public Property ContentId As String
            Get
                Return CStr(GetValue(ContentIdProperty))
            End Get
            Set(value As String)
                SetValue(ContentIdProperty, value)
            End Set
        End Property

        Public Property CanClose As Boolean
            Get
                Return CBool(GetValue(CanCloseProperty))
            End Get
            Set(value As Boolean)
                SetValue(CanCloseProperty, value)
            End Set
        End Property

        Public Property CloseCommand As ICommand
            Get
                Return CType(GetValue(CloseCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(CloseCommandProperty, value)
            End Set
        End Property

        Public Property IsActive As Boolean
            Get
                Return CBool(GetValue(IsActiveProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsActiveProperty, value)
            End Set
        End Property

        Public Property Model As Object
            Get
                Return GetValue(ModelProperty)
            End Get
            Set(value As Object)
                SetValue(ModelProperty, value)
            End Set
        End Property

        Friend Manager As DockingManager

        ''' <summary>An item made active (by its view model or by the manager) is selected and becomes the manager's ActiveContent.</summary>
        Private Shared Sub OnIsActiveChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim item = DirectCast(d, LayoutItem)
            If CBool(e.NewValue) AndAlso item.Manager IsNot Nothing Then
                item.SetCurrentValue(IsSelectedProperty, True)
                item.Manager.SetCurrentValue(DockingManager.ActiveContentProperty, item.Model)
            End If
        End Sub
    End Class

    Public Class LayoutDocumentItem
        Inherits LayoutItem
    End Class

    Public Class LayoutAnchorableItem
        Inherits LayoutItem
    End Class

End Namespace
