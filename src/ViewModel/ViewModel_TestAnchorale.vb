' Tool pane view model with three Boolean properties, grouped by category attributes for display
' in a property grid. RefreshProperties.All asks the grid to re-read every property after one of
' them changes. The constructor makes the pane visible and sets Test1 to True. None of the setters
' raises a change notification.
Imports System.ComponentModel
Imports System.Windows
Imports AvalonDock.Presentation.ViewModel
Imports GalraTix.ViewModel

Namespace ViewModel
    <DisplayNameAttribute("ViewModel_TestAnchorale"), RefreshProperties(RefreshProperties.All)>
    Public Class ViewModel_TestAnchorale
        Inherits ToolViewModel

        Public Sub New()
            Try
                Me.IsVisible = True
                Test1 = True
            Catch ex As Exception
                ' A failure while setting the pane state is only reported in a message box, and
                ' the object is still created.
                MessageBox.Show(ex.Message, "ViewModel_TestAnchorale - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub


        Private _Test1 As Boolean
        <CategoryAttribute("1")>
        Public Property Test1 As Boolean
            Set(ByVal value As Boolean)
                ' No PropertyChanged is raised here or in the other setters, so bound views see
                ' new values only when the grid refreshes.
                _Test1 = value
            End Set
            Get
                Return _Test1
            End Get
        End Property

        Private _Test2 As Boolean
        <CategoryAttribute("2")>
        Public Property Test2 As Boolean
            Set(ByVal value As Boolean)
                _Test2 = value
            End Set
            Get
                Return _Test2
            End Get
        End Property

        Private _Test3 As Boolean
        ''' <summary>
        ''' The category, display name and description are literal strings; nothing in this class
        ''' translates them.
        ''' </summary>
        <CategoryAttribute("Category_Others"),
        DisplayNameAttribute("Displayname_IsAutoCreateRMEASFeatures"),
        DescriptionAttribute("Description_IsAutoCreateRMEASFeatures")>
        Public Property Test3 As Boolean
            Set(ByVal value As Boolean)
                _Test3 = value
            End Set
            Get
                Return _Test3
            End Get
        End Property

    End Class

End Namespace
