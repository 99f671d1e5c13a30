' Handles the editing side of the table-plan designer. Mouse handlers drop new oval table buttons,
' disabled extra elements or text labels onto the active panel, give each the first free number
' found in the loaded data, name and tag it from that number, and store it through
' NeuenButton_speichern or NeuenLabel_speichern. The toolbar click handlers switch the form
' between create, round-button, change, move, delete and colour modes by setting shared form-level
' flags and defaults. cmdAbbrechen_Click is the common reset that clears those flags, hides the
' edit panels and restores the 25 by 25 default size. Resize_urspruenglich records each control's
' starting bounds and font in the CtlInfo array, and Maximieren later rescales controls from those
' stored values through Resize_Controls, so the capture has to run before Maximieren for controls
' to be scaled.
Option Strict Off
Option Explicit On

Imports Pervasive.Data.SqlClient
Imports System.IO
Imports LogException
Imports TouchscreenKeyboard.ZiffernKeyboard
Imports clsTransTischplan.clsTrans
Imports System.Data.SqlClient

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Creates one oval button on the active panel at the mouse-up point, pulls it back inside the
    ''' maximum area, chooses its number, stores it in the database and sets its Tag from ButtonName
    ''' again after saving. Four near-identical branches cover the combinations of ButtonAussehen
    ''' (style value 0 or 1) and Zusatzelement (normal button or disabled extra element), and each
    ''' branch ends the method with Exit Sub.
    ''' </summary>
    Private Sub Runder_Button(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim Row As DataRow

        Dim it As Integer
        Dim ID As Integer
        Dim Zuord_ID As Integer
        Dim Pan As System.Windows.Forms.Panel

        Dim xPos As Integer
        Dim yPos As Integer
        Dim Hoehe As Double
        Dim Laenge As Double
        Dim top As Single
        Dim Left As Single

        Dim Button_TextColor As Integer
        Dim Button_BackColor As Integer
        Dim Name_ohneUmbruch As String
        Dim ButtonName As String
        Dim Zusatz_ElementName As String




        ' ID and Zuord_ID start at 1, so with no rows in the table the new button gets number 1.
        ID = 1
        Zuord_ID = 1
        it = 1

        Pan = aktPanel()

        'Die Endkoordinaten werden ermittelt
        XEnde = e.X
        YEnde = e.Y

        ' The end point is stored in XEnde and YEnde just before this call, and buttonXPos and
        ' buttonYPos are read only after it.
        Button_Position_berechnen()

        'Die Position der Buttons wird nun ermittelt
        If startX + rButtonWidth > maxXPosition Then
            ' Shifts the button left by exactly its overhang: with startX 700, rButtonWidth 50 and
            ' maxXPosition 720 the overhang is 30, so buttonXPos moves 30 pixels left.
            buttonXPos = buttonXPos - (startX + rButtonWidth - maxXPosition)
        End If

        If startY + rButtonHeight > maxYPosition Then
            ' Same rule vertically: the amount by which startY plus rButtonHeight passes
            ' maxYPosition is taken off buttonYPos.
            buttonYPos = buttonYPos - (startY + rButtonHeight - maxYPosition)
        End If

        ' Runs before the numbering loop, which reads the rows of dtAllgemein.
        ButtonDataset_erstellen(0, 19)

        'Hier wird die fortlaufende ID ermittelt. Dabei kann es vor kommen, dass die Reihenfolge nicht eingehalten wird
        'Quelle: http://www.pervasive.com/DataServer/PsqlSQL/v10/ReferenceManual/SELSE.html
        For Each cRow In dtAllgemein.Rows
            ' Finds the first gap in ascending IDs: for rows 1, 2, 4 the counter goes from 1 to 2
            ' to 3, and at row 4 Zuord_ID stays 3. Without a gap the result is one past the
            ' highest ID, so rows 1, 2, 3 give 4. Any row not at or below ID is above it, so the
            ' loop does not leave early and the result depends on row order: rows 2, 1 give 2.
            If ID >= CInt(cRow("ID")) Then
                ID = ID + 1
                Zuord_ID = ID
            Else
                If CInt(cRow("ID")) > ID Then
                    Zuord_ID = ID
                Else
                    Zuord_ID = ID
                    Exit For
                End If
            End If
        Next cRow

        ' it is passed as the second argument of NeuenButton_speichern and is 0 for every button
        ' this method creates.
        it = 0 'Für Tabellen oder Arbeitsplan - Buttons

        ' ButtonAussehen is set True by rbFlach and False by rbNormal or a reset. True selects
        ' style value 0 for both the OvalButton and the saved record, and the Else part uses 1.
        If ButtonAussehen = True Then
            ' Zusatzelement follows chkBezeichnung; when it is True a disabled extra element is
            ' drawn instead of a normal button.
            If Zusatzelement = False Then
                Dim Button As New OvalButton(Color.Red,
                                             Color.Blue,
                                             FarbAngle, rButtonHeight,
                                             rButtonWidth, 0, 0)
                Button.SetBounds(buttonXPos, buttonYPos, rButtonWidth, rButtonHeight)
                Button.text = ""
                ' Tag and Name both read "Button n", for example "Button 3" when Zuord_ID is 3.
                Button.Tag = "Button " & Zuord_ID & ""
                Button.Name = "Button " & Zuord_ID & ""
                Button.ForeColor = Color.Yellow
                Button.Font = New Font("Arial", CSng(9.75 * FaktorAufloesungX), FontStyle.Regular)
                ButtonName = "Button " & Zuord_ID & ""
                ' Colours are kept as ARGB integers for the save call, red text and blue fill
                ' here.
                Button_TextColor = Color.FromArgb(Color.Red.ToArgb).ToArgb
                Button_BackColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                ' The control is added to the panel before the database write.
                Pan.Controls.Add(Button)
                'Hier wird der Button auch in die Datenbank eingetragen
                NeuenButton_speichern(Zuord_ID, it, buttonXPos, buttonYPos, ButtonName, _
                                      Button_TextColor, Button_BackColor, 0, True, 0)
                'Der Tag wird geändert, dabei wird die Variable aktualisiert, die bei NeuenButton_speichern
                'als Referenzparameter übergeben wird (Aktuelle ID wird dort eingesetzt). Daher
                'hat sie den Wert Premium000xy. Also muss der Tag geändert werden
                Button.Tag = ButtonName
                Exit Sub
            Else
                ' Inside this block the local Zusatzelement names the new control and hides the
                ' form-level flag of the same name tested above.
                Dim Zusatzelement As New OvalButton(Color.Blue, Color.Blue, FarbAngle, rButtonHeight, rButtonWidth, 0, 0)
                Zusatzelement.SetBounds(buttonXPos, buttonYPos, rButtonWidth, rButtonHeight)
                Zusatzelement.text = ""
                Zusatzelement.Tag = "Zusatzelement " & Zuord_ID & ""
                Zusatzelement.Name = "Zusatzelement " & Zuord_ID & ""
                Zusatzelement.ForeColor = Color.Yellow
                Zusatzelement.Font = New Font("Arial", CSng(9.75 * FaktorAufloesungX), FontStyle.Regular)
                ButtonName = "Zusatzelement " & Zuord_ID & ""
                Button_TextColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                Button_BackColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                ' Disabled, so the element raises no mouse events the way a table button does.
                Zusatzelement.Enabled = False
                Pan.Controls.Add(Zusatzelement)

                'Hier wird der Button auch in die Datenbank eingetragen
                NeuenButton_speichern(Zuord_ID, it, buttonXPos, buttonYPos, ButtonName, _
                                       Button_TextColor, Button_BackColor, 0, True, 0)
                'Der Tag wird geändert, dabei wird die Variable aktualisiert, die bei NeuenButton_speichern
                'als Referenzparameter übergeben wird (Aktuelle ID wird dort eingesetzt). Daher
                'hat sie den Wert Premium000xy. Also muss der Tag geändert werden
                Zusatzelement.Tag = ButtonName

                Exit Sub
            End If
        Else
            If Zusatzelement = False Then
                ' Same as the flat branch except for style value 1 in the constructor and in the
                ' save call.
                Dim Button As New OvalButton(Color.Red, Color.Blue, FarbAngle, rButtonHeight, rButtonWidth, 1, 0)
                Button.SetBounds(buttonXPos, buttonYPos, rButtonWidth, rButtonHeight)
                Button.text = ""
                Button.Tag = "Button " & Zuord_ID & ""
                Button.Name = "Button " & Zuord_ID & ""
                ButtonName = "Button " & Zuord_ID & ""
                Button.ForeColor = Color.Yellow
                Button.Font = New Font("Arial", CSng(9.75 * FaktorAufloesungX), FontStyle.Regular)
                Button_TextColor = Color.FromArgb(Color.Red.ToArgb).ToArgb
                Button_BackColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                Pan.Controls.Add(Button)

                'Hier wird der Button auch in die Datenbank eingetragen
                NeuenButton_speichern(Zuord_ID, it, buttonXPos, buttonYPos, ButtonName, _
                                      Button_TextColor, Button_BackColor, 1, True, 0)
                'Der Tag wird geändert, dabei wird die Variable aktualisiert, die bei NeuenButton_speichern
                'als Referenzparameter übergeben wird (Aktuelle ID wird dort eingesetzt). Daher
                'hat sie den Wert Premium000xy. Also muss der Tag geändert werden
                Button.Tag = ButtonName
                Exit Sub
            Else
                ' Extra element with style value 1; otherwise built exactly like the flat extra
                ' element above.
                Dim Zusatzelement As New OvalButton(Color.Blue, Color.Blue, FarbAngle, rButtonHeight, rButtonWidth, 1, 0)
                Zusatzelement.SetBounds(buttonXPos, buttonYPos, rButtonWidth, rButtonHeight)
                Zusatzelement.text = ""
                Zusatzelement.Tag = "Zusatzelement " & Zuord_ID & ""
                Zusatzelement.Name = "Zusatzelement " & Zuord_ID & ""
                Zusatzelement.ForeColor = Color.Yellow
                Zusatzelement.Font = New Font("Arial", CSng(9.75 * FaktorAufloesungX), FontStyle.Regular)
                ButtonName = "Zusatzelement " & Zuord_ID & ""
                Button_TextColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                Button_BackColor = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                Zusatzelement.Enabled = False
                Pan.Controls.Add(Zusatzelement)

                'Hier wird der Button auch in die Datenbank eingetragen
                NeuenButton_speichern(Zuord_ID, it, buttonXPos, buttonYPos, ButtonName, _
                                      Button_TextColor, Button_BackColor, 1, True, 0)

                'Der Tag wird geändert, dabei wird die Variable aktualisiert, die bei NeuenButton_speichern
                'als Referenzparameter übergeben wird (Aktuelle ID wird dort eingesetzt). Daher
                'hat sie den Wert Premium000xy. Also muss der Tag geändert werden
                Zusatzelement.Tag = ButtonName

                Exit Sub
            End If
        End If


    End Sub
    ''' <summary>
    ''' When lblAnlegen is set, places a text label at the mouse-up point. The label is numbered by
    ''' the same gap search over LabelDTAllg, sized from the computed button area and given bold and
    ''' italic from the check boxes. It is named after the number and the current room, saved, and
    ''' wired to Label_MouseDown, Label_MouseMove and Label_MouseUp. With chkTextdrehen checked, a
    ''' clsLabeldrehen control is put on screen instead of the plain label.
    ''' </summary>
    Private Sub Label_anlegen(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim Pan As Panel
        Dim lbl_neu As Label
        Dim xPos As Integer
        Dim yPos As Integer
        Dim Name_ohneUmbruch As String
        Dim ID As Integer
        Dim BackC As Integer
        Dim BackC2 As Integer
        Dim Fett As Integer
        Dim Kursiv As Integer
        Dim Tag_Name As String
        Dim Drehungtext As String
        Dim Label_Name As String
        Dim labelLeft As Integer
        Dim labelTop As Integer

        'Der Label soll im ausgewählten Panel erstellt werden
        Pan = aktPanel()

        'Hier wird die fortlaufende ID ermittelt. Dabei kann es vor kommen, dass die Reihenfolge nicht eingehalten wird
        'Quelle: http://www.pervasive.com/DataServer/PsqlSQL/v10/ReferenceManual/SELSE.html
        ButtonDataset_erstellen(0, 20)


        'Wenn KeyboardKomponente im Text einfügen Label aktiviert ist
        If lblAnlegen = True Then
            ' Nothing is created or saved when lblAnlegen is False; only the dataset call above
            ' runs.
            lbl_neu = New Label
            ID = 1
            Dim Zuord_ID As Integer
            Zuord_ID = 1

            ' Same gap search as in Runder_Button: rows 1, 3 give number 2, rows 1, 2 give 3, and
            ' no rows give 1.
            For Each cRow In LabelDTAllg.Rows
                If ID >= CInt(cRow("ID")) Then
                    ID = ID + 1
                    Zuord_ID = ID
                Else
                    If CInt(cRow("ID")) > ID Then
                        Zuord_ID = ID
                    Else
                        Zuord_ID = ID
                        Exit For
                    End If
                End If

            Next cRow


            Name_ohneUmbruch = txtText.Text
            XEnde = e.X
            YEnde = e.Y

            Button_Position_berechnen()

            ' The label starts with the computed button height; AutoSize below then lets it size
            ' itself to the text.
            ButtonHeight = rButtonHeight

            lbl_neu.SetBounds(buttonXPos, buttonYPos, rButtonWidth, ButtonHeight)
            lbl_neu.ForeColor = Color.Black


            'Die Schriftart wird ermittelt
            'Schriftart wird nun der Datenbank übergeben
            'Es wird festgelegt, welches Aussehen der Text haben soll
            If chkFett.Checked = True Then
                ' Fett and Kursiv are stored as 1 or 0 and match the font chosen in each branch.
                If chkKursiv.Checked = True Then
                    lbl_neu.Font = New Font("Arial", CSng(12 * FaktorAufloesungX),
                                            FontStyle.Italic Or FontStyle.Bold)
                    Fett = 1
                    Kursiv = 1
                Else
                    lbl_neu.Font = New Font("Arial", CSng(12 * FaktorAufloesungX), FontStyle.Bold)
                    Fett = 1
                    Kursiv = 0
                End If
            Else
                If chkKursiv.Checked = True Then
                    lbl_neu.Font = New Font("Arial", CSng(12 * FaktorAufloesungX), FontStyle.Italic)
                    Kursiv = 1
                    Fett = 0
                Else
                    lbl_neu.Font = New Font("Arial", CSng(12 * FaktorAufloesungX), FontStyle.Regular)
                    Fett = 0
                    Kursiv = 0
                End If
            End If

            lbl_neu.AutoSize = True
            lbl_neu.Text = Name_ohneUmbruch
            Pan.Refresh()
            ' Name and Tag join the number and room with no space before "Raum": number 3 in room
            ' 2 gives "Text 3Raum 2".
            lbl_neu.Tag = "Text " & Zuord_ID & "Raum " & Aktueller_Raum & "" 'ansprechbar "label1"
            lbl_neu.Name = "Text " & Zuord_ID & "Raum " & Aktueller_Raum & "" ' VB.net erstelle Labels sind in Label Array...
            'also erzeugt Name das sein muss um einen Fehler z.B. in Doppelklick in "verschiebe" zu vermeiden !!!
            Label_Name = "Text " & Zuord_ID & "Raum " & Aktueller_Raum & ""
            ' BackC is the form's own background colour as an ARGB integer and is saved with the
            ' label; the label shows the same colour.
            BackC = Color.FromArgb(BackColor.ToArgb).ToArgb
            lbl_neu.BackColor = BackColor

            'Handelt es sich um einen Drehbaren Text?
            'Dann muss ein neues User Control erzeugt werden, da der Text später als Graphic Path 
            'Übergeben wird
            If chkTextdrehen.Checked = True Then
                ' The rotated control takes the plain label's width as its height and its height
                ' as its width, so a wide text area becomes a tall, narrow one.
                Dim Height As Integer
                Dim Width As Integer
                Height = lbl_neu.Width
                Width = lbl_neu.Height
                Dim neuerLabel As New clsLabeldrehen
                neuerLabel.Text = Name_ohneUmbruch
                neuerLabel.Width = Width
                neuerLabel.Height = Height
                neuerLabel.Left = buttonXPos
                neuerLabel.Top = buttonYPos
                neuerLabel.Tag = lbl_neu.Tag
                neuerLabel.Name = lbl_neu.Name
                neuerLabel.BackColor = BackColor

                ' Schrift encodes the style as 0 regular, 1 bold, 2 italic and 3 bold and italic,
                ' that is bold plus twice italic; every branch passes FaktorAufloesungX as Faktor.
                If chkKursiv.Checked = True Then
                    If chkFett.Checked = True Then
                        neuerLabel.Faktor = FaktorAufloesungX
                        neuerLabel.Schrift = 3
                    Else
                        neuerLabel.Faktor = FaktorAufloesungX
                        neuerLabel.Schrift = 2

                    End If
                Else
                    If chkFett.Checked = True Then
                        neuerLabel.Faktor = FaktorAufloesungX
                        neuerLabel.Schrift = 1
                    Else
                        neuerLabel.Faktor = FaktorAufloesungX
                        neuerLabel.Schrift = 0
                    End If
                End If

                ' The last argument marks the label as rotated (1) or plain (0).
                NeuenLabel_speichern(Zuord_ID, Name_ohneUmbruch, buttonXPos, buttonYPos,
                                     Label_Name, BackC, Fett, Kursiv, 1)

                ' The rotated control gets the same three mouse handlers as a plain label, so both
                ' kinds are handled alike after creation.
                AddHandler neuerLabel.MouseUp, AddressOf Label_MouseUp
                AddHandler neuerLabel.MouseMove, AddressOf Label_MouseMove
                AddHandler neuerLabel.MouseDown, AddressOf Label_MouseDown

                ' Only the rotated control is added; lbl_neu is used just to size it and supply
                ' its name and tag.
                Pan.Controls.Add(neuerLabel)
            Else
                NeuenLabel_speichern(Zuord_ID, Name_ohneUmbruch, buttonXPos, buttonYPos,
                      Label_Name, BackC, Fett, Kursiv, 0)
                AddHandler lbl_neu.MouseUp, AddressOf Label_MouseUp
                AddHandler lbl_neu.MouseMove, AddressOf Label_MouseMove
                AddHandler lbl_neu.MouseDown, AddressOf Label_MouseDown

                Pan.Controls.Add(lbl_neu)
            End If


            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Appends one column to CtlInfo per control, walking child containers depth-first. Rows 0 to 6
    ''' hold name, left, top, width, height, font size and font style as strings, and Maximieren
    ''' reads the columns back starting at column 1.
    ''' </summary>
    Private Sub Resize_urspruenglich(ByVal ct As Control, ByVal w As Long, ByVal h As Long)

        Dim itemArrLen As Integer
        Dim ctl As Control

        For Each ctl In ct.Controls
            ' ReDim Preserve can only grow the last dimension, so each control adds a column
            ' rather than a row: an upper bound of 4 becomes 5 and the new control fills column 5.
            itemArrLen = CtlInfo.GetUpperBound(1)
            ReDim Preserve CtlInfo(6, itemArrLen + 1)
            CtlInfo(0, itemArrLen + 1) = ctl.Name
            CtlInfo(1, itemArrLen + 1) = CStr(ctl.Left)
            CtlInfo(2, itemArrLen + 1) = CStr(ctl.Top)
            CtlInfo(3, itemArrLen + 1) = CStr(ctl.Width)
            CtlInfo(4, itemArrLen + 1) = CStr(ctl.Height)
            ' The style is stored as its numeric FontStyle value, which Resize_Controls maps back
            ' only for 0, 1 and 2.
            CtlInfo(5, itemArrLen + 1) = CStr(ctl.Font.Size)
            CtlInfo(6, itemArrLen + 1) = CStr(ctl.Font.Style)
            Dim n As Integer = ctl.Controls.Count
            ' Children are recorded right after their parent and before the parent's next sibling.
            If n > 0 Then
                Resize_urspruenglich(ctl, ctl.Width, ctl.Height)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Searches the control tree under cm for the control named s and resizes it from column n of
    ''' CtlInfo, scaling position and width by x and top and height by y.
    ''' </summary>
    Private Sub Resize_Controls(ByVal cm As Control, ByVal s As String, ByVal n As Integer, ByVal x As Double, ByVal y As Double)

        Dim ctl As Control
        Dim schrift As Single

        'Geht durch alle Controls und seinen Subcontrols durch
        For Each ctl In cm.Controls
            'Die Controls müssen ein abzuprüfendes Namensspektrum haben (Siehe clsMaximieren, übergabe in Form)
            'es kann dann so geprüft werden, wie viele Kleinbuchstaben und somit welcher Type von Controls vorhanden ist
            'hier sind Labels
            If ctl.Name = s Then
                'Jedes Steuerelement wir den neuen dem Bildschirm angepassten Faktoren X und Y angepasst
                'Die Werte des Arrays werden als ursprünglichen Daten vom Form geholt um einen "Vermatschungseffekt" zu vermeiden!
                'Positionen und Größen werden geändert
                If ctl.Name.StartsWith("Butt", StringComparison.Ordinal) Or ctl.Name.StartsWith("Zusa", StringComparison.Ordinal) Then
                    ' Butt and Zusa are the prefixes Runder_Button gives table buttons and extra
                    ' elements, so those controls keep their current bounds and font here.
                    Continue For
                End If

                ' CtlInfo holds strings; with Option Strict Off they are converted for the
                ' multiplication, so a stored Left of "100" with x 1.25 gives 125.
                ctl.Left = CtlInfo(1, n) * x
                ctl.Top = CtlInfo(2, n) * y
                ctl.Width = CtlInfo(3, n) * x
                ctl.Height = CtlInfo(4, n) * y

                'Die Schriftart soll nicht "verpixeln" deswegen die größe nur um den kleinsten Faktor "komprimiert"
                If x < y Then

                    ' Font size follows the smaller factor: with x 1.5 and y 1.2 a stored size of
                    ' 10 becomes 12.
                    schrift = CtlInfo(5, n) * x
                    ctl.Font = New Font(ctl.Font.Name, schrift)

                Else

                    schrift = CtlInfo(5, n) * y

                    ctl.Font = New Font(ctl.Font.Name, schrift)

                End If
                ' The new font above starts in regular style, so only stored styles 0, 1 and 2 are
                ' restored; any other value, such as 3 for bold and italic, leaves the font
                ' regular.
                Select Case CInt(CtlInfo(6, n))
                    Case 0 'Regular
                        ctl.Font = New Font(ctl.Font, FontStyle.Regular)

                    Case 1 'Bold
                        ctl.Font = New Font(ctl.Font, FontStyle.Bold)

                    Case 2 'Italic
                        ctl.Font = New Font(ctl.Font, FontStyle.Italic)

                End Select
                ' Exit For ends only this container's loop; the caller's loop at the parent level
                ' goes on through the remaining siblings.
                Exit For
            Else
                ' Not a match, so the search goes down into this control's children with the same
                ' name and column.
                Resize_Controls(ctl, s, n, x, y)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Chooses the window size and scaling factors, then rescales every control recorded in
    ''' CtlInfo. Outside full-screen mode (Vollbild False), a screen larger than 1024 by 768 gets a
    ''' 1025 by 769 normal window at Xpos, Ypos; otherwise the form is maximized and the factors
    ''' come from the full screen size.
    ''' </summary>
    Private Sub Maximieren()
        Dim it As Integer
        'Default auf eine Auflösung das die Formulargröße auf der Screengröße angepasst wird

        Dim BreitePic As Long
        Dim HoehePic As Long
        Dim FaktorX As Double
        Dim FaktorY As Double


        FaktorX = clsFaktor.FaktorX
        FaktorY = clsFaktor.FaktorY

        FaktorAufloesungX = FaktorX
        FaktorAufloesungY = FaktorY

        ControlBox = False

        ' Width and height are tested separately: on a 1920-wide screen BreitePic becomes 1024 and
        ' the form 1025 wide, while on a screen at most 1024 wide BreitePic is the screen width.
        If Screen.PrimaryScreen.Bounds.Size.Width > 1024 And Vollbild = False Then
            BreitePic = 1024
            Width = Convert.ToInt16(BreitePic) + 1
        Else
            BreitePic = Screen.PrimaryScreen.Bounds.Size.Width
        End If

        If Screen.PrimaryScreen.Bounds.Size.Height > 768 And Vollbild = False Then

            HoehePic = 768
            Height = Convert.ToInt16(HoehePic) + 1
            WindowState = FormWindowState.Normal
            Location = New Point(Xpos, Ypos)
        Else
            HoehePic = Screen.PrimaryScreen.Bounds.Size.Height
            ' When the height test fails, the width is reset to the full screen width as well, so
            ' a maximized form scales both axes from the screen even if the width test had capped
            ' it at 1024.
            BreitePic = Screen.PrimaryScreen.Bounds.Size.Width
            WindowState = FormWindowState.Maximized
        End If

        'Eigenen Screenfaktor verwenden
        clsFaktor.FaktorX = BreitePic / xx
        ' The factors are the chosen width and height divided by xx and yy and replace the values
        ' read at the start. FaktorAufloesungX and FaktorAufloesungY, which the create methods
        ' above use for font sizes, are updated from them.
        clsFaktor.FaktorY = HoehePic / yy

        FaktorX = clsFaktor.FaktorX
        FaktorY = clsFaktor.FaktorY

        FaktorAufloesungX = FaktorX
        FaktorAufloesungY = FaktorY


        Text = ""

        ' Column 0 of CtlInfo is never scaled; each later column is looked up by its stored name
        ' anywhere under the form.
        For it = 1 To CtlInfo.GetUpperBound(1)
            Resize_Controls(Me, CtlInfo(0, it), it, FaktorX, FaktorY)
        Next

        Buttons_enablen(False)

    End Sub

    ''' <summary>
    ''' Closes the designer. It resets colours and the guest info button, clears the panel, runs the
    ''' common cancel, reports "E" through Tischnummer_uebergeben and closes the form.
    ''' </summary>
    Private Sub btnBeenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBeenden.Click

        btnAufheben.ForeColor = Color.Aqua
        Zuordnungsbuttons_zurueckstellen()
        btnInfo.BackColor = Color.LightSteelBlue
        btnInfo.Visible = False
        Stammgast_info = False

        Panel_loeschen(True)

        lblBedienerbel.Visible = False
        btnZiffernblock.Text = TransText(1039)

        ' Tischzusammenaufheben has to be read before cmdAbbrechen_Click, which sets it False;
        ' only in that case are the buttons disabled as well.
        If Tischzusammenaufheben = True Then
            cmdAbbrechen_Click(sender, e)
            Buttons_enablen(False)
        Else
            cmdAbbrechen_Click(sender, e)
        End If


        Tischnummer_uebergeben("E")

        Me.Close()


    End Sub
    ''' <summary>
    ''' Cancels the current mode and reloads the current room's button data with mode 1; any
    ''' exception is logged and shown, and it closes the form.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        Try
            Dim neueTischnummer As Long


            cmdAbbrechen_Click(sender, e)
            Zuordnungsbuttons_zurueckstellen()

            ButtonDataset_erstellen(Aktueller_Raum, 1)

            Buttons_enablen(False)
        Catch ex As Exception
            Dim clsE As New clsLogException(ex, WSNR)

            ' Datenbank_nichtgefunden only picks the message text (1500 or 1501) and is cleared
            ' afterwards; both paths report "Fehler" and close.
            If Datenbank_nichtgefunden = True Then
                Dim response As New frmMessagebox(TransText(1500) + ex.Message + "!", TransText(1058).Trim, 2, 1)
                response.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Close()
                Exit Sub
            Else
                Dim response As New frmMessagebox(TransText(1501) + ex.Message + "!", TransText(1058).Trim, 2, 1)
                response.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Close()
                Exit Sub
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Enters move mode: resets, reloads the room data, sets both move flags and greys the room and
    ''' table panels.
    ''' </summary>
    Private Sub btnVerschieben_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVerschieben.Click
        Try
            Dim neueTischnummer As Long
            Zuordnungsbuttons_zurueckstellen()


            Tischgestaltung_nichtschliessen = False

            ' While pnlTisch is open the flag is raised so cmdAbbrechen_Click keeps that panel
            ' visible and keeps the table file; it is lowered again right after.
            If pnlTisch.Visible = True Then
                Tischgestaltung_nichtschliessen = True
            End If

            cmdAbbrechen_Click(sender, e)

            Tischgestaltung_nichtschliessen = False

            ButtonDataset_erstellen(Aktueller_Raum, 1)

            ' Buttons are disabled, the move flags set, then enabled again, so
            ' Buttons_enablen(True) runs with the move flags already set.
            Buttons_enablen(False)
            Buttons_verschieben = True
            buttonVerschieben = True
            Buttons_enablen(True)

            'Aktuelle Oberflaeche auf nur Buttons verschieben ändern

            pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
            pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

            Groupbox1_bearbeiten(False)
            Groupbox2_bearbeiten(False)
            Groupbox3_bearbeiten(False)

            Loeschen = False
            Raum_Loeschen = False

            btnAufheben.ForeColor = Color.FromKnownColor(KnownColor.OrangeRed)
        Catch ex As Exception
            Dim clsE As New clsLogException(ex, WSNR)

            If Datenbank_nichtgefunden = True Then
                Dim response As New frmMessagebox(TransText(1500) + ex.Message + "!", TransText(1058).Trim, 2, 1)
                response.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Close()
                Exit Sub
            Else
                Dim response As New frmMessagebox(TransText(1501) + ex.Message + "!", TransText(1058).Trim, 2, 1)
                response.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Close()
                Exit Sub
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Switches to creating normal buttons: resets settings, turns off extra elements, sets
    ''' Buttons_erzeugen and opens the size fields at 25 by 25. rdButtons_bearbeiten gets False here
    ''' and True in round-button mode.
    ''' </summary>
    Private Sub btnErzeugen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnErzeugen.Click

        Einstellungen_zurueckstellen()

        Zusatzelemente_disablen()
        Buttons_erzeugen = True


        rdButtons_bearbeiten(False)
        chkBezeichnung.Checked = False
        chkBezeichnung.Enabled = True
        txtLaenge.Enabled = True
        txtHoehe.Enabled = True
        txtLaenge.Text = "25"
        txtHoehe.Text = "25"

        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox3_bearbeiten(False)

        ' Leaves delete and table-copy modes, and the copy button goes back to its idle colour and
        ' text.
        Loeschen = False
        TischEinstellungenKopieren = False
        TischKopieren = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
        btnCopyTisch.Text = "kopieren"


    End Sub
    ''' <summary>
    ''' Same set-up as btnErzeugen_Click, but it sets Runden_Button_erzeugen and passes True to
    ''' rdButtons_bearbeiten.
    ''' </summary>
    Private Sub btnRunderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunderButton.Click

        Einstellungen_zurueckstellen()

        Zusatzelemente_disablen()
        Runden_Button_erzeugen = True

        rdButtons_bearbeiten(True)
        chkBezeichnung.Checked = False
        chkBezeichnung.Enabled = True
        txtLaenge.Enabled = True
        txtHoehe.Enabled = True
        txtLaenge.Text = "25"
        txtHoehe.Text = "25"

        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox3_bearbeiten(False)

        Loeschen = False
        TischEinstellungenKopieren = False
        TischKopieren = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
        btnCopyTisch.Text = "kopieren"


    End Sub
    ''' <summary>
    ''' Switches to change mode; passing True to Einstellungen_zurueckstellen is what sets it apart
    ''' from the create handlers.
    ''' </summary>
    Private Sub btnVeraendern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVeraendern.Click

        Dim einstellungen_nichtsetzen As Boolean

        'Aufgrund der Änderung von Tischlaenge und höhe nun auf diese Grösse 
        'Wir müssen vor Einstellungen schon die Variablen neu setzen 
        clsMaximieren.Tischlaenge = 25
        clsMaximieren.Tischhoehe = 25
        buttonMindestWidth = 25
        buttonMindestHeight = 25

        einstellungen_nichtsetzen = True

        Einstellungen_zurueckstellen(einstellungen_nichtsetzen)

        ' Both change flags are set; cmdAbbrechen_Click clears both.
        Buttons_veraendern = True
        buttonVeraendern = True
        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox3_bearbeiten(False)

        Loeschen = False
        TischEinstellungenKopieren = False
        TischKopieren = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
        btnCopyTisch.Text = "kopieren"


    End Sub
    ''' <summary>
    ''' Common reset used by the cancel, close and move handlers. It reloads the button data for
    ''' AktuelleRaumnummer, clears every mode flag, empties and disables the edit fields, hides the
    ''' edit panels and restores the default 25 by 25 size.
    ''' </summary>
    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click

        If pnlTisch.Visible = True Then
            btnAufheben.ForeColor = Color.Aqua
        End If

        ButtonDataset_erstellen(AktuelleRaumnummer, 99)

        ' Called while Komma_Tischname still holds the current name; the name is cleared further
        ' down.
        Kommatische_sichtbar(Komma_Tischname, False)

        buttonVerschieben = False
        Buttons_verschieben = False
        Tischzusammenaufheben = False

        ' Zimmerzuordnung_bleibt keeps the room-assignment cancel mode alive across this reset.
        If Zimmerzuordnung_bleibt = False Then
            Zimmerzuordnungaufheben = False
        End If
        TeilungsTischnummer = 0
        Buttons_erzeugen = False
        Buttons_veraendern = False

        If Tisch_Komma = False Then
            Kommatisch_sichtbar = False
            Komma_Tischname = ""
        End If

        Tisch_Komma = False
        buttonVeraendern = False

        buttonVerschieben = False
        Buttons_verschieben = False

        lblAnlegen = False
        lblVerschieben = False
        lblLoeschen = False

        Runden_Button_erzeugen = False

        ButtonAussehen = False

        btnVerschieben.Text = "Verschieben"
        rdButtons_bearbeiten(True)

        chkBezeichnung.Checked = False
        chkBezeichnung.Enabled = False
        Loeschen = False

        Einfaerben = False
        Einfaerben_beginn = False
        Tischnummer = False

        ZweiFarbenVerwenden = False

        lblZweiteFarbe.BackColor = Control.DefaultBackColor
        lblAktuelleFarbe.BackColor = Control.DefaultBackColor
        lblZweiteFarbe.Enabled = False
        lblAktuelleFarbe.Enabled = False

        Raum_Loeschen = False
        pnlRaum.BackColor = Color.CornflowerBlue
        pnlTisch.BackColor = Color.CornflowerBlue
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        Raumumbenennen = False

        ' With Tischgestaltung_nichtschliessen set, pnlTisch stays visible and the table file is
        ' kept. Otherwise the panel is hidden, and a file created earlier is deleted after
        ' Tischdatei_erstellt is cleared, so the delete runs only once.
        If Tischgestaltung_nichtschliessen = True Then

        Else
            pnlTisch.Visible = False
            If Tischdatei_erstellt = True Then
                Tischdatei_erstellt = False
                'Datei löschen wenn vorhanden
                clsDateibearbeiten.Datei_loeschen()
            End If

        End If
        pnlRaum.Visible = False

        'Die Panels vom erzeugen/ändern der Tischdaten werden unsichtbar gestellt
        pnlNummernblock.Visible = False
        lstbPseudotische.Visible = False
        lstbZimmerzuordnung.Visible = False
        ErsteNachkommastelle = False
        ZweiteNachkommastelle = False
        Kommabereitsgedrueckt = False

        Nummerneingabe_sperren = False

        btnTEKomma.Enabled = True
        ' The empty table entry uses a dot as decimal separator for Kultur_Schweiz and a comma
        ' otherwise.
        If Kultur_Schweiz = True Then
            txtTischeingabe.Text = "0.00"
        Else
            txtTischeingabe.Text = "0,00"
        End If

        txtLaenge.Text = ""
        txtHoehe.Text = ""
        txtLaenge.Enabled = False
        txtHoehe.Enabled = False

        Kommatisch_sichtbar = False
        Komma_Tischname = ""

        Winkel = False
        txtWinkel.Text = ""
        txtWinkel.Enabled = False
        chkFett.Checked = False
        chkFett.Enabled = False
        chkTextdrehen.Checked = False
        chkTextdrehen.Enabled = False
        chkKursiv.Checked = False
        chkKursiv.Enabled = False

        txtText.Text = ""
        txtText.Enabled = False

        pbAnlegen = False
        pbLoeschen = False
        pbVeraendern = False
        pbVerschieben = False
        'Bei Verändern dieser Variable auch in frmTischplan_Verschieben entsprechend anpassen
        Tisch_nichtzusammengelegt = False

        Raum_Bitmap_umstellen(True)

        ' Restores the minimum button size and table size that the create and change handlers
        ' start from.
        buttonMindestWidth = 25
        buttonMindestHeight = 25
        clsMaximieren.Tischlaenge = 25
        clsMaximieren.Tischhoehe = 25
        ' Lowered here too, so a caller that raised it does not leave it set.
        Tischgestaltung_nichtschliessen = False
        Zimmerauf_Tischzuordnen = False
        nurStammgaeste_anzeigen = False

        Zusatzelemente_disablen()

        txtTischeingabe.Focus()

    End Sub

    ''' <summary>
    ''' ButtonAussehen False makes Runder_Button use style value 1.
    ''' </summary>
    Private Sub rbNormal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNormal.Click
        ButtonAussehen = False
    End Sub

    ''' <summary>
    ''' ButtonAussehen True makes Runder_Button use style value 0.
    ''' </summary>
    Private Sub rbFlach_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFlach.Click

        ButtonAussehen = True

    End Sub

    ''' <summary>
    ''' Drives Zusatzelement for Runder_Button; unchecking also puts the size fields and minimum
    ''' size back to 25.
    ''' </summary>
    Private Sub chkBezeichnung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBezeichnung.CheckedChanged

        If chkBezeichnung.Checked = True Then
            Zusatzelement = True
        Else
            Zusatzelement = False
            txtLaenge.Text = "25"
            txtHoehe.Text = "25"
            buttonMindestWidth = 25
            buttonMindestHeight = 25
        End If


    End Sub

    ''' <summary>
    ''' Enters delete mode with settings reset the same way as change mode, and opens group box 3.
    ''' </summary>
    Private Sub cmdLoeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLoeschen.Click
        Dim Einstellungen_nichtsetzen As Boolean
        Einstellungen_nichtsetzen = True
        Einstellungen_zurueckstellen(Einstellungen_nichtsetzen)
        Loeschen = True
        Groupbox3_bearbeiten(True)


    End Sub

    ''' <summary>
    ''' Enters colour mode: Einfaerben_beginn is set and both colour labels become clickable.
    ''' </summary>
    Private Sub btnFarbauswahl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFarbauswahl.Click

        Dim Einstellungen_nichtsetzen As Boolean
        Einstellungen_nichtsetzen = True
        Einstellungen_zurueckstellen(Einstellungen_nichtsetzen)
        Einfaerben_beginn = True
        lblAktuelleFarbe.Enabled = True
        lblZweiteFarbe.Enabled = True

        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox3_bearbeiten(False)

        Loeschen = False
        TischEinstellungenKopieren = False
        TischKopieren = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
        btnCopyTisch.Text = "kopieren"

    End Sub


    ''' <summary>
    ''' Opens the colour dialog beside the form at scaled offsets that depend on
    ''' clsMaximieren.POSmax, and passes yellow as an ARGB integer.
    ''' </summary>
    Private Sub lblZweiteFarbe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblZweiteFarbe.Click


        Dim frmFarbeffnen As New frmProperty
        Dim FarbeZuordnung As Integer

        FarbeZuordnung = Color.FromArgb(Color.Yellow.ToArgb).ToArgb

        If clsMaximieren.POSmax = False Then
            ' Offsets are scaled by clsFaktor, so at FaktorX 1.25 the offset of 414 becomes 518
            ' pixels.
            frmFarbeffnen.Left = Me.Left + CInt(414 * clsFaktor.FaktorX)
            frmFarbeffnen.Top = Me.Top + CInt(153 * clsFaktor.FaktorY)
        Else
            frmFarbeffnen.Left = Me.Left + CInt(411 * clsFaktor.FaktorX)
            frmFarbeffnen.Top = Me.Top + CInt(134 * clsFaktor.FaktorY)
        End If


        frmFarbeffnen.Show_TischplanFarbzuordnung2(FarbeZuordnung)


    End Sub


End Class
