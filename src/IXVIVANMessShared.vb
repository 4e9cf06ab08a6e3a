' Parses fixed-column text lines of a measurement file into IXVIVANMessData structures and
' assembles them into measurement elements. Header lines are split into area data
' (FillDatentypIxvivanH) and into slash-separated part fields, which are written back into a
' shared Modals object so that sheet thickness and FeatureIndex from the latest header carry over
' to the lines that follow. Numeric lines are cut into columns and scaled by
' FillDatentypIxvivanLRN. FillHauptRekord then turns the collected state into an element, and
' FillFolgeRekord and FillToleranzRekord add the element's later lines. FillDatentypIxvivanLRN
' reads FeatureIndex, and only the _New header parser stores it in the modals, while
' FillHauptRekord reads NummerischeDaten(0), which must already be filled. Each method catches its
' own exceptions and reports them in a dialog or through GenericExeptionMessage, so callers never
' see an exception.
Imports System.Windows

Public Class IXVIVANMessShared
    ''' <summary>
    ''' Display width for a text line. PadRight only fills shorter lines with spaces and never cuts
    ''' longer ones.
    ''' </summary>
    Friend Const LINELENGHT As Integer = 61
    Dim test As MainWindow

    ''' <summary>
    ''' Appends one visual line to a WPF paragraph: a Run holding the padded text, followed by a
    ''' LineBreak. Calling it once per line therefore builds the paragraph top to bottom in call
    ''' order.
    ''' </summary>
    Public Shared Sub AddLineToFlowDocumentParagraphNew(strLine As String, Paragraph As System.Windows.Documents.Paragraph)

        Try

            Dim rn As System.Windows.Documents.Run
            ' Padding to the same width makes short lines take the same number of character cells
            ' as full ones.
            rn = New System.Windows.Documents.Run(strLine.PadRight(LINELENGHT))
            Paragraph.Inlines.Add(rn)

            ' Without the break, the runs from successive calls would flow together on one line.
            Paragraph.Inlines.Add(New System.Windows.Documents.LineBreak())

        Catch ex As Exception
            ' Any failure is passed on with the method name and is not rethrown. The paragraph may
            ' then hold the Run without its LineBreak.
            GenericExeptionMessage(ex, "AddLineToFlowDocumentParagraphNew")
        End Try

    End Sub

    ''' <summary>
    ''' Splits a part-number header line into the SNR fields by position and publishes the result in
    ''' the modals. Only the first eight slash-separated fields are stored. Later fields are counted
    ''' but dropped.
    ''' </summary>
    Public Shared Sub FillbmwModalsForDatentypIxvivanSNR(curLine As String,
                                            iline As Integer,
                                            blWritePP As Boolean,
                                            blAusDatei As Boolean,
                                            blAusPP As Boolean, ixvivanSNR As IXVIVANMessData.SNR, ByRef ixvivanModals As IXVIVANMessData.Modals, ByRef bAttributBlechstärke As Boolean)
        ' Thickness is seeded from the modals first. A header with no fifth field therefore keeps
        ' the thickness of the previous header, and the write-back at the end passes that value on
        ' unchanged.
        Try
            'das wäre die Eigenbau Version

            ixvivanSNR.Blechstaerke = ixvivanModals.sBS
            ixvivanSNR.dBlechstaerke = ixvivanModals.dBS

            ixvivanSNR.Inline = curLine

            ixvivanSNR.Inline = curLine
            'Gleichzeitig die Attribute aufdröseln
            Dim str As String = Mid(ixvivanSNR.Inline, 6, Len(ixvivanSNR.Inline) - 5)
            str.Split("/"c)

            Dim iPos As Integer = 0
            Dim OneSNR As String
            ' Skips the first five characters. A line of exactly five characters gives one empty
            ' field, so TeilNr becomes "". A shorter line gives Mid a negative length, which
            ' throws and ends in the message box without touching the modals.
            str = Mid(ixvivanSNR.Inline, 6, Len(ixvivanSNR.Inline) - 5)

            Dim lCounter As Integer
            lCounter = 0

            ' Each pass cuts off the text before the first "/" and keeps the rest. Once no slash
            ' is left, the remaining text is the last field and the loop stops. Example: "A/B/C"
            ' gives "A" with "B/C" left, then "B" with "C" left, then "C" with iPos 0. A trailing
            ' slash, as in "A/B/", yields a final empty field.
            Do
                iPos = InStr(1, str, "/", CompareMethod.Text)
                If iPos > 0 Then
                    OneSNR = Mid(str, 1, iPos - 1)
                    str = Mid(str, iPos + 1, Len(str) - iPos)
                Else
                    OneSNR = str

                End If
                ' The position in the line alone decides the target field. An empty field between
                ' two slashes still uses up a position, so later fields do not shift left.
                lCounter = lCounter + 1
                Select Case lCounter
                    Case 1
                        ixvivanSNR.TeilNr = OneSNR
                    Case 2
                        ixvivanSNR.ENr = OneSNR
                    Case 3
                        ixvivanSNR.Index = OneSNR
                    Case 4
                        ixvivanSNR.BennenungTeil = OneSNR
                    Case 5
                        ' The string and the flag are set before the parse. A non-numeric or
                        ' empty fifth field therefore leaves them changed, while the catch
                        ' skips the write-back to the modals below.
                        ixvivanSNR.Blechstaerke = "#BS:" & OneSNR
                        bAttributBlechstärke = True
                        ixvivanSNR.dBlechstaerke = Double.Parse(OneSNR, System.Globalization.CultureInfo.InvariantCulture)
                    Case 6
                        ixvivanSNR.Dokumententeil = OneSNR
                    Case 7
                        ixvivanSNR.Alternative = OneSNR
                    Case 8
                        ixvivanSNR.DokumentenTyp = OneSNR
                End Select

            Loop Until iPos = 0
            ' Written back only after the whole line is parsed, so a line that fails during
            ' parsing leaves the modals as they were.
            ixvivanModals.SNR = ixvivanSNR
            ixvivanModals.sBS = ixvivanSNR.Blechstaerke
            ixvivanModals.dBS = ixvivanSNR.dBlechstaerke
        Catch ex As Exception
            ' The method name is added to the message because the dialog caption shows only the
            ' assembly name.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "FillbmwModalsForDatentypIxvivanSNR",
                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try


    End Sub

    ''' <summary>
    ''' Same positional split as FillbmwModalsForDatentypIxvivanSNR, plus a ninth field that is
    ''' upper-cased and published as FeatureIndex. FillHauptRekord later appends it to the file
    ''' names.
    ''' </summary>
    Public Shared Sub FillbmwModalsForDatentypIxvivanSNR_New(curLine As String,
                                                                 iline As Integer,
                                                                 ixvivanSNR As IXVIVANMessData.SNR, ByRef ixvivanModals As IXVIVANMessData.Modals, ByRef bAttributBlechstärke As Boolean)
        ' Same seeding of the thickness from the modals as in the older variant, so a missing
        ' fifth field carries the previous header's thickness forward.
        Try
            'das wäre die Eigenbau Version

            ixvivanSNR.Blechstaerke = ixvivanModals.sBS
            ixvivanSNR.dBlechstaerke = ixvivanModals.dBS

            ixvivanSNR.Inline = curLine

            ixvivanSNR.Inline = curLine
            'Gleichzeitig die Attribute aufdröseln
            Dim str As String = Mid(ixvivanSNR.Inline, 6, Len(ixvivanSNR.Inline) - 5)
            str.Split("/"c)

            Dim iPos As Integer = 0
            Dim OneSNR As String
            str = Mid(ixvivanSNR.Inline, 6, Len(ixvivanSNR.Inline) - 5)

            Dim lCounter As Integer
            lCounter = 0

            Do
                iPos = InStr(1, str, "/", CompareMethod.Text)
                If iPos > 0 Then
                    OneSNR = Mid(str, 1, iPos - 1)
                    str = Mid(str, iPos + 1, Len(str) - iPos)
                Else
                    OneSNR = str

                End If
                ' Fields from the tenth onward are counted but not stored.
                lCounter = lCounter + 1
                Select Case lCounter
                    Case 1
                        ixvivanSNR.TeilNr = OneSNR
                    Case 2
                        ixvivanSNR.ENr = OneSNR
                    Case 3
                        ixvivanSNR.Index = OneSNR
                    Case 4
                        ixvivanSNR.BennenungTeil = OneSNR
                    Case 5
                        ixvivanSNR.Blechstaerke = "#BS:" & OneSNR
                        bAttributBlechstärke = True
                        ixvivanSNR.dBlechstaerke = Double.Parse(OneSNR, System.Globalization.CultureInfo.InvariantCulture)
                    Case 6
                        ixvivanSNR.Dokumententeil = OneSNR
                    Case 7
                        ixvivanSNR.Alternative = OneSNR
                    Case 8
                        ixvivanSNR.DokumentenTyp = OneSNR
                    Case 9
                        ' Upper-casing keeps file names from different headers consistent: a field
                        ' "b" becomes "B". The value is later appended to FinalNameLong and
                        ' FinalNameShort.
                        ixvivanSNR.FeatureIndex = OneSNR.ToUpper
                End Select

            Loop Until iPos = 0
            ixvivanModals.SNR = ixvivanSNR
            ixvivanModals.sBS = ixvivanSNR.Blechstaerke
            ixvivanModals.dBS = ixvivanSNR.dBlechstaerke
            ' FeatureIndex is not seeded from the modals before parsing. A header with fewer
            ' than nine fields therefore publishes whatever FeatureIndex ixvivanSNR already
            ' held.
            ixvivanModals.FeatureIndex = ixvivanSNR.FeatureIndex

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "FillbmwModalsForDatentypIxvivanSNR_New",
                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try


    End Sub

    ''' <summary>
    ''' Cuts one numeric line into fixed columns using 1-based Mid positions, converts the four
    ''' value fields to numbers and scales them by the K code. It returns Nothing if any step fails,
    ''' so callers must check the result.
    ''' </summary>
    Public Shared Function FillDatentypIxvivanLRN(strActLine As String, ixvivanModals As IXVIVANMessData.Modals) As IXVIVANMessData.IxvivanLNR

        Try

            Dim ixvivanLNR As New IXVIVANMessData.IxvivanLNR

            ' LRN is the first character of the line, and Messpunktnummer spans columns 1 to 5, so
            ' LRN is also the first character of Messpunktnummer.
            ixvivanLNR.LRN = Mid(strActLine, 1, 1)
            ixvivanLNR.Messpunktnummer = Mid(strActLine, 1, 5)
            ' FeatureIndex comes from the last header parsed by
            ' FillbmwModalsForDatentypIxvivanSNR_New, because the older variant never writes
            ' it to the modals.
            ixvivanLNR.MesspunktIndex = ixvivanModals.FeatureIndex
            ' Column layout: X 7–14, Y 16–23, Z 25–32, attribute 34–48, W 50–57, K code 59–62. The
            ' single columns between them act as separators and are not read.
            ixvivanLNR.strK = Mid(strActLine, 59, 4)
            ixvivanLNR.strX = Mid(strActLine, 7, 8)
            ixvivanLNR.strY = Mid(strActLine, 16, 8)
            ixvivanLNR.strZ = Mid(strActLine, 25, 8)
            ixvivanLNR.AttributZuMesselement = Mid(strActLine, 34, 15)
            ixvivanLNR.strW = Mid(strActLine, 50, 8)

            ' The first character of each 8-character field is skipped, and the seven after it are
            ' converted. Example: strX "+0012345" gives "0012345", which is 12345. If the line
            ' ends early, Mid returns a shorter field, Substring throws, and the method returns
            ' Nothing.
            ixvivanLNR.dblX = CDbl(ixvivanLNR.strX.Substring(1, 7))
            ixvivanLNR.dblY = CDbl(ixvivanLNR.strY.Substring(1, 7))
            ixvivanLNR.dblZ = CDbl(ixvivanLNR.strZ.Substring(1, 7))
            ixvivanLNR.dblW = CDbl(ixvivanLNR.strW.Substring(1, 7))
            'hier wird die zehnfache Auflösung aufgehoben
            Select Case ixvivanLNR.strK
                ' Codes with no case here keep the raw integer values. For K001, a raw 12345
                ' becomes 123.45 after the factor 0.01.
                Case "K001"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K004"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                    ixvivanLNR.dblW *= 0.01
                Case "K008"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K009"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K010"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K041"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                    ixvivanLNR.dblW *= 0.01
                Case "K042"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K043"
                    ' Only W is scaled here, and by 0.001, so X, Y and Z keep their raw integers.
                    ' Example: raw W 4500 becomes 4.5.
                    ixvivanLNR.dblW *= 0.001
                Case "K044"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                Case "K102"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                Case "K103"
                    ixvivanLNR.dblW *= 0.01
                ' These two codes use a factor of 0.00001. Example: raw 100000 in each of X, Y and
                ' Z gives 1.0, 1.0, 1.0.
                Case "K111", "K112"
                    ixvivanLNR.dblX *= 0.00001
                    ixvivanLNR.dblY *= 0.00001
                    ixvivanLNR.dblZ *= 0.00001
                Case "K121", "K122"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                ' The tolerance lines are scaled here too, but FillToleranzRekord copies only
                ' their text columns, so these numbers do not reach the tolerance record.
                Case "K701", "K702"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01
                    ixvivanLNR.dblZ *= 0.01
                    ixvivanLNR.dblW *= 0.01
                Case "K703", "K704"
                    ixvivanLNR.dblW *= 0.001
                Case "K705", "K706"
                    ixvivanLNR.dblX *= 0.01
                    ixvivanLNR.dblY *= 0.01


            End Select
            Return ixvivanLNR
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "fktFillDatentypIxvivanLRN",
                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try

        ' Reached only after the catch has shown its dialog. A successful parse returns inside the
        ' Try.
        Return Nothing

    End Function

    ''' <summary>
    ''' Splits an area header line into area number, area letter, description and an optional part
    ''' number, and stores the result in the modals as H.
    ''' </summary>
    Public Shared Sub FillDatentypIxvivanH(strActLine As String, ByRef curIxvivanModals As IXVIVANMessData.Modals)
        Try
            Dim ixvivanH As New IXVIVANMessData.IxvivanH
            Dim iPos As Integer
            ixvivanH.Inline = strActLine
            ixvivanH.Bereichsnummer = ""
            ixvivanH.Bereich = ""
            ixvivanH.Bezeichnung = ""
            ixvivanH.Sachnunmmer = ""
            ' Example: "12345 A Hood  SNR:1234567" gives Bereichsnummer "12345". The rest, after
            ' trimming, is "A Hood  SNR:1234567", so Bereich is "A" and the text left over is
            ' "Hood  SNR:1234567".
            ixvivanH.Bereichsnummer = Mid(strActLine, 1, 5)
            strActLine = Microsoft.VisualBasic.Right(strActLine, Len(strActLine) - 5)
            strActLine = Trim(strActLine)
            ixvivanH.Bereich = Mid(strActLine, 1, 1)
            strActLine = Microsoft.VisualBasic.Right(strActLine, Len(strActLine) - 1)
            strActLine = Trim(strActLine)
            ' CompareMethod.Text makes the search ignore case, so "snr:" also matches. In the
            ' example, iPos is 7.
            iPos = InStr(1, strActLine, "SNR:", CompareMethod.Text)

            If iPos = 0 Then
                ixvivanH.Bezeichnung = strActLine
            Else
                ' Takes exactly seven characters after "SNR:". The description is everything
                ' before the marker and keeps its trailing spaces, so in the example it is "Hood
                ' ".
                ixvivanH.Sachnunmmer = Mid(strActLine, iPos + 4, 7)
                ixvivanH.Bezeichnung = Mid(strActLine, 1, iPos - 1)
            End If
            ' H is replaced only on success. A line under five characters makes Right throw, and
            ' the modals keep the previous H.
            curIxvivanModals.H = ixvivanH
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "FillDatentypIxvivanH",
                           System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                           MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps SNRCnt as a list of distinct TeilNr values in the order they were first seen. Each
    ''' entry stores the Inline of the first header that had that part number.
    ''' </summary>
    Public Shared Sub PrüfeAufWechselInEinzelteilkennung(ByRef SNRCnt As List(Of IXVIVANMessData.OneSNR), ixvivanSNR As IXVIVANMessData.SNR)
        Try

            Dim bFoundTeilNr As Boolean


            Dim iLen As Integer = SNRCnt.Count
            Dim I As Integer

            If iLen > 0 Then

                bFoundTeilNr = False
                For I = 0 To iLen - 1
                    ' Mode 0 is a binary comparison, so part numbers that differ only in case
                    ' count as different parts.
                    If StrComp(ixvivanSNR.TeilNr, SNRCnt(I).TeilNr, 0) = 0 Then
                        'Trennpunkt zum nächsten Einzelteil
                        bFoundTeilNr = True
                        Exit For


                    End If

                Next
                ' Only a part number not yet in the list is added. Repeated headers of the same
                ' part leave the list unchanged.
                If bFoundTeilNr = False Then
                    Dim onesnr As New IXVIVANMessData.OneSNR
                    onesnr.TeilNr = ixvivanSNR.TeilNr
                    onesnr.Inline = ixvivanSNR.Inline
                    SNRCnt.Add(onesnr)
                End If


            Else
                ' An empty list takes the first part number without any search. The result is the
                ' same as the search path finding no match.
                Dim onesnr As New IXVIVANMessData.OneSNR
                onesnr.TeilNr = ixvivanSNR.TeilNr
                onesnr.Inline = ixvivanSNR.Inline
                SNRCnt.Add(onesnr)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "PrüfeAufWechselInEinzelteilkennung", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Behaves exactly like PrüfeAufWechselInEinzelteilkennung, including the case-sensitive match
    ''' and the first-seen order. Only the caption of the error dialog differs.
    ''' </summary>
    Public Shared Sub PrüfeAufWechselInEinzelteilkennung_New(ByRef SNRCnt As List(Of IXVIVANMessData.OneSNR), ixvivanSNR As IXVIVANMessData.SNR)
        Try

            Dim bFoundTeilNr As Boolean


            Dim iLen As Integer = SNRCnt.Count
            Dim I As Integer

            If iLen > 0 Then

                bFoundTeilNr = False
                For I = 0 To iLen - 1
                    If StrComp(ixvivanSNR.TeilNr, SNRCnt(I).TeilNr, 0) = 0 Then
                        'Trennpunkt zum nächsten Einzelteil
                        bFoundTeilNr = True
                        Exit For


                    End If

                Next
                If bFoundTeilNr = False Then
                    Dim onesnr As New IXVIVANMessData.OneSNR
                    onesnr.TeilNr = ixvivanSNR.TeilNr
                    onesnr.Inline = ixvivanSNR.Inline
                    SNRCnt.Add(onesnr)
                End If


            Else
                Dim onesnr As New IXVIVANMessData.OneSNR
                onesnr.TeilNr = ixvivanSNR.TeilNr
                onesnr.Inline = ixvivanSNR.Inline
                SNRCnt.Add(onesnr)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "PrüfeAufWechselInEinzelteilkennung_New", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the main record of one measurement element from the current modals, the area header,
    ''' the first numeric line, the tolerance record and any pending comments. It derives the file
    ''' names and picks the type text, image and IsSupported from the K code of NummerischeDaten(0).
    ''' </summary>
    Public Shared Sub FillHauptRekord(ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement,
                                 ixvivanModals As IXVIVANMessData.Modals,
                                 ixvivanH As IXVIVANMessData.IxvivanH,
                                 ixvivanLRN As IXVIVANMessData.IxvivanLNR,
                                 ixvivanToleranzRekord As IXVIVANMessData.ToleranzRekord,
                                     pubSlashKommentare As IXVIVANMessData.Kommentar,
                                 ByRef pubProzentKommentare As IXVIVANMessData.Kommentar,
                                 pubActFMKName As IXVIVANMessData.FMKName)
        Try
            'hier werden also die aufgesammelten Daten zum Element übertragen

            OneMessElement.Modals = ixvivanModals.Clone
            OneMessElement.SNR = ixvivanModals.SNR.Clone

            OneMessElement.Region = ixvivanModals.Messregion.Clone

            'Adresse.Messregion ist der string...
            OneMessElement.Adresse.Messregion = ixvivanModals.Messregion.Messregion


            ' The address uses the five-character area number, not the area letter.
            OneMessElement.Adresse.Bereich = ixvivanH.Bereichsnummer

            OneMessElement.Bereich = ixvivanH.Clone

            OneMessElement.Adresse.Messpunktnummer = ixvivanLRN.Messpunktnummer

            OneMessElement.ToleranzRekord = ixvivanToleranzRekord.DeepCopy

            'Filenamen bestimmen
            OneMessElement.Adresse.FinalNameShort = OneMessElement.Adresse.Messpunktnummer.Substring(0, 1) & OneMessElement.Adresse.Messregion.Substring(1, 2) & OneMessElement.Adresse.Messpunktnummer.Substring(1, 4)
            ' The short name above is the first character of Messpunktnummer, then characters 2–3
            ' of Messregion, then characters 2–5 of Messpunktnummer. Example: "A1234" and "R01X"
            ' give "A011234". Messpunktnummer needs at least five characters and Messregion at
            ' least three. Otherwise Substring throws and the steps after it are skipped.
            OneMessElement.Adresse.FinalNameLong = OneMessElement.SNR.TeilNr & "_" & OneMessElement.Adresse.Messregion & "_" & OneMessElement.Adresse.Bereich & "_" & OneMessElement.Adresse.Messpunktnummer
            OneMessElement.Adresse.FinalNameOld = OneMessElement.SNR.TeilNr & "_" & OneMessElement.Adresse.Messregion & "_" & OneMessElement.Adresse.Bereich & "_" & OneMessElement.Adresse.Messpunktnummer
            'Include FeatureIndex also if exists
            If Not String.IsNullOrEmpty(OneMessElement.SNR.FeatureIndex) Then
                ' Example: FeatureIndex "B" turns a long name ending in "_A1234" into "_A1234_B",
                ' and the short name "A011234" into "A011234B" with no separator. FinalNameOld
                ' never gets the index.
                OneMessElement.Adresse.FinalNameLong &= "_" & OneMessElement.SNR.FeatureIndex
                OneMessElement.Adresse.FinalNameShort &= OneMessElement.SNR.FeatureIndex
            End If

            'The Kommentare
            If (pubSlashKommentare.Present = True) Then
                ' Slash comments are not cleared here, so they are copied into every element built
                ' while Present stays true.
                OneMessElement.Slashkommentar = pubSlashKommentare.DeepCopy
            End If

            ' Percent comments are moved, not shared: they are copied only if any exist, and the
            ' list is then emptied, so each set attaches to one element only.
            If pubProzentKommentare.Item.Count <> 0 Then
                OneMessElement.Prozentkommentar = pubProzentKommentare.DeepCopy
                'wird gleich danach wieder gelöscht, ab jetzt gehört es zum Element
            End If
            pubProzentKommentare.Item.Clear()

            'FMK
            If (pubActFMKName.Present = True) Then
                ' Present is cleared after the copy, so one FMK name attaches to a single element.
                OneMessElement.FMKName = pubActFMKName.Clone
                pubActFMKName.Present = False
            End If

            ' The first numeric line decides the element type. Only K001, K004, K008, K009, K010
            ' and K041–K044 set IsSupported to true, and Case Else sets it to false. The other
            ' listed codes leave IsSupported as it was.
            Select Case OneMessElement.NummerischeDaten(0).strK
                Case "K001"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Flächenpunkt"
                    OneMessElement.Image = m_Image_Auto_Surface
                Case "K002"
                    OneMessElement.Adresse.strTyp = "Gerade"
                    OneMessElement.Image = m_Image_Auto_Line
                Case "K003"
                    OneMessElement.Adresse.strTyp = "Ebene"
                    OneMessElement.Image = m_Image_Auto_Plane
                Case "K004"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Kreis"
                    OneMessElement.Image = m_Image_Auto_Circle
                Case "K005"
                    OneMessElement.Adresse.strTyp = "Kugel"
                    OneMessElement.Image = m_Image_Auto_Sphere
                Case "K006"
                    OneMessElement.Adresse.strTyp = "Zylinder"
                    OneMessElement.Image = m_Image_Auto_Cylinder
                Case "K007"
                    OneMessElement.Adresse.strTyp = "Kegel"
                    OneMessElement.Image = m_Image_Auto_Cone
                Case "K008"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Langloch"
                    OneMessElement.Image = m_Image_Auto_RoundSlot
                Case "K009"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Rechteckloch"
                    OneMessElement.Image = m_Image_Auto_SquareSlot
                Case "K010"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Beschnittpunkt"
                    OneMessElement.Image = m_Image_Auto_Edge
                Case "K012"
                    OneMessElement.Adresse.strTyp = "Polarkoordinaten"
                    OneMessElement.Image = m_Image_Unknown
                Case "K041"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Abstand"
                    ' These three images are loaded from relative resource paths on every call.
                    ' The other cases reuse shared image fields.
                    OneMessElement.Image = New System.Windows.Media.Imaging.BitmapImage(New Uri("Resources\Dimension_Distance.bmp", UriKind.Relative))
                Case "K042"
                    OneMessElement.IsSupported = True
                    OneMessElement.Adresse.strTyp = "Schnittpunkt"
                    OneMessElement.Image = New System.Windows.Media.Imaging.BitmapImage(New Uri("Resources\auto_angle_feature.bmp", UriKind.Relative))
                Case "K043"
                    OneMessElement.IsSupported = True
                    OneMessElement.Image = New System.Windows.Media.Imaging.BitmapImage(New Uri("Resources\ANGLE_small.bmp", UriKind.Relative))
                Case "K044"
                    OneMessElement.IsSupported = True
                    OneMessElement.Image = m_Image_Symmetry
                Case "K021"
                    OneMessElement.Image = m_Image_Symmetry
                Case "K022"
                    OneMessElement.Image = m_Image_Parallelism
                Case "K023"
                    OneMessElement.Image = m_Image_Perpendicularity
                Case "K024"
                    OneMessElement.Image = m_Image_Angularity
                Case "K025"
                    OneMessElement.Image = m_Image_Straightness
                Case "K026"
                    OneMessElement.Image = m_Image_Flatness
                Case "K028"
                    OneMessElement.Image = m_Image_Coaxiality
                Case "K029"
                    OneMessElement.Image = m_Image_Runout
                Case "K030"
                    OneMessElement.Image = m_Image_Runout
                Case "K031"
                    OneMessElement.Image = m_Image_TotalRunout
                Case "K032"
                    OneMessElement.Image = m_Image_TotalRunout
                Case "K037"
                    OneMessElement.Image = m_Image_ProfileLine
                Case "K038"
                    OneMessElement.Image = m_Image_ProfileSurface
                Case Else
                    ' An unknown code is marked as unsupported and gets the generic image, so the
                    ' element is still built and not rejected.
                    OneMessElement.IsSupported = False
                    OneMessElement.Image = m_Image_Unknown

            End Select
            'Energische Versuche die Anzeigemöglichkeiten von MesungsManager zugänglich zu machen

            If Not IsNothing(OneMessElement.NummerischeDaten(0)) Then
                ' The theoretical center takes the scaled X, Y and Z values of the first line, so
                ' for K001 a raw 12345 appears here as 123.45.
                OneMessElement.Feature.CenterTheo.XYZ(OneMessElement.NummerischeDaten(0).dblX, OneMessElement.NummerischeDaten(0).dblY, OneMessElement.NummerischeDaten(0).dblZ)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "FillHauptRekord",
                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one follow-up line to an element. i is the 1-based line number within the element, so
    ''' the line read is NummerischeDaten(i - 1), and InZeile keeps i so it is known where each
    ''' follow-up appeared.
    ''' </summary>
    Public Shared Sub FillFolgeRekord(ByRef OneMessElement As IXVIVANMessData.IXVIVANMessElement,
                                 i As Integer, ixvivanLRN As IXVIVANMessData.IxvivanLNR)
        Try

            ' A missing entry is turned into an explicit exception, so it shows up in the dialog
            ' with the method name.
            If IsNothing(OneMessElement.NummerischeDaten(i - 1)) Then
                Throw New Exception("OneMessElement.NummerischeDaten(i - 1) is nothing")
            End If

            ' The text fields take the raw, unscaled column text, while the Feature vectors
            ' and points take the scaled numbers from FillDatentypIxvivanLRN.
            Select Case OneMessElement.NummerischeDaten(i - 1).strK

                ' The text fields take the raw, unscaled column text (see the existing comment
                ' above the Select). Codes with no case here, such as the K7xx tolerance lines,
                ' change nothing in the element.
                Case "K102"
                    OneMessElement.FolgeRekord.K102.Exist = True
                    OneMessElement.FolgeRekord.K102.InZeile = i
                    OneMessElement.FolgeRekord.K102.Länge = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K102.Breite = OneMessElement.NummerischeDaten(i - 1).strY
                Case "K103"
                    OneMessElement.FolgeRekord.K103.Exist = True
                    OneMessElement.FolgeRekord.K103.InZeile = i
                    OneMessElement.FolgeRekord.K103.Rundheit = OneMessElement.NummerischeDaten(i - 1).strW
                Case "K104"
                    OneMessElement.FolgeRekord.K104.Exist = True
                    OneMessElement.FolgeRekord.K104.InZeile = i
                    OneMessElement.FolgeRekord.K104.Zylinderform = OneMessElement.NummerischeDaten(i - 1).strW
                Case "K105"
                    OneMessElement.FolgeRekord.K105.Exist = True
                    OneMessElement.FolgeRekord.K105.InZeile = i
                    OneMessElement.FolgeRekord.K105.Positionstoleranz = OneMessElement.NummerischeDaten(i - 1).strW
                Case "K106"
                    OneMessElement.FolgeRekord.K106.Exist = True
                    OneMessElement.FolgeRekord.K106.InZeile = i
                    OneMessElement.FolgeRekord.K106.Konzentrizität = OneMessElement.NummerischeDaten(i - 1).strW
                Case "K111"
                    OneMessElement.FolgeRekord.K111.Exist = True
                    OneMessElement.FolgeRekord.K111.InZeile = i
                    OneMessElement.FolgeRekord.K111.Richtungsvector_U = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K111.Richtungsvector_V = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K111.Richtungsvector_W = OneMessElement.NummerischeDaten(i - 1).strZ

                    If Not IsNothing(OneMessElement.NummerischeDaten(i - 1)) Then
                        ' SurfVector receives the values scaled by 0.00001. Raw 100000 becomes 1.0
                        ' here, while Richtungsvector_U keeps the text "+0100000".
                        OneMessElement.Feature.SurfVector.IJK(OneMessElement.NummerischeDaten(i - 1).dblX, OneMessElement.NummerischeDaten(i - 1).dblY, OneMessElement.NummerischeDaten(i - 1).dblZ)
                    End If

                Case "K112"
                    OneMessElement.FolgeRekord.K112.Exist = True
                    OneMessElement.FolgeRekord.K112.InZeile = i
                    OneMessElement.FolgeRekord.K112.Richtungsvector2_U = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K112.Richtungsvector2_V = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K112.Richtungsvector2_W = OneMessElement.NummerischeDaten(i - 1).strZ

                    If Not IsNothing(OneMessElement.NummerischeDaten(i - 1)) Then
                        ' Same scaling as K111, but the values go to RichtungsVektor instead of
                        ' SurfVector.
                        OneMessElement.Feature.RichtungsVektor.IJK(OneMessElement.NummerischeDaten(i - 1).dblX, OneMessElement.NummerischeDaten(i - 1).dblY, OneMessElement.NummerischeDaten(i - 1).dblZ)
                    End If
                Case "K121"
                    OneMessElement.FolgeRekord.K121.Exist = True
                    OneMessElement.FolgeRekord.K121.InZeile = i
                    OneMessElement.FolgeRekord.K121.Hilfspunkt1_X = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K121.Hilfspunkt1_Y = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K121.Hilfspunkt1_Z = OneMessElement.NummerischeDaten(i - 1).strZ

                    If Not IsNothing(OneMessElement.NummerischeDaten(i - 1)) Then
                        ' K121 and K122 fill the centers of two separate auxiliary points. Their
                        ' X, Y and Z were scaled by 0.01.
                        OneMessElement.Feature.Messpunkt_121.Center.XYZ(OneMessElement.NummerischeDaten(i - 1).dblX, OneMessElement.NummerischeDaten(i - 1).dblY, OneMessElement.NummerischeDaten(i - 1).dblZ)
                    End If
                Case "K122"
                    OneMessElement.FolgeRekord.K122.Exist = True
                    OneMessElement.FolgeRekord.K122.InZeile = i
                    OneMessElement.FolgeRekord.K122.Hilfspunkt2_X = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K122.Hilfspunkt2_Y = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K122.Hilfspunkt2_Z = OneMessElement.NummerischeDaten(i - 1).strZ

                    If Not IsNothing(OneMessElement.NummerischeDaten(i - 1)) Then
                        OneMessElement.Feature.Messpunkt_122.Center.XYZ(OneMessElement.NummerischeDaten(i - 1).dblX, OneMessElement.NummerischeDaten(i - 1).dblY, OneMessElement.NummerischeDaten(i - 1).dblZ)
                    End If

                Case "K131"
                    OneMessElement.FolgeRekord.K131.Exist = True
                    OneMessElement.FolgeRekord.K131.InZeile = i
                    ' The three reference fields are stored as raw column text and are not
                    ' converted.
                    OneMessElement.FolgeRekord.K131.ReferenzMesselement1_NrMessR = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K131.ReferenzMesselement1_PunktNr = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K131.ReferenzMesselement1_KNummer = OneMessElement.NummerischeDaten(i - 1).strZ
                Case "K132"
                    OneMessElement.FolgeRekord.K132.Exist = True
                    OneMessElement.FolgeRekord.K132.InZeile = i
                    OneMessElement.FolgeRekord.K132.ReferenzMesselement2_NrMessR = OneMessElement.NummerischeDaten(i - 1).strX
                    OneMessElement.FolgeRekord.K132.ReferenzMesselement2_PunktNr = OneMessElement.NummerischeDaten(i - 1).strY
                    OneMessElement.FolgeRekord.K132.ReferenzMesselement2_KNummer = OneMessElement.NummerischeDaten(i - 1).strZ

                    ' Called only when a K132 line arrives. A K131 line of the same element must
                    ' come earlier for its reference fields to be set by that time.
                    OneMessElement.Create_ReferencedFeatures()

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & "FillFolgeRekord",
                            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the text columns of the K701–K706 tolerance lines into the running tolerance record.
    ''' The record is passed ByRef so that FillHauptRekord can later give the element a DeepCopy of
    ''' it.
    ''' </summary>
    Public Shared Sub FillToleranzRekord(ByRef ixvivanToleranzRekord As IXVIVANMessData.ToleranzRekord, ixvivanLRN As IXVIVANMessData.IxvivanLNR)

        Try

            ' Lines with any other K code leave the record unchanged, so values from earlier lines
            ' stay in place until the same code appears again.
            Select Case ixvivanLRN.strK

                Case "K701"
                    ' Only the raw text is stored. The scaled dblX to dblW values from
                    ' FillDatentypIxvivanLRN are not used here.
                    ixvivanToleranzRekord.K701.OT_X = ixvivanLRN.strX
                    ixvivanToleranzRekord.K701.OT_Y = ixvivanLRN.strY
                    ixvivanToleranzRekord.K701.OT_Z = ixvivanLRN.strZ
                    ixvivanToleranzRekord.K701.OT_DUR_ABF_ABS = ixvivanLRN.strW
                Case "K702"
                    ixvivanToleranzRekord.K702.UT_X = ixvivanLRN.strX
                    ixvivanToleranzRekord.K702.UT_Y = ixvivanLRN.strY
                    ixvivanToleranzRekord.K702.UT_Z = ixvivanLRN.strZ
                    ixvivanToleranzRekord.K702.UT_DUR_ABF_ABS = ixvivanLRN.strW
                Case "K703"
                    ixvivanToleranzRekord.K703.OT_WIN = ixvivanLRN.strW
                Case "K704"
                    ixvivanToleranzRekord.K704.UT_WIN = ixvivanLRN.strW
                Case "K705"
                    ixvivanToleranzRekord.K705.OT_BRE = ixvivanLRN.strX
                    ixvivanToleranzRekord.K705.OT_LAN = ixvivanLRN.strY
                Case "K706"
                    ixvivanToleranzRekord.K706.UT_BRE = ixvivanLRN.strX
                    ixvivanToleranzRekord.K706.UT_LAN = ixvivanLRN.strY

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FillToleranzRekord", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub

End Class
