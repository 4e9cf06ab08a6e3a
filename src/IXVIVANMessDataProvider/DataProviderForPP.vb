' Builds a fixed set of two sample measurement elements and exposes them as an observable
' collection. Get_IXVIVANMessElements constructs the elements with hard-coded addresses, status
' flags, numeric data, comment lines, raw lines and follow records. GetIXVIVANMessDataForPP
' creates a new provider and adds those elements in order. The IXVIVANMessElemente property fills
' its stored list from such a provider on the first read. Both builders catch any exception, show
' a warning message box and return whatever they had built by then, which may be Nothing or a
' partly filled collection.
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports GalraTix.IXVIVANMessData
Imports Common.MTObservableCollection

Namespace IXVIVANMessDataProvider

  ''' <summary>
  '''  Datenprovider für alle Messelemente aus der Messprozedur
  ''' </summary>
  Public Class DataProviderForPP
    Inherits Common.MTObservableCollection.MTObservableCollection(Of IXVIVANMessData.IXVIVANMessElement)

    Public Sub New()
      MyBase.new()
    End Sub

  #Region "Properties"

    ''' <summary>
    ''' Variable: IXVIVANMessElemente 
    ''' </summary>
    Protected _IXVIVANMessElemente As New GalraTix.IXVIVANMessData.IXVIVANMessElements

    ''' <summary>
    '''  Liste mit IXVIVANMessElementen
    ''' </summary>
  Public Property IXVIVANMessElemente() As IXVIVANMessData.IXVIVANMessElements
      Get
      ' The sample elements are added only while the stored list is empty, so repeated reads
      ' return the same elements. If GetIXVIVANMessDataForPP returned Nothing, this loop throws.
      If Me._IXVIVANMessElemente.Count = 0 Then
        ' Each read that finds the list empty takes elements from a newly built provider, not from
        ' the items already held by this instance.
        For Each Obj In GetIXVIVANMessDataForPP()
          Me._IXVIVANMessElemente.Add(Obj)
        Next
      End If

      Return Me._IXVIVANMessElemente
    End Get
      Set(ByVal value As IXVIVANMessData.IXVIVANMessElements)
        ' Replaces the stored list; the next read adds the sample elements only if it is empty.
        Me._IXVIVANMessElemente = value
      End Set
    End Property

#End Region ' Properties

    ''' <summary>
    ''' DataProviderForPP - Kopfdaten des IXVIVANMess-PP-Files enthält. 
    ''' </summary>
    Public Shared Function GetIXVIVANMessDataForPP() As DataProviderForPP
    ' Stays Nothing if the constructor throws, and Nothing is then returned after the warning.
    Dim objDataProvider As DataProviderForPP = Nothing

      Try

      objDataProvider = New DataProviderForPP()

      ' Elements keep the order of Get_IXVIVANMessElements. If that returned Nothing, iterating
      ' throws and the handler below catches it.
      For Each Obj In Get_IXVIVANMessElements()
        objDataProvider.Add(Obj)
      Next

    Catch ex As Exception
      ' After the warning the function carries on and returns the provider holding the elements
      ' added before the failure.
      MessageBox.Show(ex.Message, "GetIXVIVANMessDataForPP", MessageBoxButton.OK, MessageBoxImage.Warning)
    End Try
      Return objDataProvider
    End Function
    ' GetIXVIVANMessDataForPP()

    Public Shared Function Get_IXVIVANMessElements() As GalraTix.IXVIVANMessData.IXVIVANMessElements
    ' Returned as Nothing only if creating the IXVIVANMessElements collection itself fails.
    Dim obj As GalraTix.IXVIVANMessData.IXVIVANMessElements = Nothing


      Try

      obj = New IXVIVANMessElements()


      ' Each element gets its own new properties object; a second one is created for the next
      ' element rather than sharing this one.
      Dim propIXVIVANMess As New GalraTix.IXVIVANMessProperties.IXVIVANMessProperties()
      Dim ixvivanMesselement_Feature As New IXVIVANMessData.IXVIVANMessElement(propIXVIVANMess)
      ixvivanMesselement_Feature.Index = 1
      ixvivanMesselement_Feature.Image = New BitmapImage(New Uri("Resources\auto_edge_feature.bmp", UriKind.Relative))

      With ixvivanMesselement_Feature
        .Adresse.Messregion = "M01"
        .Bereich.Bereichsnummer = "H0001"
        .Adresse.Messpunktnummer = "L0010"

        ' One numeric record with K number "K004" and the values X 100, Y 200, Z 300 and W 45.6 is
        ' attached to the first element.
        Dim objLnr As New GalraTix.IXVIVANMessData.IxvivanLNR
        objLnr.strK = "K004"
        objLnr.dblX = 100 'Wert
        objLnr.dblY = 200
        objLnr.dblZ = 300
        objLnr.dblW = 45.6
        objLnr.AttributZuMesselement = "+Y -Y-W    K  E"
        .NummerischeDaten.Add(objLnr)

        .Status.blAusDatei = False
        .Status.blAusPP = True
        .Status.blInPPundDatei = True
        ' The two elements differ in these status values: the first has blInPPundDatei True and
        ' indOtherList 5, the second has False and 0.
        .Status.indOtherList = 5
        .Status.blReplace = False

        .Adresse.FinalName = "Feature_1"
        .SNR.TeilNr = "12345678"

        ' Kommentarzeilen mittels Schleife anfügen, hier nur ein Beispiel
        Dim objLineKmmt1 As New GalraTix.IXVIVANMessData.InLine
        objLineKmmt1.Line = "Kommentar Zeile 1"
        Dim objLineKmmt2 As New GalraTix.IXVIVANMessData.InLine
        objLineKmmt2.Line = "Kommentar Zeile 2"

        ' Replaces whatever comment object the element already held, then adds the two lines in
        ' this order.
        ixvivanMesselement_Feature.Prozentkommentar = New IXVIVANMessData.Kommentar
        ixvivanMesselement_Feature.Prozentkommentar.Item.Add(objLineKmmt1)
        ixvivanMesselement_Feature.Prozentkommentar.Item.Add(objLineKmmt2)

        ' A fresh list replaces any existing InLines, then six raw lines are added in the order
        ' they are written.
        .InLines = New System.Collections.Generic.List(Of GalraTix.IXVIVANMessData.InLine)
        .InLines.Add(New GalraTix.IXVIVANMessData.InLine("#SNR:1234568/EK300M/M03X/SPOILERINNENBLECH/1.50"))

        .InLines.Add(New GalraTix.IXVIVANMessData.InLine("#BS:1.50"))
        .InLines.Add(New GalraTix.IXVIVANMessData.InLine("N0000 X+000050 Y+000050 Z+000050                 W+000050 K701"))
        .InLines.Add(New GalraTix.IXVIVANMessData.InLine("N0000 X-000050 Y-000050 Z-000050                 W-000050 K702"))
      .InLines.Add(New GalraTix.IXVIVANMessData.InLine("L0006 X+314000 Y-002000 Z+104172 -Z --ZW    K GE W+000000 K001"))
      .InLines.Add(New GalraTix.IXVIVANMessData.InLine("L0006 X+012943 Y-000454 Z+099158                 W+000000 K111"))

      Dim objFR_1 As New IXVIVANMessData.FolgeRekord
      ixvivanMesselement_Feature.FolgeRekord = objFR_1

      With objFR_1
        .K102.Exist = True
        .K102.dLänge = 100
        .K102.dBreite = 50
        .K103.Exist = True
        .K103.Rundheit = "X+010387"
        .K104.Exist = True
        .K104.Zylinderform = "X+000387"
        .K105.Exist = True
        .K105.Positionstoleranz = "X+000387"
        .K106.Exist = True
        .K106.Konzentrizität = "X+000387"
        .K121.Exist = True
        ' The center coordinates for 121 and 122 go to the element's Feature, while the follow
        ' record only receives the Exist flags for K121 and K122.
        ixvivanMesselement_Feature.Feature.Messpunkt_121.Center.X = 348.6
        ixvivanMesselement_Feature.Feature.Messpunkt_121.Center.Y = -55.873
        ixvivanMesselement_Feature.Feature.Messpunkt_121.Center.Z = 78.1
        .K122.Exist = True
        ixvivanMesselement_Feature.Feature.Messpunkt_122.Center.X = 348.723
        ixvivanMesselement_Feature.Feature.Messpunkt_122.Center.Y = 56.759
        ixvivanMesselement_Feature.Feature.Messpunkt_122.Center.Z = 77.466
        .K131.Exist = True
        .K131.ReferenzMesselement1_NrMessR = "X+000001"
        .K131.ReferenzMesselement1_PunktNr = "Y-000114"
        .K131.ReferenzMesselement1_KNummer = "Z+000001"
        .K132.Exist = True
        .K132.ReferenzMesselement2_NrMessR = "X+000018"
        .K132.ReferenzMesselement2_PunktNr = "Y-000501"
        .K132.ReferenzMesselement2_KNummer = "Z+000001"
      End With
      End With

      ' Added first, so this element is at position 0 in the providers built from this list.
      obj.Add(ixvivanMesselement_Feature)

    propIXVIVANMess = New GalraTix.IXVIVANMessProperties.IXVIVANMessProperties()
    ' The second element gets only a K number ("K002") in its numeric record. It has no
    ' coordinates, comments, raw lines or follow record set here.
    Dim ixvivanMesselement_Feature2 As New IXVIVANMessData.IXVIVANMessElement(propIXVIVANMess)
    ixvivanMesselement_Feature2.Index = 2
    ixvivanMesselement_Feature2.Image = New BitmapImage(New Uri("Resources\auto_circle_feature.bmp", UriKind.Relative))

      With ixvivanMesselement_Feature2
        .Adresse.Messregion = "M01"
        .Bereich.Bereichsnummer = "H0001"
        .Adresse.Messpunktnummer = "L0010"

        Dim objLnr As New GalraTix.IXVIVANMessData.IxvivanLNR
        objLnr.strK = "K002"
      .NummerischeDaten.Add(objLnr)

      .Status.blAusDatei = False
      .Status.blAusPP = True
      .Status.blInPPundDatei = False
      .Status.indOtherList = 0
      .Status.blReplace = False

      .Adresse.FinalName = "Feature_2"
      .SNR.TeilNr = "ABC12345"

    End With

      obj.Add(ixvivanMesselement_Feature2)

      Catch ex As Exception
        ' A failure part way leaves obj with the elements already added. For example, a failure
        ' while building the second element returns a collection holding only the first.
        MessageBox.Show(ex.Message, "DataProviderForPP - Get_IXVIVANMessElements()", MessageBoxButton.OK, MessageBoxImage.Warning)
      End Try
      Return obj
    End Function
    ' Get_IXVIVANMessElements()

  End Class
End Namespace
