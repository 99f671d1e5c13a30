' Part of the table-plan form that takes a table number from the numeric keypad, hands it back
' with a name tag and billing target, and shows the operator's recent bookings in a list that can
' be collapsed or expanded. Keypad digits build the text in txtTischeingabe through the flags
' ErsteNachkommastelle, ZweiteNachkommastelle and Nummerneingabe_sperren, and TischRetour then
' parses that text, sets TischName and closes the form. When the form is shown, BackgroundWorker1
' loads the bookings. Its completion handler, the list clicks and the Btrieve result event all
' render through ShowLastBonsOnListbox, and ListViewBons.Tag ("H" or "N") chooses the query.
' Timer1 keeps the clock and redraws the plan when the reservation data's update date moves on,
' and the Swiss culture flag switches each text step between "." and "," as decimal separator.
Imports System.ComponentModel
Imports Pervasive.Data.SqlClient
Imports BtrvAccessIxvaza
Imports LogException
Imports GlobaleVariablen
Imports TippAuswertung
Imports GlobaleTexte
Imports clsTransTischplan
Imports Reservierung
Imports System.Threading.Thread
Imports DorraVo
Imports Ordercard


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Ziffernblock"
    ''' <summary>
    ''' Builds the keypad entry in txtTischeingabe as a number with two decimals, where Wert is one
    ''' digit or the decimal key. Before the decimal key, each digit extends the integer part:
    ''' "0.00", then 5, then 3 gives "5.00" and then " 53.00". The decimal key only arms
    ''' ErsteNachkommastelle. The next digit, 7, gives "53.70" and sets ZweiteNachkommastelle, and
    ''' one more digit, 2, gives "53.72" and sets Nummerneingabe_sperren, after which every key is
    ''' ignored until the flags are reset.
    ''' </summary>
    Private Sub Ziffern_eingeben(ByVal Wert As String)

        Dim L_int As Integer
        Dim L_str As String
        Dim i_alt As Long
        Dim i As Integer


        ' Once the second decimal digit has been entered, all keypad input is blocked here.
        If Nummerneingabe_sperren Then
            Exit Sub
        End If

        ' A preset table number shown when the form opens is dropped on the first key press, so
        ' typing starts from zero instead of extending the preset.
        If isTischvorgabe = True Then
            If Kultur_Schweiz = True Then
                txtTischeingabe.Text = "0.00"
            Else
                txtTischeingabe.Text = "0,00"
            End If
            isTischvorgabe = False
        End If

        ' The Swiss branch and the other branch take the same steps and differ only in the
        ' separator ("." versus ",") and in the integer limits.
        If Kultur_Schweiz = True Then
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0.00"
            End If

            ' The first press of the decimal key changes no text; it only switches later digits
            ' into the decimal places and disables btnTEKomma so the key cannot be pressed twice.
            If Wert = "." Then          'Anzeigezyklus Komma
                If ErsteNachkommastelle = False Then
                    ErsteNachkommastelle = True
                    btnTEKomma.Enabled = False
                    Exit Sub
                Else
                    L_int = Len(txtTischeingabe.Text)
                    ' 17 characters is the length cap; at that length nothing more is appended.
                    If L_int = 17 Then
                        Exit Sub
                    End If

                    ' Reads the integer part as the characters before the separator; in "53.00"
                    ' the separator is at position 3, so i_alt becomes 53.
                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "." Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    If ZweiteNachkommastelle = False Then
                        ZweiteNachkommastelle = True
                        txtTischeingabe.Text = "" & i_alt & "." & Wert & "00"
                        txtTischeingabe.SelectAll()

                        Exit Sub
                    End If
                End If
            Else
                ' In decimal mode the first decimal digit rewrites the text from the integer part,
                ' and the second overwrites the trailing zero.
                If ErsteNachkommastelle = True Then
                    L_int = Len(txtTischeingabe.Text)
                    If L_int = 17 Then
                        If ZweiteNachkommastelle = True Then
                            If Nummerneingabe_sperren = True Then
                                Exit Sub
                            End If
                        End If
                    End If

                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "." Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    If ZweiteNachkommastelle = False Then
                        ZweiteNachkommastelle = True
                        txtTischeingabe.Text = "" & i_alt & "." & Wert & "0"
                        txtTischeingabe.SelectAll()
                        Exit Sub
                    Else
                        ' Keeps everything but the last character, so "53.70" with Wert 2 becomes
                        ' "53.72".
                        Dim d As String
                        d = Mid(txtTischeingabe.Text, 1, L_int - 1)
                        txtTischeingabe.Text = "" & d & Wert & ""
                        txtTischeingabe.SelectAll()
                        Nummerneingabe_sperren = True
                        Exit Sub
                    End If
                Else
                    ' Integer entry stops growing once the value reaches one million.
                    If CSng(txtTischeingabe.Text) >= 1000000 Then Exit Sub
                    L_int = Len(txtTischeingabe.Text)
                    If L_int = 17 Then Exit Sub
                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "." Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    ' An integer part of 0 is replaced rather than extended, so the first digit 5
                    ' gives "5.00" and not "05.00".
                    If i_alt = 0 Then
                        txtTischeingabe.Text = "" & Wert & ".00"
                        txtTischeingabe.SelectAll()
                    Else
                        txtTischeingabe.Text = " " & i_alt & "" & Wert & ".00"
                        txtTischeingabe.SelectAll()
                    End If

                End If
            End If
        Else
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0,00"
            End If

            If Wert = "," Then          'Anzeigezyklus Komma
                If ErsteNachkommastelle = False Then
                    ErsteNachkommastelle = True
                    btnTEKomma.Enabled = False
                    Exit Sub
                Else
                    L_int = Len(txtTischeingabe.Text)
                    If L_int = 17 Then
                        Exit Sub
                    End If

                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "," Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    If ZweiteNachkommastelle = False Then
                        ZweiteNachkommastelle = True
                        txtTischeingabe.Text = "" & i_alt & "," & Wert & "00"
                        txtTischeingabe.SelectAll()
                        Exit Sub
                    End If
                End If
            Else
                If ErsteNachkommastelle = True Then
                    L_int = Len(txtTischeingabe.Text)
                    If L_int = 17 Then
                        If ZweiteNachkommastelle = True Then
                            If Nummerneingabe_sperren = True Then
                                Exit Sub
                            End If
                        End If
                    End If

                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "," Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    If ZweiteNachkommastelle = False Then
                        ZweiteNachkommastelle = True
                        txtTischeingabe.Text = "" & i_alt & "," & Wert & "0"
                        txtTischeingabe.SelectAll()
                        Exit Sub
                    Else
                        Dim d As String
                        d = Mid(txtTischeingabe.Text, 1, L_int - 1)
                        txtTischeingabe.Text = "" & d & Wert & ""
                        txtTischeingabe.SelectAll()
                        Nummerneingabe_sperren = True
                        Exit Sub
                    End If
                Else
                    ' For non-Swiss culture, integer entry stops at 10^15 or at 18 characters.
                    If CLng(txtTischeingabe.Text) >= 1000000000000000 Then Exit Sub
                    L_int = Len(txtTischeingabe.Text)
                    If L_int = 18 Then Exit Sub
                    For i = 1 To L_int Step 1
                        L_str = Mid(txtTischeingabe.Text, i, 1)
                        If L_str = "," Then
                            i_alt = CLng(txtTischeingabe.Text.Substring(0, i - 1))
                            Exit For
                        End If
                    Next

                    If i_alt = 0 Then
                        txtTischeingabe.Text = "" & Wert & ",00"
                        txtTischeingabe.SelectAll()
                    Else
                        txtTischeingabe.Text = " " & i_alt & "" & Wert & ",00"
                        txtTischeingabe.SelectAll()
                    End If

                End If
            End If
        End If



    End Sub
#End Region

#Region "Schliessen"
    ''' <summary>
    ''' If the form closes during button-move mode with the waiter lock on, the move is first undone
    ''' through btnAufheben_Click. Both timers are then stopped so no tick runs against a closing
    ''' form, and the reservation handler's database objects are released.
    ''' </summary>
    Private Sub frmTischplan_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If (buttonVerschieben = True) And Buttons_verschieben And (mitKellnerschloss = True) Then
            btnAufheben_Click(sender, e)
        End If
        timerBelegteTische.Enabled = False
        Timer1.Enabled = False
        If Not resHandler Is Nothing Then
            resHandler.CloseDatabaseObjects()
        End If
    End Sub
#End Region

#Region "Button_NAME"
    Private Sub btnBonst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBonst.Click
    End Sub

    ''' <summary>
    ''' Opens the name dialog for a table. With nextFreeTableNumberName above zero, the dialog can
    ''' also search for a table; a found name hands that table back and closes the plan. Otherwise a
    ''' non-empty name sets TischName with bnTischnameInsert True, an empty name sets TischName to
    ''' "Delete" with bnTischnameInsert False, and Cancel leaves TischName empty. Exceptions are
    ''' logged with the workstation number and not rethrown.
    ''' </summary>
    Private Sub btnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnName.Click
        Try
            fName = New frmName(nextFreeTableNumberName, telvevexAccess, Bediener_ZZ, nurEigeneTiVisible)

            If nextFreeTableNumberName > 0 Then
                'Wenn aus einem freien Tisch ein freier Tisch wurde (Name, Info)
                If fName.ShowDialog() = DialogResult.Cancel Then
                    TischName = String.Empty
                    Exit Sub
                End If
                If fName.tischsuche = True Then
                    If fName.TischName.Length > 0 Then
                        Tischnummer_uebergeben(fName.Tischnummer)
                        TischName = fName.TischName

                        ' With the waiter lock on, cmdAbbrechen_Click runs before closing;
                        ' TischRetour and btnOrdercard_Click close the same way.
                        If mitKellnerschloss = True Then
                            cmdAbbrechen_Click(sender, e)
                            Me.Close()
                        Else
                            Me.Close()
                        End If
                    Else
                        TischName = "Delete"
                        bnTischnameInsert = False
                    End If
                Else
                    If fName.TischName.Length > 0 Then
                        TischName = fName.TischName
                        bnTischnameInsert = True
                    Else
                        TischName = "Delete"
                        bnTischnameInsert = False
                    End If
                End If
            Else
                'Wenn aus einem freien Tisch ein freier Tisch wurde (Name, Info)
                If fName.ShowDialog() = DialogResult.Cancel Then
                    TischName = String.Empty
                Else
                    If fName.TischName.Length > 0 Then
                        TischName = fName.TischName
                        bnTischnameInsert = True
                    Else
                        TischName = "Delete"
                        bnTischnameInsert = False
                    End If
                End If
            End If

        Catch ex As Exception
            Dim myLogEx As New clsLogException(ex, WSNR)
            Dim errStr As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Hands the keypad entry back as the chosen table. It parses txtTischeingabe, passes on the
    ''' number and the name tag "T-REKORR", works out the billing target, resets the plan and closes
    ''' the form. sender and e are never assigned, so the handlers called here receive Nothing for
    ''' both.
    ''' </summary>
    Private Sub TischRetour()
        Dim cp As Integer
        Dim sender As Object
        Dim e As System.EventArgs
        Tischnummer_ermitteln()
        ' Empty text counts as zero. A zero entry skips the lookups and only sets the name tag
        ' before closing.
        If Kultur_Schweiz = True Then
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0.00"
            End If

            If txtTischeingabe.Text <> "0.00" Then
                ' A value below one, such as "0.50", is not taken as a table number; the entry is
                ' cleared and the form stays open.
                If txtTischeingabe.Text.StartsWith("0.", StringComparison.Ordinal) Then
                    btnTEloeschen_Click(sender, e)
                    Exit Sub
                End If
                Dim temp_Tischnr As Double
                temp_Tischnr = CType(Trim(txtTischeingabe.Text), Double)

                Tischnummer_uebergeben(temp_Tischnr)
                TischName = "T-REKORR"
                bnTischnameInsert = True

                ' Billing target: a table known as a guest gets 0. A table known as a room gets
                ' its own number, and for a number with a decimal part such as 12.5, first 12.5
                ' and then the integer part 12 are passed. Any other table is looked up for a room
                ' after the button dataset is rebuilt, and a room of "0" gives 0.
                If Tischnummer_alsGastvorhanden(Trim(temp_Tischnr)) = True Then
                    Rechnungstraeger_uebergeben(0)
                ElseIf Tischnummer_alsZimmervorhanden(Trim(temp_Tischnr)) = True Then
                    Dim R_check As String
                    R_check = Trim(temp_Tischnr)
                    ' This separator test works on the Double converted back to a string in the
                    ' current culture; the Swiss branch looks for "." and the other branch for
                    ' ",".
                    If R_check.IndexOf(".") <> -1 Then
                        Rechnungstraeger_uebergeben(temp_Tischnr)
                        cp = R_check.IndexOf(".")
                        R_check = R_check.Substring(0, cp)
                        Rechnungstraeger_uebergeben(CDbl(R_check))
                    Else
                        Rechnungstraeger_uebergeben(temp_Tischnr)
                    End If

                Else
                    ' The button dataset is rebuilt before Tischnr_Zimmerauslesen is called, and
                    ' the room lookup takes the table number converted to Long.
                    ButtonDataset_erstellen(0, 13)
                    Dim temp_RnrZim As String
                    temp_RnrZim = Trim(Tischnr_Zimmerauslesen(CLng(temp_Tischnr)))
                    If temp_RnrZim = "0" Then
                        Rechnungstraeger_uebergeben(0)
                    Else
                        Rechnungstraeger_uebergeben(CDbl(temp_RnrZim))
                    End If
                End If
                ' After the handover, the panel, the operator label and the keypad button caption
                ' are reset before the form closes.
                Panel_loeschen(True)

                lblBedienerbel.Visible = False
                btnZiffernblock.Text = TransText(1039)

                ' cmdAbbrechen_Click runs here in every case, and once more below when the waiter
                ' lock is on.
                cmdAbbrechen_Click(sender, e)

                If mitKellnerschloss = True Then
                    cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If
            Else
                TischName = "T-REKORR"
                bnTischnameInsert = True

                If mitKellnerschloss = True Then
                    cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If

            End If
        Else
            ' Same steps as the Swiss branch, with "," as separator.
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0,00"
            End If

            If txtTischeingabe.Text <> "0,00" Then
                If txtTischeingabe.Text.StartsWith("0,", StringComparison.Ordinal) Then
                    btnTEloeschen_Click(sender, e)
                    Exit Sub
                End If
                Dim temp_Tischnr As Double
                temp_Tischnr = CType(Trim(txtTischeingabe.Text), Double)

                Tischnummer_uebergeben(temp_Tischnr)
                TischName = "T-REKORR"
                bnTischnameInsert = True

                If Tischnummer_alsGastvorhanden(Trim(temp_Tischnr)) = True Then
                    Rechnungstraeger_uebergeben(0)
                ElseIf Tischnummer_alsZimmervorhanden(Trim(temp_Tischnr)) = True Then
                    Dim R_check As String
                    R_check = Trim(temp_Tischnr)
                    If R_check.IndexOf(",") <> -1 Then
                        Rechnungstraeger_uebergeben(temp_Tischnr)
                        cp = R_check.IndexOf(",")
                        R_check = R_check.Substring(0, cp)
                        Rechnungstraeger_uebergeben(CDbl(R_check))
                    Else
                        Rechnungstraeger_uebergeben(temp_Tischnr)
                    End If

                Else
                    ButtonDataset_erstellen(0, 13)
                    Dim temp_RnrZim As String
                    temp_RnrZim = Trim(Tischnr_Zimmerauslesen(CLng(temp_Tischnr)))
                    If temp_RnrZim = "0" Then
                        Rechnungstraeger_uebergeben(0)
                    Else
                        Rechnungstraeger_uebergeben(CDbl(temp_RnrZim))
                    End If
                End If
                Panel_loeschen(True)

                lblBedienerbel.Visible = False
                btnZiffernblock.Text = TransText(1039)

                cmdAbbrechen_Click(sender, e)

                If mitKellnerschloss = True Then
                    cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If
            Else
                TischName = "T-REKORR"
                bnTischnameInsert = True

                If mitKellnerschloss = True Then
                    cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If

            End If
        End If
    End Sub

#End Region

#Region "timerBelegteTische_Tick"
    Private Sub timerBelegteTische_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerBelegteTische.Tick
    End Sub

    Private Sub chkTiBedG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTiBedG.CheckedChanged
    End Sub

    ''' <summary>
    ''' Switches between showing only the operator's own tables and showing all tables. The choice
    ''' is stored in nurEigeneTiChecked; then the current selection is cancelled, the panel cleared
    ''' and the occupied tables reloaded. Finally belegteTische_Mousedown is raised without mouse
    ''' arguments to redraw.
    ''' </summary>
    Private Sub chkTiBedG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTiBedG.Click

        nurEigeneTiChecked = chkTiBedG.Checked

        cmdAbbrechen_Click(sender, e)
        Panel_loeschen(True)
        belegteTisch_fokusieren(False)
        BelegteTische_einlesen()
        btnZiffernblock.Text = TransText(1039)
        belegteTische_Mousedown(sender, Nothing)

    End Sub

#End Region

#Region "Timer: Clock + Reservierungen checken"

    ''' <summary>
    ''' Updates the clock on every tick. With reservations active, the timer is switched off and on
    ''' again, which restarts its interval. The plan is redrawn only when the reservation store
    ''' reports an update date later than isResVglDate. Example: stored 10:00 and reported 10:05
    ''' sets isResVglDate to 10:05, sets the shared flag isToRefreshRes and redraws once; a later
    ''' tick that reports 10:05 again does nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim isToRefreshResInt As Boolean = False
        Dim actdateRes As DateTime
        lblUhrz.Text = DateTime.Now.ToShortTimeString()
        If isReservierung = True Then
            Timer1.Enabled = False
            Timer1.Enabled = True
            actdateRes = resHandler.GetAktualisierungsDatum()

            If actdateRes > isResVglDate Then
                isResVglDate = actdateRes
                isToRefreshRes = True
                isToRefreshResInt = True
            End If
            If isToRefreshResInt = True Then Buttons_refresh(False, New Panel)

        End If
    End Sub
#End Region

#Region "frmTischplan_Shown-Event"
    ''' <summary>
    ''' Shows a preset table number fully selected, so it is visible but replaced by the first
    ''' keypad press. It then starts BackgroundWorker1 to load recent bookings off the UI thread,
    ''' and the worker's completion handler fills the list.
    ''' </summary>
    Private Sub frmTischplan_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If isTischvorgabe = True Then
            txtTischeingabe.Text = strTischvorgabe
            txtTischeingabe.Focus()
            txtTischeingabe.SelectionStart = 0
            txtTischeingabe.Select(0, txtTischeingabe.Text.Length)
        Else
            txtTischeingabe.Focus()
        End If

        BackgroundWorker1.RunWorkerAsync()

    End Sub


    Private Sub pnlTisch_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTisch.Paint

    End Sub

#End Region
    ''' <summary>
    ''' Btrieve result event: passes the delivered table straight to the list renderer, so no query
    ''' runs there.
    ''' </summary>
    Private Sub GetBtrvRecordsProtokoll(ByVal sender As Object, ByVal e As BtrvResultEventArgs)
        ShowLastBonsOnListbox(bonDatum, bediener_bons, e.btrvDataTable)
    End Sub

    ''' <summary>
    ''' Fills ListViewBons with the bookings of operator ke on datum. A supplied table is used as
    ''' given; otherwise the list's Tag picks the query, "H" with 30 and "N" with 0. The panel is
    ''' shown only when at least one row arrived. For an operator starting with "X", the panel is
    ''' hidden and no query runs. Any exception is logged and hides the panel.
    ''' </summary>
    Private Sub ShowLastBonsOnListbox(ByVal datum As String, ByVal ke As String, Optional ByVal pDt As DataTable = Nothing)
        Try
            Dim bonsListVisible As Boolean = False
            If ke.StartsWith("X") Then
                pnListView.Visible = bonsListVisible
                pnListView.Enabled = bonsListVisible

                Me.bonsListVisible = bonsListVisible

                Return
            End If
            Dim pDT1 As DataTable = Nothing
            If Not pDt Is Nothing Then
                pDT1 = pDt
            Else
                If ListViewBons.Tag.ToString = "H" Then
                    pDT1 = telvevexAccess.GetKaprBoLetzte10(datum, ke, 30)
                End If
                If ListViewBons.Tag.ToString = "N" Then
                    pDT1 = telvevexAccess.GetKaprBoLetzte10(datum, ke, 0)
                End If
            End If

            ListViewBons.Items.Clear()
            Dim ListViewLstItems As New List(Of ListViewItem)
            For Each aPos As DataRow In pDT1.Rows

                bonsListVisible = True
                ' prboBONR holds a time as a number: padded to four digits and split, 935 becomes
                ' "0935" and is shown as "09:35".
                Dim bonTime1 As String = String.Format("{0:D4}", CInt(aPos.Item("prboBONR").ToString))

                Dim bStt As String = bonTime1.Substring(0, 2)
                Dim bMin As String = bonTime1.Substring(2, 2)

                ' Builds one fixed-width text line per booking: quantity right-aligned in 3
                ' characters, description left-aligned in 20, then the time and the price.
                Dim itm As String = aPos("prboMenge").ToString.PadLeft(3) & "x " & _
                aPos("prbobez").ToString.PadRight(20) & "  " & bStt & ":" & bMin & "    TI: " & _
                aPos("prboPREIS1").ToString
                Dim lstItm As ListViewItem
                lstItm = New ListViewItem(itm)

                ListViewLstItems.Add(lstItm)

            Next
            ' Rows are added in reverse order, so the last row of the query appears at the top.
            If ListViewLstItems.Count > 0 Then
                Dim i As Integer

                For i = ListViewLstItems.Count - 1 To 0 Step -1
                    ListViewBons.Items.Add(ListViewLstItems.Item(i))
                Next
            End If


            ' The fixed width is replaced at once by sizing the column to its header text.
            ListViewBons.Columns.Item(0).Width = 450
            ListViewBons.Columns.Item(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            Me.bonsListVisible = bonsListVisible
            pnListView.Visible = bonsListVisible
            pnListView.Enabled = bonsListVisible
            pnListView.BringToFront()
            ListViewBons.Scrollable = False
        Catch ex As Exception
            Dim myErr As New clsLogException(ex, WSNR)
            pnListView.Visible = False
        End Try
    End Sub

    Private Sub ListBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' A click on the list switches between two layouts: "H" is the 700-pixel list near the top of
    ''' the form, and "N" is the 48-pixel strip at bonsPoint. The Tag is switched before reloading
    ''' because ShowLastBonsOnListbox reads it to choose the query. ColumnClick below does the same.
    ''' </summary>
    Private Sub ListViewBons_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewBons.MouseClick
        If ListViewBons.Tag.ToString = "H" Then
            ListViewBons.Height = 48
            pnListView.Height = 48
            ListViewBons.Tag = "N"
            ListViewBons.Columns.Item(0).Text = "Bonierungen der letzten halben Stunde -> Klicken "
            pnListView.Location = bonsPoint
        Else
            ListViewBons.Tag = "H"
            ListViewBons.Height = 700
            pnListView.Height = 700
            ListViewBons.Columns.Item(0).Text = "letzte Bonierung -> Klicken"
            pnListView.Location = New Point(bonsPoint.X, 12)
        End If

        ShowLastBonsOnListbox(bonDatum, bediener_bons, Nothing)

    End Sub

    Private Sub ListViewBons_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewBons.ColumnClick
        If ListViewBons.Tag.ToString = "H" Then
            ListViewBons.Height = 48
            pnListView.Height = 48
            ListViewBons.Tag = "N"
            ListViewBons.Columns.Item(0).Text = "Bonierungen der letzten halben Stunde -> Klicken "
            pnListView.Location = bonsPoint
        Else
            ListViewBons.Tag = "H"
            ListViewBons.Height = 700
            pnListView.Height = 700
            ListViewBons.Columns.Item(0).Text = "letzte Bonierung -> Klicken"
            pnListView.Location = New Point(bonsPoint.X, 12)
        End If

        ShowLastBonsOnListbox(bonDatum, bediener_bons, Nothing)

    End Sub

    ''' <summary>
    ''' The button's color is also its state: red means reservation info mode is on.
    ''' </summary>
    Private Sub btnRInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRInfo.Click
        If btnRInfo.BackColor = Color.Red Then
            btnRInfo.BackColor = ResInfoButtonColor
            isResInfoAktiv = False
        Else
            btnRInfo.BackColor = Color.Red
            isResInfoAktiv = True
        End If
    End Sub

    ''' <summary>
    ''' DateTime.Now includes the current time down to the tick, so this comparison holds for
    ''' practically every change of the picker and redraws the plan for the chosen date.
    ''' </summary>
    Private Sub dtpRes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpRes.ValueChanged
        If dtpRes.Value <> DateTime.Now Then
            Buttons_refresh(False, New Panel)
        End If
    End Sub

    ''' <summary>
    ''' Immediate reservation mode: red means on and shows the date picker. Switching it off hides
    ''' the picker and resets it to now, which raises ValueChanged and with it a redraw.
    ''' </summary>
    Private Sub btnSofortRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSofortRes.Click
        If btnSofortRes.BackColor = Color.Red Then
            btnSofortRes.BackColor = ResInfoButtonColor
            isSofortResAktiv = False
            dtpRes.Visible = False
            dtpRes.Value = DateTime.Now
        Else
            btnSofortRes.BackColor = Color.Red
            isSofortResAktiv = True
            dtpRes.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Runs when the reservation window closes. It raises ReserierungClosed for listeners, redraws,
    ''' makes the plan visible, restarts Timer1, and brings the background mask forward and then
    ''' this form, so the plan ends up on top.
    ''' </summary>
    Public Sub ShowTischplanAfterReservierung()
        '****************************************************************
        '*** Neustart des Timers nach dem Schliessen der Reservierung ***
        '****************************************************************
        '*** sowohl MaskeTiPVSW und als auch MaskeReservierung sind, -
        '*** zueinander, modal geöffnet
        RaiseEvent ReserierungClosed(Nothing, Nothing)
        Buttons_refresh(False, New Panel)
        Me.Visible = True
        Timer1.Enabled = True
        clsVariablen.stathintergrundmaske.Show()
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Starts the separate reservation program without waiting for it, passing "1 " when rooms are
    ''' in use and "0" otherwise. The plan is redrawn at once, and later reservation changes reach
    ''' it through Timer1's update-date check. Start failures are only logged.
    ''' </summary>
    Private Sub btnReservierung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReservierung.Click
        Try
            Dim commandLIne As String = "0", reserierungExe As Process
            reserierungExe = New Process
            If clsVariablen.useZimmer = True Then commandLIne = "1 "
            Dim psiInfo As ProcessStartInfo = New ProcessStartInfo

            psiInfo.FileName = "Reservierung.exe"
            psiInfo.Arguments = commandLIne


            reserierungExe.StartInfo = psiInfo
            reserierungExe.Start()
            Buttons_refresh(False, New Panel)
        Catch ex As Exception
            Dim myLogEx As New clsLogException(ex, WSNR)
            Dim errStr = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Acts only when the order card feature is on and a form is available. ReserierungLoaded is
    ''' raised before the modal dialog and ReserierungClosed after it on both outcomes, so listeners
    ''' always see a matching pair. On OK, the card number is handed over, TischName becomes "T-OC",
    ''' the info button goes back to light yellow with Stammgast_info off, and the plan closes.
    ''' </summary>
    Private Sub btnOrdercard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrdercard.Click
        If isOrdercardButton = True Then
            If OrdercardForm IsNot Nothing Then
                RaiseEvent ReserierungLoaded(sender, e)
                If OrdercardForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.Ordercard_uebergeben(OrdercardForm.OrderCardIDNum.ToString)
                    TischName = "T-OC"
                    Me.cmdAbbrechen_Click(sender, e)
                    btnInfo.BackColor = Color.LightYellow
                    Stammgast_info = False
                    RaiseEvent ReserierungClosed(sender, e)

                    If mitKellnerschloss = True Then
                        cmdAbbrechen_Click(sender, e)
                        Me.Close()
                        Exit Sub
                    Else
                        Me.Close()
                        Exit Sub
                    End If

                Else
                    RaiseEvent ReserierungClosed(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends Alt+Down so a click on the date picker opens its drop-down calendar at once.
    ''' </summary>
    Private Sub dtpRes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dtpRes.MouseUp
        SendKeys.Send("%{DOWN}")
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the load and passes the fetched table to ShowLastBonsOnListbox,
    ''' so the bookings are not queried a second time.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Dim pDt As DataTable = Nothing
        ' Nach einem Fehler der Abfrage wirft e.Result; die Liste wird dann wie in
        ' ShowLastBonsOnListbox ausgeblendet.
        If e.Error IsNot Nothing Then
            Dim myErr As New clsLogException(e.Error, WSNR)
            pnListView.Visible = False
            Exit Sub
        End If
        pDt = e.Result
        ShowLastBonsOnListbox(bonDatum, bediener_bons, pDt)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and picks the query from the list's Tag the same way
    ''' ShowLastBonsOnListbox does; with any other tag, e.Result stays Nothing.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        If ListViewBons.Tag.ToString = "H" Then
            e.Result = telvevexAccess.GetKaprBoLetzte10(bonDatum, bediener_bons, 30)
        End If
        If ListViewBons.Tag.ToString = "N" Then
            e.Result = telvevexAccess.GetKaprBoLetzte10(bonDatum, bediener_bons, 0)
        End If
    End Sub


End Class
