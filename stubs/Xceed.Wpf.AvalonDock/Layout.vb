' Stand-in for Xceed.Wpf.AvalonDock (layout model): the layout tree DockingManager shows and ILayoutUpdateStrategy edits.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

Namespace Xceed.Wpf.AvalonDock.Layout

    Public Interface ILayoutElement
        ReadOnly Property Parent As ILayoutContainer
    End Interface

    Public Interface ILayoutContainer
        Inherits ILayoutElement
        ReadOnly Property ChildElements As IEnumerable(Of ILayoutElement)
        Sub RemoveChild(element As ILayoutElement)
    End Interface

    Public Interface ILayoutUpdateStrategy
        Function BeforeInsertAnchorable(layout As LayoutRoot, anchorableToShow As LayoutAnchorable, destinationContainer As ILayoutContainer) As Boolean
        Sub AfterInsertAnchorable(layout As LayoutRoot, anchorableShown As LayoutAnchorable)
        Function BeforeInsertDocument(layout As LayoutRoot, anchorableToShow As LayoutDocument, destinationContainer As ILayoutContainer) As Boolean
        Sub AfterInsertDocument(layout As LayoutRoot, anchorableShown As LayoutDocument)
    End Interface

    Public Module LayoutExtensions
        ''' <summary>All elements below the given one, depth first.</summary>
        <Extension>
        Public Iterator Function Descendents(element As ILayoutElement) As IEnumerable(Of ILayoutElement)
            Dim container = TryCast(element, ILayoutContainer)
            If container Is Nothing Then Return
            For Each child In container.ChildElements.ToList()
                Yield child
                For Each d In child.Descendents()
                    Yield d
                Next
            Next
        End Function

        ''' <summary>The nearest ancestor of type T, or Nothing.</summary>
        <Extension>
        Public Function FindParent(Of T As Class)(element As ILayoutElement) As T
            Dim p = element.Parent
            While p IsNot Nothing AndAlso TypeOf p IsNot T
                p = p.Parent
            End While
            Return TryCast(p, T)
        End Function
    End Module

    Public MustInherit Class LayoutElement
        Inherits DependencyObject
        Implements ILayoutElement

        Public Property Parent As ILayoutContainer Implements ILayoutElement.Parent
    End Class

    ''' <summary>Child list that keeps each child's Parent pointing at its owner.</summary>
    Public Class LayoutCollection(Of T As LayoutElement)
        Inherits Collection(Of T)

        Private ReadOnly _owner As ILayoutContainer

        Public Sub New(owner As ILayoutContainer)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, child As T)
            child.Parent?.RemoveChild(child)
            child.Parent = _owner
            MyBase.InsertItem(index, child)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, child As T)
            Me(index).Parent = Nothing
            child.Parent = _owner
            MyBase.SetItem(index, child)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Parent = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each child In Me
                child.Parent = Nothing
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    <ContentProperty("Children")>
    Public MustInherit Class LayoutGroup(Of T As LayoutElement)
        Inherits LayoutElement
        Implements ILayoutContainer

        Public ReadOnly Property Children As LayoutCollection(Of T)

        Protected Sub New()
            Children = New LayoutCollection(Of T)(Me)
        End Sub

        Public ReadOnly Property ChildElements As IEnumerable(Of ILayoutElement) Implements ILayoutContainer.ChildElements
            Get
                Return Children
            End Get
        End Property

        Public Sub RemoveChild(element As ILayoutElement) Implements ILayoutContainer.RemoveChild
            Children.Remove(TryCast(element, T))
        End Sub
    End Class

    <ContentProperty("RootPanel")>
    Public Class LayoutRoot
        Inherits LayoutElement
        Implements ILayoutContainer

        Private _rootPanel As LayoutPanel

        Public Sub New()
            RootPanel = New LayoutPanel()
        End Sub

        Public Property RootPanel As LayoutPanel
            Get
                Return _rootPanel
            End Get
            Set(value As LayoutPanel)
                If _rootPanel IsNot Nothing Then _rootPanel.Parent = Nothing
                _rootPanel = value
                If value IsNot Nothing Then value.Parent = Me
            End Set
        End Property

        Public ReadOnly Property ChildElements As IEnumerable(Of ILayoutElement) Implements ILayoutContainer.ChildElements
            Get
                ' Only the root panel is listed here, whereas AvalonDock's LayoutRoot also yields
                ' its four side panels, its floating windows and its hidden anchorables, so
                ' Descendents over a root never reaches anything outside RootPanel.
                Return If(_rootPanel Is Nothing, New ILayoutElement() {}, New ILayoutElement() {_rootPanel})
            End Get
        End Property

        Public Sub RemoveChild(element As ILayoutElement) Implements ILayoutContainer.RemoveChild
            If element Is _rootPanel Then RootPanel = Nothing
        End Sub
    End Class

    Public Class LayoutPanel
        Inherits LayoutGroup(Of LayoutElement)

        Public Property Orientation As Orientation
    End Class

    Public Class LayoutDocumentPaneGroup
        Inherits LayoutGroup(Of LayoutDocumentPane)
    End Class

    Public Class LayoutDocumentPane
        Inherits LayoutGroup(Of LayoutContent)
    End Class

    Public Class LayoutAnchorablePane
        Inherits LayoutGroup(Of LayoutAnchorable)

        Public Property Name As String
    End Class

    ''' <summary>A floating window of the layout; this stand-in never floats panes, so none is created.</summary>
    Public Class LayoutFloatingWindow
        Inherits LayoutGroup(Of LayoutElement)
    End Class

    ''' <summary>One document or tool: a view model or a UI element under a title.</summary>
    <ContentProperty("Content")>
    Public MustInherit Class LayoutContent
        Inherits LayoutElement

        Public Shared ReadOnly TitleProperty As DependencyProperty = DependencyProperty.Register("Title", GetType(String), GetType(LayoutContent))
        Public Shared ReadOnly ContentProperty As DependencyProperty = DependencyProperty.Register("Content", GetType(Object), GetType(LayoutContent))
        Public Shared ReadOnly CanCloseProperty As DependencyProperty = DependencyProperty.Register("CanClose", GetType(Boolean), GetType(LayoutContent), New PropertyMetadata(True))

        Public Property Title As String
            Get
                Return CStr(GetValue(TitleProperty))
            End Get
            Set(value As String)
                SetValue(TitleProperty, value)
            End Set
        End Property

        Public Property Content As Object
            Get
                Return GetValue(ContentProperty)
            End Get
            Set(value As Object)
                SetValue(ContentProperty, value)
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

        Public Property ContentId As String
    End Class

    Public Class LayoutDocument
        Inherits LayoutContent

        Public Property CanMove As Boolean = True
    End Class

    Public Class LayoutAnchorable
        Inherits LayoutContent

        Public Property AutoHideMinWidth As Double
        Public Property AutoHideMinHeight As Double
        Public Property FloatingWidth As Double
        Public Property FloatingHeight As Double
        Public Property FloatingTop As Double
        Public Property FloatingLeft As Double
    End Class

End Namespace

Namespace Xceed.Wpf.AvalonDock.Themes

    ''' <summary>A docking theme; this stand-in keeps the chosen theme without restyling.</summary>
    Public MustInherit Class Theme
    End Class

    Public Class AeroTheme
        Inherits Theme
    End Class

    Public Class VS2010Theme
        Inherits Theme
    End Class

    Public Class MetroTheme
        Inherits Theme
    End Class

End Namespace
