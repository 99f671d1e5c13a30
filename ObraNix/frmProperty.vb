Public Class frmProperty

#Region " Vom Windows Form Designer generierter Code "
	
    Public Sub New()
        MyBase.New()

        'Aufruf für Windows Form-Designer erforderlich.
        InitializeComponent()

        'Größe des Formulars speichern:
        xx = Me.ClientSize.Width
        ' This is the design client size, 280 x 405, read before any scaling.
        yy = Me.ClientSize.Height
		 
        'Größe von Textfeldern etc. an das ursprünglich Formular anpassen
        Resize_urspruenglich(Me, xx, yy)

        ' This must run after Resize_urspruenglich, because it reads the array that call fills.
        Call Maximieren()

    End Sub
Public Sub InitializeText()
    Me.ppgButton.Text = clsTransTischplan.clsTrans.TransText(1060)
    Me.btnUebernehmen.Text = clsTransTischplan.clsTrans.TransText(1061)
    Me.btnAbbrechen.Text = clsTransTischplan.clsTrans.TransText(1062)
End Sub

#End Region
	
#Region "Variablen"
	
'==================================================================================================
'				DimKlassenvariablen

Dim pButton As clsPropertyButton
Dim pRaum As clsPropertyRaum
Dim pTischplan As clsPropertyTischplan
Dim pTischzuordnung As clsPropertyZuordnung

''' <summary>
''' Each column holds one control: row 0 name, 1 Left, 2 Top, 3 Width, 4 Height, 5 font size, 6 font
''' style as an integer. Column 0 stays empty, so entries start at index 1.
''' </summary>
Dim c(6, 0) As String
Dim xx As Long
Dim yy As Long
Dim SNummer As Integer
Dim Raum As Boolean = False
Dim ArtikelZuordnung As Boolean = False
Dim ArtikelZuordnungvonbis As Boolean = False
Dim Tischplanzuordnung As Boolean = False
Dim Tischplanzuordnung2 As Boolean = False
Dim Tisch_inklzuordnung As Boolean = False
Dim Warengruppe As Boolean = False
Dim Groesse_nichtveraendern As Boolean = False
Dim Form_nichtveraendern As Boolean = False
#End Region

#Region "Funktionen: Allgemein"

    '==================================================================================================
    '			In dieser Funktion werden alle Controls des Formulars in der Reihenfolge, wie sie
    '			auf dem Formular angeordnet sind, aufgelistet. Dazu wird rekursiv durch die 
    '			einzelnen Control-Ebenen iteriert.
    Private Sub Resize_urspruenglich(ByVal ct As Control, ByVal w As Long, ByVal h As Long)
        'ct steht für die Ebene, deren Controls aufgelistet werden sollen.
        Dim cm As Control
        Dim s As Integer
        Dim d As Integer

        'In der For-Next-Schleife wird die Ebene ct nach weiteren Controls iteriert:
        For Each cm In ct.Controls
            'Das UpperBound um 1 erhöhen, um Platz für eine weitere Control-Bezeichnung zu haben.
            d = c.GetUpperBound(1)
            ' ReDim Preserve can only grow the last dimension, which is why controls are the
            ' second index and the seven fields the first.
            ReDim Preserve c(6, d + 1)

            'Die Control-Bezeichnung, X-Wert, Y-Wert, Weite und Höhe des Controls werden gespeichert.
            c(0, d + 1) = cm.Name
            c(1, d + 1) = cm.Left
            c(2, d + 1) = cm.Top
            c(3, d + 1) = cm.Width
            c(4, d + 1) = cm.Height
            c(5, d + 1) = cm.Font.Size
            c(6, d + 1) = CInt(cm.Font.Style)

            'Falls ein Control weitere Controls enthält, wird die Funktion rekursiv derart aufgerufen,
            'dass die enthaltenden Controls aufgelistet werden, bevor die "äußeren" Controls an die
            'Reihe kommen.
            s = cm.Controls.Count
            If s > 0 Then
                ' The parent's entry is stored before its children are walked, so the array lists
                ' a container and then everything inside it, before the next sibling.
                Resize_urspruenglich(cm, cm.Width, cm.Height)
            End If
        Next
    End Sub

    Private Sub Resize_Controls(ByVal cm As Control, ByVal s As String, ByVal n As Integer, ByVal x As Double, ByVal y As Double)
        'cm steht für die Ebene, auf der Controls enthalten sind.
        'In der Eigenschaft Name steht die Control-Bezeichnung.
        'n ist die Nummer des Controls im Array.
        'x und y stehen für den auf das Control anzuwendenden Faktor.
        Dim t As Control
        Dim w As Single
        '"t" heißt, dass die folgenden Operationen auf alle Controls bezogen sind,
        'die auf der Ebene "cm" liegen:
        For Each t In cm.Controls
            'Ist das angesprochene Control das gesuchte?
            If t.Name = s Then
                ' Scaling always starts from the stored design values, never the current ones, so
                ' running it again does not compound. With x = 1.5, a Left of 132 becomes 198.
                t.Left = c(1, n) * x
                t.Top = c(2, n) * y
                t.Width = c(3, n) * x
                t.Height = c(4, n) * y
                ' The font follows the smaller of the two factors so text fits both ways. With x =
                ' 1.5 and y = 1.2, 11.25 pt becomes 13.5 pt. The property grid is capped at 13 pt,
                ' so 9.75 * 1.5 = 14.6 becomes 13.
                If (x < y) Then
                    w = c(5, n) * x
                    If (t.Name = "ppgButton" And w > 13) Then
                        w = 13
                    End If
                    ' This Font is built from name and size only, so the style drops to regular
                    ' and must be set again below.
                    t.Font = New Font(t.Font.Name, w)
                Else
                    w = c(5, n) * y
                    If (t.Name = "ppgButton" And w > 13) Then
                        w = 13
                    End If
                    t.Font = New Font(t.Font.Name, w)

                End If

                ' Only stored styles 0, 1 and 2 are restored. Any other combination, such as bold
                ' plus italic (3), stays regular.
                Select Case CInt(c(6, n))
                    Case 0
                        t.Font = New Font(t.Font, FontStyle.Regular)
                    Case 1
                        t.Font = New Font(t.Font, FontStyle.Bold)
                    Case 2
                        t.Font = New Font(t.Font, FontStyle.Italic)
                    Case Else

                End Select

                ' The search stops at the first control with a matching name, so names must be
                ' unique across all nesting levels.
                Exit Sub
                'Bei der Bezeichnung "n" handelt es sich um den Index der Control-Bezeichnung
                'im Array "c(6,).
            Else
                ' If the name does not match, the search goes down into this control's children.
                Call Resize_Controls(t, s, n, x, y)
            End If

        Next
    End Sub

    '==================================================================================================
    Private Sub Maximieren()

        'Prozedur dient zum Vergrößern der Controls.
        'Es werden die Proportionen zwischen Höhe und Breite beibehalten und  
        'die Controls relativ zur Größe des Formulars Vergrößert/ Verkleinert dargestellt.

        Dim Index As Integer
        Dim x As Double
        Dim y As Double
        'Ermitteln der prozentualen Änderung in X und Y:
        x = clsFaktor.FaktorX
        y = clsFaktor.FaktorY

        'Vorher noch Änderung der Formulargröße:
        Me.Width = (Me.Width * x)
        Me.Height = (Me.Height * y)

        ' This starts at 1 because column 0 of c is never filled.
        For Index = 1 To c.GetUpperBound(1)
            'Mit der Variable Index wird ein bestimmtes Objekt im Array adressiert.
            Call Resize_Controls(Me, c(0, Index), Index, x, y)
        Next Index

    End Sub

#End Region

#Region "PropertyGrid"
    ''' <summary>
    ''' Escape also ends up here, because this button is the form's CancelButton.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        frmTischplanPVSW.Tischplan.nachAbbrechen_Raumaktivieren()
        Me.Close()
    End Sub

    'Hilfsaufruf von "btnUebernehmen_Click". Es dient allein dazu, die Übersichtlichkeit zu erhöhen:
    Public Sub EinstellungenUebernehmen(ByVal tag As String, ByVal tischbutton As Integer, ByVal originalform As Integer, ByVal tischnummer As String)

        ' pButton must already exist from Show or SetEinstellungen, and it is read right after
        ' this call. Unlike the click handler, this method does not close the form.
        pButton.SetNewButton(tag, tischbutton, originalform, tischnummer)
        Dim f As Font = Nothing
        Dim c1 As Integer
        Dim c2 As Integer
        Dim c3 As Integer
        Dim s As String
        Dim g As Single

        ' This yields the colour as a signed 32-bit ARGB integer, alpha included, which is the
        ' form the table plan stores.
        c1 = System.Drawing.Color.FromArgb(pButton.Color1.ToArgb).ToArgb
        c2 = System.Drawing.Color.FromArgb(pButton.Color2.ToArgb).ToArgb
        c3 = System.Drawing.Color.FromArgb(pButton.ForeColor.ToArgb).ToArgb
        f = pButton.Schriftart
        s = f.Name
        g = f.Size

        ' Shape flag 1 means round and 0 means not round. Only a round TischButton 1 with
        ' OriginalForm 1 passes Breite before Hoehe; every other sized call passes Hoehe first.
        If pButton.Rund Then
            If pButton.TischButton = 1 Then
                If pButton.OriginalForm = 1 Then
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Breite, pButton.Hoehe, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
                Else
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
                End If
            Else
                frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
            End If

        ElseIf pButton.TischButton = 1 Then
            frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Breite, pButton.Hoehe, c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
        Else
            If Groesse_nichtveraendern Then
                ' This overload carries no size, so a locked size leaves the button's dimensions
                ' alone.
                frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
            Else
                frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
            End If
        End If

        'Hinweis, dass Änderungen vorgenommen worden sind:
        frmTischplanPVSW.Tischplan.Tischplan_geaendert = True
    End Sub

    ''' <summary>
    ''' The mode flags are checked in this order, and the first one set wins. If none is set, the
    ''' edit applies to a table button.
    ''' </summary>
    Private Sub btnUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUebernehmen.Click
        If Raum = True Then
            'Aufruf der internen Funktion: "RaumUebernehmen"
            RaumUebernehmen()

        ElseIf Tischplanzuordnung Then
            TischplanordnungUebernehmen()

        ElseIf Tischplanzuordnung2 Then
            TischplanordnungUebernehmen2()

        ElseIf Tisch_inklzuordnung Then
            TischmitZuordnung_uebernehmen()

        Else

            'Für das Speichern der Daten ist die Anzahl der Plätze nicht erforderlich. Erst bei der Neueinrichtung von Tischen muss sie berücksichtigt werden.

            Dim f As Font = Nothing
            Dim c1 As Integer
            Dim c2 As Integer
            Dim c3 As Integer
            Dim s As String
            Dim g As Single

            c1 = System.Drawing.Color.FromArgb(pButton.Color1.ToArgb).ToArgb
            c2 = System.Drawing.Color.FromArgb(pButton.Color2.ToArgb).ToArgb
            c3 = System.Drawing.Color.FromArgb(pButton.ForeColor.ToArgb).ToArgb
            f = pButton.Schriftart
            s = f.Name
            g = f.Size

            If pButton.Rund = True Then
                If pButton.TischButton = 1 Then
                    If pButton.OriginalForm = 1 Then
                        frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Breite, pButton.Hoehe, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
                    Else
                        frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
                    End If
                Else
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 1, pButton.Tischnummer, pButton.Tag, s, g, c3)
                End If
            ElseIf pButton.TischButton = 1 Then
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Breite, pButton.Hoehe, c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
            Else
                If Groesse_nichtveraendern Then
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
                Else
                    frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pButton.Hoehe, pButton.Breite, c1, c2, 0, pButton.Tischnummer, pButton.Tag, s, g, c3)
                End If
            End If


            'Hinweis, dass Änderungen vorgenommen worden sind:
            frmTischplanPVSW.Tischplan.Tischplan_geaendert = True

            ' The other modes close the form inside their own helpers.
            Me.Close()
		 

        End If

    End Sub

    'Aufruf des Property-Grids:
    ' aus Aufruf für Editierung des Tisch-Buttons:
    Public Overloads Sub Show(ByVal Width As Int32, ByVal Height As Int32, ByVal Color1 As Int32, ByVal Color2 As Int32,
                              ByVal Tischnr As String, ByVal Tischform As Integer, ByVal Tag As String,
                              ByVal TischButton As Integer, ByVal AlleTischnummern() As String, ByVal Color3 As Int32,
                              ByVal Schriftart As String, ByVal Schriftgroesse As Single,
                              Optional ByVal KeineGroessenaenderung As Boolean = False, Optional ByVal KeineFormaenderung As Boolean = False)

        ' Both flags must be set before pButton is built, because they go into its constructor.
        Groesse_nichtveraendern = KeineGroessenaenderung
        Form_nichtveraendern = KeineFormaenderung

        'Übergabe der Daten aus der Datenbank:
        Dim form As Integer
        Dim rund As Boolean
        ' Only Tischform 1 counts as round. Every other value is treated as form 0.
        If Tischform = 1 Then
            rund = True
            form = 1
        Else
            rund = False
            form = 0
        End If

        ' Show and SetEinstellungen reset only Raum. The other mode flags stay as they were.
        Raum = False

        'Property-Grid mit Daten füllen:
        pButton = New clsPropertyButton(Width, Height, Color1, Color2, Tischnr, rund, Tag, TischButton, form, AlleTischnummern, Color3, Schriftart, Schriftgroesse, Groesse_nichtveraendern,
                                        Form_nichtveraendern)

        ' The grid edits pButton directly, and Übernehmen reads the edited values back from it.
        Me.ppgButton.SelectedObject = pButton

        'Das Dialogfenster aufrufen:
        Me.ShowDialog()

        System.Windows.Forms.Application.DoEvents() 'Ursache?
    End Sub

    'Gibt die Eigenschaften an einen anderen Formular weiter, ohne die Dialogbox aufzurufen.
    'Dann nur aufzurufen, wenn die Eigenschaften nicht mehr angezeigt, sondern weitergegeben werden sollen.
    'zum Beispiel: bei der Kopier- Immerfunktion
    Public Sub SetEinstellungen(ByVal Width As Int32, ByVal Height As Int32, ByVal Color1 As Int32, ByVal Color2 As Int32,
                              ByVal Tischnr As String, ByVal Tischform As Integer, ByVal Tag As String,
                              ByVal TischButton As Integer, ByVal AlleTischnummern() As String, ByVal Color3 As Int32,
                              ByVal Schriftart As String, ByVal Schriftgroesse As Single, Optional ByVal KeineGroessenaenderung As Boolean = False, Optional ByVal KeineFormaenderung As Boolean = False)

        Groesse_nichtveraendern = KeineGroessenaenderung
        Form_nichtveraendern = KeineFormaenderung

        'Übergabe der Daten aus der Datenbank:
        Dim form As Integer
        Dim rund As Boolean
        If Tischform = 1 Then
            rund = True
            form = 1
        Else
            rund = False
            form = 0
        End If

        Raum = False

        'Property-Grid mit Daten füllen:
        pButton = New clsPropertyButton(Width, Height, Color1, Color2, Tischnr, rund, Tag, TischButton, form, AlleTischnummern, Color3, Schriftart, Schriftgroesse, Groesse_nichtveraendern, Form_nichtveraendern)

        ' This fills the grid without showing the dialog. EinstellungenUebernehmen can then pass
        ' the values on.
        Me.ppgButton.SelectedObject = pButton

    End Sub

    'Aufruf der Property-Grids in den diversen Formen:
    'Raumeigenschaften:
    Public Overloads Sub Show_Raum(ByVal rIndex As Int32, ByVal rBezeichnung As String, ByVal Color1 As Integer, ByVal Color2 As Integer, _
                                    ByVal Schriftart As String, ByVal Schriftgroesse As Single, ByVal randerStelle As String, ByVal hoechsteRaumnr As Integer)

        ' This flag sends Übernehmen to RaumUebernehmen.
        Raum = True

        'Ausfüllen des Raum-Property-Grids:
        pRaum = New clsPropertyRaum(rBezeichnung, Color1, Color2, rIndex, Schriftart, Schriftgroesse, randerStelle, hoechsteRaumnr)
        Me.ppgButton.SelectedObject = pRaum


        'Aufruf des Dialogfensters:
        Me.ShowDialog()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    'Tischplanfarben ändern:
    Public Overloads Sub Show_TischplanFarbzuordnung(ByVal Color1 As Int32)

        ' This flag sends Übernehmen to TischplanordnungUebernehmen.
        Tischplanzuordnung = True

        pTischplan = New clsPropertyTischplan(Color1)

        Me.ppgButton.SelectedObject = pTischplan

        Me.ShowDialog()

        System.Windows.Forms.Application.DoEvents() 'Ursache?
    End Sub


    'Tischplanfarben ändern: (MaskeTischplanPVSW2)
    Public Overloads Sub Show_TischplanFarbzuordnung2(ByVal Color1 As Int32)
        ' This flag sends Übernehmen to TischplanordnungUebernehmen2, which calls
        ' Tischplanfarbe2_zuweisen.
        Tischplanzuordnung2 = True
        pTischplan = New clsPropertyTischplan(Color1)
        Me.ppgButton.SelectedObject = pTischplan
        Me.ShowDialog()
        System.Windows.Forms.Application.DoEvents() 'Ursache?
    End Sub

    'Tisch-Button mit Zuordnung ---> Farben, Größe, Formatierung
    'Im Moment nicht änderbar. Als wichtig erscheint bloss die Farb- und Formgebung:
    Public Overloads Sub Show_TischmitZuordnung(ByVal Width As Int32, ByVal Height As Int32, ByVal Color1 As Int32, ByVal Color2 As Int32, ByVal Tag As String, ByVal Color3 As Int32, ByVal Schriftart As String, ByVal Schriftgroesse As Single)

        ' This flag sends Übernehmen to TischmitZuordnung_uebernehmen.
        Tisch_inklzuordnung = True

        pTischzuordnung = New clsPropertyZuordnung(Width, Height, Color1, Color2, Tag, Color3, Schriftart, Schriftgroesse)

        Me.ppgButton.SelectedObject = pTischzuordnung

        'Das Dialogfenster aufrufen:
        Me.ShowDialog()

        System.Windows.Forms.Application.DoEvents() 'Ursache?
    End Sub

    Private Sub RaumUebernehmen()
        Dim c1 As Integer
        Dim c2 As Integer
        Dim sa As String
        Dim f As Font = Nothing
        Dim index1 As Integer
        Dim index2 As Integer
        Dim g As Single

        'Mit Änderungen beantworten:
        c1 = System.Drawing.Color.FromArgb(pRaum.BackColor.ToArgb).ToArgb
        c2 = System.Drawing.Color.FromArgb(pRaum.ForeColor.ToArgb).ToArgb

        f = pRaum.Schriftart
        sa = f.Name
        g = f.Size

        'Speichern: Welche Farben und Schriftart gefordert ist:
        index1 = pRaum.OriginalPosition
        index2 = pRaum.RaumNr_Position
        ' Name, colours and font are saved under Raum_index first. The position swap runs
        ' afterwards, and only if the position actually changed.
        frmTischplanPVSW.Tischplan.RaumAenderungenSpeichern(pRaum.RaumBezeichnung, c1, c2, g, sa, pRaum.Raum_index)
        If index1 <> index2 Then
            frmTischplanPVSW.Tischplan.RaumindexAenderungenSpeichern(index1, index2)
        End If
        'Hinweis, dass Änderungen vorgenommen worden sind:
        frmTischplanPVSW.Tischplan.Tischplan_geaendert = True

        Me.Close()

    End Sub

    Private Sub TischplanordnungUebernehmen()
        'Mit Änderungen beantworten:

        'Farbzuweisungen: Mit der Farbe 1 soll zugewiesen werden.
        Dim farbe As Integer
        farbe = System.Drawing.Color.FromArgb(pTischplan.BackColor.ToArgb).ToArgb
        frmTischplanPVSW.Tischplan.Tischplanfarbe_zuweisen(farbe)

        Me.Close()

    End Sub

    Private Sub TischplanordnungUebernehmen2()
        'Mit Änderungen beantworten:

        'Farbzuweisungen: Mit der Farbe 1 soll zugewiesen werden.
        Dim farbe As Integer
        farbe = System.Drawing.Color.FromArgb(pTischplan.BackColor.ToArgb).ToArgb
        frmTischplanPVSW.Tischplan.Tischplanfarbe2_zuweisen(farbe)
        Me.Close()

    End Sub

    Private Sub TischmitZuordnung_uebernehmen()
        Dim f As Font = Nothing
        Dim c1 As Integer
        Dim c2 As Integer
        Dim c3 As Integer
        Dim s As String
        Dim g As Single


        c1 = System.Drawing.Color.FromArgb(pTischzuordnung.Color1.ToArgb).ToArgb
        c2 = System.Drawing.Color.FromArgb(pTischzuordnung.Color2.ToArgb).ToArgb
        c3 = System.Drawing.Color.FromArgb(pTischzuordnung.ForeColor.ToArgb).ToArgb
        f = pTischzuordnung.Schriftart
        s = f.Name
        g = f.Size


        ' This overload takes no shape flag, so the shape of a table with an assignment is left
        ' unchanged.
        frmTischplanPVSW.Tischplan.ButtonAenderungenSpeichern(pTischzuordnung.Hoehe, pTischzuordnung.Breite, c1, c2, pTischzuordnung.Tag, s, g, c3)

        Me.Close()

    End Sub

#End Region

End Class
