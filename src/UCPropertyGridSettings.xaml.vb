' Remembers which category expanders of an Xceed PropertyGrid are open and reapplies that state
' when the grid loads. PropertyGrid_Loaded collects the expanders of the grid's GroupItems in
' visual-tree order, hooks their Expanded and Collapsed events, and then calls
' RestoreCategoryExpanderStatus, which loads the saved settings and applies them by position. Each
' later toggle runs SerializeCategoryExpanderStatus, which rebuilds the status list from
' ExpanderItems and writes it as XML. Positions only stay meaningful while the grid keeps the same
' number and order of categories. Control plus a left click passes the clicked element to Dump.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Common.BasisKlassen
Imports Common.BasisKlassen.PropertyGridExpanderSettings
Imports Common.Helper.ElementTreeComparison.VisualTreeDumper

Partial Public Class UcPropertyGridSettings
#Region "Klassen-Deklarationen..."

    Private GroupItems As List(Of GroupItem)

    Private RadioButtons As List(Of RadioButton)

    ''' <summary>
    ''' Liste aller Expander im PropertyGrid
    ''' </summary>
    Private ExpanderItems As List(Of Expander)

    ''' <summary>
    ''' Kopie der einschlägigen Einstellungen (Bestimmungsmerkmal: Typ des Object-Parameters
    ''' der PorpertyGrid Viewmodel)
    ''' </summary>
    Private ExpanderSettings As Common.BasisKlassen.PropertyGridExpanderSettings

    ''' <summary>
    ''' Neue Instanz des CategoryRoutedEventHandlers erstellen
    ''' </summary>
    Private CategoryRoutedEventHandler As New RoutedEventHandler(Sub(a, b) SerializeCategoryExpanderStatus(a, b))

    ''' <summary>
    ''' Neue Instanz des RestoreCategoryRoutedEventHandlers erstellen
    ''' </summary>
    Private RestoreCategoryRoutedEventHandler As RoutedEventHandler = AddressOf RestoreCategoryExpanderStatus

    ''' <summary>
    ''' Kopie der PropertyGrid-Referenz für RestoreCategoryExpanderStatus
    ''' </summary>
    Private PropertyGridInstance As Xceed.Wpf.Toolkit.PropertyGrid.PropertyGrid

#End Region

#Region "Methoden NATIVE Datenstruktur [K101]..."
Private Sub PropertyGrid_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
    Try
        PropertyGridInstance = TryCast(sender, Xceed.Wpf.Toolkit.PropertyGrid.PropertyGrid)

        ExpanderItems = New List(Of Expander)

        Dim AllTextBlocks = FindVisualChildren(Of System.Windows.Controls.TextBlock)(sender).ToList

        GroupItems = FindVisualChildren(Of GroupItem)(sender).ToList
        'Expander prüfen
        For Each GI In GroupItems
            'jedes Expander-Item
            Dim ExpanderItem = GetChildOfType(Of Expander)(GI)
            If ExpanderItem IsNot Nothing Then
                ' Removing before adding leaves one subscription per expander when Loaded fires
                ' again, so a toggle saves once instead of several times.
                RemoveHandler ExpanderItem.Collapsed, CategoryRoutedEventHandler
                RemoveHandler ExpanderItem.Expanded, CategoryRoutedEventHandler
                AddHandler ExpanderItem.Collapsed, CategoryRoutedEventHandler
                AddHandler ExpanderItem.Expanded, CategoryRoutedEventHandler
                ExpanderItems.Add(ExpanderItem)
            End If
        Next

        RestoreCategoryExpanderStatus(sender, e)
    Catch ex As Exception
        MessageBox.Show(ex.Message, $"{NameOf(UcPropertyGridSettings)} - {NameOf(PropertyGrid_Loaded)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
End Sub

Private Sub RestoreCategoryExpanderStatus(sender As Object, e As System.Windows.RoutedEventArgs)
    Dim Funcname As String = $"{NameOf(UcPropertyGridSettings)} - {NameOf(RestoreCategoryExpanderStatus)}"
    Try
        If PropertyGridInstance IsNot Nothing Then
            'Referenzobjekt in der Expander-Settings-Klasse ermitteln
            Dim RefObj As Object = PropertyGridInstance.DataContext

            If RefObj Is Nothing Then
                Exit Sub   'Programmierfehler? Kein DataContext für das PropertyGrid gesetzt (vor jedem Update festlegen)
            End If

            ' XmlDeserialize's result replaces this instance, so afterwards ExpanderSettings holds
            ' the loaded status list.
            ExpanderSettings = New PropertyGridExpanderSettings(RefObj.GetType)
            'Laden der gespeicherten Settings 
            Dim XMLFileName = PropertyGridExpanderSettings.GetFilename
            ExpanderSettings = PropertyGridExpanderSettings.XmlDeserialize(XMLFileName)

            'Wieder entsprechend der Settings einstellen
            If ExpanderItems.Count = ExpanderSettings.IsExpandedStatusList.Count Then
                For Each EP In ExpanderSettings.IsExpandedStatusList
                    ' EP.Index is the position recorded at save time and is used directly as an
                    ' index into ExpanderItems.
                    Dim Exp = ExpanderItems(EP.Index)
                    'Beim Setzen des Status in den Settings (IsExpanded) löschen von unerwünschten Handlers verhindern
                    RemoveHandler Exp.Collapsed, CategoryRoutedEventHandler
                    RemoveHandler Exp.Expanded, CategoryRoutedEventHandler
                    Exp.IsExpanded = EP.IsExpanded
                    'Handler wieder hinzufügen, Anwender kann das Pg bedienen
                    AddHandler Exp.Collapsed, CategoryRoutedEventHandler
                    AddHandler Exp.Expanded, CategoryRoutedEventHandler
                Next
            End If
        End If
    Catch ex As Exception
        MessageBox.Show(ex.Message, Funcname, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
End Sub


Private Function SerializeCategoryExpanderStatus(sender As Object, e As System.Windows.RoutedEventArgs) As Boolean
    Dim bRetVal As Boolean = False
    Try
        'Class wurde nicht initialisiert
        If ExpanderSettings IsNot Nothing Then
            ExpanderSettings.IsExpandedStatusList.Clear()

            For Each Exp In ExpanderItems
                ' IndexOf yields the same position that restore reads back as EP.Index. With three
                ' expanders the list becomes entries 0, 1 and 2.
                Dim PIndex As Integer = ExpanderItems.IndexOf(Exp)
                Dim P As New ClsExpanderItem(PIndex, Exp.IsExpanded)
                ExpanderSettings.IsExpandedStatusList.Add(P)
            Next

            If ExpanderSettings.IsExpandedStatusList.Count = ExpanderItems.Count Then
                'Filename steht doch schon in der Class
                ExpanderSettings.XMLSerialize(ExpanderSettings.FileName)
            End If
        End If

        ' True is returned even when nothing was saved because ExpanderSettings was Nothing. Only
        ' an exception leaves the result False.
        bRetVal = True
    Catch ex As Exception
        MessageBox.Show(ex.Message, $"{NameOf(UcPropertyGridSettings)} - {NameOf(SerializeCategoryExpanderStatus)}", MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try

    Return bRetVal
End Function

Private Sub PropertyGrid_PreviewMouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
    ' This fires only when Control alone is held, since Ctrl+Shift does not match. The click is
    ' then marked handled, so the grid does not act on it.
    If Keyboard.Modifiers = ModifierKeys.Control Then
        Dump(TryCast(e.OriginalSource, DependencyObject))
        e.Handled = True
    End If
End Sub
#End Region

End Class
