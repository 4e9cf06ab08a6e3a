Imports System.Windows
Imports System.Windows.Controls

Namespace ViewModel
    ''' <summary>
    ''' Chooses the content template per pane view model; the first matching TypeOf wins, and
    ''' unlisted types fall back to the base selector, which returns Nothing.
    ''' </summary>
    Public Class ViewModel_AvalonPanesTemplateSelector
        Inherits DataTemplateSelector

        ''' <summary>
        ''' Datatemplate für PropertyGrid
        ''' </summary>
        Public Property DataTemplate_PropertyGrid() As DataTemplate


        ''' <summary>
        ''' Datatemplate für Fehler und Warnungsmeldungen 
        ''' </summary>
        Public Property DataTemplate_ErrorWarningMessages() As DataTemplate


        ''' <summary>
        ''' Datatemplate für DataGrid Kopfdaten der Messung
        ''' </summary>
        Public Property DataTemplate_Kopfdaten() As DataTemplate


        ''' <summary>
        ''' Datatemplate für DataGrid Struktur der Mappen
        ''' </summary>
        Public Property DataTemplate_MapStructure() As DataTemplate


        ''' <summary>
        ''' Datatemplate für Features
        ''' </summary>
        Public Property DataTemplate_Features() As DataTemplate

        ''' <summary>
        ''' Datatemplate für Features, sortiert in Listen
        ''' </summary>
        Public Property DataTemplate_Features_SortedInLists() As DataTemplate

        ''' <summary>
        ''' Datatemplate für Lizensen
        ''' </summary>
        Public Property DataTemplate_LizensenAnzeigen() As DataTemplate


        Public Overrides Function SelectTemplate(ByVal item As Object, ByVal container As DependencyObject) As DataTemplate

            ' Each type listed here is also mapped in the pane style selector; keep the two lists
            ' in step.
            If TypeOf (item) Is Common.HexagonLicensingPresenter.ViewModel.ClsLicenceInformationView Then 'Lizensen anzeigen
                Return DataTemplate_LizensenAnzeigen

            ElseIf TypeOf (item) Is ViewModel_Features Then
                Return DataTemplate_Features

            ElseIf TypeOf (item) Is ViewModel_Features_SortedInLists Then
                Return DataTemplate_Features_SortedInLists

            ElseIf TypeOf (item) Is ViewModel_ErrorWarningMessages Then
                Return DataTemplate_ErrorWarningMessages

            ElseIf TypeOf (item) Is ViewModel_IXVIVANMessProperties Then
                ' Both property views share the PropertyGrid template.
                Return DataTemplate_PropertyGrid

            ElseIf TypeOf (item) Is ViewModel_TestAnchorale Then
                Return DataTemplate_PropertyGrid

            ElseIf TypeOf (item) Is ViewModel_Kopfdaten Then
                Return DataTemplate_Kopfdaten

            ElseIf TypeOf (item) Is ViewModel_MapStructure Then
                Return DataTemplate_MapStructure

            Else
                Return MyBase.SelectTemplate(item, container)
            End If
        End Function
    End Class
End Namespace
