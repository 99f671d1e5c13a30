' Builds the room buttons and the free-text labels of the table plan at run time from data tables
' the form already holds. Each row of dtRaumAuslesen becomes a flat Button in a two-column strip
' starting at 814 design units, scaled by FaktorAufloesungX and FaktorAufloesungY, named "Raum"
' plus the room number and wired to Raum_MouseDown. The Boolean overloads first remove every
' Button whose name starts with "Raum", while the parameterless ones only add. The Spezial
' variants restrict the rows to alAusgewaehlteTische when it holds entries, set the shared field
' topDownRaum to 28 while laying out and set it to 55 when done. Results leave the methods through
' Raumbutton_angelegt, letzterRaumbutton_Top and Erster_Panel, and labels from LabelDT go onto the
' panel returned by aktPanel, either plain or rotated.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports Pervasive.Data.SqlClient
#End Region

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form


    ' Am 06.06.2011 Billard

    'Am 13.06.2011 Billard

    Private Sub CreateRaum()

        ' Lays out one button per room row, two per screen row: odd rows of the table (x = 1, 3,
        ' ...) go in the left column and even rows in the right column. It adds to the form
        ' without removing earlier room buttons, so buttons from a previous call stay beside the
        ' new ones. It also uses topDownRaum as it currently stands, which the Spezial methods
        ' leave at 55.
        Dim breit As Integer = 814
        Dim FaktorBreit As Integer
        ' hoch is used as the button width of 88 design units, not its height; the height comes
        ' from buttonHeightRaum.
        Dim hoch As Integer = 88
        Dim FaktorHoch As Integer
        Dim FaktorHoehe As Integer
        Dim TopRaum As Integer = 10
        Dim FaktorTopRaum As Integer
        Dim x As Integer = 1
        Dim farbigeFilliale As Integer
        Dim caption_textRaum As String
        Dim RRaumNummer As Integer
        Dim vFarbRaum As Integer
        Dim vSchriftgroesseRaum As Single
        Dim vLeftRaum As Integer
        Dim vTopRaum As Integer
        Dim vSchriftart As String
        Dim topDown As Integer = 10
        Dim vTopRaumBereich As Integer
        ' Holds the bottom edge, in screen pixels, of the last right-column button. It starts at
        ' 10 only so that the second button lines up with the first.
        Dim zaehlerRaumUeberschrift As Integer = 10

        ' Stays False when dtRaumAuslesen has no rows, so it tells whether any room button was
        ' made.
        Raumbutton_angelegt = False

        Dim cc As Integer
        ' Der Anfang wurde verändert! Früher habe ich nur aus der Tabelle 1, Flächen gelesen
        ' und dementsprechend Flächen angelegt. Jetzt gibt es das ganze aber auch noch mit den
        ' Räumen. Habe vorher mit IF-Funktionen versucht es so zu machen, dass Flächen UND auch
        ' Räume angezeigt werden - aber das hat zu heftigen Problemen geführt. Über IF-Abfragen
        ' Wurden auch die 2 Verfügbarkeitsschemata verarbeitet. Also habe ich das etwas
        ' Umgestaltet und die FLächen von den Räumen jeweils seperat und in Procedures gekapselt
        ' bearbeitet. Das müssen wir uns vielleicht mal noch anschauen, ob das so gut ist...

        For Each cRow In dtRaumAuslesen.Rows
            Dim raumButton As New Button()
            If (x Mod 2) <> 0 Then 'ungerade
                vLeftRaum = breit
                FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)
                If x = 1 Then
                    vTopRaumBereich = TopRaum
                    ' Only the first button scales its top: with FaktorAufloesungY = 1.5 it sits
                    ' at CInt(15) + 1 = 16.
                    FaktorTopRaum = CInt(vTopRaumBereich * FaktorAufloesungY) + 1
                Else
                    ' Later left-column buttons start one pixel below the previous right-column
                    ' button. That edge is already in pixels, so it is not scaled again.
                    vTopRaumBereich = zaehlerRaumUeberschrift + 1
                    FaktorTopRaum = vTopRaumBereich
                End If
            Else 'gerade
                topDown = TopRaum - topDownRaum
                vLeftRaum = breit
                ' The right column is the left column's edge plus the scaled button width plus a
                ' one-pixel gap; at factor 1 that is 814 + 88 + 1 = 903.
                FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                If x = 2 Then
                    ' The second button reuses the start value 10, so with the same Y factor it
                    ' lands on the same top as the first.
                    vTopRaumBereich = zaehlerRaumUeberschrift
                    FaktorTopRaum = CInt(vTopRaumBereich * FaktorAufloesungY) + 1
                Else
                    vTopRaumBereich = zaehlerRaumUeberschrift + 1
                    FaktorTopRaum = vTopRaumBereich
                End If

            End If

            ' The width is scaled horizontally, like both left edges, so the two columns stay
            ' flush.
            FaktorHoch = CInt(hoch * FaktorAufloesungX)
            caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
            ' RaumNummer must be numeric after trimming. Otherwise CInt throws, and the buttons
            ' already added stay on the form.
            RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))
            farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
            Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
            FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
            ' With both factors at 1 and buttonHeightRaum at 25, the first row gets buttons at
            ' (814, 11) and (903, 11), each 88 by 25. The right one ends at 36, so the next row
            ' starts at 37.
            raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
            raumButton.Text = caption_textRaum

            ' A caption with a hyphen and no line break yet is broken after its last hyphen, and
            ' the hyphen stays on the first line: "Saal-Nord" becomes "Saal-" over "Nord". A
            ' caption ending in a hyphen gets an empty second line.
            If caption_textRaum.Contains("-") Then
                If caption_textRaum.Contains(Environment.NewLine) Then
                    'Tu nichts
                Else
                    Dim SteuerText1 As String = caption_textRaum.Substring(0, caption_textRaum.LastIndexOf("-") + 1)
                    Dim SteuerText2 As String = caption_textRaum.Substring(caption_textRaum.LastIndexOf("-") + 1)

                    raumButton.Text = SteuerText1 & Environment.NewLine & SteuerText2
                End If

            End If


            ' Tag carries the room number as an Integer, and Name is "Raum" plus that number. The
            ' Boolean overloads pick the buttons to remove by this prefix, and Raum_MouseDown gets
            ' the button as sender.
            raumButton.Tag = RRaumNummer
            ' RaumFarbe and SchriftFarbe are stored ARGB integers. Color.FromArgb(Integer) takes
            ' alpha from the top byte, so a stored value with alpha 0 gives a transparent colour.
            raumButton.BackColor = Color.FromArgb(farbigeFilliale)
            raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
            vSchriftart = Trim(cRow.Item("RaumSchriftart"))
            ' The stored font size is scaled by the horizontal factor only, the same one as the
            ' width: size 9 at factor 1.25 becomes 11.25.
            vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
            raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
            raumButton.Name = "Raum" & RRaumNummer & ""

            raumButton.FlatStyle = FlatStyle.Popup
            AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
            Me.Controls.Add(raumButton)

            ' Only a right-column button ends a screen row, so only it moves the row marker down.
            ' An odd last button leaves the marker at the row before.
            If x Mod 2 = 0 Then
                zaehlerRaumUeberschrift = raumButton.Top + raumButton.Height
            End If

            Raumbutton_angelegt = True
            ' After the first button, TopRaum no longer drives placement; it only counts rows in
            ' steps of topDownRaum for letzterRaumbutton_Top.
            TopRaum += topDownRaum
            x += 1

        Next

        ' Ein neuer Versuch von mir
        vTopRaumBereich = CInt(TopRaum * FaktorAufloesungY)
        ' Comes out as 10 plus topDownRaum per room, scaled by Y: 5 rooms with a step of 28 give
        ' CInt(150 * FaktorAufloesungY), which is 150 at factor 1.
        letzterRaumbutton_Top = vTopRaumBereich

    End Sub

    ''' <summary>
    ''' Rebuilds the room buttons from scratch. It removes and disposes every room button on the
    ''' form, then lays out dtRaumAuslesen with the same two-column rules as CreateRaum().
    ''' </summary>
    Private Sub CreateRaum(ByVal Wert As Boolean)

        Dim alRaumButtons As New ArrayList
        Dim breit As Integer = 814
        Dim FaktorBreit As Integer
        Dim hoch As Integer = 88
        Dim FaktorHoch As Integer
        Dim FaktorHoehe As Integer
        Dim TopRaum As Integer = 10
        Dim FaktorTopRaum As Integer
        Dim x As Integer = 0
        Dim zaehler As Integer = 1
        Dim aktzaehler As Integer = 1
        Dim zaehlerRaumUeberschrift As Integer = 10
        Dim farbigeFilliale As Integer
        Dim caption_textRaum As String
        Dim RRaumNummer As Integer
        Dim vFarbRaum As Integer
        Dim vSchriftgroesseRaum As Single
        Dim vLeftRaum As Integer
        Dim vTopRaum As Integer
        Dim vSchriftart As String
        Dim topDown As Integer = 10
        Dim vTopRaumBereich As Integer
        Dim das_Control As Control
        Dim Ctrlname As String
        Dim ZaehlerControls As Integer = 0

        ' Fixes the shared row step at 28 and leaves it there. Unlike CreateRaum(), this overload
        ' neither resets Raumbutton_angelegt nor sets letzterRaumbutton_Top.
        topDownRaum = 28

        ' Buttons are gathered first and removed in a second loop, because removing from
        ' Me.Controls during a For Each over it would change the collection under the enumerator.
        ' Math.Min keeps Substring from throwing on names shorter than four characters. Any Button
        ' whose name starts with "Raum" is taken.
        For Each das_Control In Me.Controls
            If TypeOf das_Control Is Button Then
                Ctrlname = das_Control.Name.Substring(0, Math.Min(4, das_Control.Name.Length))
                If Ctrlname = "Raum" Then
                    alRaumButtons.Add(das_Control)
                End If
            End If
        Next

        ZaehlerControls = alRaumButtons.Count

        For Each das_Control In alRaumButtons
            Me.Controls.Remove(das_Control)
            ' Remove only detaches the button from the form; Dispose then releases its window
            ' handle.
            das_Control.Dispose()
        Next das_Control

        For Each cRow In dtRaumAuslesen.Rows
            Dim raumButton As New Button()
            ' x counts the rows read and ends equal to the row count. zaehler starts one higher
            ' and picks the column, as x does in CreateRaum().
            x += 1
            If (zaehler Mod 2) <> 0 Then 'ungerade
                vLeftRaum = breit
                FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)
                If zaehler = 1 Then
                    vTopRaumBereich = TopRaum
                    FaktorTopRaum = CInt(vTopRaumBereich * FaktorAufloesungY) + 1
                Else
                    vTopRaumBereich = zaehlerRaumUeberschrift + 1
                    FaktorTopRaum = vTopRaumBereich
                End If
            Else 'gerade
                topDown = TopRaum - topDownRaum
                vLeftRaum = breit
                FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                If zaehler = 2 Then
                    vTopRaumBereich = zaehlerRaumUeberschrift
                    FaktorTopRaum = CInt(vTopRaumBereich * FaktorAufloesungY) + 1
                Else
                    vTopRaumBereich = zaehlerRaumUeberschrift + 1
                    FaktorTopRaum = vTopRaumBereich
                End If
            End If
            FaktorHoch = CInt(hoch * FaktorAufloesungX)
            caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
            RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))
            ' After the loop, this holds the room number of the last row in the table.
            aktzaehler = RRaumNummer
            farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
            Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
            FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
            raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
            raumButton.Text = caption_textRaum

            If caption_textRaum.Contains("-") Then
                If caption_textRaum.Contains(Environment.NewLine) Then
                    'Tu nichts
                Else
                    Dim SteuerText1 As String = caption_textRaum.Substring(0, caption_textRaum.LastIndexOf("-") + 1)
                    Dim SteuerText2 As String = caption_textRaum.Substring(caption_textRaum.LastIndexOf("-") + 1)

                    raumButton.Text = SteuerText1 & Environment.NewLine & SteuerText2
                End If

            End If


            raumButton.Tag = RRaumNummer
            raumButton.BackColor = Color.FromArgb(farbigeFilliale)
            raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
            vSchriftart = Trim(cRow.Item("RaumSchriftart"))
            vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
            raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
            raumButton.Name = "Raum" & RRaumNummer & ""
            raumButton.FlatStyle = FlatStyle.Popup
            AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
            Me.Controls.Add(raumButton)
            If zaehler Mod 2 = 0 Then
                zaehlerRaumUeberschrift = raumButton.Top + raumButton.Height
            End If

            TopRaum += topDownRaum
            zaehler += 1

        Next

        ' When fewer rooms are built than buttons were removed, Erster_Panel becomes the number of
        ' the last room. For example, 6 removed and 4 read with last room 12 gives 12. An empty
        ' table with old buttons present gives the initial value 1.
        If ZaehlerControls > x Then
            Erster_Panel = aktzaehler
        End If
    End Sub

    ''' <summary>
    ''' Clears the existing room buttons as CreateRaum(Boolean) does. It then builds every room, or,
    ''' when alAusgewaehlteTische holds entries, only the rooms whose RaumIndex is listed there.
    ''' </summary>
    Private Sub CreateRaumSpezial(ByVal wert As Boolean)

        Dim alRaumButtons As ArrayList = New ArrayList
        Dim breit As Integer = 814
        Dim FaktorBreit As Integer
        Dim hoch As Integer = 88
        Dim FaktorHoch As Integer
        Dim FaktorHoehe As Integer
        Dim TopRaum As Integer = 10
        ' nTopRaum counts rows in steps of topDownRaum for letzterRaumbutton_Top, and in the
        ' filtered branch it also places buttons. TopRaum holds a pixel top edge in the unfiltered
        ' branch.
        Dim nTopRaum As Integer = 10
        Dim FaktorTopRaum As Integer
        Dim x As Integer = 0
        Dim zaehler As Integer = 1
        Dim farbigeFilliale As Integer
        Dim caption_textRaum As String
        Dim RRaumNummer As Integer
        Dim vFarbRaum As Integer
        Dim vSchriftgroesseRaum As Single
        Dim vLeftRaum As Integer
        Dim vTopRaum As Integer
        Dim das_Control As Control
        Dim Ctrlname As String
        Dim vSchriftart As String
        Dim topDown As Integer = 10
        Dim vTopRaumBereich As Integer
        Dim ZaehlerControls As Integer
        Dim llRaumbuttons As New List(Of Control)

        Dim ZaehlerOriginalButtons As Integer = 0

        topDownRaum = 28

        For Each das_Control In Me.Controls
            If TypeOf das_Control Is Button Then
                Ctrlname = das_Control.Name.Substring(0, Math.Min(4, das_Control.Name.Length))
                If Ctrlname = "Raum" Then ' Name = Raumbutton - Wenn er einen Namen hat, der mit "Raum" beginnt
                    alRaumButtons.Add(das_Control) ' Speichern in einer ArrayListe
                    llRaumbuttons.Add(das_Control)
                End If
            End If
        Next

        ZaehlerControls = alRaumButtons.Count

        For Each das_Control In alRaumButtons
            Me.Controls.Remove(das_Control)
            das_Control.Dispose()
        Next das_Control

        ' Reset before building, so it ends True only if at least one button is added below.
        Raumbutton_angelegt = False

        If alAusgewaehlteTische.Count = 0 Then

            For Each cRow In dtRaumAuslesen.Rows
                Dim raumButton As New Button()
                If (zaehler Mod 2) <> 0 Then 'ungerade

                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)

                    ' Unlike CreateRaum(), the first row is not scaled by FaktorAufloesungY: both
                    ' columns start at TopRaum + 1, that is 11 pixels. Each later pair starts one
                    ' pixel below the previous right-column button.
                    vTopRaumBereich = TopRaum
                    FaktorTopRaum = vTopRaumBereich + 1

                Else 'gerade
                    topDown = nTopRaum - topDownRaum
                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                    If zaehler = 2 Then

                        vTopRaumBereich = TopRaum
                        FaktorTopRaum = vTopRaumBereich + 1

                    Else

                        vTopRaumBereich = TopRaum
                        FaktorTopRaum = vTopRaumBereich + 1

                    End If

                End If

                FaktorHoch = CInt(hoch * FaktorAufloesungX)

                vSchriftart = Trim(cRow.Item("RaumSchriftart"))
                caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
                RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))
                farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
                Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
                FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
                raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
                raumButton.Text = caption_textRaum

                ' This is the same hyphen split as in CreateRaum(); the filtered branch below
                ' keeps captions unchanged.
                If caption_textRaum.Contains("-") Then
                    If caption_textRaum.Contains(Environment.NewLine) Then
                        'Tu nichts
                    Else
                        Dim SteuerText1 As String = caption_textRaum.Substring(0, caption_textRaum.LastIndexOf("-") + 1)
                        Dim SteuerText2 As String = caption_textRaum.Substring(caption_textRaum.LastIndexOf("-") + 1)

                        raumButton.Text = SteuerText1 & Environment.NewLine & SteuerText2
                    End If

                End If

                raumButton.Tag = RRaumNummer
                raumButton.BackColor = Color.FromArgb(farbigeFilliale)
                raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
                vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
                raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
                raumButton.Name = "Raum" & RRaumNummer & ""
                raumButton.FlatStyle = FlatStyle.Popup
                AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
                Me.Controls.Add(raumButton)
                If zaehler Mod 2 = 0 Then
                    ' Moving TopRaum to this button's bottom edge makes the next pair start one
                    ' pixel below it.
                    TopRaum = raumButton.Top + raumButton.Height
                End If
                Raumbutton_angelegt = True
                nTopRaum += topDownRaum
                zaehler += 1

            Next
        Else

            For Each cRow In dtRaumAuslesen.Rows

                ' A Button is created for every row but only set up and added when the row's
                ' RaumIndex is listed. Left and top come from zaehler, which moves only on a
                ' match, so the listed rooms pack together without gaps.
                Dim raumButton As Button = New Button()

                If (zaehler Mod 2) <> 0 Then 'ungerade

                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)
                    vTopRaum = nTopRaum
                    ' Tops here come from the counter nTopRaum scaled by Y, not from button edges,
                    ' so pairs are 2 * topDownRaum apart: at factor 1 the first two matches sit at
                    ' 10 and the next two at 66.
                    FaktorTopRaum = CInt(vTopRaum * FaktorAufloesungY)

                Else

                    topDown = nTopRaum - topDownRaum
                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                    ' The right-column button takes the previous counter value, which puts it on
                    ' the same top as its left partner.
                    vTopRaum = topDown
                    FaktorTopRaum = CInt(vTopRaum * FaktorAufloesungY)

                End If

                FaktorHoch = CInt(hoch * FaktorAufloesungX)
                caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
                RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))

                ' Each listed entry is compared with the row's RaumIndex, which must be numeric. A
                ' number listed twice sets up and adds the same button twice and advances zaehler
                ' and nTopRaum twice.
                For Each IndexDrin As Integer In alAusgewaehlteTische

                    Dim IndexAusDatenbank As Integer = CInt(Trim(cRow.Item("RaumIndex")))

                    If IndexAusDatenbank = IndexDrin Then

                        farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
                        Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
                        FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
                        raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
                        ' Captions are shown as read here, without the hyphen line break.
                        raumButton.Text = caption_textRaum
                        raumButton.Tag = RRaumNummer
                        raumButton.BackColor = Color.FromArgb(farbigeFilliale)
                        raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
                        vSchriftart = Trim(cRow.Item("RaumSchriftart"))
                        vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
                        raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
                        raumButton.Name = "Raum" & RRaumNummer & ""
                        raumButton.FlatStyle = FlatStyle.Popup
                        AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
                        Me.Controls.Add(raumButton)

                        Raumbutton_angelegt = True
                        nTopRaum += topDownRaum
                        zaehler += 1

                    End If

                Next

            Next
        End If

        ' An odd number of buttons leaves zaehler even, and one more step counts the half-filled
        ' row as full: 3 buttons give nTopRaum = 10 + 4 * 28 = 122.
        If (zaehler Mod 2) = 0 Then
            nTopRaum += topDownRaum
        End If

        vTopRaumBereich = CInt(nTopRaum * FaktorAufloesungY)
        letzterRaumbutton_Top = vTopRaumBereich

        ' The shared step is left at 55 on exit. The Spezial and Boolean methods set it back to 28
        ' themselves, but CreateRaum() uses whatever value is current.
        topDownRaum = 55

    End Sub

    ''' <summary>
    ''' Works like CreateRaumSpezial(Boolean) but removes no existing room buttons, so earlier ones
    ''' remain beside the new ones.
    ''' </summary>
    Private Sub CreateRaumSpezial()


        Dim breit As Integer = 814
        Dim FaktorBreit As Integer
        Dim hoch As Integer = 88
        Dim FaktorHoch As Integer
        Dim FaktorHoehe As Integer
        Dim TopRaum As Integer = 10
        Dim FaktorTopRaum As Integer
        Dim x As Integer = 1
        Dim farbigeFilliale As Integer
        Dim caption_textRaum As String
        Dim RRaumNummer As Integer
        Dim vFarbRaum As Integer
        Dim vSchriftgroesseRaum As Single
        Dim vLeftRaum As Integer
        Dim vTopRaum As Integer
        Dim vSchriftart As String
        Dim topDown As Integer = 10
        Dim vTopRaumBereich As Integer
        ' Plays the role that TopRaum plays in the Boolean overload: it starts at 10, unscaled,
        ' then follows the bottom of each right-column button.
        Dim zaehlerRaumUeberschrift As Integer = 10

        topDownRaum = 28

        Raumbutton_angelegt = False

        If alAusgewaehlteTische.Count = 0 Then

            For Each cRow In dtRaumAuslesen.Rows
                Dim raumButton As New Button()
                If (x Mod 2) <> 0 Then 'ungerade

                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)

                    ' Both columns start at the marker plus one pixel, so every pair shares a top
                    ' and the first pair sits at 11 whatever the Y factor.
                    vTopRaumBereich = zaehlerRaumUeberschrift
                    FaktorTopRaum = vTopRaumBereich + 1

                Else 'gerade
                    topDown = TopRaum - topDownRaum
                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                    If x = 2 Then

                        vTopRaumBereich = zaehlerRaumUeberschrift
                        FaktorTopRaum = vTopRaumBereich + 1

                    Else

                        vTopRaumBereich = zaehlerRaumUeberschrift
                        FaktorTopRaum = vTopRaumBereich + 1

                    End If

                End If

                FaktorHoch = CInt(hoch * FaktorAufloesungX)

                vSchriftart = Trim(cRow.Item("RaumSchriftart"))
                caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
                RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))
                farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
                Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
                FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
                raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
                raumButton.Text = caption_textRaum

                If caption_textRaum.Contains("-") Then
                    If caption_textRaum.Contains(Environment.NewLine) Then
                        'Tu nichts
                    Else
                        Dim SteuerText1 As String = caption_textRaum.Substring(0, caption_textRaum.LastIndexOf("-") + 1)
                        Dim SteuerText2 As String = caption_textRaum.Substring(caption_textRaum.LastIndexOf("-") + 1)

                        raumButton.Text = SteuerText1 & Environment.NewLine & SteuerText2
                    End If

                End If

                raumButton.Tag = RRaumNummer
                raumButton.BackColor = Color.FromArgb(farbigeFilliale)
                raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
                vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
                raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
                raumButton.Name = "Raum" & RRaumNummer & ""
                raumButton.FlatStyle = FlatStyle.Popup
                AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
                Me.Controls.Add(raumButton)
                If x Mod 2 = 0 Then
                    zaehlerRaumUeberschrift = raumButton.Top + raumButton.Height
                End If
                Raumbutton_angelegt = True
                TopRaum += topDownRaum
                x += 1

            Next
        Else

            For Each cRow In dtRaumAuslesen.Rows

                Dim raumButton As Button = New Button()

                If (x Mod 2) <> 0 Then 'ungerade

                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX)
                    ' In this branch TopRaum is the row counter, as nTopRaum is in the Boolean
                    ' overload, and it is scaled by Y to give the top.
                    vTopRaum = TopRaum
                    FaktorTopRaum = CInt(vTopRaum * FaktorAufloesungY)

                Else

                    topDown = TopRaum - topDownRaum
                    vLeftRaum = breit
                    FaktorBreit = CInt(vLeftRaum * FaktorAufloesungX) + CInt(hoch * FaktorAufloesungX) + 1
                    vTopRaum = topDown
                    FaktorTopRaum = CInt(vTopRaum * FaktorAufloesungY)

                End If

                FaktorHoch = CInt(hoch * FaktorAufloesungX)
                caption_textRaum = Trim(cRow.Item("RaumBezeichnung"))
                RRaumNummer = CInt(Trim(cRow.Item("RaumNummer")))

                ' As in the Boolean overload, only rows with a listed RaumIndex get a visible
                ' button, and a repeated entry advances x and TopRaum once per match.
                For Each IndexDrin As Integer In alAusgewaehlteTische

                    Dim IndexAusDatenbank As Integer = CInt(Trim(cRow.Item("RaumIndex")))

                    If IndexAusDatenbank = IndexDrin Then

                        farbigeFilliale = CInt(cRow.Item("RaumFarbe"))
                        Dim vFarbeRaumSchrift As Integer = CInt(cRow.Item("SchriftFarbe"))
                        FaktorHoehe = CInt(buttonHeightRaum * FaktorAufloesungY)
                        raumButton.SetBounds(FaktorBreit, FaktorTopRaum, FaktorHoch, FaktorHoehe)
                        raumButton.Text = caption_textRaum
                        raumButton.Tag = RRaumNummer
                        raumButton.BackColor = Color.FromArgb(farbigeFilliale)
                        raumButton.ForeColor = Color.FromArgb(vFarbeRaumSchrift)
                        vSchriftart = Trim(cRow.Item("RaumSchriftart"))
                        vSchriftgroesseRaum = CSng(CSng(cRow.Item("SchriftGroesse")) * FaktorAufloesungX)
                        raumButton.Font = New Font("" & vSchriftart & "", vSchriftgroesseRaum, FontStyle.Regular)
                        raumButton.Name = "Raum" & RRaumNummer & ""
                        raumButton.FlatStyle = FlatStyle.Popup
                        AddHandler raumButton.MouseDown, AddressOf Raum_MouseDown
                        Me.Controls.Add(raumButton)

                        Raumbutton_angelegt = True
                        TopRaum += topDownRaum
                        x += 1

                    End If

                Next

            Next
        End If

        ' Rounds up to a full pair of rooms: x starts at 1, so it is even exactly when an odd
        ' number of buttons was placed.
        If x Mod 2 = 0 Then
            TopRaum += topDownRaum
        End If

        vTopRaumBereich = CInt(TopRaum * FaktorAufloesungY)
        letzterRaumbutton_Top = vTopRaumBereich

        topDownRaum = 55


    End Sub

    ''' <summary>
    ''' Puts one label per LabelDT row on the panel from aktPanel(), scaling position and size from
    ''' design units with the two factors. Rows marked Gedreht get a clsLabeldrehen instead, and the
    ''' plain Label then serves only for measuring.
    ''' </summary>
    Private Sub CreateLabel()

        Dim aktuellesPanel As Panel = aktPanel()
        Dim caption_textRaum As String
        Dim hoeheRaum As Integer
        Dim breiteRaum As Integer
        Dim schriftgroesseRaum As Integer
        Dim LeftRaum As Integer
        Dim TopRaum As Integer
        Dim vSchriftart As String
        Dim schriftkursivRaum As Integer
        Dim schriftfettRaum As Integer
        Dim Label_Tag_Raum As String
        Dim LP As Label
        Dim LD As clsLabeldrehen

        For Each cRow In LabelDT.Rows
            LP = New Label
            LeftRaum = CInt(cRow.Item("ButtonX"))
            ' ButtonX and ButtonY are design coordinates: ButtonX 200 at factor 1.5 becomes 300.
            LeftRaum = CInt(LeftRaum * FaktorAufloesungX)

            TopRaum = CInt(cRow.Item("ButtonY"))
            TopRaum = CInt(TopRaum * FaktorAufloesungY)

            breiteRaum = CInt(cRow.Item("SizeW"))
            breiteRaum = CInt(breiteRaum * FaktorAufloesungX)

            hoeheRaum = CInt(cRow.Item("SizeH"))
            hoeheRaum = CInt(hoeheRaum * FaktorAufloesungY)

            caption_textRaum = Trim(cRow.Item("Bezeichnung"))
            ' Labelkursiv and Labelfett count as set only when they equal 1, and any other number
            ' means off. LabelTag goes through CStr, which throws on DBNull.
            schriftkursivRaum = CInt(cRow.Item("Labelkursiv"))
            schriftfettRaum = CInt(cRow.Item("Labelfett"))
            Label_Tag_Raum = CStr(cRow.Item("LabelTag"))
            LP.SetBounds(LeftRaum, TopRaum, breiteRaum, hoeheRaum)


            ' AutoSize is switched on after SetBounds, so the label then sizes itself to its text
            ' and font.
            LP.AutoSize = True
            LP.Text = caption_textRaum
            LP.Tag = Label_Tag_Raum
            LP.Name = Label_Tag_Raum

            LP.BackColor = Me.BackColor
            LP.ForeColor = Color.Black

            If schriftkursivRaum = 1 Then
                If schriftfettRaum = 1 Then
                    ' The point size is CInt(10 * FaktorAufloesungX), rounded with banker's
                    ' rounding: factor 1.25 gives 12.5, which becomes 12.
                    LP.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Bold Or FontStyle.Italic)
                Else
                    LP.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Italic)
                End If
            Else
                If schriftfettRaum = 1 Then
                    LP.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Bold)
                Else
                    LP.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Regular)
                End If
            End If

            ' Only a Gedreht value of exactly 1 chooses the rotated control.
            If CInt(cRow.Item("Gedreht")) = 1 Then

                Dim breite As Integer = LP.PreferredWidth
                Dim hoehe As Integer = LP.Height

                LD = New clsLabeldrehen()

                LD.Text = caption_textRaum
                ' The rotated label takes the plain label's height as its width and its preferred
                ' width as its height, both after its font was set, not SizeW or SizeH. LP is on no
                ' panel, where Mono leaves the Width of an AutoSize label at 0.
                LD.Width = hoehe
                LD.Height = breite
                LD.Left = LeftRaum
                LD.Top = TopRaum
                LD.Tag = Label_Tag_Raum
                LD.Name = Label_Tag_Raum
                LD.BackColor = Me.BackColor

                ' Schrift repeats the style chosen above as a code: 0 regular, 1 bold, 2 italic, 3
                ' bold and italic. Faktor gets the X factor in every case.
                If schriftkursivRaum = 1 Then
                    If schriftfettRaum = 1 Then
                        LD.Faktor = FaktorAufloesungX
                        LD.Schrift = 3
                    Else
                        LD.Faktor = FaktorAufloesungX
                        LD.Schrift = 2
                    End If
                Else
                    If schriftfettRaum = 1 Then
                        LD.Faktor = FaktorAufloesungX
                        LD.Schrift = 1
                    Else
                        LD.Faktor = FaktorAufloesungX
                        LD.Schrift = 0
                    End If
                End If

                ' Both label kinds share the same three mouse handlers, so these receive either a
                ' plain Label or a clsLabeldrehen as sender.
                AddHandler LD.MouseUp, AddressOf Label_MouseUp
                AddHandler LD.MouseMove, AddressOf Label_MouseMove
                AddHandler LD.MouseDown, AddressOf Label_MouseDown

                ' Only one of the two controls is added; in the rotated case the plain Label is
                ' left without a parent.
                aktuellesPanel.Controls.Add(LD)

            Else

                AddHandler LP.MouseUp, AddressOf Label_MouseUp
                AddHandler LP.MouseMove, AddressOf Label_MouseMove
                AddHandler LP.MouseDown, AddressOf Label_MouseDown

                aktuellesPanel.Controls.Add(LP)

            End If

        Next

    End Sub

End Class
