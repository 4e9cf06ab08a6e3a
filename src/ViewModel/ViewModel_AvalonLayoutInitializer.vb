Imports System.Windows
Imports Xceed.Wpf.AvalonDock.Layout

Namespace ViewModel
    ''' <summary>
    ''' New anchorables go into the pane named "ToolsPane"; documents keep AvalonDock's default
    ''' placement.
    ''' </summary>
    Public Class ViewModel_AvalonLayoutInitializer
        Implements Xceed.Wpf.AvalonDock.Layout.ILayoutUpdateStrategy

#Region "Settings and Commands"

#End Region

#Region "Implementation of ILayoutUpdateStrategy"

        Public Function BeforeInsertAnchorable(layout As Xceed.Wpf.AvalonDock.Layout.LayoutRoot, anchorableToShow As Xceed.Wpf.AvalonDock.Layout.LayoutAnchorable, destinationContainer As Xceed.Wpf.AvalonDock.Layout.ILayoutContainer) As Boolean Implements Xceed.Wpf.AvalonDock.Layout.ILayoutUpdateStrategy.BeforeInsertAnchorable
            'AvalonDock will try do put newly opened pane in a tabbed group with avalondocument...in my opinion this behaviour is not so user friendly...
            'I prefer to put newly opened layout anchorable in my "standard" position
            'In order to reach my goal I handle the BeforeInsertAnchorable event and I intercept when AvalonDock is trying to open new pane

            Dim returnValue As Boolean = False
            Try

                ' A target inside a floating window is left to AvalonDock; returning False keeps
                ' its own insertion.
                If destinationContainer IsNot Nothing AndAlso (destinationContainer.FindParent(Of Xceed.Wpf.AvalonDock.Layout.LayoutFloatingWindow)() IsNot Nothing) Then
                    Return returnValue  'I don't want to win against the user...If destination container is a floating window...let it go!
                End If

                'I want to open new layout anchorable in a my "standard position"
                'To achieve my goal I look for the anchorable pane the I have chosen as my standard position: the pane named "ToolsPane"
                Dim destinationPane = layout.Descendents().OfType(Of Xceed.Wpf.AvalonDock.Layout.LayoutAnchorablePane)().FirstOrDefault(Function(d) d.Name = "ToolsPane")
                ' Without a "ToolsPane" in the layout, False lets AvalonDock place the anchorable
                ' itself.
                If destinationPane IsNot Nothing Then
                    ' Auto-hide minimum is 300x300; once floated, the pane opens as a 320x380
                    ' window at left 200, top 100.
                    anchorableToShow.AutoHideMinWidth = 300
                    anchorableToShow.AutoHideMinHeight = 300
                    anchorableToShow.FloatingWidth = 320
                    anchorableToShow.FloatingHeight = 380
                    anchorableToShow.FloatingTop = 100
                    anchorableToShow.FloatingLeft = 200
                    destinationPane.Children.Add(anchorableToShow)
                    ' True tells AvalonDock the anchorable is already inserted, so it does not add
                    ' it a second time.
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' After a failure a warning is shown and False is returned, so AvalonDock falls
                ' back to its own placement.
                MessageBox.Show(ex.Message, "ViewModel_AvalonLayoutInitializer - BeforeInsertAnchorable()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return returnValue
        End Function

        Public Sub AfterInsertAnchorable(layout As Xceed.Wpf.AvalonDock.Layout.LayoutRoot, anchorableShown As Xceed.Wpf.AvalonDock.Layout.LayoutAnchorable) Implements Xceed.Wpf.AvalonDock.Layout.ILayoutUpdateStrategy.AfterInsertAnchorable

        End Sub

        Public Function BeforeInsertDocument(layout As Xceed.Wpf.AvalonDock.Layout.LayoutRoot, anchorableToShow As Xceed.Wpf.AvalonDock.Layout.LayoutDocument, destinationContainer As Xceed.Wpf.AvalonDock.Layout.ILayoutContainer) As Boolean Implements Xceed.Wpf.AvalonDock.Layout.ILayoutUpdateStrategy.BeforeInsertDocument

            ' Always False: documents are never placed here and AvalonDock inserts them itself.
            Dim returnValue As Boolean = False
            Try

                returnValue = False
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ViewModel_AvalonLayoutInitializer - BeforeInsertDocument()", MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
            Return returnValue
        End Function

        Public Sub AfterInsertDocument(layout As Xceed.Wpf.AvalonDock.Layout.LayoutRoot, anchorableShown As Xceed.Wpf.AvalonDock.Layout.LayoutDocument) Implements Xceed.Wpf.AvalonDock.Layout.ILayoutUpdateStrategy.AfterInsertDocument

        End Sub

#End Region

    End Class
End Namespace
