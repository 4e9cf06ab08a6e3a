' Holds the display state of one docking pane: title, icon, content identifier, and selected and
' active flags. Each public setter except IconSource's compares the incoming value with its
' backing field. It calls the inherited OnPropertyChanged with its own property name only when
' they differ, so bound views refresh on real changes and repeated assignments raise nothing.
Imports System.Windows.Media

Namespace ViewModel
    Public Class ViewModel_AvalonPane
        Inherits ViewModel_AvalonBase


#Region "Title"

        Dim _title As String = Nothing
        ''' <summary>
        ''' Gets the title to display for this item.
        ''' </summary>
        Public Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                ' The VB string <> operator treats Nothing and an empty string as equal, so
                ' changing Title between them leaves the field untouched and raises no
                ' notification.
                If _title <> value Then
                    _title = value
                    OnPropertyChanged("Title")
                End If
            End Set
        End Property

#End Region 'Title

#Region "IconSource"

        Private m_IconSource As ImageSource

        ''' <summary>
        ''' Icon
        ''' </summary>
        Public Property IconSource() As ImageSource
            Get
                Return m_IconSource
            End Get
            Protected Set(ByVal value As ImageSource)
                ' Only derived classes can set the icon, and this setter raises no
                ' PropertyChanged, so a binding shows a new icon only if it reads the property
                ' after the assignment.
                m_IconSource = value
            End Set
        End Property

#End Region 'IconSource

#Region "ContentId"

        Dim _contentId As String = Nothing
        ''' <summary>
        ''' Gets/sets the unique identifier for the content.
        ''' </summary>
        Public Property ContentId() As String
            Get
                Return _contentId
            End Get
            Set(ByVal value As String)
                ' Follows the same rule as Title, where Nothing and empty count as equal;
                ' uniqueness is not checked here.
                If _contentId <> value Then
                    _contentId = value
                    OnPropertyChanged("ContentId")
                End If
            End Set
        End Property

#End Region 'ContentId

#Region "IsSelected"

        Dim _isSelected As Boolean = False
        ''' <summary>
        ''' Gets/sets whether this pane is currently selected.
        ''' </summary>
        Public Property IsSelected() As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal value As Boolean)
                If _isSelected <> value Then
                    _isSelected = value
                    OnPropertyChanged("IsSelected")
                End If
            End Set
        End Property

#End Region 'IsSelected

#Region "IsActive"

        Dim _isActive As Boolean = False
        ''' <summary>
        ''' Gets/sets whether this pane is currently active.
        ''' </summary>
        Public Property IsActive() As Boolean
            Get
                Return _isActive
            End Get
            Set(ByVal value As Boolean)
                ' IsSelected and IsActive are stored independently; setting one never changes the
                ' other.
                If _isActive <> value Then
                    _isActive = value
                    OnPropertyChanged("IsActive")
                End If
            End Set
        End Property

#End Region 'IsActive

    End Class
End Namespace
