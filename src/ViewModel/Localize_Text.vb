' Holds four general UI words in the chosen language. Unlike the other localisation classes, it
' reads them once in the constructor and keeps them in fields. After that, the getters return the
' stored values without any new lookup. Suchen and Laden can also be overwritten through their
' setters, while UnDefiniert and Wahr are read-only.
Imports System.Windows

Namespace ViewModel
Public Class Localize_Text

    Public Sub New(SelectedLanguage As String)
        i_Language = SelectedLanguage

        ' The four lookups run in order inside one Try. If one throws, a warning box appears and
        ' that field and any later ones stay Nothing.
        Try
            _UnDefiniert = StringRes.Read_ResX(i_Language, "UnDefiniert.Text")
            _Wahr = StringRes.Read_ResX(i_Language, "Wahr.Text")
            _Suchen = StringRes.Read_ResX(i_Language, "Suchen.Text")
            ' The "..." is added once here, so the Laden getter returns the text already ending in
            ' the ellipsis.
            _Laden = StringRes.Read_ResX(i_Language, "Laden.Text") & "..."

        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message, "Localize_Text - Sub New()", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Only used during construction; the getters never read it.
    ''' </summary>
    Private i_Language As String

    Protected _Suchen As String
    Protected _Laden As String
    Protected _UnDefiniert As String
    Protected _Wahr As String

    ''' <summary>
    ''' Suchen
    ''' </summary>
    Public Property Suchen() As String
        Get
            Return _Suchen
        End Get
        Set(value As String)
            _Suchen = value
        End Set
    End Property
    ''' <summary>
    ''' Laden...
    ''' </summary>
    Public Property Laden() As String
        Get
            Return _Laden
        End Get
        Set(value As String)
            _Laden = value
        End Set
    End Property
    ''' <summary>
    ''' UnDefiniert
    ''' </summary>
    Public ReadOnly Property UnDefiniert() As String
        Get
            Return _UnDefiniert
        End Get
    End Property
    ''' <summary>
    ''' wahr
    ''' </summary>
    Public ReadOnly Property Wahr() As String
        Get
            Return _Wahr
        End Get
    End Property

End Class
End Namespace
