' Picks a container style for each item in the docking layout by the item's runtime type, choosing
' among the styles assigned to its Style properties. SelectStyle tests the types in a fixed order
' and returns on the first match. Items of any unlisted type get whatever the base StyleSelector
' returns.
Imports System.Windows
Imports System.Windows.Controls
Imports Xceed.Wpf.AvalonDock.Layout

Namespace ViewModel
    Public Class ViewModel_AvalonPaneSelectorStyle
        Inherits StyleSelector

        '-- ToolStyle
        Private _ToolStyle As Style
        ''' <summary>
        ''' These style properties only store what they are given and raise no change notification;
        ''' a property left unassigned makes SelectStyle return Nothing for every type mapped to it.
        ''' </summary>
        Public Property ToolStyle() As Style
            Get
                Return _ToolStyle
            End Get
            Set(value As Style)
                _ToolStyle = value
            End Set
        End Property

        '-- LayoutAnchorableStyle
        Private _LayoutAnchorableStyle As Style
        Public Property LayoutAnchorableStyle() As Style
            Get
                Return _LayoutAnchorableStyle
            End Get
            Set(value As Style)
                _LayoutAnchorableStyle = value
            End Set
        End Property

        '-- AnchorableStyle
        Private _AnchorableStyle As Style
        Public Property AnchorableStyle() As Style
            Get
                Return _AnchorableStyle
            End Get
            Set(value As Style)
                _AnchorableStyle = value
            End Set
        End Property

        '-- DocumentStyle
        Private _DocumentStyle As Style
        Public Property DocumentStyle() As Style
            Get
                Return _DocumentStyle
            End Get
            Set(value As Style)
                _DocumentStyle = value
            End Set
        End Property

        Private _FileStyle As Style
        Public Property FileStyle() As Style
            Get
                Return _FileStyle
            End Get
            Set(value As Style)
                _FileStyle = value
            End Set
        End Property

        ''' <summary>
        ''' TypeOf also matches subclasses, so a class derived from a listed view model takes that
        ''' entry's style; when several entries apply, the earliest test decides.
        ''' </summary>
        Public Overrides Function SelectStyle(item As Object, container As DependencyObject) As Style

            Dim tempStyle = item.GetType

            ' Licence information uses the document style, in the same group as ViewModel_Features
            ' and ViewModel_MapStructure, while the tool and settings view models get the
            ' anchorable style.
            If TypeOf (item) Is Common.HexagonLicensingPresenter.ViewModel.ClsLicenceInformationView Then 'Lizensen anzeigen
                Return DocumentStyle

            ElseIf TypeOf (item) Is AvalonDock.Presentation.ViewModel.ToolViewModel Then
                Return AnchorableStyle

            ElseIf TypeOf (item) Is ViewModel_AvalonTool Then
                Return AnchorableStyle

            ElseIf TypeOf (item) Is ViewModel_AvalonFile Then
                ' ViewModel_AvalonFile is the only type mapped to FileStyle.
                Return FileStyle

            ElseIf TypeOf (item) Is ViewModel_Features Then
                Return DocumentStyle

            ElseIf TypeOf (item) Is ViewModel_Features_SortedInLists Then
                Return DocumentStyle

            ElseIf TypeOf (item) Is ViewModel_Settings Then
                Return AnchorableStyle

            ElseIf TypeOf (item) Is ViewModel_IXVIVANMessProperties Then
                Return AnchorableStyle

            ElseIf TypeOf (item) Is ViewModel_TestAnchorale Then
                Return AnchorableStyle

            ElseIf TypeOf (item) Is ViewModel_ErrorWarningMessages Then
                Return DocumentStyle

            ElseIf TypeOf (item) Is ViewModel_Kopfdaten Then
                Return DocumentStyle

            ElseIf TypeOf (item) Is ViewModel_MapStructure Then
                Return DocumentStyle

            Else
                Trace.WriteLine("")
                ' Unmatched items defer to the base StyleSelector.
                Return MyBase.SelectStyle(item, container)
            End If
        End Function

    End Class
End Namespace
