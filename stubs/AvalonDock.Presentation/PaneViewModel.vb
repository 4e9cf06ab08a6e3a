' Stand-in for AvalonDock.Presentation (pane view-model bases): PaneViewModel, ToolViewModel, IAvalonPane, ClosePaneMessage.
Imports System.ComponentModel
Imports System.Windows.Input
Imports System.Windows.Media

Namespace AvalonDock.Presentation.ViewModel

    ''' <summary>Pane state bound by the docking control's item styles; hidden from property grids.</summary>
    Public Class PaneViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Overridable Sub OnPropertyChanged(name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub

        Private Sub SetPaneValue(Of T)(ByRef field As T, value As T, name As String)
            If Equals(field, value) Then Return
            field = value
            OnPropertyChanged(name)
        End Sub

        Private _title As String
        Private _iconSource As ImageSource
        Private _contentId As String
        Private _canClose As Boolean = True
        Private _isVisible As Boolean = True
        Private _isActive As Boolean
        Private _isSelected As Boolean
        Protected _closeCommand As ICommand

        <Browsable(False)>
        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                SetPaneValue(_title, value, NameOf(Title))
            End Set
        End Property

        <Browsable(False)>
        Public Property IconSource As ImageSource
            Get
                Return _iconSource
            End Get
            Set(value As ImageSource)
                SetPaneValue(_iconSource, value, NameOf(IconSource))
            End Set
        End Property

        <Browsable(False)>
        Public Property ContentId As String
            Get
                Return _contentId
            End Get
            Set(value As String)
                SetPaneValue(_contentId, value, NameOf(ContentId))
            End Set
        End Property

        <Browsable(False)>
        Public Property CanClose As Boolean
            Get
                Return _canClose
            End Get
            Set(value As Boolean)
                SetPaneValue(_canClose, value, NameOf(CanClose))
            End Set
        End Property

        <Browsable(False)>
        Public Property IsVisible As Boolean
            Get
                Return _isVisible
            End Get
            Set(value As Boolean)
                SetPaneValue(_isVisible, value, NameOf(IsVisible))
            End Set
        End Property

        <Browsable(False)>
        Public Property IsActive As Boolean
            Get
                Return _isActive
            End Get
            Set(value As Boolean)
                SetPaneValue(_isActive, value, NameOf(IsActive))
            End Set
        End Property

        <Browsable(False)>
        Public Property IsSelected As Boolean
            Get
                Return _isSelected
            End Get
            Set(value As Boolean)
                SetPaneValue(_isSelected, value, NameOf(IsSelected))
            End Set
        End Property

        ''' <summary>Nothing unless a derived pane sets it (through _closeCommand or this setter).</summary>
        <Browsable(False)>
        Public Property CloseCommand As ICommand
            Get
                Return _closeCommand
            End Get
            Set(value As ICommand)
                SetPaneValue(_closeCommand, value, NameOf(CloseCommand))
            End Set
        End Property
    End Class

    Public Class ToolViewModel
        Inherits PaneViewModel
    End Class

    Public Interface IAvalonPane
        Property ContentId As String
        Property IconSource As ImageSource
        Property IsActive As Boolean
        Property IsSelected As Boolean
        Property Title As String
        Property CanClose As Boolean
        Property IsVisible As Boolean
    End Interface

End Namespace

Namespace AvalonDock.Presentation.Messages

    ''' <summary>Asks the workspace to drop the open document of the given view-model type.</summary>
    Public Class ClosePaneMessage
        Public ReadOnly Property Type As System.Type

        Public Sub New(type As System.Type)
            Me.Type = type
        End Sub
    End Class

End Namespace
