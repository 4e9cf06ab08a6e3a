' Stand-in for Xceed.Wpf.AvalonDock (DockingManager): documents as tabs in the middle, tools as tabs at the right side.
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock.Themes

<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/avalondock", "Xceed.Wpf.AvalonDock")>
<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/avalondock", "Xceed.Wpf.AvalonDock.Layout")>

Namespace Xceed.Wpf.AvalonDock

    ''' <summary>
    ''' Shows the LayoutDocuments and LayoutAnchorables of Layout. Items of DocumentsSource and
    ''' AnchorablesSource are wrapped in such elements and placed through LayoutUpdateStrategy.
    ''' </summary>
    <ContentProperty("Layout")>
    Public Class DockingManager
        Inherits Control

        Public Shared ReadOnly DocumentsSourceProperty As DependencyProperty = DependencyProperty.Register("DocumentsSource", GetType(IEnumerable), GetType(DockingManager),
            New PropertyMetadata(Nothing, AddressOf OnSourceChanged))
        Public Shared ReadOnly AnchorablesSourceProperty As DependencyProperty = DependencyProperty.Register("AnchorablesSource", GetType(IEnumerable), GetType(DockingManager),
            New PropertyMetadata(Nothing, AddressOf OnSourceChanged))
        Public Shared ReadOnly ActiveContentProperty As DependencyProperty = DependencyProperty.Register("ActiveContent", GetType(Object), GetType(DockingManager),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnActiveContentChanged))
        Public Shared ReadOnly ThemeProperty As DependencyProperty = DependencyProperty.Register("Theme", GetType(Theme), GetType(DockingManager))

        ''' <summary>
        ''' This stub puts everything in one fixed grid: documents on the left, then a splitter,
        ''' then a tools column that is 300 wide when there is any anchorable. AvalonDock instead
        ''' arranges panes from the layout tree and supports floating and auto-hidden panes. Here
        ''' the nesting, orientation and sizes of the layout panels are ignored.
        ''' </summary>
        Private ReadOnly _root As New Grid()
        Private ReadOnly _documentTabs As New LayoutTabControl(Me, False)
        Private ReadOnly _anchorableTabs As New LayoutTabControl(Me, True) With {.TabStripPlacement = Dock.Bottom}
        Private ReadOnly _splitter As New GridSplitter With {.Width = 5, .HorizontalAlignment = HorizontalAlignment.Stretch}
        Private ReadOnly _documents As New ObservableCollection(Of LayoutContent)
        Private ReadOnly _anchorables As New ObservableCollection(Of LayoutContent)
        Private ReadOnly _documentMap As New Dictionary(Of Object, LayoutContent)
        Private ReadOnly _anchorableMap As New Dictionary(Of Object, LayoutContent)
        Private _layout As New LayoutRoot()

        Public Sub New()
            _root.ColumnDefinitions.Add(New ColumnDefinition())
            _root.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto})
            _root.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(0)})
            Grid.SetColumn(_splitter, 1)
            Grid.SetColumn(_anchorableTabs, 2)
            _root.Children.Add(_documentTabs)
            _root.Children.Add(_splitter)
            _root.Children.Add(_anchorableTabs)
            _documentTabs.ItemsSource = _documents
            _anchorableTabs.ItemsSource = _anchorables
            AddVisualChild(_root)
            AddHandler Loaded, Sub() Refresh()
            Refresh()
        End Sub

        Public Property Layout As LayoutRoot
            Get
                Return _layout
            End Get
            Set(value As LayoutRoot)
                _layout = If(value, New LayoutRoot())
                _documentMap.Clear()
                _anchorableMap.Clear()
                Refresh()
            End Set
        End Property

        Public Property LayoutUpdateStrategy As ILayoutUpdateStrategy

        Public Property LayoutItemTemplateSelector As DataTemplateSelector
            Get
                Return _documentTabs.ContentTemplateSelector
            End Get
            Set(value As DataTemplateSelector)
                _documentTabs.ContentTemplateSelector = value
                _anchorableTabs.ContentTemplateSelector = value
            End Set
        End Property

        Public Property LayoutItemContainerStyleSelector As StyleSelector

        Public Property DocumentsSource As IEnumerable
            Get
                Return CType(GetValue(DocumentsSourceProperty), IEnumerable)
            End Get
            Set(value As IEnumerable)
                SetValue(DocumentsSourceProperty, value)
            End Set
        End Property

        Public Property AnchorablesSource As IEnumerable
            Get
                Return CType(GetValue(AnchorablesSourceProperty), IEnumerable)
            End Get
            Set(value As IEnumerable)
                SetValue(AnchorablesSourceProperty, value)
            End Set
        End Property

        Public Property ActiveContent As Object
            Get
                Return GetValue(ActiveContentProperty)
            End Get
            Set(value As Object)
                SetValue(ActiveContentProperty, value)
            End Set
        End Property

        ''' <summary>Kept only; the stand-in draws every theme the same.</summary>
        Public Property Theme As Theme
            Get
                Return CType(GetValue(ThemeProperty), Theme)
            End Get
            Set(value As Theme)
                SetValue(ThemeProperty, value)
            End Set
        End Property

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Media.Visual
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

        Private Shared Sub OnSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim manager = DirectCast(d, DockingManager)
            Dim oldSource = TryCast(e.OldValue, INotifyCollectionChanged)
            Dim newSource = TryCast(e.NewValue, INotifyCollectionChanged)
            If oldSource IsNot Nothing Then RemoveHandler oldSource.CollectionChanged, AddressOf manager.OnSourceCollectionChanged
            If newSource IsNot Nothing Then AddHandler newSource.CollectionChanged, AddressOf manager.OnSourceCollectionChanged
            manager.Refresh()
        End Sub

        Private Sub OnSourceCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If Dispatcher.CheckAccess() Then Refresh() Else Dispatcher.Invoke(AddressOf Refresh)
        End Sub

        ''' <summary>Brings the layout in line with both sources, then the tabs in line with the layout.</summary>
        Private Sub Refresh()
            SyncSource(DocumentsSource, _documentMap, False)
            SyncSource(AnchorablesSource, _anchorableMap, True)
            Dim all = _layout.Descendents().OfType(Of LayoutContent)().ToList()
            SyncTabs(_documents, all.Where(Function(c) TypeOf c IsNot LayoutAnchorable).ToList())
            SyncTabs(_anchorables, all.OfType(Of LayoutAnchorable)().Cast(Of LayoutContent)().ToList())
            Dim hasTools = _anchorables.Count > 0
            _root.ColumnDefinitions(2).Width = If(hasTools, New GridLength(300), New GridLength(0))
            _splitter.Visibility = If(hasTools, Visibility.Visible, Visibility.Collapsed)
            _anchorableTabs.Visibility = _splitter.Visibility
        End Sub

        Private Sub SyncSource(source As IEnumerable, map As Dictionary(Of Object, LayoutContent), isTool As Boolean)
            Dim models = If(source Is Nothing, New List(Of Object), source.Cast(Of Object)().ToList())
            For Each gone In map.Keys.Where(Function(m) Not models.Contains(m)).ToList()
                map(gone).Parent?.RemoveChild(map(gone))
                map.Remove(gone)
            Next
            Dim strategy = LayoutUpdateStrategy
            For i = 0 To models.Count - 1
                Dim model = models(i)
                If map.ContainsKey(model) Then Continue For
                If isTool Then
                    Dim tool As New LayoutAnchorable With {.Content = model}
                    map(model) = tool
                    Dim pane = _layout.Descendents().OfType(Of LayoutAnchorablePane)().FirstOrDefault()
                    If pane Is Nothing Then
                        pane = New LayoutAnchorablePane()
                        _layout.RootPanel.Children.Add(pane)
                    End If
                    If strategy Is Nothing OrElse Not strategy.BeforeInsertAnchorable(_layout, tool, pane) Then pane.Children.Add(tool)
                    strategy?.AfterInsertAnchorable(_layout, tool)
                Else
                    Dim document As New LayoutDocument With {.Content = model}
                    map(model) = document
                    Dim pane = _layout.Descendents().OfType(Of LayoutDocumentPane)().FirstOrDefault()
                    ' When the layout has no LayoutDocumentPane, this stub adds one to RootPanel.
                    ' AvalonDock throws an InvalidOperationException in this case, because its
                    ' layout must hold at least one document pane before it can host documents.
                    If pane Is Nothing Then
                        pane = New LayoutDocumentPane()
                        _layout.RootPanel.Children.Add(pane)
                    End If
                    If strategy Is Nothing OrElse Not strategy.BeforeInsertDocument(_layout, document, pane) Then
                        pane.Children.Insert(Math.Min(i, pane.Children.Count), document)
                    End If
                    strategy?.AfterInsertDocument(_layout, document)
                End If
            Next
        End Sub

        Private Shared Sub SyncTabs(tabs As ObservableCollection(Of LayoutContent), wanted As List(Of LayoutContent))
            For Each gone In tabs.Except(wanted).ToList()
                tabs.Remove(gone)
            Next
            For i = 0 To wanted.Count - 1
                Dim j = tabs.IndexOf(wanted(i))
                If j < 0 Then
                    tabs.Insert(i, wanted(i))
                ElseIf j <> i Then
                    tabs.Move(j, i)
                End If
            Next
        End Sub

        ''' <summary>Selects the tab showing the new active content and marks only that item active.</summary>
        Private Shared Sub OnActiveContentChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim manager = DirectCast(d, DockingManager)
            For Each tabs In {manager._documentTabs, manager._anchorableTabs}
                For Each content In tabs.Items.Cast(Of LayoutContent)()
                    Dim item = TryCast(tabs.ItemContainerGenerator.ContainerFromItem(content), LayoutItem)
                    If item Is Nothing Then Continue For
                    Dim active = e.NewValue IsNot Nothing AndAlso item.Model Is e.NewValue
                    If active Then item.SetCurrentValue(TabItem.IsSelectedProperty, True)
                    If item.IsActive <> active Then item.SetCurrentValue(LayoutItem.IsActiveProperty, active)
                Next
            Next
        End Sub

        ''' <summary>Tab strip of one area; its tabs are LayoutDocumentItems or LayoutAnchorableItems.</summary>
        Private Class LayoutTabControl
            Inherits TabControl

            Private ReadOnly _manager As DockingManager
            Private ReadOnly _isTool As Boolean

            Public Sub New(manager As DockingManager, isTool As Boolean)
                _manager = manager
                _isTool = isTool
            End Sub

            Protected Overrides Function GetContainerForItemOverride() As DependencyObject
                Return If(_isTool, CType(New LayoutAnchorableItem(), LayoutItem), New LayoutDocumentItem())
            End Function

            Protected Overrides Function IsItemItsOwnContainerOverride(item As Object) As Boolean
                Return TypeOf item Is LayoutItem
            End Function

            ''' <summary>The tab shows the element's Content; the manager's style selector styles it, or else it takes the element's title.</summary>
            Protected Overrides Sub PrepareContainerForItemOverride(element As DependencyObject, item As Object)
                MyBase.PrepareContainerForItemOverride(element, item)
                Dim tab = DirectCast(element, LayoutItem)
                Dim content = DirectCast(item, LayoutContent)
                tab.Manager = _manager
                tab.LayoutElement = content
                tab.Model = content.Content
                tab.DataContext = tab
                tab.SetBinding(ContentControl.ContentProperty, New Binding("Content") With {.Source = content})
                Dim style = _manager.LayoutItemContainerStyleSelector?.SelectStyle(content.Content, tab)
                If style IsNot Nothing Then
                    tab.Style = style
                Else
                    tab.SetBinding(LayoutItem.TitleProperty, New Binding("Title") With {.Source = content})
                    tab.SetBinding(LayoutItem.CanCloseProperty, New Binding("CanClose") With {.Source = content})
                End If
            End Sub

            ''' <summary>The content of a newly selected tab becomes the manager's ActiveContent.</summary>
            Protected Overrides Sub OnSelectionChanged(e As SelectionChangedEventArgs)
                MyBase.OnSelectionChanged(e)
                Dim content = TryCast(SelectedItem, LayoutContent)
                If content IsNot Nothing Then
                    _manager.SetCurrentValue(ActiveContentProperty, content.Content)
                ElseIf Not _manager._documents.Concat(_manager._anchorables).Any(Function(c) c.Content Is _manager.ActiveContent) Then
                    _manager.SetCurrentValue(ActiveContentProperty, Nothing)
                End If
            End Sub
        End Class

    End Class

End Namespace
