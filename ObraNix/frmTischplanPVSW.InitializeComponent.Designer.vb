Partial Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für Windows Form Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnErzeugen = New System.Windows.Forms.Button
        Me.btnVerschieben = New System.Windows.Forms.Button
        Me.btnBeenden = New System.Windows.Forms.Button
        Me.btnRunderButton = New System.Windows.Forms.Button
        Me.btnVeraendern = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.rbNormal = New System.Windows.Forms.RadioButton
        Me.rbFlach = New System.Windows.Forms.RadioButton
        Me.chkBezeichnung = New System.Windows.Forms.CheckBox
        Me.cmdLoeschen = New System.Windows.Forms.Button
        Me.btnFarbauswahl = New System.Windows.Forms.Button
        Me.lblAktuelleFarbe = New System.Windows.Forms.Label
        Me.lblZweiteFarbe = New System.Windows.Forms.Label
        Me.btnTischnummer = New System.Windows.Forms.Button
        Me.btnRaumloeschen = New System.Windows.Forms.Button
        Me.btnRaumanlegen = New System.Windows.Forms.Button
        Me.pnlRaum = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkTextdrehen = New System.Windows.Forms.CheckBox
        Me.chkFett = New System.Windows.Forms.CheckBox
        Me.btnTextanlegen = New System.Windows.Forms.Button
        Me.chkKursiv = New System.Windows.Forms.CheckBox
        Me.btnTextverschieben = New System.Windows.Forms.Button
        Me.txtText = New System.Windows.Forms.TextBox
        Me.btnTextloeschen = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnBitmaploeschen = New System.Windows.Forms.Button
        Me.btnBitmapverschieben = New System.Windows.Forms.Button
        Me.rdoRaumeinstellung = New System.Windows.Forms.RadioButton
        Me.rdoBitmapeinstellung = New System.Windows.Forms.RadioButton
        Me.btnBitmapanlegen = New System.Windows.Forms.Button
        Me.btnRaumbeenden = New System.Windows.Forms.Button
        Me.btnBitmapveraendern = New System.Windows.Forms.Button
        Me.btnRAUMbenennen = New System.Windows.Forms.Button
        Me.btnAufheben = New System.Windows.Forms.Button
        Me.btnKommatische = New System.Windows.Forms.Button
        Me.lblBediener = New System.Windows.Forms.Label
        Me.pnlTisch = New System.Windows.Forms.Panel
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnCopyTisch = New System.Windows.Forms.Button
        Me.txtWinkel = New System.Windows.Forms.TextBox
        Me.txtHoehe = New System.Windows.Forms.TextBox
        Me.txtLaenge = New System.Windows.Forms.TextBox
        Me.btnWinkel = New System.Windows.Forms.Button
        Me.btnTischgestaltung = New System.Windows.Forms.Button
        Me.btnRaumgestaltung = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.btnKartei = New System.Windows.Forms.Button
        Me.btnZimmer = New System.Windows.Forms.Button
        Me.btnChip = New System.Windows.Forms.Button
        Me.btnFunktionen = New System.Windows.Forms.Button
        Me.btnZiffernblock = New System.Windows.Forms.Button
        Me.btnPseudotische = New System.Windows.Forms.Button
        Me.btnAbbrechen = New System.Windows.Forms.Button
        Me.pnlNummernblock = New System.Windows.Forms.Panel
        Me.btnF = New System.Windows.Forms.Button
        Me.btnZ = New System.Windows.Forms.Button
        Me.btnK = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.btnbelTischez = New System.Windows.Forms.Button
        Me.btnbelTischev = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnTE5 = New System.Windows.Forms.Button
        Me.btnTEok = New System.Windows.Forms.Button
        Me.btnTE7 = New System.Windows.Forms.Button
        Me.btnTE0 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnTEKomma = New System.Windows.Forms.Button
        Me.btnTEloeschen = New System.Windows.Forms.Button
        Me.btnTE1 = New System.Windows.Forms.Button
        Me.txtTischeingabealt = New System.Windows.Forms.TextBox
        Me.btnTE2 = New System.Windows.Forms.Button
        Me.btnTE9 = New System.Windows.Forms.Button
        Me.btnTE3 = New System.Windows.Forms.Button
        Me.btnTE8 = New System.Windows.Forms.Button
        Me.btnTE4 = New System.Windows.Forms.Button
        Me.btnTE6 = New System.Windows.Forms.Button
        Me.btnS = New System.Windows.Forms.Button
        Me.btnC = New System.Windows.Forms.Button
        Me.btnbelTischevor = New System.Windows.Forms.Button
        Me.btnbelTischezurueck = New System.Windows.Forms.Button
        Me.lstbPseudotische = New System.Windows.Forms.ListBox
        Me.btnHauptraum = New System.Windows.Forms.Button
        Me.btnZizuaufheben = New System.Windows.Forms.Button
        Me.btnZizu = New System.Windows.Forms.Button
        Me.lstbZimmerzuordnung = New System.Windows.Forms.ListBox
        Me.btnSgzu = New System.Windows.Forms.Button
        Me.printScreen = New System.Drawing.Printing.PrintDocument
        Me.btnScreenshot = New System.Windows.Forms.Button
        Me.lblBedienerbel = New System.Windows.Forms.Label
        Me.btnTENC = New System.Windows.Forms.Button
        Me.txtTischeingabe = New System.Windows.Forms.TextBox
        Me.btnTEN9 = New System.Windows.Forms.Button
        Me.btnTEN8 = New System.Windows.Forms.Button
        Me.btnTEN6 = New System.Windows.Forms.Button
        Me.btnTEN5 = New System.Windows.Forms.Button
        Me.btnTEN4 = New System.Windows.Forms.Button
        Me.btnTEN3 = New System.Windows.Forms.Button
        Me.btnTEN2 = New System.Windows.Forms.Button
        Me.btnTEN1 = New System.Windows.Forms.Button
        Me.btnTENK = New System.Windows.Forms.Button
        Me.btnTEN0 = New System.Windows.Forms.Button
        Me.btnTEN7 = New System.Windows.Forms.Button
        Me.btnTENOK = New System.Windows.Forms.Button
        Me.pnlTEeingabe = New System.Windows.Forms.Panel
        Me.txtbAusgabe = New System.Windows.Forms.TextBox
        Me.btnInfo = New System.Windows.Forms.Button
        Me.timerBelegteTische = New System.Windows.Forms.Timer(Me.components)
        Me.btnBonst = New System.Windows.Forms.Button
        Me.lblBonst = New System.Windows.Forms.Label
        Me.btnName = New System.Windows.Forms.Button
        Me.chkTiBedG = New System.Windows.Forms.CheckBox
        Me.tmTw = New System.Windows.Forms.Timer(Me.components)
        Me.lblUhrz = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRInfo = New System.Windows.Forms.Button
        Me.btnReservierung = New System.Windows.Forms.Button
        Me.ListViewBons = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.pnListView = New System.Windows.Forms.Panel
        Me.btnTischkopieren = New System.Windows.Forms.Button
        Me.btnOrdercard = New System.Windows.Forms.Button
        Me.btnSofortRes = New System.Windows.Forms.Button
        Me.dtpRes = New System.Windows.Forms.DateTimePicker
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.btnLock = New System.Windows.Forms.Button
        Me.pnlRaum.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlTisch.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlNummernblock.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnlTEeingabe.SuspendLayout()
        Me.pnListView.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnErzeugen
        '
        Me.btnErzeugen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnErzeugen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnErzeugen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnErzeugen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnErzeugen.Location = New System.Drawing.Point(13, 65)
        Me.btnErzeugen.Name = "btnErzeugen"
        Me.btnErzeugen.Size = New System.Drawing.Size(187, 40)
        Me.btnErzeugen.TabIndex = 13
        Me.btnErzeugen.Text = "eckiger Button"
        Me.btnErzeugen.UseVisualStyleBackColor = False
        '
        'btnVerschieben
        '
        Me.btnVerschieben.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnVerschieben.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVerschieben.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVerschieben.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnVerschieben.Location = New System.Drawing.Point(555, 661)
        Me.btnVerschieben.Name = "btnVerschieben"
        Me.btnVerschieben.Size = New System.Drawing.Size(132, 35)
        Me.btnVerschieben.TabIndex = 5
        Me.btnVerschieben.Text = "Verschieben"
        Me.btnVerschieben.UseVisualStyleBackColor = False
        '
        'btnBeenden
        '
        Me.btnBeenden.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnBeenden.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBeenden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBeenden.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBeenden.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnBeenden.Location = New System.Drawing.Point(819, 690)
        Me.btnBeenden.Name = "btnBeenden"
        Me.btnBeenden.Size = New System.Drawing.Size(176, 44)
        Me.btnBeenden.TabIndex = 12
        Me.btnBeenden.Text = "Beenden"
        Me.btnBeenden.UseVisualStyleBackColor = False
        '
        'btnRunderButton
        '
        Me.btnRunderButton.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnRunderButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRunderButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRunderButton.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRunderButton.Location = New System.Drawing.Point(13, 110)
        Me.btnRunderButton.Name = "btnRunderButton"
        Me.btnRunderButton.Size = New System.Drawing.Size(187, 40)
        Me.btnRunderButton.TabIndex = 14
        Me.btnRunderButton.Text = "runder Button"
        Me.btnRunderButton.UseVisualStyleBackColor = False
        '
        'btnVeraendern
        '
        Me.btnVeraendern.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnVeraendern.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVeraendern.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVeraendern.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnVeraendern.Location = New System.Drawing.Point(15, 352)
        Me.btnVeraendern.Name = "btnVeraendern"
        Me.btnVeraendern.Size = New System.Drawing.Size(187, 42)
        Me.btnVeraendern.TabIndex = 25
        Me.btnVeraendern.Text = "Verändern"
        Me.btnVeraendern.UseVisualStyleBackColor = False
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.cmdAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAbbrechen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbbrechen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.cmdAbbrechen.Location = New System.Drawing.Point(15, 451)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(187, 42)
        Me.cmdAbbrechen.TabIndex = 27
        Me.cmdAbbrechen.Text = "Beenden"
        Me.cmdAbbrechen.UseVisualStyleBackColor = False
        '
        'rbNormal
        '
        Me.rbNormal.BackColor = System.Drawing.Color.CornflowerBlue
        Me.rbNormal.Checked = True
        Me.rbNormal.Enabled = False
        Me.rbNormal.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbNormal.ForeColor = System.Drawing.Color.Yellow
        Me.rbNormal.Location = New System.Drawing.Point(15, 157)
        Me.rbNormal.Name = "rbNormal"
        Me.rbNormal.Size = New System.Drawing.Size(112, 25)
        Me.rbNormal.TabIndex = 15
        Me.rbNormal.TabStop = True
        Me.rbNormal.Text = "normale Buttons"
        Me.rbNormal.UseVisualStyleBackColor = False
        '
        'rbFlach
        '
        Me.rbFlach.BackColor = System.Drawing.Color.CornflowerBlue
        Me.rbFlach.Enabled = False
        Me.rbFlach.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbFlach.ForeColor = System.Drawing.Color.Yellow
        Me.rbFlach.Location = New System.Drawing.Point(15, 180)
        Me.rbFlach.Name = "rbFlach"
        Me.rbFlach.Size = New System.Drawing.Size(112, 25)
        Me.rbFlach.TabIndex = 16
        Me.rbFlach.Text = "flache Buttons"
        Me.rbFlach.UseVisualStyleBackColor = False
        '
        'chkBezeichnung
        '
        Me.chkBezeichnung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.chkBezeichnung.Enabled = False
        Me.chkBezeichnung.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBezeichnung.ForeColor = System.Drawing.Color.Yellow
        Me.chkBezeichnung.Location = New System.Drawing.Point(25, 204)
        Me.chkBezeichnung.Name = "chkBezeichnung"
        Me.chkBezeichnung.Size = New System.Drawing.Size(112, 25)
        Me.chkBezeichnung.TabIndex = 17
        Me.chkBezeichnung.Text = "Zusatzelement"
        Me.chkBezeichnung.UseVisualStyleBackColor = False
        '
        'cmdLoeschen
        '
        Me.cmdLoeschen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.cmdLoeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLoeschen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoeschen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.cmdLoeschen.Location = New System.Drawing.Point(14, 399)
        Me.cmdLoeschen.Name = "cmdLoeschen"
        Me.cmdLoeschen.Size = New System.Drawing.Size(187, 46)
        Me.cmdLoeschen.TabIndex = 26
        Me.cmdLoeschen.Text = "Löschen"
        Me.cmdLoeschen.UseVisualStyleBackColor = False
        '
        'btnFarbauswahl
        '
        Me.btnFarbauswahl.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnFarbauswahl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFarbauswahl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFarbauswahl.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFarbauswahl.Location = New System.Drawing.Point(15, 269)
        Me.btnFarbauswahl.Name = "btnFarbauswahl"
        Me.btnFarbauswahl.Size = New System.Drawing.Size(80, 31)
        Me.btnFarbauswahl.TabIndex = 20
        Me.btnFarbauswahl.Text = "Farbe"
        Me.btnFarbauswahl.UseVisualStyleBackColor = False
        '
        'lblAktuelleFarbe
        '
        Me.lblAktuelleFarbe.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblAktuelleFarbe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktuelleFarbe.Enabled = False
        Me.lblAktuelleFarbe.Location = New System.Drawing.Point(124, 274)
        Me.lblAktuelleFarbe.Name = "lblAktuelleFarbe"
        Me.lblAktuelleFarbe.Size = New System.Drawing.Size(19, 19)
        Me.lblAktuelleFarbe.TabIndex = 21
        '
        'lblZweiteFarbe
        '
        Me.lblZweiteFarbe.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblZweiteFarbe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblZweiteFarbe.Enabled = False
        Me.lblZweiteFarbe.Location = New System.Drawing.Point(149, 274)
        Me.lblZweiteFarbe.Name = "lblZweiteFarbe"
        Me.lblZweiteFarbe.Size = New System.Drawing.Size(19, 19)
        Me.lblZweiteFarbe.TabIndex = 22
        '
        'btnTischnummer
        '
        Me.btnTischnummer.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnTischnummer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTischnummer.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTischnummer.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTischnummer.Location = New System.Drawing.Point(14, 19)
        Me.btnTischnummer.Name = "btnTischnummer"
        Me.btnTischnummer.Size = New System.Drawing.Size(187, 40)
        Me.btnTischnummer.TabIndex = 12
        Me.btnTischnummer.Text = "bearbeiten"
        Me.btnTischnummer.UseVisualStyleBackColor = False
        '
        'btnRaumloeschen
        '
        Me.btnRaumloeschen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnRaumloeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRaumloeschen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRaumloeschen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRaumloeschen.Location = New System.Drawing.Point(11, 80)
        Me.btnRaumloeschen.Name = "btnRaumloeschen"
        Me.btnRaumloeschen.Size = New System.Drawing.Size(190, 35)
        Me.btnRaumloeschen.TabIndex = 37
        Me.btnRaumloeschen.Text = "Löschen"
        Me.btnRaumloeschen.UseVisualStyleBackColor = False
        '
        'btnRaumanlegen
        '
        Me.btnRaumanlegen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnRaumanlegen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRaumanlegen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRaumanlegen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRaumanlegen.Location = New System.Drawing.Point(10, 39)
        Me.btnRaumanlegen.Name = "btnRaumanlegen"
        Me.btnRaumanlegen.Size = New System.Drawing.Size(190, 36)
        Me.btnRaumanlegen.TabIndex = 36
        Me.btnRaumanlegen.Text = "Anlegen"
        Me.btnRaumanlegen.UseVisualStyleBackColor = False
        '
        'pnlRaum
        '
        Me.pnlRaum.BackColor = System.Drawing.Color.CornflowerBlue
        Me.pnlRaum.Controls.Add(Me.GroupBox2)
        Me.pnlRaum.Controls.Add(Me.GroupBox1)
        Me.pnlRaum.Location = New System.Drawing.Point(576, 10)
        Me.pnlRaum.Name = "pnlRaum"
        Me.pnlRaum.Size = New System.Drawing.Size(212, 520)
        Me.pnlRaum.TabIndex = 18
        Me.pnlRaum.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox2.Controls.Add(Me.chkTextdrehen)
        Me.GroupBox2.Controls.Add(Me.chkFett)
        Me.GroupBox2.Controls.Add(Me.btnTextanlegen)
        Me.GroupBox2.Controls.Add(Me.chkKursiv)
        Me.GroupBox2.Controls.Add(Me.btnTextverschieben)
        Me.GroupBox2.Controls.Add(Me.txtText)
        Me.GroupBox2.Controls.Add(Me.btnTextloeschen)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GroupBox2.ForeColor = System.Drawing.Color.MediumSpringGreen
        Me.GroupBox2.Location = New System.Drawing.Point(0, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(212, 291)
        Me.GroupBox2.TabIndex = 52
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Textfeld"
        '
        'chkTextdrehen
        '
        Me.chkTextdrehen.BackColor = System.Drawing.Color.CornflowerBlue
        Me.chkTextdrehen.Enabled = False
        Me.chkTextdrehen.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTextdrehen.ForeColor = System.Drawing.Color.Yellow
        Me.chkTextdrehen.Location = New System.Drawing.Point(14, 142)
        Me.chkTextdrehen.Name = "chkTextdrehen"
        Me.chkTextdrehen.Size = New System.Drawing.Size(104, 25)
        Me.chkTextdrehen.TabIndex = 32
        Me.chkTextdrehen.Text = "Text drehen"
        Me.chkTextdrehen.UseVisualStyleBackColor = False
        '
        'chkFett
        '
        Me.chkFett.BackColor = System.Drawing.Color.CornflowerBlue
        Me.chkFett.Enabled = False
        Me.chkFett.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFett.ForeColor = System.Drawing.Color.Yellow
        Me.chkFett.Location = New System.Drawing.Point(14, 117)
        Me.chkFett.Name = "chkFett"
        Me.chkFett.Size = New System.Drawing.Size(48, 25)
        Me.chkFett.TabIndex = 30
        Me.chkFett.Text = "fett"
        Me.chkFett.UseVisualStyleBackColor = False
        '
        'btnTextanlegen
        '
        Me.btnTextanlegen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnTextanlegen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTextanlegen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTextanlegen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTextanlegen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTextanlegen.Location = New System.Drawing.Point(12, 22)
        Me.btnTextanlegen.Name = "btnTextanlegen"
        Me.btnTextanlegen.Size = New System.Drawing.Size(190, 35)
        Me.btnTextanlegen.TabIndex = 28
        Me.btnTextanlegen.Text = "Anlegen"
        Me.btnTextanlegen.UseVisualStyleBackColor = False
        '
        'chkKursiv
        '
        Me.chkKursiv.BackColor = System.Drawing.Color.CornflowerBlue
        Me.chkKursiv.Enabled = False
        Me.chkKursiv.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKursiv.ForeColor = System.Drawing.Color.Yellow
        Me.chkKursiv.Location = New System.Drawing.Point(78, 117)
        Me.chkKursiv.Name = "chkKursiv"
        Me.chkKursiv.Size = New System.Drawing.Size(72, 25)
        Me.chkKursiv.TabIndex = 31
        Me.chkKursiv.Text = "kursiv"
        Me.chkKursiv.UseVisualStyleBackColor = False
        '
        'btnTextverschieben
        '
        Me.btnTextverschieben.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnTextverschieben.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTextverschieben.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTextverschieben.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTextverschieben.Location = New System.Drawing.Point(13, 206)
        Me.btnTextverschieben.Name = "btnTextverschieben"
        Me.btnTextverschieben.Size = New System.Drawing.Size(190, 35)
        Me.btnTextverschieben.TabIndex = 33
        Me.btnTextverschieben.Text = "Verschieben"
        Me.btnTextverschieben.UseVisualStyleBackColor = False
        '
        'txtText
        '
        Me.txtText.Enabled = False
        Me.txtText.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(13, 67)
        Me.txtText.MaxLength = 20
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(190, 25)
        Me.txtText.TabIndex = 29
        '
        'btnTextloeschen
        '
        Me.btnTextloeschen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnTextloeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTextloeschen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTextloeschen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTextloeschen.Location = New System.Drawing.Point(13, 247)
        Me.btnTextloeschen.Name = "btnTextloeschen"
        Me.btnTextloeschen.Size = New System.Drawing.Size(190, 35)
        Me.btnTextloeschen.TabIndex = 34
        Me.btnTextloeschen.Text = "Löschen"
        Me.btnTextloeschen.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox1.Controls.Add(Me.btnBitmaploeschen)
        Me.GroupBox1.Controls.Add(Me.btnBitmapverschieben)
        Me.GroupBox1.Controls.Add(Me.rdoRaumeinstellung)
        Me.GroupBox1.Controls.Add(Me.rdoBitmapeinstellung)
        Me.GroupBox1.Controls.Add(Me.btnBitmapanlegen)
        Me.GroupBox1.Controls.Add(Me.btnRaumanlegen)
        Me.GroupBox1.Controls.Add(Me.btnRaumloeschen)
        Me.GroupBox1.Controls.Add(Me.btnRaumbeenden)
        Me.GroupBox1.Controls.Add(Me.btnBitmapveraendern)
        Me.GroupBox1.Controls.Add(Me.btnRAUMbenennen)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Gold
        Me.GroupBox1.Location = New System.Drawing.Point(2, 290)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 230)
        Me.GroupBox1.TabIndex = 53
        Me.GroupBox1.TabStop = False
        '
        'btnBitmaploeschen
        '
        Me.btnBitmaploeschen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnBitmaploeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBitmaploeschen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBitmaploeschen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBitmaploeschen.Location = New System.Drawing.Point(10, 163)
        Me.btnBitmaploeschen.Name = "btnBitmaploeschen"
        Me.btnBitmaploeschen.Size = New System.Drawing.Size(190, 35)
        Me.btnBitmaploeschen.TabIndex = 43
        Me.btnBitmaploeschen.Text = "Löschen"
        Me.btnBitmaploeschen.UseVisualStyleBackColor = False
        Me.btnBitmaploeschen.Visible = False
        '
        'btnBitmapverschieben
        '
        Me.btnBitmapverschieben.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnBitmapverschieben.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBitmapverschieben.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBitmapverschieben.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBitmapverschieben.Location = New System.Drawing.Point(11, 80)
        Me.btnBitmapverschieben.Name = "btnBitmapverschieben"
        Me.btnBitmapverschieben.Size = New System.Drawing.Size(190, 35)
        Me.btnBitmapverschieben.TabIndex = 41
        Me.btnBitmapverschieben.Text = "Verschieben"
        Me.btnBitmapverschieben.UseVisualStyleBackColor = False
        Me.btnBitmapverschieben.Visible = False
        '
        'rdoRaumeinstellung
        '
        Me.rdoRaumeinstellung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.rdoRaumeinstellung.Checked = True
        Me.rdoRaumeinstellung.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoRaumeinstellung.ForeColor = System.Drawing.Color.MediumSpringGreen
        Me.rdoRaumeinstellung.Location = New System.Drawing.Point(14, 10)
        Me.rdoRaumeinstellung.Name = "rdoRaumeinstellung"
        Me.rdoRaumeinstellung.Size = New System.Drawing.Size(67, 25)
        Me.rdoRaumeinstellung.TabIndex = 50
        Me.rdoRaumeinstellung.TabStop = True
        Me.rdoRaumeinstellung.Text = "Raum"
        Me.rdoRaumeinstellung.UseVisualStyleBackColor = False
        '
        'rdoBitmapeinstellung
        '
        Me.rdoBitmapeinstellung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.rdoBitmapeinstellung.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoBitmapeinstellung.ForeColor = System.Drawing.Color.MediumSpringGreen
        Me.rdoBitmapeinstellung.Location = New System.Drawing.Point(105, 9)
        Me.rdoBitmapeinstellung.Name = "rdoBitmapeinstellung"
        Me.rdoBitmapeinstellung.Size = New System.Drawing.Size(74, 25)
        Me.rdoBitmapeinstellung.TabIndex = 51
        Me.rdoBitmapeinstellung.Text = "Bitmap"
        Me.rdoBitmapeinstellung.UseVisualStyleBackColor = False
        '
        'btnBitmapanlegen
        '
        Me.btnBitmapanlegen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnBitmapanlegen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBitmapanlegen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBitmapanlegen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBitmapanlegen.Location = New System.Drawing.Point(10, 40)
        Me.btnBitmapanlegen.Name = "btnBitmapanlegen"
        Me.btnBitmapanlegen.Size = New System.Drawing.Size(191, 36)
        Me.btnBitmapanlegen.TabIndex = 40
        Me.btnBitmapanlegen.Text = "Anlegen"
        Me.btnBitmapanlegen.UseVisualStyleBackColor = False
        Me.btnBitmapanlegen.Visible = False
        '
        'btnRaumbeenden
        '
        Me.btnRaumbeenden.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnRaumbeenden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRaumbeenden.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRaumbeenden.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRaumbeenden.Location = New System.Drawing.Point(11, 163)
        Me.btnRaumbeenden.Name = "btnRaumbeenden"
        Me.btnRaumbeenden.Size = New System.Drawing.Size(190, 35)
        Me.btnRaumbeenden.TabIndex = 39
        Me.btnRaumbeenden.Text = "Beenden"
        Me.btnRaumbeenden.UseVisualStyleBackColor = False
        '
        'btnBitmapveraendern
        '
        Me.btnBitmapveraendern.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnBitmapveraendern.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBitmapveraendern.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBitmapveraendern.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBitmapveraendern.Location = New System.Drawing.Point(10, 121)
        Me.btnBitmapveraendern.Name = "btnBitmapveraendern"
        Me.btnBitmapveraendern.Size = New System.Drawing.Size(190, 35)
        Me.btnBitmapveraendern.TabIndex = 42
        Me.btnBitmapveraendern.Text = "Verändern"
        Me.btnBitmapveraendern.UseVisualStyleBackColor = False
        Me.btnBitmapveraendern.Visible = False
        '
        'btnRAUMbenennen
        '
        Me.btnRAUMbenennen.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnRAUMbenennen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRAUMbenennen.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRAUMbenennen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRAUMbenennen.Location = New System.Drawing.Point(10, 121)
        Me.btnRAUMbenennen.Name = "btnRAUMbenennen"
        Me.btnRAUMbenennen.Size = New System.Drawing.Size(190, 35)
        Me.btnRAUMbenennen.TabIndex = 47
        Me.btnRAUMbenennen.Text = "Bearbeiten"
        Me.btnRAUMbenennen.UseVisualStyleBackColor = False
        '
        'btnAufheben
        '
        Me.btnAufheben.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnAufheben.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAufheben.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAufheben.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnAufheben.Location = New System.Drawing.Point(556, 702)
        Me.btnAufheben.Name = "btnAufheben"
        Me.btnAufheben.Size = New System.Drawing.Size(132, 34)
        Me.btnAufheben.TabIndex = 8
        Me.btnAufheben.Text = "Aufheben"
        Me.btnAufheben.UseVisualStyleBackColor = False
        '
        'btnKommatische
        '
        Me.btnKommatische.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKommatische.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKommatische.ForeColor = System.Drawing.Color.Indigo
        Me.btnKommatische.Location = New System.Drawing.Point(28, 662)
        Me.btnKommatische.Name = "btnKommatische"
        Me.btnKommatische.Size = New System.Drawing.Size(103, 35)
        Me.btnKommatische.TabIndex = 3
        Me.btnKommatische.Text = "Ko-Ti"
        Me.btnKommatische.Visible = False
        '
        'lblBediener
        '
        Me.lblBediener.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBediener.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblBediener.Location = New System.Drawing.Point(8, 613)
        Me.lblBediener.Name = "lblBediener"
        Me.lblBediener.Size = New System.Drawing.Size(138, 20)
        Me.lblBediener.TabIndex = 0
        Me.lblBediener.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTisch
        '
        Me.pnlTisch.BackColor = System.Drawing.Color.LightGray
        Me.pnlTisch.Controls.Add(Me.GroupBox3)
        Me.pnlTisch.Location = New System.Drawing.Point(794, 10)
        Me.pnlTisch.Name = "pnlTisch"
        Me.pnlTisch.Size = New System.Drawing.Size(215, 503)
        Me.pnlTisch.TabIndex = 23
        Me.pnlTisch.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox3.Controls.Add(Me.btnCopyTisch)
        Me.GroupBox3.Controls.Add(Me.cmdAbbrechen)
        Me.GroupBox3.Controls.Add(Me.btnTischnummer)
        Me.GroupBox3.Controls.Add(Me.lblZweiteFarbe)
        Me.GroupBox3.Controls.Add(Me.btnRunderButton)
        Me.GroupBox3.Controls.Add(Me.lblAktuelleFarbe)
        Me.GroupBox3.Controls.Add(Me.txtWinkel)
        Me.GroupBox3.Controls.Add(Me.txtHoehe)
        Me.GroupBox3.Controls.Add(Me.txtLaenge)
        Me.GroupBox3.Controls.Add(Me.btnFarbauswahl)
        Me.GroupBox3.Controls.Add(Me.btnErzeugen)
        Me.GroupBox3.Controls.Add(Me.btnWinkel)
        Me.GroupBox3.Controls.Add(Me.btnVeraendern)
        Me.GroupBox3.Controls.Add(Me.cmdLoeschen)
        Me.GroupBox3.Controls.Add(Me.rbNormal)
        Me.GroupBox3.Controls.Add(Me.rbFlach)
        Me.GroupBox3.Controls.Add(Me.chkBezeichnung)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GroupBox3.ForeColor = System.Drawing.Color.MediumSpringGreen
        Me.GroupBox3.Location = New System.Drawing.Point(1, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(214, 500)
        Me.GroupBox3.TabIndex = 53
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tisch"
        '
        'btnCopyTisch
        '
        Me.btnCopyTisch.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnCopyTisch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopyTisch.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyTisch.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCopyTisch.Location = New System.Drawing.Point(100, 157)
        Me.btnCopyTisch.Name = "btnCopyTisch"
        Me.btnCopyTisch.Size = New System.Drawing.Size(100, 40)
        Me.btnCopyTisch.TabIndex = 28
        Me.btnCopyTisch.Text = "kopieren"
        Me.btnCopyTisch.UseVisualStyleBackColor = False
        Me.btnCopyTisch.Visible = False
        '
        'txtWinkel
        '
        Me.txtWinkel.Enabled = False
        Me.txtWinkel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWinkel.Location = New System.Drawing.Point(124, 309)
        Me.txtWinkel.MaxLength = 2
        Me.txtWinkel.Name = "txtWinkel"
        Me.txtWinkel.Size = New System.Drawing.Size(42, 25)
        Me.txtWinkel.TabIndex = 24
        '
        'txtHoehe
        '
        Me.txtHoehe.Enabled = False
        Me.txtHoehe.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHoehe.Location = New System.Drawing.Point(85, 238)
        Me.txtHoehe.MaxLength = 5
        Me.txtHoehe.Name = "txtHoehe"
        Me.txtHoehe.Size = New System.Drawing.Size(42, 25)
        Me.txtHoehe.TabIndex = 19
        '
        'txtLaenge
        '
        Me.txtLaenge.Enabled = False
        Me.txtLaenge.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLaenge.Location = New System.Drawing.Point(25, 238)
        Me.txtLaenge.MaxLength = 5
        Me.txtLaenge.Name = "txtLaenge"
        Me.txtLaenge.Size = New System.Drawing.Size(40, 25)
        Me.txtLaenge.TabIndex = 18
        '
        'btnWinkel
        '
        Me.btnWinkel.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnWinkel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWinkel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWinkel.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnWinkel.Location = New System.Drawing.Point(16, 306)
        Me.btnWinkel.Name = "btnWinkel"
        Me.btnWinkel.Size = New System.Drawing.Size(79, 30)
        Me.btnWinkel.TabIndex = 23
        Me.btnWinkel.Text = "Winkel"
        Me.btnWinkel.UseVisualStyleBackColor = False
        '
        'btnTischgestaltung
        '
        Me.btnTischgestaltung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnTischgestaltung.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTischgestaltung.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTischgestaltung.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnTischgestaltung.Location = New System.Drawing.Point(154, 702)
        Me.btnTischgestaltung.Name = "btnTischgestaltung"
        Me.btnTischgestaltung.Size = New System.Drawing.Size(80, 35)
        Me.btnTischgestaltung.TabIndex = 1
        Me.btnTischgestaltung.Text = "Tisch"
        Me.btnTischgestaltung.UseVisualStyleBackColor = False
        '
        'btnRaumgestaltung
        '
        Me.btnRaumgestaltung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnRaumgestaltung.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRaumgestaltung.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRaumgestaltung.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnRaumgestaltung.Location = New System.Drawing.Point(154, 661)
        Me.btnRaumgestaltung.Name = "btnRaumgestaltung"
        Me.btnRaumgestaltung.Size = New System.Drawing.Size(80, 35)
        Me.btnRaumgestaltung.TabIndex = 2
        Me.btnRaumgestaltung.Text = "Raum"
        Me.btnRaumgestaltung.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 3.75!)
        Me.TextBox1.Location = New System.Drawing.Point(6, 637)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(10, 13)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Visible = False
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.RestoreDirectory = True
        '
        'btnKartei
        '
        Me.btnKartei.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnKartei.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnKartei.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnKartei.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnKartei.Location = New System.Drawing.Point(344, 660)
        Me.btnKartei.Name = "btnKartei"
        Me.btnKartei.Size = New System.Drawing.Size(126, 35)
        Me.btnKartei.TabIndex = 4
        Me.btnKartei.Text = "Kartei"
        Me.btnKartei.UseVisualStyleBackColor = False
        '
        'btnZimmer
        '
        Me.btnZimmer.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnZimmer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZimmer.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZimmer.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnZimmer.Location = New System.Drawing.Point(245, 701)
        Me.btnZimmer.Name = "btnZimmer"
        Me.btnZimmer.Size = New System.Drawing.Size(92, 34)
        Me.btnZimmer.TabIndex = 6
        Me.btnZimmer.Text = "Zimmer"
        Me.btnZimmer.UseVisualStyleBackColor = False
        '
        'btnChip
        '
        Me.btnChip.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnChip.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChip.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChip.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnChip.Location = New System.Drawing.Point(245, 661)
        Me.btnChip.Name = "btnChip"
        Me.btnChip.Size = New System.Drawing.Size(92, 35)
        Me.btnChip.TabIndex = 3
        Me.btnChip.Text = "Re-Korr"
        Me.btnChip.UseVisualStyleBackColor = False
        '
        'btnFunktionen
        '
        Me.btnFunktionen.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnFunktionen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFunktionen.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFunktionen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnFunktionen.Location = New System.Drawing.Point(345, 702)
        Me.btnFunktionen.Name = "btnFunktionen"
        Me.btnFunktionen.Size = New System.Drawing.Size(127, 34)
        Me.btnFunktionen.TabIndex = 7
        Me.btnFunktionen.Text = "Funktionen"
        Me.btnFunktionen.UseVisualStyleBackColor = False
        '
        'btnZiffernblock
        '
        Me.btnZiffernblock.BackColor = System.Drawing.Color.Gold
        Me.btnZiffernblock.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnZiffernblock.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZiffernblock.ForeColor = System.Drawing.Color.Black
        Me.btnZiffernblock.Location = New System.Drawing.Point(816, 349)
        Me.btnZiffernblock.Name = "btnZiffernblock"
        Me.btnZiffernblock.Size = New System.Drawing.Size(181, 35)
        Me.btnZiffernblock.TabIndex = 11
        Me.btnZiffernblock.Text = "belegte Tische"
        Me.btnZiffernblock.UseVisualStyleBackColor = False
        Me.btnZiffernblock.Visible = False
        '
        'btnPseudotische
        '
        Me.btnPseudotische.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPseudotische.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnPseudotische.ForeColor = System.Drawing.Color.MistyRose
        Me.btnPseudotische.Location = New System.Drawing.Point(816, 349)
        Me.btnPseudotische.Name = "btnPseudotische"
        Me.btnPseudotische.Size = New System.Drawing.Size(107, 35)
        Me.btnPseudotische.TabIndex = 10
        Me.btnPseudotische.Text = "Pseudo"
        Me.btnPseudotische.Visible = False
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAbbrechen.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbbrechen.ForeColor = System.Drawing.Color.Plum
        Me.btnAbbrechen.Location = New System.Drawing.Point(477, 703)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(73, 34)
        Me.btnAbbrechen.TabIndex = 9
        Me.btnAbbrechen.Text = "R"
        Me.btnAbbrechen.Visible = False
        '
        'pnlNummernblock
        '
        Me.pnlNummernblock.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.pnlNummernblock.Controls.Add(Me.btnF)
        Me.pnlNummernblock.Controls.Add(Me.btnZ)
        Me.pnlNummernblock.Controls.Add(Me.btnK)
        Me.pnlNummernblock.Controls.Add(Me.GroupBox5)
        Me.pnlNummernblock.Controls.Add(Me.GroupBox4)
        Me.pnlNummernblock.Controls.Add(Me.btnS)
        Me.pnlNummernblock.Controls.Add(Me.btnC)
        Me.pnlNummernblock.Location = New System.Drawing.Point(12, 232)
        Me.pnlNummernblock.Name = "pnlNummernblock"
        Me.pnlNummernblock.Size = New System.Drawing.Size(128, 302)
        Me.pnlNummernblock.TabIndex = 25
        Me.pnlNummernblock.Visible = False
        '
        'btnF
        '
        Me.btnF.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnF.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnF.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.btnF.Location = New System.Drawing.Point(58, 27)
        Me.btnF.Name = "btnF"
        Me.btnF.Size = New System.Drawing.Size(68, 26)
        Me.btnF.TabIndex = 64
        Me.btnF.Text = "Funktionen"
        Me.btnF.UseVisualStyleBackColor = False
        '
        'btnZ
        '
        Me.btnZ.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnZ.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnZ.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.btnZ.Location = New System.Drawing.Point(2, 27)
        Me.btnZ.Name = "btnZ"
        Me.btnZ.Size = New System.Drawing.Size(56, 26)
        Me.btnZ.TabIndex = 63
        Me.btnZ.Text = "Zimmer"
        Me.btnZ.UseVisualStyleBackColor = False
        '
        'btnK
        '
        Me.btnK.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnK.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnK.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.btnK.Location = New System.Drawing.Point(58, 1)
        Me.btnK.Name = "btnK"
        Me.btnK.Size = New System.Drawing.Size(68, 26)
        Me.btnK.TabIndex = 62
        Me.btnK.Text = "Kartei"
        Me.btnK.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox5.Controls.Add(Me.btnbelTischez)
        Me.GroupBox5.Controls.Add(Me.btnbelTischev)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Gold
        Me.GroupBox5.Location = New System.Drawing.Point(2, 53)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(124, 46)
        Me.GroupBox5.TabIndex = 56
        Me.GroupBox5.TabStop = False
        '
        'btnbelTischez
        '
        Me.btnbelTischez.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnbelTischez.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnbelTischez.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnbelTischez.Location = New System.Drawing.Point(8, 13)
        Me.btnbelTischez.Name = "btnbelTischez"
        Me.btnbelTischez.Size = New System.Drawing.Size(50, 25)
        Me.btnbelTischez.TabIndex = 69
        Me.btnbelTischez.Text = "<<"
        Me.btnbelTischez.UseVisualStyleBackColor = False
        '
        'btnbelTischev
        '
        Me.btnbelTischev.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnbelTischev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnbelTischev.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnbelTischev.Location = New System.Drawing.Point(64, 13)
        Me.btnbelTischev.Name = "btnbelTischev"
        Me.btnbelTischev.Size = New System.Drawing.Size(50, 25)
        Me.btnbelTischev.TabIndex = 70
        Me.btnbelTischev.Text = ">>"
        Me.btnbelTischev.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox4.Controls.Add(Me.btnTE5)
        Me.GroupBox4.Controls.Add(Me.btnTEok)
        Me.GroupBox4.Controls.Add(Me.btnTE7)
        Me.GroupBox4.Controls.Add(Me.btnTE0)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.btnTEKomma)
        Me.GroupBox4.Controls.Add(Me.btnTEloeschen)
        Me.GroupBox4.Controls.Add(Me.btnTE1)
        Me.GroupBox4.Controls.Add(Me.txtTischeingabealt)
        Me.GroupBox4.Controls.Add(Me.btnTE2)
        Me.GroupBox4.Controls.Add(Me.btnTE9)
        Me.GroupBox4.Controls.Add(Me.btnTE3)
        Me.GroupBox4.Controls.Add(Me.btnTE8)
        Me.GroupBox4.Controls.Add(Me.btnTE4)
        Me.GroupBox4.Controls.Add(Me.btnTE6)
        Me.GroupBox4.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GroupBox4.ForeColor = System.Drawing.Color.MediumSpringGreen
        Me.GroupBox4.Location = New System.Drawing.Point(1, 102)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(124, 196)
        Me.GroupBox4.TabIndex = 55
        Me.GroupBox4.TabStop = False
        '
        'btnTE5
        '
        Me.btnTE5.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE5.Location = New System.Drawing.Point(46, 85)
        Me.btnTE5.Name = "btnTE5"
        Me.btnTE5.Size = New System.Drawing.Size(33, 25)
        Me.btnTE5.TabIndex = 47
        Me.btnTE5.Text = "5"
        Me.btnTE5.UseVisualStyleBackColor = False
        '
        'btnTEok
        '
        Me.btnTEok.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEok.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEok.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEok.Location = New System.Drawing.Point(12, 167)
        Me.btnTEok.Name = "btnTEok"
        Me.btnTEok.Size = New System.Drawing.Size(102, 25)
        Me.btnTEok.TabIndex = 39
        Me.btnTEok.Text = "OK"
        Me.btnTEok.UseVisualStyleBackColor = False
        '
        'btnTE7
        '
        Me.btnTE7.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE7.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnTE7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE7.Location = New System.Drawing.Point(12, 59)
        Me.btnTE7.Name = "btnTE7"
        Me.btnTE7.Size = New System.Drawing.Size(33, 25)
        Me.btnTE7.TabIndex = 49
        Me.btnTE7.Text = "7"
        Me.btnTE7.UseVisualStyleBackColor = False
        '
        'btnTE0
        '
        Me.btnTE0.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE0.Location = New System.Drawing.Point(46, 137)
        Me.btnTE0.Name = "btnTE0"
        Me.btnTE0.Size = New System.Drawing.Size(33, 25)
        Me.btnTE0.TabIndex = 41
        Me.btnTE0.Text = "0"
        Me.btnTE0.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.Label4.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Label4.Location = New System.Drawing.Point(12, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Tisch/Konto"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTEKomma
        '
        Me.btnTEKomma.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEKomma.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEKomma.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEKomma.Location = New System.Drawing.Point(80, 137)
        Me.btnTEKomma.Name = "btnTEKomma"
        Me.btnTEKomma.Size = New System.Drawing.Size(33, 25)
        Me.btnTEKomma.TabIndex = 42
        Me.btnTEKomma.Text = ","
        Me.btnTEKomma.UseVisualStyleBackColor = False
        '
        'btnTEloeschen
        '
        Me.btnTEloeschen.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEloeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEloeschen.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnTEloeschen.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEloeschen.Location = New System.Drawing.Point(80, 31)
        Me.btnTEloeschen.Name = "btnTEloeschen"
        Me.btnTEloeschen.Size = New System.Drawing.Size(33, 25)
        Me.btnTEloeschen.TabIndex = 52
        Me.btnTEloeschen.Text = "C"
        Me.btnTEloeschen.UseVisualStyleBackColor = False
        '
        'btnTE1
        '
        Me.btnTE1.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE1.Location = New System.Drawing.Point(12, 111)
        Me.btnTE1.Name = "btnTE1"
        Me.btnTE1.Size = New System.Drawing.Size(33, 25)
        Me.btnTE1.TabIndex = 43
        Me.btnTE1.Text = "1"
        Me.btnTE1.UseVisualStyleBackColor = False
        '
        'txtTischeingabealt
        '
        Me.txtTischeingabealt.Location = New System.Drawing.Point(12, 34)
        Me.txtTischeingabealt.MaxLength = 20
        Me.txtTischeingabealt.Name = "txtTischeingabealt"
        Me.txtTischeingabealt.Size = New System.Drawing.Size(65, 21)
        Me.txtTischeingabealt.TabIndex = 53
        Me.txtTischeingabealt.Text = "0,00"
        Me.txtTischeingabealt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnTE2
        '
        Me.btnTE2.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE2.Location = New System.Drawing.Point(46, 111)
        Me.btnTE2.Name = "btnTE2"
        Me.btnTE2.Size = New System.Drawing.Size(33, 25)
        Me.btnTE2.TabIndex = 44
        Me.btnTE2.Text = "2"
        Me.btnTE2.UseVisualStyleBackColor = False
        '
        'btnTE9
        '
        Me.btnTE9.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE9.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnTE9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE9.Location = New System.Drawing.Point(80, 59)
        Me.btnTE9.Name = "btnTE9"
        Me.btnTE9.Size = New System.Drawing.Size(33, 25)
        Me.btnTE9.TabIndex = 51
        Me.btnTE9.Text = "9"
        Me.btnTE9.UseVisualStyleBackColor = False
        '
        'btnTE3
        '
        Me.btnTE3.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE3.Location = New System.Drawing.Point(80, 111)
        Me.btnTE3.Name = "btnTE3"
        Me.btnTE3.Size = New System.Drawing.Size(33, 25)
        Me.btnTE3.TabIndex = 45
        Me.btnTE3.Text = "3"
        Me.btnTE3.UseVisualStyleBackColor = False
        '
        'btnTE8
        '
        Me.btnTE8.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE8.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnTE8.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE8.Location = New System.Drawing.Point(46, 59)
        Me.btnTE8.Name = "btnTE8"
        Me.btnTE8.Size = New System.Drawing.Size(33, 25)
        Me.btnTE8.TabIndex = 50
        Me.btnTE8.Text = "8"
        Me.btnTE8.UseVisualStyleBackColor = False
        '
        'btnTE4
        '
        Me.btnTE4.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE4.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE4.Location = New System.Drawing.Point(12, 85)
        Me.btnTE4.Name = "btnTE4"
        Me.btnTE4.Size = New System.Drawing.Size(33, 25)
        Me.btnTE4.TabIndex = 46
        Me.btnTE4.Text = "4"
        Me.btnTE4.UseVisualStyleBackColor = False
        '
        'btnTE6
        '
        Me.btnTE6.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTE6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTE6.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTE6.Location = New System.Drawing.Point(80, 85)
        Me.btnTE6.Name = "btnTE6"
        Me.btnTE6.Size = New System.Drawing.Size(33, 25)
        Me.btnTE6.TabIndex = 48
        Me.btnTE6.Text = "6"
        Me.btnTE6.UseVisualStyleBackColor = False
        '
        'btnS
        '
        Me.btnS.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnS.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnS.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.btnS.Location = New System.Drawing.Point(2, 1)
        Me.btnS.Name = "btnS"
        Me.btnS.Size = New System.Drawing.Size(56, 26)
        Me.btnS.TabIndex = 65
        Me.btnS.Text = "Drucken"
        Me.btnS.UseVisualStyleBackColor = False
        '
        'btnC
        '
        Me.btnC.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnC.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnC.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.btnC.Location = New System.Drawing.Point(2, 1)
        Me.btnC.Name = "btnC"
        Me.btnC.Size = New System.Drawing.Size(56, 26)
        Me.btnC.TabIndex = 61
        Me.btnC.Text = "Chip"
        Me.btnC.UseVisualStyleBackColor = False
        '
        'btnbelTischevor
        '
        Me.btnbelTischevor.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnbelTischevor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnbelTischevor.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnbelTischevor.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnbelTischevor.Location = New System.Drawing.Point(942, 303)
        Me.btnbelTischevor.Name = "btnbelTischevor"
        Me.btnbelTischevor.Size = New System.Drawing.Size(55, 44)
        Me.btnbelTischevor.TabIndex = 22
        Me.btnbelTischevor.Text = ">>"
        Me.btnbelTischevor.UseVisualStyleBackColor = False
        Me.btnbelTischevor.Visible = False
        '
        'btnbelTischezurueck
        '
        Me.btnbelTischezurueck.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnbelTischezurueck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnbelTischezurueck.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnbelTischezurueck.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnbelTischezurueck.Location = New System.Drawing.Point(818, 302)
        Me.btnbelTischezurueck.Name = "btnbelTischezurueck"
        Me.btnbelTischezurueck.Size = New System.Drawing.Size(55, 44)
        Me.btnbelTischezurueck.TabIndex = 21
        Me.btnbelTischezurueck.Text = "<<"
        Me.btnbelTischezurueck.UseVisualStyleBackColor = False
        Me.btnbelTischezurueck.Visible = False
        '
        'lstbPseudotische
        '
        Me.lstbPseudotische.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.lstbPseudotische.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstbPseudotische.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.lstbPseudotische.ItemHeight = 17
        Me.lstbPseudotische.Location = New System.Drawing.Point(170, 8)
        Me.lstbPseudotische.Name = "lstbPseudotische"
        Me.lstbPseudotische.ScrollAlwaysVisible = True
        Me.lstbPseudotische.Size = New System.Drawing.Size(128, 308)
        Me.lstbPseudotische.TabIndex = 26
        Me.lstbPseudotische.Visible = False
        '
        'btnHauptraum
        '
        Me.btnHauptraum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHauptraum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHauptraum.ForeColor = System.Drawing.Color.Lime
        Me.btnHauptraum.Location = New System.Drawing.Point(3, 203)
        Me.btnHauptraum.Name = "btnHauptraum"
        Me.btnHauptraum.Size = New System.Drawing.Size(55, 44)
        Me.btnHauptraum.TabIndex = 27
        Me.btnHauptraum.Text = "Raum"
        Me.btnHauptraum.Visible = False
        '
        'btnZizuaufheben
        '
        Me.btnZizuaufheben.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZizuaufheben.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZizuaufheben.ForeColor = System.Drawing.Color.DarkGoldenrod
        Me.btnZizuaufheben.Location = New System.Drawing.Point(694, 702)
        Me.btnZizuaufheben.Name = "btnZizuaufheben"
        Me.btnZizuaufheben.Size = New System.Drawing.Size(104, 35)
        Me.btnZizuaufheben.TabIndex = 31
        Me.btnZizuaufheben.Text = "TI-ZI"
        '
        'btnZizu
        '
        Me.btnZizu.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnZizu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZizu.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZizu.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnZizu.Location = New System.Drawing.Point(694, 662)
        Me.btnZizu.Name = "btnZizu"
        Me.btnZizu.Size = New System.Drawing.Size(104, 35)
        Me.btnZizu.TabIndex = 30
        Me.btnZizu.Text = "ZI-TI"
        Me.btnZizu.UseVisualStyleBackColor = False
        '
        'lstbZimmerzuordnung
        '
        Me.lstbZimmerzuordnung.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lstbZimmerzuordnung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstbZimmerzuordnung.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.lstbZimmerzuordnung.ItemHeight = 17
        Me.lstbZimmerzuordnung.Location = New System.Drawing.Point(170, 8)
        Me.lstbZimmerzuordnung.Name = "lstbZimmerzuordnung"
        Me.lstbZimmerzuordnung.ScrollAlwaysVisible = True
        Me.lstbZimmerzuordnung.Size = New System.Drawing.Size(128, 308)
        Me.lstbZimmerzuordnung.TabIndex = 32
        Me.lstbZimmerzuordnung.Visible = False
        '
        'btnSgzu
        '
        Me.btnSgzu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSgzu.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSgzu.ForeColor = System.Drawing.Color.Moccasin
        Me.btnSgzu.Location = New System.Drawing.Point(694, 661)
        Me.btnSgzu.Name = "btnSgzu"
        Me.btnSgzu.Size = New System.Drawing.Size(104, 35)
        Me.btnSgzu.TabIndex = 34
        Me.btnSgzu.Text = "SG-TI"
        '
        'btnScreenshot
        '
        Me.btnScreenshot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScreenshot.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScreenshot.ForeColor = System.Drawing.Color.DarkGoldenrod
        Me.btnScreenshot.Location = New System.Drawing.Point(45, 701)
        Me.btnScreenshot.Name = "btnScreenshot"
        Me.btnScreenshot.Size = New System.Drawing.Size(102, 35)
        Me.btnScreenshot.TabIndex = 35
        Me.btnScreenshot.Text = "Drucken"
        Me.btnScreenshot.Visible = False
        '
        'lblBedienerbel
        '
        Me.lblBedienerbel.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblBedienerbel.ForeColor = System.Drawing.Color.Lime
        Me.lblBedienerbel.Location = New System.Drawing.Point(583, 48)
        Me.lblBedienerbel.Name = "lblBedienerbel"
        Me.lblBedienerbel.Size = New System.Drawing.Size(104, 20)
        Me.lblBedienerbel.TabIndex = 36
        Me.lblBedienerbel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblBedienerbel.Visible = False
        '
        'btnTENC
        '
        Me.btnTENC.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTENC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTENC.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTENC.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTENC.Location = New System.Drawing.Point(126, 4)
        Me.btnTENC.Name = "btnTENC"
        Me.btnTENC.Size = New System.Drawing.Size(55, 44)
        Me.btnTENC.TabIndex = 66
        Me.btnTENC.Text = "C"
        Me.btnTENC.UseVisualStyleBackColor = False
        '
        'txtTischeingabe
        '
        Me.txtTischeingabe.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTischeingabe.Location = New System.Drawing.Point(3, 6)
        Me.txtTischeingabe.MaxLength = 20
        Me.txtTischeingabe.Name = "txtTischeingabe"
        Me.txtTischeingabe.Size = New System.Drawing.Size(117, 32)
        Me.txtTischeingabe.TabIndex = 67
        Me.txtTischeingabe.Text = "0,00"
        Me.txtTischeingabe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnTEN9
        '
        Me.btnTEN9.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN9.Location = New System.Drawing.Point(126, 56)
        Me.btnTEN9.Name = "btnTEN9"
        Me.btnTEN9.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN9.TabIndex = 65
        Me.btnTEN9.Text = "9"
        Me.btnTEN9.UseVisualStyleBackColor = False
        '
        'btnTEN8
        '
        Me.btnTEN8.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN8.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN8.Location = New System.Drawing.Point(65, 56)
        Me.btnTEN8.Name = "btnTEN8"
        Me.btnTEN8.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN8.TabIndex = 64
        Me.btnTEN8.Text = "8"
        Me.btnTEN8.UseVisualStyleBackColor = False
        '
        'btnTEN6
        '
        Me.btnTEN6.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN6.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN6.Location = New System.Drawing.Point(126, 107)
        Me.btnTEN6.Name = "btnTEN6"
        Me.btnTEN6.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN6.TabIndex = 62
        Me.btnTEN6.Text = "6"
        Me.btnTEN6.UseVisualStyleBackColor = False
        '
        'btnTEN5
        '
        Me.btnTEN5.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN5.Location = New System.Drawing.Point(64, 106)
        Me.btnTEN5.Name = "btnTEN5"
        Me.btnTEN5.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN5.TabIndex = 61
        Me.btnTEN5.Text = "5"
        Me.btnTEN5.UseVisualStyleBackColor = False
        '
        'btnTEN4
        '
        Me.btnTEN4.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN4.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN4.Location = New System.Drawing.Point(3, 106)
        Me.btnTEN4.Name = "btnTEN4"
        Me.btnTEN4.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN4.TabIndex = 60
        Me.btnTEN4.Text = "4"
        Me.btnTEN4.UseVisualStyleBackColor = False
        '
        'btnTEN3
        '
        Me.btnTEN3.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN3.Location = New System.Drawing.Point(126, 157)
        Me.btnTEN3.Name = "btnTEN3"
        Me.btnTEN3.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN3.TabIndex = 59
        Me.btnTEN3.Text = "3"
        Me.btnTEN3.UseVisualStyleBackColor = False
        '
        'btnTEN2
        '
        Me.btnTEN2.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN2.Location = New System.Drawing.Point(65, 157)
        Me.btnTEN2.Name = "btnTEN2"
        Me.btnTEN2.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN2.TabIndex = 58
        Me.btnTEN2.Text = "2"
        Me.btnTEN2.UseVisualStyleBackColor = False
        '
        'btnTEN1
        '
        Me.btnTEN1.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN1.Location = New System.Drawing.Point(3, 157)
        Me.btnTEN1.Name = "btnTEN1"
        Me.btnTEN1.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN1.TabIndex = 57
        Me.btnTEN1.Text = "1"
        Me.btnTEN1.UseVisualStyleBackColor = False
        '
        'btnTENK
        '
        Me.btnTENK.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTENK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTENK.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTENK.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTENK.Location = New System.Drawing.Point(126, 203)
        Me.btnTENK.Name = "btnTENK"
        Me.btnTENK.Size = New System.Drawing.Size(55, 44)
        Me.btnTENK.TabIndex = 56
        Me.btnTENK.Text = ","
        Me.btnTENK.UseVisualStyleBackColor = False
        '
        'btnTEN0
        '
        Me.btnTEN0.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN0.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN0.Location = New System.Drawing.Point(66, 203)
        Me.btnTEN0.Name = "btnTEN0"
        Me.btnTEN0.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN0.TabIndex = 55
        Me.btnTEN0.Text = "0"
        Me.btnTEN0.UseVisualStyleBackColor = False
        '
        'btnTEN7
        '
        Me.btnTEN7.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTEN7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTEN7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTEN7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTEN7.Location = New System.Drawing.Point(3, 56)
        Me.btnTEN7.Name = "btnTEN7"
        Me.btnTEN7.Size = New System.Drawing.Size(55, 44)
        Me.btnTEN7.TabIndex = 63
        Me.btnTEN7.Text = "7"
        Me.btnTEN7.UseVisualStyleBackColor = False
        '
        'btnTENOK
        '
        Me.btnTENOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnTENOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTENOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTENOK.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTENOK.Location = New System.Drawing.Point(2, 250)
        Me.btnTENOK.Name = "btnTENOK"
        Me.btnTENOK.Size = New System.Drawing.Size(179, 44)
        Me.btnTENOK.TabIndex = 54
        Me.btnTENOK.Text = "OK"
        Me.btnTENOK.UseVisualStyleBackColor = False
        '
        'pnlTEeingabe
        '
        Me.pnlTEeingabe.BackColor = System.Drawing.Color.CornflowerBlue
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN9)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN5)
        Me.pnlTEeingabe.Controls.Add(Me.btnTENOK)
        Me.pnlTEeingabe.Controls.Add(Me.btnTENK)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN0)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN3)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN2)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN1)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN6)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN4)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN8)
        Me.pnlTEeingabe.Controls.Add(Me.btnTEN7)
        Me.pnlTEeingabe.Controls.Add(Me.btnTENC)
        Me.pnlTEeingabe.Controls.Add(Me.txtTischeingabe)
        Me.pnlTEeingabe.Controls.Add(Me.btnHauptraum)
        Me.pnlTEeingabe.Location = New System.Drawing.Point(816, 389)
        Me.pnlTEeingabe.Name = "pnlTEeingabe"
        Me.pnlTEeingabe.Size = New System.Drawing.Size(183, 297)
        Me.pnlTEeingabe.TabIndex = 68
        '
        'txtbAusgabe
        '
        Me.txtbAusgabe.AcceptsReturn = True
        Me.txtbAusgabe.AcceptsTab = True
        Me.txtbAusgabe.AllowDrop = True
        Me.txtbAusgabe.Location = New System.Drawing.Point(8, 8)
        Me.txtbAusgabe.Multiline = True
        Me.txtbAusgabe.Name = "txtbAusgabe"
        Me.txtbAusgabe.Size = New System.Drawing.Size(156, 131)
        Me.txtbAusgabe.TabIndex = 70
        Me.txtbAusgabe.Visible = False
        '
        'btnInfo
        '
        Me.btnInfo.BackColor = System.Drawing.Color.SteelBlue
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInfo.ForeColor = System.Drawing.Color.White
        Me.btnInfo.Location = New System.Drawing.Point(22, 174)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(104, 35)
        Me.btnInfo.TabIndex = 73
        Me.btnInfo.Text = "Gastinfo"
        Me.btnInfo.UseVisualStyleBackColor = False
        Me.btnInfo.Visible = False
        '
        'timerBelegteTische
        '
        Me.timerBelegteTische.Interval = 1000
        '
        'btnBonst
        '
        Me.btnBonst.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnBonst.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBonst.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBonst.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBonst.Location = New System.Drawing.Point(477, 661)
        Me.btnBonst.Name = "btnBonst"
        Me.btnBonst.Size = New System.Drawing.Size(72, 35)
        Me.btnBonst.TabIndex = 74
        Me.btnBonst.Text = "B-ST"
        Me.btnBonst.UseVisualStyleBackColor = False
        '
        'lblBonst
        '
        Me.lblBonst.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.lblBonst.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblBonst.Location = New System.Drawing.Point(242, 613)
        Me.lblBonst.Name = "lblBonst"
        Me.lblBonst.Size = New System.Drawing.Size(114, 20)
        Me.lblBonst.TabIndex = 75
        Me.lblBonst.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnName
        '
        Me.btnName.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnName.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnName.Location = New System.Drawing.Point(477, 702)
        Me.btnName.Name = "btnName"
        Me.btnName.Size = New System.Drawing.Size(73, 34)
        Me.btnName.TabIndex = 76
        Me.btnName.Text = "Name"
        Me.btnName.UseVisualStyleBackColor = False
        '
        'chkTiBedG
        '
        Me.chkTiBedG.AutoSize = True
        Me.chkTiBedG.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTiBedG.ForeColor = System.Drawing.Color.MidnightBlue
        Me.chkTiBedG.Location = New System.Drawing.Point(45, 637)
        Me.chkTiBedG.Name = "chkTiBedG"
        Me.chkTiBedG.Size = New System.Drawing.Size(167, 22)
        Me.chkTiBedG.TabIndex = 77
        Me.chkTiBedG.Text = "nur eigene anzeigen"
        Me.chkTiBedG.UseVisualStyleBackColor = True
        Me.chkTiBedG.Visible = False
        '
        'tmTw
        '
        Me.tmTw.Interval = 1000
        '
        'lblUhrz
        '
        Me.lblUhrz.AutoSize = True
        Me.lblUhrz.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUhrz.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblUhrz.Location = New System.Drawing.Point(243, 637)
        Me.lblUhrz.Name = "lblUhrz"
        Me.lblUhrz.Size = New System.Drawing.Size(39, 18)
        Me.lblUhrz.TabIndex = 78
        Me.lblUhrz.Text = "Uhrz"
        '
        'Timer1
        '
        Me.Timer1.Interval = 2500
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.BackColor = System.Drawing.Color.PeachPuff
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'btnRInfo
        '
        Me.btnRInfo.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnRInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRInfo.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRInfo.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnRInfo.Location = New System.Drawing.Point(6, 701)
        Me.btnRInfo.Name = "btnRInfo"
        Me.btnRInfo.Size = New System.Drawing.Size(66, 35)
        Me.btnRInfo.TabIndex = 79
        Me.btnRInfo.Text = "Info"
        Me.btnRInfo.UseVisualStyleBackColor = False
        Me.btnRInfo.Visible = False
        '
        'btnReservierung
        '
        Me.btnReservierung.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnReservierung.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReservierung.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReservierung.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnReservierung.Location = New System.Drawing.Point(6, 662)
        Me.btnReservierung.Name = "btnReservierung"
        Me.btnReservierung.Size = New System.Drawing.Size(143, 35)
        Me.btnReservierung.TabIndex = 80
        Me.btnReservierung.Text = "Reservierung"
        Me.btnReservierung.UseVisualStyleBackColor = False
        Me.btnReservierung.Visible = False
        '
        'ListViewBons
        '
        Me.ListViewBons.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ListViewBons.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListViewBons.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewBons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewBons.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListViewBons.Location = New System.Drawing.Point(0, 0)
        Me.ListViewBons.MultiSelect = False
        Me.ListViewBons.Name = "ListViewBons"
        Me.ListViewBons.Size = New System.Drawing.Size(454, 48)
        Me.ListViewBons.TabIndex = 82
        Me.ListViewBons.Tag = "N"
        Me.ListViewBons.UseCompatibleStateImageBehavior = False
        Me.ListViewBons.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Bonierungen der letzten halben Stunde"
        Me.ColumnHeader1.Width = 372
        '
        'pnListView
        '
        Me.pnListView.Controls.Add(Me.ListViewBons)
        Me.pnListView.Location = New System.Drawing.Point(344, 607)
        Me.pnListView.Name = "pnListView"
        Me.pnListView.Size = New System.Drawing.Size(454, 48)
        Me.pnListView.TabIndex = 83
        '
        'btnTischkopieren
        '
        Me.btnTischkopieren.BackColor = System.Drawing.Color.AntiqueWhite
        Me.btnTischkopieren.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTischkopieren.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTischkopieren.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnTischkopieren.Location = New System.Drawing.Point(120, 158)
        Me.btnTischkopieren.Name = "btnTischkopieren"
        Me.btnTischkopieren.Size = New System.Drawing.Size(81, 40)
        Me.btnTischkopieren.TabIndex = 28
        Me.btnTischkopieren.Text = "kopieren"
        Me.btnTischkopieren.UseVisualStyleBackColor = False
        Me.btnTischkopieren.Visible = False
        '
        'btnOrdercard
        '
        Me.btnOrdercard.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnOrdercard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOrdercard.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOrdercard.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnOrdercard.Location = New System.Drawing.Point(694, 702)
        Me.btnOrdercard.Name = "btnOrdercard"
        Me.btnOrdercard.Size = New System.Drawing.Size(104, 34)
        Me.btnOrdercard.TabIndex = 84
        Me.btnOrdercard.Text = "OC"
        Me.btnOrdercard.UseVisualStyleBackColor = False
        '
        'btnSofortRes
        '
        Me.btnSofortRes.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnSofortRes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSofortRes.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSofortRes.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.btnSofortRes.Location = New System.Drawing.Point(73, 701)
        Me.btnSofortRes.Name = "btnSofortRes"
        Me.btnSofortRes.Size = New System.Drawing.Size(75, 35)
        Me.btnSofortRes.TabIndex = 85
        Me.btnSofortRes.Text = "S-Res"
        Me.btnSofortRes.UseVisualStyleBackColor = False
        Me.btnSofortRes.Visible = False
        '
        'dtpRes
        '
        Me.dtpRes.CalendarFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpRes.CalendarMonthBackground = System.Drawing.SystemColors.InactiveCaption
        Me.dtpRes.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.dtpRes.Location = New System.Drawing.Point(5, 610)
        Me.dtpRes.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtpRes.Name = "dtpRes"
        Me.dtpRes.Size = New System.Drawing.Size(277, 26)
        Me.dtpRes.TabIndex = 86
        '
        'btnLock
        '
        Me.btnLock.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnLock.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnLock.Location = New System.Drawing.Point(694, 660)
        Me.btnLock.Name = "btnLock"
        Me.btnLock.Size = New System.Drawing.Size(116, 78)
        Me.btnLock.TabIndex = 87
        Me.btnLock.Text = "LOCK"
        Me.btnLock.UseVisualStyleBackColor = False
        Me.btnLock.Visible = False
        '
        'frmTischplanPVSW
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(10, 22)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.btnLock)
        Me.Controls.Add(Me.dtpRes)
        Me.Controls.Add(Me.btnSofortRes)
        Me.Controls.Add(Me.btnOrdercard)
        Me.Controls.Add(Me.pnListView)
        Me.Controls.Add(Me.btnReservierung)
        Me.Controls.Add(Me.btnRInfo)
        Me.Controls.Add(Me.pnlTisch)
        Me.Controls.Add(Me.lblUhrz)
        Me.Controls.Add(Me.chkTiBedG)
        Me.Controls.Add(Me.btnName)
        Me.Controls.Add(Me.lstbZimmerzuordnung)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.txtbAusgabe)
        Me.Controls.Add(Me.pnlRaum)
        Me.Controls.Add(Me.pnlNummernblock)
        Me.Controls.Add(Me.btnZiffernblock)
        Me.Controls.Add(Me.btnZizuaufheben)
        Me.Controls.Add(Me.lstbPseudotische)
        Me.Controls.Add(Me.btnPseudotische)
        Me.Controls.Add(Me.btnZimmer)
        Me.Controls.Add(Me.lblBediener)
        Me.Controls.Add(Me.btnKommatische)
        Me.Controls.Add(Me.btnAufheben)
        Me.Controls.Add(Me.btnBeenden)
        Me.Controls.Add(Me.btnVerschieben)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnKartei)
        Me.Controls.Add(Me.btnFunktionen)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnScreenshot)
        Me.Controls.Add(Me.btnChip)
        Me.Controls.Add(Me.lblBedienerbel)
        Me.Controls.Add(Me.btnbelTischezurueck)
        Me.Controls.Add(Me.btnbelTischevor)
        Me.Controls.Add(Me.btnZizu)
        Me.Controls.Add(Me.btnSgzu)
        Me.Controls.Add(Me.btnRaumgestaltung)
        Me.Controls.Add(Me.btnTischgestaltung)
        Me.Controls.Add(Me.lblBonst)
        Me.Controls.Add(Me.btnBonst)
        Me.Controls.Add(Me.pnlTEeingabe)
        Me.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTischplanPVSW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = """N"""
        Me.pnlRaum.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlTisch.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.pnlNummernblock.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnlTEeingabe.ResumeLayout(False)
        Me.pnlTEeingabe.PerformLayout()
        Me.pnListView.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
