' Exchanges values between this table-plan form and its caller and builds the lists behind the
' occupied-table and room displays. The *_uebergeben setters multiply incoming table,
' Rechnungstraeger and room values by 100 into the *_GALRETOR fields, and matching getters hand
' them back; Tischnummer_GALRETOR_uebergeben also clears the table number as it reads it.
' BelegteTische_einlesen and BelegteTischeoriginal_einlesen walk belegteTischeDT row by row,
' filter by Bediener, practice mode and age, and fill alBelegte_Tische (plus hashbelegteTische)
' and alAllebelegtenTische. Pseudotische_auslesen then right-aligns alBelegte_Tische into
' lstbPseudotische. Zimmerzo_einlesen compares rooms against alZimmer_Tisch, so
' Zimmerzuordnung_einlesen or its _spez variant should fill that list first.
Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets XAufloesung and YAufloesung from the primary screen size. Wert 1, 2 and 3 select a
    ''' reference size of 800x600, 1024x768 or 1260x960. If the screen is no wider than that size's
    ''' threshold, or Wert is anything else, POSmax is set and both factors become 1. Example: on a
    ''' 1920x1080 screen with Wert 2, XAufloesung = 1.595 / (1920 / 1024) ≈ 0.851 and YAufloesung =
    ''' 1.846 / (1080 / 768) ≈ 1.313.
    ''' </summary>
    Private Sub Aufloesungsfaktor_berechnen(ByVal Wert As Int32)

        Dim x As Int32
        Dim y As Int32

        Dim bildschirmbreite As Int64
        Dim bildschirmhoehe As Int64

        bildschirmbreite = Screen.PrimaryScreen.Bounds.Size.Width
        bildschirmhoehe = Screen.PrimaryScreen.Bounds.Size.Height

        If Wert = 1 Then
            If bildschirmbreite <= 800 Then
                clsMaximieren.POSmax = True
            Else
                x = 800
                y = 600
                clsMaximieren.POSmax = False
            End If
        ElseIf Wert = 2 Then
            If bildschirmbreite <= 1024 Then
                clsMaximieren.POSmax = True
            Else
                x = 1024
                y = 768
                clsMaximieren.POSmax = False
            End If
        ElseIf Wert = 3 Then
            If bildschirmbreite <= 1280 Then
                clsMaximieren.POSmax = True
            Else
                x = 1260
                y = 960
                clsMaximieren.POSmax = False
            End If
        Else
            clsMaximieren.POSmax = True
        End If

        ' x and y are only assigned in the branches that clear POSmax, so the divisions below
        ' never run with x or y at zero.
        If clsMaximieren.POSmax Then
            XAufloesung = 1
            YAufloesung = 1
        Else
            XAufloesung = 1.595 / (bildschirmbreite / x)
            YAufloesung = 1.846 / (bildschirmhoehe / y)
        End If


    End Sub

    ''' <summary>
    ''' Returns Wert unchanged and stores a code in Tischnummer_GALRETOR as a side effect. Single
    ''' letters map to fixed negative codes from -1 to -7, and "Fehler" maps to -99. Any other text
    ''' is taken as a table number and multiplied by 100, so "12" becomes 1200. Text that is neither
    ''' a known letter nor a number makes CLng throw.
    ''' </summary>
    Public Function Tischnummer_uebergeben(ByVal Wert As String) As String
        Tischnummer_uebergeben = Wert
        Select Case Wert
            Case "C" 'Briefmarkenautomat
                Tischnummer_GALRETOR = -1
            Case "E" 'Registrierkasse
                Tischnummer_GALRETOR = -2
            Case "F" 'Free Port x
                Tischnummer_GALRETOR = -3
            Case "K" 'Kopierer
                Tischnummer_GALRETOR = -4
            Case "Z" 'Zigarettenautomat
                Tischnummer_GALRETOR = -5
            Case "B" 'Bonier-Terminal
                Tischnummer_GALRETOR = -6
            Case "L" 'Fax-Terminal
                Tischnummer_GALRETOR = -7
            Case "Fehler"
                Tischnummer_GALRETOR = -99
            Case Else
                Tischnummer_GALRETOR = CLng(Wert) * 100
                ' Results above fifteen nines are replaced by -2, the same code used for "E".
                If Tischnummer_GALRETOR > 999999999999999 Then
                    Tischnummer_GALRETOR = -2
                End If
        End Select
    End Function

    ''' <summary>
    ''' Numeric variant: 12.5 gives 1250. Above the limit it falls back to -2 exactly like the
    ''' string overload.
    ''' </summary>
    Public Function Tischnummer_uebergeben(ByVal Wert As Double) As Double
        Tischnummer_uebergeben = Wert
        Tischnummer_GALRETOR = Wert * 100
        If Tischnummer_GALRETOR > 999999999999999 Then
            Tischnummer_GALRETOR = -2
        End If

    End Function

    ''' <summary>
    ''' Pads the ID with spaces on the right to 18 characters. PadRight never shortens, so a longer
    ''' ID is stored and returned at its full length.
    ''' </summary>
    Public Function Ordercard_uebergeben(ByVal Wert As String) As String
        OrdercardID = Wert.PadRight(18)
        Ordercard_uebergeben = OrdercardID

    End Function

    ''' <summary>
    ''' Fills the separate Tischnummer_Fkt_GALRETOR field with Wert × 100. Unlike
    ''' Tischnummer_uebergeben, an oversized value is reset to 0 here, not -2.
    ''' </summary>
    Public Function Tischnummer2_uebergeben(ByVal Wert As Double) As Double
        Tischnummer2_uebergeben = Wert

        Tischnummer_Fkt_GALRETOR = Wert * 100
        If Tischnummer_Fkt_GALRETOR > 999999999999999 Then
            Tischnummer_Fkt_GALRETOR = 0
        End If
    End Function

    Public Sub Raumnummer_uebergeben(ByVal Wert As Int32)
        Raumnummer_GALRETOR = Wert
    End Sub

    ''' <summary>
    ''' Stores Wert × 100. The cut-off is nine nines, and anything above it becomes 0.
    ''' </summary>
    Public Function Rechnungstraeger_uebergeben(ByVal Wert As Double) As Double
        Rechnungstraeger_uebergeben = Wert
        Rechnungstraeger_GALRETOR = Wert * 100
        If Rechnungstraeger_GALRETOR > 999999999 Then
            Rechnungstraeger_GALRETOR = 0
        End If

    End Function

    Public Sub Tischnummer_GALRETOR_NullSetzten()
        Tischnummer_GALRETOR = 0
    End Sub

    ''' <summary>
    ''' Hands out the table number only once. The field is reset to 0 after it is read, so a second
    ''' call returns 0 until a setter runs again.
    ''' </summary>
    Public Function Tischnummer_GALRETOR_uebergeben() As Long

        Tischnummer_GALRETOR_uebergeben = Tischnummer_GALRETOR
        Tischnummer_GALRETOR = 0
    End Function

    Public Function Raumnummer_GALRETOR_uebergeben() As Long

        ' Started from a room button, this returns that button number. Otherwise it returns the
        ' index for Raumnummer_GALRETOR. Any exception falls back to Aktueller_Raum.
        Try
            If mitZimmergestartet Then
                Raumnummer_GALRETOR_uebergeben = aktuelleZimmerbuttonnummer
            Else
                Dim indX As Int32 = Raumnummer_Indexausgeben(Raumnummer_GALRETOR)
                Raumnummer_GALRETOR_uebergeben = indX
            End If
            Raumnummer_GALRETOR_uebergeben = Raumnummer_GALRETOR_uebergeben
        Catch exp As Exception
            Raumnummer_GALRETOR_uebergeben = Aktueller_Raum
        End Try

    End Function

    ''' <summary>
    ''' Turns the chkTiBedG checkbox into 1 or 0 for the caller.
    ''' </summary>
    Public Function TischBedienerAnzeigen() As Long
        If chkTiBedG.Checked Then
            TischBedienerAnzeigen = 1
        Else
            TischBedienerAnzeigen = 0
        End If
    End Function

    Public Function Rechnungstraeger_GALRETOR_uebergeben() As Long

        Rechnungstraeger_GALRETOR_uebergeben = Rechnungstraeger_GALRETOR

    End Function

    ''' <summary>
    ''' Rebuilds lstbPseudotische from alBelegte_Tische, right-aligning each entry with PadLeft. The
    ''' font shrinks from 11 to 10 to 9 points (times FaktorAufloesungX) as the longest entry grows.
    ''' The pad width starts from LaengeTextfeld, which groesstePseudotischlaenge keeps between 8
    ''' and 14. Entries containing the culture's decimal separator get 6 extra (or 4 extra, in the
    ''' long-entry branch) positions.
    ''' </summary>
    Private Sub Pseudotische_auslesen()

        Dim sLabeltext As String
        Dim LaengeTextfeld As Int32
        Dim Leerstellenneu As Int32
        Dim Lzus As Int32 = 0
        Dim zuSchieben As Boolean = False

        lstbPseudotische.Items.Clear()

        LaengeTextfeld = groesstePseudotischlaenge()

        If LaengeTextfeld <= 10 Then
            lstbPseudotische.Font = New Drawing.Font("Arial", CInt(11 * FaktorAufloesungX), FontStyle.Regular)
        ElseIf (LaengeTextfeld >= 11 And LaengeTextfeld <= 12) Then
            lstbPseudotische.Font = New Drawing.Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Regular)
        Else
            lstbPseudotische.Font = New Drawing.Font("Arial", CInt(9 * FaktorAufloesungX), FontStyle.Regular)
        End If


        ' Example with LaengeTextfeld 8 and no separator: "12" gives Leerstellenneu 6 and
        ' PadLeft(14), so the entry is 12 spaces then "12". Under non-Swiss culture "12,50" gives
        ' PadLeft(8 + 3 + 6 = 17).
        For Each sLabeltext In alBelegte_Tische
            Lzus = sLabeltext.Length
            If Lzus <= 12 Then
                Leerstellenneu = LaengeTextfeld - Lzus
                ' At least one space is kept when the entry is as long as the field.
                If Leerstellenneu = 0 Then
                    Leerstellenneu = 1
                End If
                ' For an entry as long as the field, the width is lowered by one for this entry
                ' only and restored at the end of the branch through zuSchieben. The field width
                ' then stays the same for the next entry.
                If Lzus = LaengeTextfeld Then
                    LaengeTextfeld = LaengeTextfeld - 1
                    zuSchieben = True
                End If
                ' Entries of 9 to 12 characters lose one more pad position. PadLeft never
                ' truncates, so a target width below the entry length leaves the text unchanged.
                If Lzus >= 9 And Lzus <= 12 Then
                    Leerstellenneu = Leerstellenneu - 1
                End If
                If Kultur_Schweiz Then
                    If sLabeltext.IndexOf(".") = -1 Then
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu)
                    Else
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu + 6)

                    End If
                Else
                    If sLabeltext.IndexOf(",") = -1 Then
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu)
                    Else
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu + 6)

                    End If

                End If
                If zuSchieben Then
                    zuSchieben = False
                    LaengeTextfeld = LaengeTextfeld + 1
                End If
            Else
                Leerstellenneu = LaengeTextfeld - Lzus
                If Leerstellenneu = 0 Then
                    Leerstellenneu = 1
                End If
                If Lzus = LaengeTextfeld Then
                    LaengeTextfeld = LaengeTextfeld - 1
                    zuSchieben = True
                End If
                If Kultur_Schweiz Then
                    If sLabeltext.IndexOf(".") = -1 Then
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu - 2)
                    Else
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu + 4)
                    End If
                Else
                    If sLabeltext.IndexOf(",") = -1 Then
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu - 2)
                    Else
                        sLabeltext = sLabeltext.PadLeft(LaengeTextfeld + Leerstellenneu + 4)
                    End If

                End If
                If zuSchieben Then
                    zuSchieben = False
                    LaengeTextfeld = LaengeTextfeld + 1
                End If
            End If

            lstbPseudotische.Items.Add(sLabeltext)

        Next
    End Sub

    ''' <summary>
    ''' Returns the length of the longest entry in alBelegte_Tische, clamped to 8..14. An empty list
    ''' yields 0 and therefore 8. Lengths of 15 or more are capped at 14.
    ''' </summary>
    Private Function groesstePseudotischlaenge() As Int32

        Dim longText As String
        Dim longTextLaenge As Int32 = 0


        For Each sLabelText As String In alBelegte_Tische
            longText = sLabelText
            If longTextLaenge = 0 Then
                longTextLaenge = longText.Length
            Else
                If longText.Length > longTextLaenge Then
                    longTextLaenge = longText.Length
                End If
            End If
        Next

        If longTextLaenge <= 8 Then
            longTextLaenge = 8
        ElseIf longTextLaenge >= 15 Then
            longTextLaenge = 14
        End If

        groesstePseudotischlaenge = longTextLaenge

    End Function

    ''' <summary>
    ''' Returns the parsed value. On failure it returns Nothing, which for Int32 is 0, so an
    ''' unparseable string cannot be told apart from "0".
    ''' </summary>
    Private Function GetIntegerFromString(ByVal s As String) As Int32
        Dim i As Int32

        If Int32.TryParse((s), i) Then
            Return i
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills alBelegte_Tische and hashbelegteTische from belegteTischeDT. Both are emptied or
    ''' replaced first, so every call rebuilds them from scratch. A row is listed only when
    ''' bedienerUebereinstimmend stays False. The hash maps an entry's text to its timeout flag, and
    ''' it only holds entries added with a flag.
    ''' </summary>
    Private Sub BelegteTische_einlesen()
        Dim textTisch As String
        Dim cRow As Data.DataRow
        Dim Decimalseparatorpos As Int32

        Dim isTimeout As Boolean

        ' Runs before the loop reads belegteTischeDT.
        ButtonDataset_erstellen(0, 7)

        Dim tischDoppeltbelegt As Boolean = False
        Dim isTicketUebung As Boolean = False
        Dim bedienerUebereinstimmend As Boolean = False
        Dim doppelt As Boolean = False
        Dim tiZuTitemp As Double = 0
        Dim Length As Int32

        alBelegte_Tische.Clear()
        hashbelegteTische = New Hashtable()
        For Each cRow In belegteTischeDT.Rows
            tischDoppeltbelegt = False
            bedienerUebereinstimmend = False
            doppelt = False

            Dim ketisqltinS As String = cRow("ketisqltinr")
            ' Under Swiss culture a comma in the table number is turned into a dot before the
            ' implicit string-to-Double conversion below.
            If (Kultur_Schweiz) Then
                ketisqltinS = CStr(cRow("ketisqltinr")).Replace(",", ".")
            End If
            Dim ketisqltinr As Double = Trim(ketisqltinS)
            Dim ketisqluhrz As String = cRow("ketisqluhrz")
            ' A three-digit time such as "930" becomes "0930", so the two-character substrings
            ' below read hour 09 and minute 30.
            If ketisqluhrz.Length = 3 Then
                ketisqluhrz = "0" & ketisqluhrz
            End If
            Dim ketisqldatum As String = cRow("ketisqldatum")
            Dim Bediener As String = cRow("ketisqleroeffvonke").ToString()
            ' A row opened by Bediener "98" counts as a timeout row.
            If cRow("ketisqleroeffvonke").ToString() = "98" Then
                isTimeout = True
            Else
                isTimeout = False
            End If
            Dim isTicketUeb As Boolean = False
            If CInt(cRow("ketisqluebung")) = 1 Then
                isTicketUeb = True
            End If
            Dim ketisqltsdh As DateTime

            Try
                ' ketisqldatum is read as two-digit year (plus 2000), month and day. Any parse or
                ' range failure falls back to the current time, which gives a zero age, so the row
                ' is never flagged as timed out.
                Dim year As Int32 = (Int32.Parse(ketisqldatum.Substring(0, 2))) + 2000
                Dim month As Int32 = Int32.Parse(ketisqldatum.Substring(2, 2))
                Dim day As Int32 = Int32.Parse(ketisqldatum.Substring(4, 2))
                Dim hour As Int32 = Int32.Parse(ketisqluhrz.Substring(0, 2))
                Dim minute As Int32 = Int32.Parse(ketisqluhrz.Substring(2, 2))
                ketisqltsdh = New DateTime(year, month, day, hour, minute, 0)

            Catch ex As Exception
                ketisqltsdh = DateTime.Now
            End Try


            Dim span As TimeSpan = DateTime.Now - ketisqltsdh
            Dim tiBel_Timeout As Boolean
            ' Rows older than TimeoutTischeGelb minutes are flagged.
            If (span.TotalMinutes > TimeoutTischeGelb) Then
                tiBel_Timeout = True
            Else
                tiBel_Timeout = False
            End If
            'wegen doppelten Tischeinträgen in PSI_Standing und PSI_Bille'

            If (tiZuTitemp = 0) Then
                tiZuTitemp = ketisqltinr
            ElseIf ketisqltinr = tiZuTitemp Then
                tischDoppeltbelegt = True
            Else
                tiZuTitemp = ketisqltinr
            End If
            If tischDoppeltbelegt = False Then
                ' Table numbers above 999999999 or below 1 are never listed.
                If ketisqltinr > 999999999 Then
                    Continue For
                ElseIf ketisqltinr < 1 Then
                    Continue For
                End If
                ' Reading of the flag: False means list the row. Bediener "98" sees only rows
                ' opened by "98". A practice Bediener sees only practice tickets. Anyone else
                ' never sees practice or timeout rows, and otherwise sees only their own rows or
                ' rows whose ketisqlke is "ZZ".
                If aktueller_Bediener = "98" Then
                    If isTimeout Then
                        bedienerUebereinstimmend = False
                    Else
                        bedienerUebereinstimmend = True
                    End If
                ElseIf Uebungskellner Then
                    If isTicketUeb Then
                        bedienerUebereinstimmend = False
                    Else
                        bedienerUebereinstimmend = True
                    End If
                Else
                    If isTicketUeb = True Or isTimeout = True Then
                        bedienerUebereinstimmend = True
                    Else
                        If (cRow("ketisqleroeffvonke").ToString().Trim = aktueller_Bediener.Trim) Or Trim((CType(cRow("ketisqlke"), String)).Trim) = "ZZ" Then
                            bedienerUebereinstimmend = False
                        Else
                            bedienerUebereinstimmend = True
                        End If
                    End If
                End If

                If Not bedienerUebereinstimmend Then
                    ' The Double is converted to text with the current culture. The separator is
                    ' then normalised to "." for Swiss and "," otherwise, so Decimalseparatorpos
                    ' finds it.
                    textTisch = CType(ketisqltinr, String)
                    If Kultur_Schweiz Then
                        If textTisch.IndexOf(",") <> -1 Then
                            textTisch = textTisch.Replace(",", ".")
                        End If
                        Decimalseparatorpos = textTisch.IndexOf(".")
                    Else
                        If textTisch.IndexOf(".") <> -1 Then
                            textTisch = textTisch.Replace(".", ",")
                        End If
                        Decimalseparatorpos = textTisch.IndexOf(",")

                    End If
                    Length = textTisch.Length
                    If Decimalseparatorpos = -1 Then
                        alBelegte_Tische.Add(textTisch)
                        If (tiBel_Timeout) Then
                            ' Remove-then-add overwrites any existing key, because Hashtable.Add
                            ' throws on a duplicate key.
                            If hashbelegteTische.Contains(textTisch) = True Then
                                hashbelegteTische.Remove(textTisch)
                                hashbelegteTische.Add(textTisch, tiBel_Timeout)
                            Else
                                hashbelegteTische.Add(textTisch, tiBel_Timeout)
                            End If
                        End If
                    Else ' Lust und Konsultation abfangen !

                        ' Decimal table numbers are listed only when the row is the current
                        ' Bediener's own or its ketisqlke is "ZZ". This holds even for Bediener
                        ' "98" and practice Bediener, who reach this point without that check.
                        If Trim(cRow("ketisqleroeffvonke").ToString().Trim) = aktueller_Bediener.Trim Or Trim((CType(cRow("ketisqlke"), String)).Trim) = "ZZ" Then
                            ' A single decimal digit is padded to two. With "12,5" the length is 4
                            ' and the separator sits at 2, and 4 - 2 = 2 < 3, so the text becomes
                            ' "12,50".
                            If Length - Decimalseparatorpos < 3 Then
                                textTisch = textTisch.Insert(Length, "0")
                                alBelegte_Tische.Add(textTisch)
                                If (tiBel_Timeout) Then
                                    If hashbelegteTische.Contains(textTisch) Then
                                        hashbelegteTische.Remove(textTisch)
                                        hashbelegteTische.Add(textTisch, tiBel_Timeout)
                                    Else
                                        hashbelegteTische.Add(textTisch, tiBel_Timeout)
                                    End If
                                End If
                            Else : alBelegte_Tische.Add(textTisch)
                                If hashbelegteTische.Contains(textTisch) Then
                                    hashbelegteTische.Remove(textTisch)
                                    hashbelegteTische.Add(textTisch, tiBel_Timeout)
                                Else
                                    hashbelegteTische.Add(textTisch, tiBel_Timeout)
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills alAllebelegtenTische from belegteTischeDT without touching the hash, and without the
    ''' 1..999999999 range check. While nurEigeneTiVisible is False, rows whose trimmed opener
    ''' differs from aktueller_Bediener are skipped first. Date, timeout and adjacent-duplicate
    ''' handling match BelegteTische_einlesen.
    ''' </summary>
    Private Sub BelegteTischeoriginal_einlesen()
        Dim textTisch As String
        Dim cRow As Data.DataRow
        Dim Decimalseparatorpos As Int32

        Dim isTimeout As Boolean


        Dim tischDoppeltbelegt As Boolean = False
        Dim isTicketUebung As Boolean = False
        Dim bedienerUebereinstimmend As Boolean = False
        Dim tiZuTitemp As Double = 0
        Dim Length As Int32

        alAllebelegtenTische.Clear()
        For Each cRow In belegteTischeDT.Rows
            tischDoppeltbelegt = False
            bedienerUebereinstimmend = False


            Dim ketisqltinS As String = cRow("ketisqltinr")
            If (Kultur_Schweiz) Then
                ketisqltinS = CStr(cRow("ketisqltinr")).Replace(",", ".")
            End If
            Dim ketisqltinr As Double = Trim(ketisqltinS)
            Dim ketisqluhrz As String = cRow("ketisqluhrz")
            If ketisqluhrz.Length = 3 Then
                ketisqluhrz = "0" & ketisqluhrz
            End If
            Dim ketisqldatum As String = cRow("ketisqldatum")
            Dim Bediener As String = cRow("ketisqleroeffvonke").ToString()
            If nurEigeneTiVisible = False Then
                If Bediener.Trim <> aktueller_Bediener Then
                    Continue For
                End If
            End If
            If cRow("ketisqleroeffvonke").ToString() = "98" Then
                isTimeout = True
            Else
                isTimeout = False
            End If
            Dim isTicketUeb As Boolean = False
            If CInt(cRow("ketisqluebung")) = 1 Then
                isTicketUeb = True
            End If
            Dim ketisqltsdh As DateTime

            Try
                Dim year As Int32 = (Int32.Parse(ketisqldatum.Substring(0, 2))) + 2000
                Dim month As Int32 = Int32.Parse(ketisqldatum.Substring(2, 2))
                Dim day As Int32 = Int32.Parse(ketisqldatum.Substring(4, 2))
                Dim hour As Int32 = Int32.Parse(ketisqluhrz.Substring(0, 2))
                Dim minute As Int32 = Int32.Parse(ketisqluhrz.Substring(2, 2))
                ketisqltsdh = New DateTime(year, month, day, hour, minute, 0)

            Catch ex As Exception
                ketisqltsdh = DateTime.Now
            End Try


            Dim span As TimeSpan = DateTime.Now - ketisqltsdh
            Dim tiBel_Timeout As Boolean
            If (span.TotalMinutes > TimeoutTischeGelb) Then
                tiBel_Timeout = True
            Else
                tiBel_Timeout = False
            End If
            'wegen doppelten Tischeinträgen in PSI_Standing und PSI_Bille'

            If (tiZuTitemp = 0) Then
                tiZuTitemp = ketisqltinr
            ElseIf ketisqltinr = tiZuTitemp Then
                tischDoppeltbelegt = True
            Else
                tiZuTitemp = ketisqltinr
            End If
            If tischDoppeltbelegt = False Then
                If aktueller_Bediener = "98" Then
                    If isTimeout Then
                        bedienerUebereinstimmend = False
                    Else
                        bedienerUebereinstimmend = True
                    End If
                ElseIf Uebungskellner Then
                    If isTicketUeb Then
                        bedienerUebereinstimmend = False
                    Else
                        bedienerUebereinstimmend = True
                    End If
                Else
                    ' Ordinary Bediener: practice and timeout rows are hidden, and every other row
                    ' is listed, not only their own.
                    If isTicketUeb = True Or isTimeout = True Then
                        bedienerUebereinstimmend = True
                    Else
                        bedienerUebereinstimmend = False
                    End If
                End If

                If bedienerUebereinstimmend = False Then
                    textTisch = CType(ketisqltinr, String)
                    If Kultur_Schweiz Then
                        If textTisch.IndexOf(",") <> -1 Then
                            textTisch = textTisch.Replace(",", ".")
                        End If
                        Decimalseparatorpos = textTisch.IndexOf(".")
                    Else
                        If textTisch.IndexOf(".") <> -1 Then
                            textTisch = textTisch.Replace(".", ",")
                        End If
                        Decimalseparatorpos = textTisch.IndexOf(",")
                    End If
                    Length = textTisch.Length
                    If Decimalseparatorpos = -1 Then
                        alAllebelegtenTische.Add(textTisch)
                    Else
                        ' Decimal entries for practice Bediener, "98" or "10" are kept only when
                        ' ketisqlke equals the current Bediener. For everyone else they are kept
                        ' only when ketisqlke equals Bediener_ZZ. Kept entries get the same
                        ' one-digit padding as in BelegteTische_einlesen.
                        If Uebungskellner = True Or aktueller_Bediener = "98" Or aktueller_Bediener = "10" Then
                            If Trim((CType(cRow("ketisqlke"), String))) = aktueller_Bediener Then
                                If Length - Decimalseparatorpos < 3 Then
                                    textTisch = textTisch.Insert(Length, "0")
                                    alAllebelegtenTische.Add(textTisch)
                                Else
                                    alAllebelegtenTische.Add(textTisch)
                                End If
                            End If
                        ElseIf Trim((CType(cRow("ketisqlke"), String))) = Bediener_ZZ Then
                            If Length - Decimalseparatorpos < 3 Then
                                textTisch = textTisch.Insert(Length, "0")
                                alAllebelegtenTische.Add(textTisch)
                            Else
                                alAllebelegtenTische.Add(textTisch)
                            End If
                        End If

                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only empties alTische_vernachlaessigt.
    ''' </summary>
    Private Sub Tische_vernachlaessigt()
        Dim cRow As Data.DataRow
        Dim ketisqltinr As Double
        Dim ketisqluhrz As String
        Dim ketisqldatum As String
        Dim bedienerUebereinstimmend As Boolean
        Dim isTimeout As Boolean
        Dim isTicketUeb As Boolean
        Dim tischDoppeltbelegt As Boolean
        Dim tiZuTitemp As Double = 0

        tischDoppeltbelegt = False
        bedienerUebereinstimmend = False
        isTicketUeb = False

        alTische_vernachlaessigt.Clear()


    End Sub

    ''' <summary>
    ''' Empties alTische_vernachlaessigt_bt and leaves alTische_vernachlaessigt as it is.
    ''' </summary>
    Private Sub Tische_vernachlaessigt(ByVal belegteTische As Boolean)
        Dim cRow As Data.DataRow
        Dim ketisqltinr As Double
        Dim ketisqluhrz As String
        Dim ketisqldatum As String
        Dim bedienerUebereinstimmend As Boolean
        Dim isTimeout As Boolean
        Dim isTicketUeb As Boolean
        Dim tischDoppeltbelegt As Boolean
        Dim tiZuTitemp As Double = 0

        tischDoppeltbelegt = False
        bedienerUebereinstimmend = False
        isTicketUeb = False

        alTische_vernachlaessigt_bt.Clear()


    End Sub

    ''' <summary>
    ''' Finds the first assignment row for table ztNr and reports whether its room counts as a
    ''' regular guest according to Zimmernr_istStammgast. An empty table or no matching row returns
    ''' the default False.
    ''' </summary>
    Private Function Tischnummerzuordnung_Stammgast(ByVal ztNr As Int64) As Boolean
        Dim ROtischnum As Int64
        Dim ROtischzinr As Int64
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Tischnummerzuordnung_Stammgast = False
            Exit Function
        End If
        For Each cRow In ZimmerzuordnungDT.Rows
            ROtischnum = cRow("Tischnummer")
            If ROtischnum = ztNr Then
                ROtischzinr = cRow("Zimmernummer")
                If Zimmernr_istStammgast(ROtischzinr) Then
                    Tischnummerzuordnung_Stammgast = True
                Else
                    Tischnummerzuordnung_Stammgast = False
                End If
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' True as soon as any assignment row carries table number ztNr. No match falls through to the
    ''' default False.
    ''' </summary>
    Private Function Tischnummerzuordnung_Tisch(ByVal ztNr As Int64) As Boolean
        Dim ROtischnum As Int64
        Dim ROtischzinr As Int64
        Dim ret As Boolean = False
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Tischnummerzuordnung_Tisch = False
            Exit Function
        End If
        For Each cRow In ZimmerzuordnungDT.Rows
            ROtischnum = cRow("Tischnummer")
            If ROtischnum = ztNr Then
                ret = True
                Tischnummerzuordnung_Tisch = ret
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Same search as Tischnummerzuordnung_Tisch, but on the Zimmernummer column.
    ''' </summary>
    Private Function Tischnummerzuordnung_Zimmer(ByVal zzNr As Int64) As Boolean
        Dim ROzimmerNum As Int64
        Dim ROzimmerzinr As Int64
        Dim ret As Boolean = False
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Tischnummerzuordnung_Zimmer = False
            Exit Function
        End If
        For Each cRow In ZimmerzuordnungDT.Rows
            ROzimmerNum = cRow("Zimmernummer")
            If ROzimmerNum = zzNr Then
                ret = True
                Tischnummerzuordnung_Zimmer = ret
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Collects the room number of every table assignment into alZimmer_Tisch, the list
    ''' Zimmerzo_einlesen checks against.
    ''' </summary>
    Private Sub Zimmerzuordnung_einlesen()
        Dim Zimmernummer As Double
        alZimmer_Tisch.Clear()
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Exit Sub
        End If
        For Each cRow In ZimmerzuordnungDT.Rows
            Zimmernummer = cRow("Zimmernummer")
            alZimmer_Tisch.Add(Zimmernummer)
        Next
    End Sub

    ''' <summary>
    ''' Fills alZimmer_Tischnr and alZimmer_Tisch in step, so equal indexes describe the same
    ''' assignment row. Returns the text length of the last row's table number, for example 4 for
    ''' 1200. With no rows it returns 0.
    ''' </summary>
    Private Function Zimmerzuordnung_einlesen_spez() As Int32
        Dim Zimmernummer As Double
        Dim Tischnummer As Int64
        Dim Length As Int32
        Dim sZtNr As String
        alZimmer_Tisch.Clear()
        alZimmer_Tischnr.Clear()
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Exit Function
        End If
        For Each cRow In ZimmerzuordnungDT.Rows
            Tischnummer = cRow("Tischnummer")
            Zimmernummer = cRow("Zimmernummer")
            alZimmer_Tischnr.Add(Tischnummer)
            alZimmer_Tisch.Add(Zimmernummer)
            sZtNr = Trim(CType(Tischnummer, String))
        Next
        Length = sZtNr.Length

        Zimmerzuordnung_einlesen_spez = Length
    End Function

    ''' <summary>
    ''' Fills alZimmer_oTisch with rooms that have no table assignment. It returns with the list
    ''' empty when no room is checked in, even in regular-guest mode.
    ''' </summary>
    Private Sub Zimmerzo_einlesen()
        Dim ziGest As Boolean = False
        Dim Zimmernummer As Double
        Dim Tischnummer As Int64
        Dim zinZimmernummer As Double
        Dim stammgast As Boolean
        Dim row As Data.DataRow
        Dim stammgastZiNr As Double
        Dim stammgastZiNrS As String
        alZimmer_oTisch.Clear()
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            Exit Sub
        End If
        If nurStammgaeste_anzeigen = False Then
            ' Normal mode: every checked-in room not found in alZimmer_Tisch is added.
            For Each cRow In eingecheckteZimmerDT.Rows
                zinZimmernummer = cRow("ziZinr")
                ziGest = False
                For Each Zimmernummer In alZimmer_Tisch
                    If Zimmernummer = zinZimmernummer Then
                        ziGest = True
                        Exit For
                    End If
                Next
                If ziGest = False Then
                    alZimmer_oTisch.Add(zinZimmernummer)
                End If


            Next
        Else
            For Each row In StammgaesteDT.Rows
                ' Regular-guest mode: gasqltinrka divided by 100 must be whole. For example 12300
                ' gives room 123, while 12345 gives 123.45, whose text contains the culture's
                ' separator, so it is skipped. Rooms already assigned a table or already collected
                ' are not added again.
                stammgastZiNr = row("gasqltinrka")
                stammgastZiNrS = stammgastZiNr / 100
                stammgast = False
                If Kultur_Schweiz Then
                    If stammgastZiNrS.IndexOf(".") <> -1 Then
                        stammgast = True
                    Else
                        stammgast = False
                    End If
                Else
                    If stammgastZiNrS.IndexOf(",") <> -1 Then
                        stammgast = True
                    Else
                        stammgast = False
                    End If
                End If
                If (stammgast) Then
                    Continue For
                End If

                stammgastZiNr = stammgastZiNr / 100
                ziGest = False
                For Each Zimmernummer In alZimmer_Tisch
                    If Zimmernummer = stammgastZiNr Then
                        ziGest = True
                        Exit For
                    End If
                Next
                If ziGest = False Then
                    For Each Zimmernummer In alZimmer_oTisch
                        If Zimmernummer = stammgastZiNr Then
                            ziGest = True
                            Exit For
                        End If
                    Next
                    If ziGest = False Then
                        alZimmer_oTisch.Add(stammgastZiNr)
                    End If
                End If

            Next
        End If

    End Sub


    ''' <summary>
    ''' Reloads data with ButtonDataset_erstellen(0, 8) and then checks eingecheckteZimmerDT. A room
    ''' found among the checked-in rooms gives False. Otherwise, including when the table is empty,
    ''' it gives True. A non-numeric ziZinr makes CLng throw.
    ''' </summary>
    Public Function Zimmernr_istStammgast(ByVal Zinr As Int64) As Boolean
        ButtonDataset_erstellen(0, 8)
        Dim zRow As Data.DataRow
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            Zimmernr_istStammgast = True
            Exit Function
        Else

            For Each zRow In eingecheckteZimmerDT.Rows
                If CLng(Trim(CStr(zRow("ziZinr")))) = Zinr Then
                    Zimmernr_istStammgast = False
                    Exit Function
                End If
            Next
        End If
        Zimmernr_istStammgast = True

    End Function

    ''' <summary>
    ''' Reloads TischzusammenDT for Aktueller_Raum, then returns True if any row's trimmed
    ''' Tischnummer equals the trimmed name. An empty table leaves the default False.
    ''' </summary>
    Public Function zusammengelegteTische_ausgeben(ByVal Tischname As String) As Boolean
        Dim textTisch As String
        ButtonDataset_erstellen(Aktueller_Raum, 6)

        For Each cRow In TischzusammenDT.Rows
            If Trim(cRow("Tischnummer")) = Trim(Tischname) Then
                zusammengelegteTische_ausgeben = True
                Exit Function
            Else
                zusammengelegteTische_ausgeben = False
            End If
        Next

    End Function

    ''' <summary>
    ''' Same lookup as zusammengelegteTische_ausgeben, but it matches against the Zusammengelegt
    ''' column.
    ''' </summary>
    Public Function zusammengelegtenTisch_ausgeben(ByVal Tischname As String) As Boolean
        Dim textTisch As String
        ButtonDataset_erstellen(Aktueller_Raum, 6)

        For Each cRow In TischzusammenDT.Rows
            If Trim(cRow("Zusammengelegt")) = Trim(Tischname) Then
                zusammengelegtenTisch_ausgeben = True
                Exit Function
            Else
                zusammengelegtenTisch_ausgeben = False
            End If
        Next

    End Function

End Class
