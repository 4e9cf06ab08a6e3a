' Builds one header data object bound to the shared workspace and fills it with fixed sample
' values for the type, part, change, version, tester, department, protocol, order and assembly
' fields. If setting any value throws, a warning box shows the message and the object is returned
' with only the fields set before the failure. Every call produces a new object with the same
' values.
Imports System.Windows
Imports GalraTix.IXVIVANMessData

Namespace IXVIVANMessDataProvider
  Public Class DataProvider_Kopfdaten

    ''' <summary>
    ''' Kopfdaten holen
    ''' </summary>
    Public Shared Function Get_IXVIVANMessKopfdaten() As IXVIVANMessKopfdaten

      ' The object is created outside the Try block. If reading the workspace or running the
      ' constructor throws, the exception passes to the caller and no warning is shown.
      Dim ixvivanKopfdaten As New IXVIVANMessKopfdaten(ViewModel.ViewModel_Workspace.Workspace)

      Try

        ixvivanKopfdaten.Typ = "E61"
        ixvivanKopfdaten.Stichwort = "E61101"
        ixvivanKopfdaten.SachNrTeil = "7060487"
        ixvivanKopfdaten.BenennungTeil = "D-Saeule innen oben links"
        ' These fields are assigned empty strings explicitly rather than being left at their
        ' defaults.
        ixvivanKopfdaten.SachNrMAFM = ""
        ixvivanKopfdaten.BenennungFM = ""
        ixvivanKopfdaten.Lieferant = ""
        ixvivanKopfdaten.LieferantNr = ""
        ixvivanKopfdaten.AenderungsNr = "E4524T"
        ixvivanKopfdaten.AenderungsIndex = "a 9x"
        ixvivanKopfdaten.VersionNr = "01"
        ixvivanKopfdaten.ObjectCode = "MPT"
        ixvivanKopfdaten.TeileID = "10C"
        ixvivanKopfdaten.WENr = "12345678"
        ixvivanKopfdaten.Massart = "SA"
        ixvivanKopfdaten.NamePruefer = "Max Mustermann"
        ixvivanKopfdaten.UserID = "UserID"
        ixvivanKopfdaten.Abteilung = "E2345678"
        ixvivanKopfdaten.Telefon = "Telefon"
        ' Date and time are plain strings, so no format check happens when they are set here.
        ixvivanKopfdaten.Datum = "14.06.11"
        ixvivanKopfdaten.Uhrzeit = "11:55"
        ixvivanKopfdaten.ProtokollNr = "1234"
        ixvivanKopfdaten.AuftragsNr = "123456789C"
        ixvivanKopfdaten.Fertigungszustand = "12"
        ixvivanKopfdaten.Ausstattungsvariante = "5C"
        ixvivanKopfdaten.Fertigungsanlagen = "01234567890123456789C"
        ixvivanKopfdaten.Baugruppe = "123456789C"
        ixvivanKopfdaten.Messgruppe = "123456789C"

      Catch ex As Exception
        MessageBox.Show(ex.Message, "Get_IXVIVANMessKopfdaten", MessageBoxButton.OK, MessageBoxImage.Warning)
      End Try

      Return ixvivanKopfdaten

    End Function

  End Class
End Namespace
