' Builds the table-plan form's runtime controls and prints the form. CreateLabel and the two
' CreateBitmap overloads turn each row of LabelDT and bmpDT into a label, rotated label or picture
' box. Stored positions and sizes are scaled by FaktorAufloesungX/Y, and every control is wired to
' the shared Label_ or Bitmap_ mouse handlers. CreatePanel detaches twelve reusable panels, pnl1
' to pnl12, and re-adds them hidden, all stacked at the origin. PrintForm captures the client area
' into formImage and then calls printScreen.Print twice. printScreen_PrintPage uses zweitenDruck
' to draw either that image or the lines of txtbAusgabe, paging with psSeite and psZeile, which
' PrintForm resets before each Print.
Option Strict Off
Option Explicit On
Imports Pervasive.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class frmTischplanPVSW
	Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Adds one control per LabelDT row to pnl: a plain Label, or a clsLabeldrehen when the row's
    ''' Gedreht column is 1. Each scaled value is stored back into an Integer, so any fraction is
    ''' rounded away. For example, ButtonX 100 with a factor of 1.25 gives a left of 125.
    ''' </summary>
    Private Sub CreateLabel(ByVal pnl As Panel)
        Dim bezeichnung As String
        Dim dc_Weite As Integer
        Dim dc_Hoehe As Integer
        Dim dc_X, dc_Y As Integer
        Dim dc_W, dc_H As Integer
        Dim dc_kursiv As Integer
        Dim dc_fett As Integer
        Dim dc_labeltag As String
        Dim lbl As Label
        Dim lblGedreht As clsLabeldrehen

        For Each cRow In LabelDT.Rows
            lbl = New Label


            dc_X = CType(cRow.Item("ButtonX"), Integer)
            dc_X = dc_X * FaktorAufloesungX
            dc_Y = CType(cRow.Item("ButtonY"), Integer)
            dc_Y = dc_Y * FaktorAufloesungY
            dc_W = CType(cRow.Item("SizeW"), Integer)
            dc_W = dc_W * FaktorAufloesungX
            dc_H = CType(cRow.Item("SizeH"), Integer)
            dc_H = dc_H * FaktorAufloesungY

            ' The text is trimmed, and the same LabelTag value later becomes both Tag and Name of
            ' whichever control is added, so the mouse handlers see the same identifier on either
            ' kind.
            bezeichnung = Trim(cRow.Item("Bezeichnung"))
            dc_kursiv = CType(cRow.Item("Labelkursiv"), Integer)
            dc_fett = CType(cRow.Item("Labelfett"), Integer)
            dc_labeltag = cRow.Item("LabelTag")

            ' SizeW/SizeH are applied first, but AutoSize is switched on right after, so the label
            ' may resize to fit its text and font.
            lbl.SetBounds(dc_X, dc_Y, dc_W, dc_H)
            lbl.AutoSize = True
            lbl.Text = bezeichnung
            lbl.Tag = dc_labeltag
            lbl.Name = dc_labeltag
            lbl.BackColor = Me.BackColor
            lbl.ForeColor = Color.Black

            ' Only the value 1 counts as italic or bold; 0 or any other number gives the plain
            ' style. The point size is 10 times FaktorAufloesungX, rounded by CInt to an even
            ' whole number on .5. So a factor of 1.25 gives 12.5, which becomes 12, and 1.35 gives
            ' 13.5, which becomes 14.
            If dc_kursiv = 1 Then
                If dc_fett = 1 Then
                    lbl.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Bold Or FontStyle.Italic)
                Else
                    lbl.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Italic)
                End If
            Else
                If dc_fett = 1 Then
                    lbl.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Bold)
                Else
                    lbl.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Regular)
                End If
            End If

            ' The rotated label takes its size from lbl.PreferredWidth and lbl.Height, which depend on the
            ' font set above, so this block must stay after the font assignment. lbl is on no panel yet,
            ' where Mono leaves the Width of an AutoSize label at 0.
            If CType(cRow.Item("Gedreht"), Integer) = 1 Then
                ' Width and height are swapped for the rotated control. A label that measures 80
                ' wide and 16 high yields a clsLabeldrehen 16 wide and 80 high. The row's scaled
                ' SizeW/SizeH play no part here; only dc_X and dc_Y are reused.
                dc_Weite = lbl.PreferredWidth
                dc_Hoehe = lbl.Height
                lblGedreht = New clsLabeldrehen
                lblGedreht.Text = bezeichnung
                lblGedreht.Width = dc_Hoehe
                lblGedreht.Height = dc_Weite
                lblGedreht.Left = dc_X
                lblGedreht.Top = dc_Y
                lblGedreht.Tag = dc_labeltag
                lblGedreht.Name = dc_labeltag
                lblGedreht.BackColor = Me.BackColor
                ' Schrift gets 3 for italic plus bold, 2 for italic only, 1 for bold only and 0
                ' for neither, mirroring the Font branches above. Faktor is set to the same value
                ' in all four cases.
                If dc_kursiv = 1 Then
                    If dc_fett = 1 Then
                        lblGedreht.Faktor = FaktorAufloesungX
                        lblGedreht.Schrift = 3
                    Else
                        lblGedreht.Faktor = FaktorAufloesungX
                        lblGedreht.Schrift = 2
                    End If
                Else
                    If dc_fett = 1 Then
                        lblGedreht.Faktor = FaktorAufloesungX
                        lblGedreht.Schrift = 1
                    Else
                        lblGedreht.Faktor = FaktorAufloesungX
                        lblGedreht.Schrift = 0
                    End If
                End If
                ' In this branch lbl is never added to the panel; it was only used for measuring.
                ' The rotated control gets the same three Label_ handlers, so those handlers can
                ' receive either control type as sender.
                AddHandler lblGedreht.MouseUp, AddressOf Label_MouseUp
                AddHandler lblGedreht.MouseMove, AddressOf Label_MouseMove
                AddHandler lblGedreht.MouseDown, AddressOf Label_MouseDown

                pnl.Controls.Add(lblGedreht)

            Else
                AddHandler lbl.MouseUp, AddressOf Label_MouseUp
                AddHandler lbl.MouseMove, AddressOf Label_MouseMove
                AddHandler lbl.MouseDown, AddressOf Label_MouseDown
                pnl.Controls.Add(lbl)
            End If

        Next cRow
    End Sub

    ''' <summary>
    ''' Same per-row work as the overload below, but targets the panel returned by aktPanel(). Both
    ''' bodies are identical, so a change to one needs the same change in the other.
    ''' </summary>
    Private Sub CreateBitmap()
        Dim bezeichnung As String
        Dim bitmaptag As String
        Dim dc_x, dc_y As Integer
        Dim dc_w, dc_h As Integer
        Dim objPictureBox As PictureBox
        Dim dateiname As String
        Dim pnl As Panel

        pnl = aktPanel()

        For Each cRow In bmpDT.Rows

            objPictureBox = New PictureBox

            dc_x = cRow.Item("ButtonX")
            dc_x = dc_x * FaktorAufloesungX
            dc_y = cRow.Item("ButtonY")
            dc_y = dc_y * FaktorAufloesungY
            dc_w = cRow.Item("ButtonW")
            dc_w = dc_w * FaktorAufloesungX
            dc_h = cRow.Item("ButtonH")
            dc_h = dc_h * FaktorAufloesungY

            bezeichnung = Trim(cRow.Item("Bezeichnung"))
            bitmaptag = cRow.Item("ButtonTag")
            dateiname = clsKassenverzeichnis.aktKassenverzeichnis
            ' The path is the current register directory plus "\Bitmaps\" plus the trimmed
            ' Bezeichnung, so Bezeichnung must carry its file extension; "bar.bmp" becomes
            ' "<dir>\Bitmaps\bar.bmp". Image.FromFile throws on a missing or unreadable file,
            ' which ends the loop with the earlier rows already on the panel. It also keeps the
            ' file open for as long as the image lives.
            dateiname = "" & dateiname & "\Bitmaps\" & bezeichnung & ""
            objPictureBox.Image = Image.FromFile(dateiname)
            ' StretchImage fits the picture exactly to the scaled ButtonW/ButtonH, without keeping
            ' its aspect ratio.
            objPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            objPictureBox.Left = dc_x
            objPictureBox.Top = dc_y
            objPictureBox.Width = dc_w
            objPictureBox.Height = dc_h
            objPictureBox.Name = bitmaptag
            objPictureBox.Tag = bitmaptag

            objPictureBox.SendToBack()

            AddHandler objPictureBox.MouseUp, AddressOf Bitmap_MouseUp
            AddHandler objPictureBox.MouseMove, AddressOf Bitmap_MouseMove
            AddHandler objPictureBox.MouseDown, AddressOf Bitmap_MouseDown


            pnl.Controls.Add(objPictureBox)
        Next cRow

    End Sub

    ''' <summary>
    ''' Adds one stretched PictureBox per bmpDT row to the given panel, using the same position
    ''' scaling, file path and Bitmap_ handlers as the parameterless overload.
    ''' </summary>
    Private Sub CreateBitmap(ByVal pnl As Panel)
        Dim bezeichnung As String
        Dim bitmaptag As String
        Dim dc_x, dc_y As Integer
        Dim dc_w, dc_h As Integer
        Dim objPictureBox As PictureBox
        Dim dateiname As String

        For Each cRow In bmpDT.Rows

            objPictureBox = New PictureBox

            dc_x = cRow.Item("ButtonX")
            dc_x = dc_x * FaktorAufloesungX
            dc_y = cRow.Item("ButtonY")
            dc_y = dc_y * FaktorAufloesungY
            dc_w = cRow.Item("ButtonW")
            dc_w = dc_w * FaktorAufloesungX
            dc_h = cRow.Item("ButtonH")
            dc_h = dc_h * FaktorAufloesungY

            bezeichnung = Trim(cRow.Item("Bezeichnung"))
            bitmaptag = cRow.Item("ButtonTag")
            dateiname = clsKassenverzeichnis.aktKassenverzeichnis
            dateiname = "" & dateiname & "\Bitmaps\" & bezeichnung & ""
            objPictureBox.Image = Image.FromFile(dateiname)
            objPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            objPictureBox.Left = dc_x
            objPictureBox.Top = dc_y
            objPictureBox.Width = dc_w
            objPictureBox.Height = dc_h
            objPictureBox.Name = bitmaptag
            objPictureBox.Tag = bitmaptag

            objPictureBox.SendToBack()

            AddHandler objPictureBox.MouseUp, AddressOf Bitmap_MouseUp
            AddHandler objPictureBox.MouseMove, AddressOf Bitmap_MouseMove
            AddHandler objPictureBox.MouseDown, AddressOf Bitmap_MouseDown

            pnl.Controls.Add(objPictureBox)
        Next cRow

    End Sub

    ''' <summary>
    ''' Reuses the existing panel objects rather than creating new ones. Taking a panel out of
    ''' Me.Controls leaves its own child controls on it. Handlers are detached only while
    ''' isTischplanLaden is True, and they are attached again further down for every panel.
    ''' </summary>
    Private Sub CreatePanel()

        Dim frmbreite As Integer
        Dim frmhoehe As Integer


        If Me.Controls.Contains(pnl1) Then
            Me.Controls.Remove(pnl1)
            If isTischplanLaden Then
                RemoveHandler pnl1.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl1.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl1.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl2) Then
            Me.Controls.Remove(pnl2)
            If isTischplanLaden Then
                RemoveHandler pnl2.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl2.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl2.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl3) Then
            Me.Controls.Remove(pnl3)
            If isTischplanLaden Then
                RemoveHandler pnl3.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl3.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl3.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl4) Then
            Me.Controls.Remove(pnl4)
            If isTischplanLaden Then
                RemoveHandler pnl4.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl4.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl4.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl5) Then
            Me.Controls.Remove(pnl5)
            If isTischplanLaden Then
                RemoveHandler pnl5.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl5.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl5.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl6) Then
            Me.Controls.Remove(pnl6)
            If isTischplanLaden Then
                RemoveHandler pnl6.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl6.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl6.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl7) Then
            Me.Controls.Remove(pnl7)
            If isTischplanLaden Then
                RemoveHandler pnl7.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl7.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl7.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl8) Then
            Me.Controls.Remove(pnl8)
            If isTischplanLaden Then
                RemoveHandler pnl8.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl8.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl8.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl9) Then
            Me.Controls.Remove(pnl9)
            If isTischplanLaden Then
                RemoveHandler pnl9.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl9.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl9.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl10) Then
            Me.Controls.Remove(pnl10)
            If isTischplanLaden Then
                RemoveHandler pnl10.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl10.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl10.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl11) Then
            Me.Controls.Remove(pnl11)
            If isTischplanLaden Then
                RemoveHandler pnl11.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl11.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl11.MouseDown, AddressOf Panel_MouseDown
            End If
        End If

        If Me.Controls.Contains(pnl12) Then
            Me.Controls.Remove(pnl12)
            If isTischplanLaden Then
                RemoveHandler pnl12.MouseUp, AddressOf Panel_MouseUp
                RemoveHandler pnl12.MouseMove, AddressOf Panel_MouseMove
                RemoveHandler pnl12.MouseDown, AddressOf Panel_MouseDown
            End If
        End If



        ' Every panel spans maxXPosition by maxYPosition from the form's origin, so all twelve
        ' overlap exactly; only their Visible state, set elsewhere, decides which one is seen.
        frmbreite = maxXPosition
        frmhoehe = maxYPosition

        pnl1.Top = 0
        pnl1.Left = 0
        pnl1.Width = frmbreite
        pnl1.Height = frmhoehe
        ' Name and Tag both get the fixed text "Panel" plus the panel number; the same pattern
        ' repeats for pnl2 to pnl12.
        pnl1.Name = "Panel1"
        pnl1.Tag = "Panel1"
        pnl1.BackColor = bcolorPanelForm
        AddHandler pnl1.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl1.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl1.MouseDown, AddressOf Panel_MouseDown
        ' Each panel is added hidden, and nothing in this method makes any of them visible.
        pnl1.Visible = False
        Me.Controls.Add(pnl1)

        pnl2.Top = 0
        pnl2.Left = 0
        pnl2.Width = frmbreite
        pnl2.Height = frmhoehe
        pnl2.Name = "Panel2"
        pnl2.Tag = "Panel2"
        pnl2.BackColor = bcolorPanelForm
        AddHandler pnl2.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl2.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl2.MouseDown, AddressOf Panel_MouseDown
        pnl2.Visible = False
        Me.Controls.Add(pnl2)

        pnl3.Top = 0
        pnl3.Left = 0
        pnl3.Width = frmbreite
        pnl3.Height = frmhoehe
        pnl3.Name = "Panel3"
        pnl3.Tag = "Panel3"
        pnl3.BackColor = bcolorPanelForm
        AddHandler pnl3.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl3.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl3.MouseDown, AddressOf Panel_MouseDown
        pnl3.Visible = False
        Me.Controls.Add(pnl3)

        pnl4.Top = 0
        pnl4.Left = 0
        pnl4.Width = frmbreite
        pnl4.Height = frmhoehe
        pnl4.Name = "Panel4"
        pnl4.Tag = "Panel4"
        pnl4.BackColor = bcolorPanelForm
        AddHandler pnl4.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl4.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl4.MouseDown, AddressOf Panel_MouseDown
        pnl4.Visible = False
        Me.Controls.Add(pnl4)

        pnl5.Top = 0
        pnl5.Left = 0
        pnl5.Width = frmbreite
        pnl5.Height = frmhoehe
        pnl5.Name = "Panel5"
        pnl5.Tag = "Panel5"
        pnl5.BackColor = bcolorPanelForm
        AddHandler pnl5.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl5.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl5.MouseDown, AddressOf Panel_MouseDown
        pnl5.Visible = False
        Me.Controls.Add(pnl5)

        pnl6.Top = 0
        pnl6.Left = 0
        pnl6.Width = frmbreite
        pnl6.Height = frmhoehe
        pnl6.Name = "Panel6"
        pnl6.Tag = "Panel6"
        pnl6.BackColor = bcolorPanelForm
        AddHandler pnl6.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl6.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl6.MouseDown, AddressOf Panel_MouseDown
        pnl6.Visible = False
        Me.Controls.Add(pnl6)

        pnl7.Top = 0
        pnl7.Left = 0
        pnl7.Width = frmbreite
        pnl7.Height = frmhoehe
        pnl7.Name = "Panel7"
        pnl7.Tag = "Panel7"
        pnl7.BackColor = bcolorPanelForm
        AddHandler pnl7.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl7.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl7.MouseDown, AddressOf Panel_MouseDown
        pnl7.Visible = False
        Me.Controls.Add(pnl7)

        pnl8.Top = 0
        pnl8.Left = 0
        pnl8.Width = frmbreite
        pnl8.Height = frmhoehe
        pnl8.Name = "Panel8"
        pnl8.Tag = "Panel8"
        pnl8.BackColor = bcolorPanelForm
        AddHandler pnl8.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl8.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl8.MouseDown, AddressOf Panel_MouseDown
        pnl8.Visible = False
        Me.Controls.Add(pnl8)

        pnl9.Top = 0
        pnl9.Left = 0
        pnl9.Width = frmbreite
        pnl9.Height = frmhoehe
        pnl9.Name = "Panel9"
        pnl9.Tag = "Panel9"
        pnl9.BackColor = bcolorPanelForm
        AddHandler pnl9.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl9.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl9.MouseDown, AddressOf Panel_MouseDown
        pnl9.Visible = False
        Me.Controls.Add(pnl9)

        pnl10.Top = 0
        pnl10.Left = 0
        pnl10.Width = frmbreite
        pnl10.Height = frmhoehe
        pnl10.Name = "Panel10"
        pnl10.Tag = "Panel10"
        pnl10.BackColor = bcolorPanelForm
        AddHandler pnl10.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl10.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl10.MouseDown, AddressOf Panel_MouseDown
        pnl10.Visible = False
        Me.Controls.Add(pnl10)

        pnl11.Top = 0
        pnl11.Left = 0
        pnl11.Width = frmbreite
        pnl11.Height = frmhoehe
        pnl11.Name = "Panel11"
        pnl11.Tag = "Panel11"
        pnl11.BackColor = bcolorPanelForm
        AddHandler pnl11.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl11.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl11.MouseDown, AddressOf Panel_MouseDown
        pnl11.Visible = False
        Me.Controls.Add(pnl11)

        pnl12.Top = 0
        pnl12.Left = 0
        pnl12.Width = frmbreite
        pnl12.Height = frmhoehe
        pnl12.Name = "Panel12"
        pnl12.Tag = "Panel12"
        pnl12.BackColor = bcolorPanelForm
        AddHandler pnl12.MouseUp, AddressOf Panel_MouseUp
        AddHandler pnl12.MouseMove, AddressOf Panel_MouseMove
        AddHandler pnl12.MouseDown, AddressOf Panel_MouseDown
        pnl12.Visible = False
        Me.Controls.Add(pnl12)

    End Sub

    ''' <summary>
    ''' Runs up to two print jobs after a single PrintDialog. The first prints a screenshot of the
    ''' form in landscape. The second prints the text of txtbAusgabe in portrait and is skipped when
    ''' that text has no lines.
    ''' </summary>
    Public Sub PrintForm()

        Dim grafikobjekt As Graphics = Me.CreateGraphics()


        ' The bitmap takes the full window size, but BitBlt below fills only its top-left part,
        ' the size of the client area, with what is currently shown on screen there.
        formImage = New Bitmap(Me.Width, Me.Height, grafikobjekt)
        Dim grafikobjekt2 As Graphics = Graphics.FromImage(formImage)
        ' GetHdc locks each Graphics, so both handles must be released before the Graphics objects
        ' are disposed or drawn on again. The release-then-dispose order below keeps that rule.
        Dim WindowDC As IntPtr = grafikobjekt.GetHdc
        Dim MemDC As IntPtr = grafikobjekt2.GetHdc

        BitBlt(MemDC, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height, WindowDC, Me.ClientRectangle.X, Me.ClientRectangle.Y, SRCCOPY)

        grafikobjekt.ReleaseHdc(WindowDC)
        grafikobjekt.Dispose()

        grafikobjekt2.ReleaseHdc(MemDC)
        grafikobjekt2.Dispose()

        Dim pd As New PrintDialog()

        pd.Document = printScreen
        ' StandardPrintController prints without a progress dialog. The printer chosen in the
        ' dialog applies to both passes, because both use the same printScreen document.
        printScreen.PrintController = New StandardPrintController

        ' zweitenDruck selects the PrintPage branch: False draws the screenshot, and True draws
        ' text lines. It is set to True after the first Print call, so the second pass takes the
        ' text branch.
        zweitenDruck = False
        Dim MaxZeilen As Integer

        If pd.ShowDialog() = DialogResult.OK Then
            Dim i As Integer
            For i = 1 To 2
                If zweitenDruck = False Then
                    printScreen.DefaultPageSettings.Landscape = True
                Else
                    printScreen.DefaultPageSettings.Landscape = False
                    ' txtbAusgabe is read right after this call. GetUpperBound(0) of its Lines
                    ' array is -1 only when there are no lines; in that case the method returns
                    ' after the screenshot job has already printed.
                    ZimmerListbox_auslesen_spez()
                    MaxZeilen = txtbAusgabe.Lines.GetUpperBound(0)
                    If MaxZeilen = -1 Then
                        grafikobjekt.Dispose()
                        Exit Sub
                    End If
                End If
                ' PrintPage advances psSeite and psZeile across pages, so they must be reset
                ' before every Print, or the second job would continue the first one's numbering.
                psSeite = 0
                psZeile = 0
                printScreen.Print()
                zweitenDruck = True
            Next
        End If
        grafikobjekt.Dispose()
    End Sub


    ''' <summary>
    ''' Called once per page by printScreen.Print, which repeats the call while HasMorePages is
    ''' True.
    ''' </summary>
    Private Sub printScreen_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles printScreen.PrintPage
        If zweitenDruck = True Then

            Dim anzahlZeilen As Single = 0
            Dim yPos As Single = 0
            ' Text lines start at line slot 3, so the header sits at oberrand, two blank slots
            ' follow, and with a line height of 15 the first text line lands at y 50 + 45 = 95.
            Dim lpos As Integer = 3
            Dim linksrand As Single = 75
            Dim oberrand As Single = 50
            Dim StrZeile As String = Nothing

            Dim seitenkopf As String

            psSeite = psSeite + 1

            Dim stilAusdruck As Font = txtbAusgabe.Font
            Dim MaxZeilen As Integer = txtbAusgabe.Lines.GetUpperBound(0)

            ' The header is rebuilt on every page, with the current date and time in the current
            ' culture's format and the running page number.
            seitenkopf = "Tischzuordnung vom " & Date.Now & "          Seite: " & psSeite.ToString & ""
            anzahlZeilen = e.MarginBounds.Height / stilAusdruck.GetHeight(e.Graphics)
            e.Graphics.DrawString(seitenkopf, stilAusdruck, Brushes.Black, linksrand, oberrand, New StringFormat)

            While lpos < anzahlZeilen

                ' The job ends as soon as psZeile reaches MaxZeilen, the upper bound of Lines;
                ' HasMorePages False tells the document that this page is the last.
                If psZeile >= MaxZeilen Then
                    e.HasMorePages = False
                    Exit Sub
                End If
                StrZeile = txtbAusgabe.Lines(psZeile)
                yPos = oberrand + (lpos * stilAusdruck.GetHeight(e.Graphics))
                e.Graphics.DrawString(StrZeile, stilAusdruck, Brushes.Black, linksrand, yPos, New StringFormat)
                lpos = lpos + 1
                psZeile = psZeile + 1
            End While
            ' The page is full, so another page is requested. The next call starts again at slot 3
            ' and continues from psZeile.
            e.HasMorePages = True

        Else
            ' The first pass draws the captured bitmap once at the page origin at its own
            ' resolution, without fitting it to the margins. HasMorePages keeps its default of
            ' False, so the screenshot job is one page.
            e.Graphics.DrawImage(formImage, 0, 0)
        End If
    End Sub
End Class
