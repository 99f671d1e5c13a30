''' <summary>
''' Message box with a system icon and either one OK button or Ja/Nein buttons, sized to its text.
''' Only the parameterised constructor sets the fields that Load and Paint read.
''' </summary>
Public Class frmMessagebox
    Dim labelText, frmBezeichnung As String
    Dim sysIcon, anzahlButtons As Integer
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Load still overwrites btnJa with "Ok" when only one button is used.
    ''' </summary>
    Public Sub InitializeText()
        btnJa.Text = clsTransTischplan.clsTrans.TransText(1062)              'Ja
        btnNein.Text = clsTransTischplan.clsTrans.TransText(1063)            'Nein
    End Sub
    ''' <summary>
    ''' anzButtons 1 gives a single OK button and any other value gives Ja and Nein. msgboxIcon 1 to
    ''' 5 picks the icon and any other value draws Warning.
    ''' </summary>
    Public Sub New(ByVal lblText As String, ByVal frmBez As String, ByVal msgboxIcon As Integer, ByVal anzButtons As Integer)

        labelText = lblText
        frmBezeichnung = frmBez
        sysIcon = msgboxIcon
        anzahlButtons = anzButtons
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' This replaces the base class style. 0x200 is CS_NOCLOSE, which disables the close
            ' box so the dialog ends through a button; 0x8 is CS_DBLCLKS.
            cp.ClassStyle = &H208
            Return cp
        End Get
    End Property
    Private Sub frmMessagebox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The font is chosen before the text is set, so the measured label width below reflects
        ' it: over 165 characters gives 8 pt, 146 to 165 gives 10 pt, otherwise 12 pt.
        If labelText.Length > 145 Then                                                              'Wenn es ein sehr langer Nachrichtentext ist, wähle man kleinere Schriftart
            If labelText.Length > 165 Then                                                          'Gänzlich kleine Schrift
                Dim schriftgroesse As Single = 8
                Label1.Font = New Font(Label1.Font.Name, schriftgroesse)
            Else
                Dim schriftgroesse As Single = 10                                                    'Normale Größe beim Großteil der Texte, leicht zu lesen
                Label1.Font = New Font(Label1.Font.Name, schriftgroesse)
            End If
        Else
            Dim schriftgroesse As Single = 12
            Label1.Font = New Font(Label1.Font.Name, schriftgroesse)
        End If

        ' Label1 is AutoSize, so its Width after this line is the measured text width.
        Label1.Text = labelText                                                                     'Label mit TExt füllen
        Me.Text = frmBezeichnung
        ' A label 420 px wide makes the form 520 px wide.
        If Label1.Width >= 300 Then                                                                 'Falls es ein sehr langes Nachrichtenfeld enthält, so vergrößere Breite der Messagebox und
            Me.Width = (Label1.Width + 100)                                                         'Breite der Messagebox passende Größe, relativ zum verwendeten Label1 zuweisen.
            btnNein.Left += 20                                                                       'Buttons Ja und NEIN verschieben damit Buttons auch richtig zentriert liegen
        End If
        If anzahlButtons = 1 Then
            btnNein.Visible = False
            ' With a form width of 400 and a button width of 120, Left is 140.
            btnJa.Left = CInt(Me.Width / 2) - CInt(btnJa.Width / 2)                                     'Ja Button zentrieren
            btnJa.Text = "Ok"                                                                           'Ja ist dann ok.
        Else
            ' The free width is split into three equal gaps. With a width of 400 and buttons of
            ' 120 and 128, 152 px are free, so each gap is 51, Ja starts at 51 and Nein at 222.
            Dim btnWidth As Integer = Me.Width - (btnJa.Width + (btnNein.Width))    'Breite der Form - die Breite der Buttons
            Dim teileBreite As Integer = CInt(btnWidth / 3)                         'Dies durch 3 teilen, es sind 3 btn Breiten frei --> links, rechts, in der mitte
            btnJa.Left = teileBreite                                                'Linken Abstand vom Button Ja festlegen
            btnNein.Left = (2 * teileBreite) + btnJa.Width                          'Linken Abstand vom Nein Button festlegen
        End If
        ' Only the horizontal position is recomputed, against the primary screen's working area.
        Me.Left = CInt((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2)      'Form zentrieren
    End Sub

    ''' <summary>
    ''' The icon is redrawn on every paint at 14,32, left of the label at x 64.
    ''' </summary>
    Private Sub frmMessagebox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'Ikone anhand der mitgegebenen Variable anzeigen laut Tabelle
        If sysIcon = 1 Then                                                                  'Ikone Application anzeigen
            e.Graphics.DrawIcon(SystemIcons.Application, 14, 32)
        ElseIf sysIcon = 2 Then                                                              'Ikone Error anzeigen
            e.Graphics.DrawIcon(SystemIcons.Error, 14, 32)
        ElseIf sysIcon = 3 Then                                                              'Ikone Exclamation anzeige
            e.Graphics.DrawIcon(SystemIcons.Exclamation, 14, 32)
        ElseIf sysIcon = 4 Then                                                              'Ikone Information anzeigen
            e.Graphics.DrawIcon(SystemIcons.Information, 14, 32)
        ElseIf sysIcon = 5 Then                                                              'Ikone Question anzeigen
            e.Graphics.DrawIcon(SystemIcons.Question, 14, 32)
        Else                                                                                 'Ikone Warning anzeigen
            e.Graphics.DrawIcon(SystemIcons.Warning, 14, 32)
        End If
    End Sub
End Class
