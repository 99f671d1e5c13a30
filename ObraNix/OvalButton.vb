' Owner-drawn WinForms control that paints a gradient-filled ellipse or a possibly rotated
' rectangle with centred text, and turns mouse clicks on it into actions on the shared
' frmTischplanPVSW.Tischplan form, depending on which of that form's mode flags is set. The
' constructors fix the colours, the shape (oButtonAussehen = 1 for an ellipse) and the size.
' Through OB_rechteck_berechnen they also compute the bounding box and the offsets a1, a2, b1 and
' b2 that Paint later uses to place a rotated rectangle. MouseDown saves the original colours,
' highlights the button and dispatches on the mode flags; MouseMove drags or resizes from the grab
' point it stored; MouseUp clamps and saves the position or size, restores the colours and, when
' no mode is active, passes the table number on and closes the form. Paint renders into a back
' buffer and sets the control Region to the drawn shape, while ReCreateBrushes keeps the three
' brushes in step with the colours, the size and the enabled state.
Option Strict Off
Option Explicit On
''' <summary>
''' The shadowed width, height and Enabled keep their values in xWidth, xHeight and xEnabled. Paint,
''' Resize and the brushes read those fields, and Resize forces the base size back to them, so size
''' changes have to go through the shadowed properties or the constructors.
''' </summary>
Public Class OvalButton

    ''' <summary>
    ''' Default instance: text taken from the shared counter, a gradient from Color.Magenta to
    ''' Color.Blue at 45 degrees, and an 80 by 35 box. oButtonAussehen and aktWinkel stay 0, so
    ''' Paint takes the unrotated rectangle branch, not the ellipse.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' counter is Shared, so every construction through either constructor raises it; the n-th
        ' button built in the process gets the default text "OvalButton" followed by n, for
        ' example "OvalButton3" for the third.
        counter += 1
        xtext = "OvalButton" & counter

        xStartColor = Color.Magenta
        xEndColor = Color.Blue
        xColorAngle = 45
        xWidth = 80
        xHeight = 35

        Dim r1 As Rectangle
        Dim oppForeColor As Color
        ' Inverts each RGB channel of the start colour for the solid focus brush: Color.Magenta
        ' (255, 0, 255) gives (0, 255, 0). ReCreateBrushes replaces this brush with a reversed
        ' gradient whenever the two colours have different Names.
        oppForeColor = Color.FromArgb(255, 255 - xStartColor.R, 255 - xStartColor.G, 255 - xStartColor.B)
        FocusBrush = New SolidBrush(oppForeColor)
        TextBrush = New SolidBrush(ForeColor)
        ' width and height here are the shadowed properties and return xWidth and xHeight, which
        ' were set just above, so the gradient spans the logical 80 by 35 box. All three brushes
        ' exist before InitializeComponent runs, so a Resize or Paint raised during that call
        ' finds ButtonBrush and TextBrush in place.
        r1 = New Rectangle(0, 0, width, height)
        ButtonBrush = New System.Drawing.Drawing2D.LinearGradientBrush(r1, xStartColor, xEndColor, xColorAngle)
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'Get rid of anoying default picturebox (Well . . . . .)
        PictureBox1.Visible = False

        ' With UserPaint and AllPaintingInWmPaint the control draws everything itself in Paint,
        ' with no separate background erase, and DoubleBuffer has the framework buffer that
        ' drawing. Paint also builds its own back_buffer bitmap on top of this.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' ButtonAussehen = 1 makes an ellipse sized directly from the arguments. Any other value makes
    ''' a rectangle whose unrotated size is kept in Owidth and Oheight, while xWidth and xHeight
    ''' become its rotated bounding box. Note that the height parameter comes before the width
    ''' parameter.
    ''' </summary>
    Public Sub New(ByVal StartFarbe As System.Drawing.Color, ByVal EndFarbe As System.Drawing.Color, ByVal Farbangle As Integer, ByVal ButtonHeight As Integer, ByVal ButtonWidth As Integer, ByVal ButtonAussehen As Integer, Optional ByVal aktuellerWinkel As Integer = 0)
        MyBase.New()

        counter += 1
        ' aktuellerWinkel is stored first, but in the rectangle branch OB_rechteck_berechnen
        ' overwrites aktWinkel with clsRotieren.rotWinkel, so there the shared angle is the one
        ' that stays in effect. For ellipses the parameter value is kept.
        Owinkel = aktuellerWinkel
        xtext = "OvalButton" & counter

        xStartColor = StartFarbe
        xEndColor = EndFarbe
        xColorAngle = Farbangle
        If ButtonAussehen = 1 Then
            xWidth = ButtonWidth
            xHeight = ButtonHeight
        Else
            Owidth = ButtonWidth
            Oheight = ButtonHeight

            ' Sets xWidth, xHeight and the offsets a1, a2, b1 and b2. It must run before r1 below
            ' is built, because r1 reads width and height, which return the bounding box computed
            ' here.
            OB_rechteck_berechnen(ButtonWidth, ButtonHeight)

        End If
        ' Read by Paint, Resize, MouseDown and MouseMove. Only the value 1 selects ellipse
        ' drawing; every other value is drawn as a rectangle.
        oButtonAussehen = ButtonAussehen
        Dim r1 As Rectangle
        Dim oppForeColor As Color
        oppForeColor = Color.FromArgb(255, 255 - xStartColor.R, 255 - xStartColor.G, 255 - xStartColor.B)
        FocusBrush = New SolidBrush(oppForeColor)
        TextBrush = New SolidBrush(ForeColor)
        ' The gradient rectangle is the bounding box, not Owidth by Oheight, so for a rotated
        ' rectangle the gradient spans the whole box and the turned shape shows only its own part
        ' of it.
        r1 = New Rectangle(0, 0, width, height)
        ButtonBrush = New System.Drawing.Drawing2D.LinearGradientBrush(r1, xStartColor, xEndColor, xColorAngle)
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        PictureBox1.Visible = False
    End Sub
    ''' <summary>
    ''' Computes the axis-aligned box around an xw1 by xw2 rectangle turned by aktWinkel degrees. a1
    ''' and b1 are the vertical and horizontal extents of the width side, and a2 and b2 are the
    ''' horizontal and vertical extents of the height side. Worked example, 80 by 35 at 30 degrees:
    ''' a1 = 40, b1 = 69.28 raised to 70, a2 = 18 and b2 = 31, giving xWidth = 18 + 70 = 88 and
    ''' xHeight = 40 + 31 = 71.
    ''' </summary>
    Private Sub OB_rechteck_berechnen(ByVal xw1 As Integer, ByVal xw2 As Integer)
        Dim an1, an2, wi1 As Double
        ' The angle comes from the shared clsRotieren.rotWinkel, not from a parameter. It is kept
        ' in aktWinkel, which Paint uses to choose its drawing branch.
        aktWinkel = clsRotieren.rotWinkel
        wi1 = aktWinkel * Math.PI / 180.0#
        ' At 0 and 180 degrees the box is the rectangle itself, and at 90 degrees its sides swap.
        ' These cases return before a1, a2, b1 and b2 are touched, which matches Paint reading a2
        ' and b2 only for other angles.
        If aktWinkel = 0 Or aktWinkel = 180 Then
            xWidth = xw1
            xHeight = xw2
            Exit Sub
        Else
            If aktWinkel = 90 Then
                xWidth = xw2
                xHeight = xw1
                Exit Sub
            End If
        End If

        ' wi1 is in radians. an1 keeps the unrounded projection for the Pythagoras step below, so
        ' the rounding applied to a1 does not leak into b1.
        a1 = xw1 * Math.Sin(wi1)
        an1 = a1
        ' CInt rounds to the nearest integer (halves to even), so the difference lies between -0.5
        ' and 0.5. A positive excess under 0.05 is dropped, and every other fraction ends at the
        ' next integer up: 69.28 gives 69 + 1 = 70, 69.7 gives CInt 70 directly because the
        ' difference is negative, and 69.03 gives 69. The effect is a ceiling that tolerates a
        ' small floating-point excess.
        If a1 - CInt(a1) <> 0 Then
            If (a1 - CInt(a1) < 0.05) Then
                a1 = CInt(a1)
            Else
                a1 = CInt(a1) + 1
            End If
        End If

        ' sqrt(xw1² − (xw1·sinθ)²) equals xw1·|cosθ|, so b1 is the horizontal extent of the width
        ' side and stays non-negative for angles past 90 degrees. For 80 at 30 degrees it is
        ' sqrt(6400 − 1600) ≈ 69.28.
        b1 = xw1 ^ 2 - an1 ^ 2
        b1 = Math.Sqrt(b1)
        If b1 - CInt(b1) <> 0 Then
            If (b1 - CInt(b1) < 0.05) Then
                b1 = CInt(b1)
            Else
                b1 = CInt(b1) + 1
            End If
        End If

        ' Same projection for the height side: 35 at 30 degrees gives 17.5, which CInt rounds to
        ' 18; the difference of -0.5 is below 0.05, so 18 is kept.
        a2 = xw2 * Math.Sin(wi1)
        an2 = a2
        If a2 - CInt(a2) <> 0 Then
            If (a2 - CInt(a2) < 0.05) Then
                a2 = CInt(a2)
            Else
                a2 = CInt(a2) + 1
            End If
        End If

        ' b2 is xw2·|cosθ|, the vertical extent of the height side. For 35 at 30 degrees it is
        ' sqrt(1225 − 306.25) ≈ 30.31, which the rounding turns into 31.
        b2 = xw2 ^ 2 - an2 ^ 2
        b2 = Math.Sqrt(b2)
        If b2 - CInt(b2) <> 0 Then
            If (b2 - CInt(b2) < 0.05) Then
                b2 = CInt(b2)
            Else
                b2 = CInt(b2) + 1
            End If
        End If


        ' The box width adds the two horizontal extents and the box height the two vertical ones.
        ' Paint later translates by a2 or by b2 so that the rotated rectangle lands inside this
        ' box.
        xWidth = a2 + b1
        xHeight = a1 + b2

    End Sub

#Region "(Selected) Local Variables"

    ''' <summary>
    ''' The orig colours are captured in MouseDown before the highlight colours replace them.
    ''' MouseDown's refusal paths and MouseUp write them back; the handlers only handle this
    ''' control's own events, so the MyOB they use is this same instance.
    ''' </summary>
    Private xStartColor, xEndColor, origStartColor, origEndColor, origForecolor As Color

    ''' <summary>
    ''' Set in MouseDown when both gradient colours belong to the fixed set of four ARGB values
    ''' tested there. While it is set, the restore paths assign Color.Red to ForeColor before
    ''' restoring the saved colours, and MouseUp clears it again.
    ''' </summary>
    Private Tischfarbe_rot As Boolean = False

    ''' <summary>
    ''' xtext is what Paint, Resize and MouseDown measure and draw. The text property wraps it, and
    ''' both constructors overwrite this initial value.
    ''' </summary>
    Dim xtext As String = "OvalButton 1"

    ''' <summary>
    ''' Logical drawing size, used for the back buffer, the Region and the fills. For a rotated
    ''' rectangle it holds the bounding box from OB_rechteck_berechnen, while oW and oH hold the
    ''' unrotated sides.
    ''' </summary>
    Private xWidth, xHeight As Integer
    Dim oW, oH As Integer
    Private obReo As New Rectangle
    ''' <summary>
    ''' Recreated at xWidth by xHeight at the start of every Paint and disposed at the next one, so
    ''' it always matches the current logical size.
    ''' </summary>
    Dim back_buffer As Bitmap
    Dim xColorAngle As Integer


    Private xShowFocus As Boolean = True
    Private xEnabled As Boolean = True


    ''' <summary>
    ''' Changed only by the GotFocus and LostFocus handlers. The focus outline is drawn when both
    ''' this field and xShowFocus are True.
    ''' </summary>
    Dim HaveFocus As Boolean = False

    ''' <summary>
    ''' Owned by the control. ReCreateBrushes disposes each brush before replacing it, and Paint may
    ''' swap FocusBrush for a solid black one. All three must be non-null before ReCreateBrushes is
    ''' first called, which the constructors ensure.
    ''' </summary>
    Dim FocusBrush, ButtonBrush, TextBrush As Brush

    ''' <summary>
    ''' MoveX and MoveY hold the pointer position inside the control at mouse-down; MouseMove takes
    ''' its drag and resize deltas from this point.
    ''' </summary>
    Dim MoveX, oButtonAussehen, MoveY As Integer
    ''' <summary>
    ''' True from a mouse-down in Verschieben mode until the next MouseUp. MouseMove moves the
    ''' control only while it is set.
    ''' </summary>
    Dim MoveMouseDown As Boolean = False

    ''' <summary>
    ''' Size at the start of a resize. MouseMove computes the new size from these values plus the
    ''' pointer delta, not from the size reached on the previous move.
    ''' </summary>
    Dim obWidth, obHeight As Integer
    ''' <summary>
    ''' Minimum resize size. It is read from clsMaximieren when the control is built and read again
    ''' at each resize start in MouseDown, so later changes to those shared values take effect.
    ''' </summary>
    Dim obuttonMindestWidth As Integer = clsMaximieren.Tischlaenge
    Dim obuttonMindestHeight As Integer = clsMaximieren.Tischhoehe
    ''' <summary>
    ''' Unscaled limits of the usable area. MouseMove, MouseUp and Paint multiply them by
    ''' Faktor_Maximieren and Faktor_MaximierenY, so with a factor of 1.25 the right limit becomes
    ''' 1000.
    ''' </summary>
    Dim maxXPosition As Integer = 800
    Dim maxYPosition As Integer = 600

    ''' <summary>
    ''' Position at the start of a drag. MouseUp moves the control back here when Tischzusammen is
    ''' set.
    ''' </summary>
    Private OBXanfang, OBYanfang As Integer


    ''' <summary>
    ''' Bounding-box extents from OB_rechteck_berechnen. Paint translates by a2 for angles below 91,
    ''' or by xWidth and b2 for larger angles, before rotating.
    ''' </summary>
    Dim a1, a2, b1, b2 As Double
    Dim aktWinkel As Integer

#End Region

#Region " Events "

    ''' <summary>
    ''' Parameterless events raised only from the MouseUp handler, MouseUp first and Click second.
    ''' Both are raised after the control has been refreshed but before its position is clamped and
    ''' saved.
    ''' </summary>
    Public Event Click()
    Public Event MouseUp()

#End Region

    ''' <summary>
    ''' Shared by all instances and never reset; it is used only to build default texts.
    ''' </summary>
    Private Shared counter As Integer = 0

#Region " Properties "

    Public ico As System.Drawing.Icon
    ''' <summary>
    ''' Paint draws ico only while useIco is True. Invalidate queues a repaint instead of painting
    ''' at once as Refresh does.
    ''' </summary>
    Public Sub ShowIcon(ByVal pIco As System.Drawing.Icon)
        ico = pIco
        useIco = True
        Invalidate()
    End Sub

    Public Sub UnShowIcon()
        useIco = False
        Invalidate()
    End Sub

    Dim useIco As Boolean = False

    ''' <summary>
    ''' Only reads and writes aktWinkel. Setting it neither recomputes the bounding box nor
    ''' repaints, so xWidth, xHeight, a2 and b2 stay as last computed until OB_rechteck_berechnen
    ''' runs again.
    ''' </summary>
    Public Property Owinkel() As Integer
        Get
            Return aktWinkel
        End Get
        Set(ByVal Value As Integer)
            aktWinkel = Value
        End Set
    End Property

    ''' <summary>
    ''' Unrotated width of a rectangle button. Paint's rotated branches fill and outline an Owidth
    ''' by Oheight rectangle, and the text wrap thresholds compare this value with 30 after dividing
    ''' it by clsFaktor.FaktorX.
    ''' </summary>
    Public Property Owidth() As Integer
        Get
            Return oW
        End Get
        Set(ByVal Value As Integer)
            oW = Value
        End Set
    End Property

    Public Property Oheight() As Integer
        Get
            Return oH
        End Get
        Set(ByVal Value As Integer)
            oH = Value
        End Set
    End Property

    ''' <summary>
    ''' Refresh repaints synchronously, so the new text is on screen when the setter returns.
    ''' </summary>
    Public Property text() As String

        Get
            Return xtext
        End Get
        Set(ByVal Value As String)
            xtext = Value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' The brushes are rebuilt before Refresh because Paint draws with ButtonBrush and never reads
    ''' xStartColor directly. EndColor and ColorAngle follow the same order.
    ''' </summary>
    Public Property StartColor() As Color
        Get
            Return xStartColor
        End Get
        Set(ByVal Value As Color)
            xStartColor = Value
            ReCreateBrushes()
            Refresh()
        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return xEndColor
        End Get
        Set(ByVal Value As Color)
            xEndColor = Value
            ReCreateBrushes()
            Refresh()
        End Set
    End Property

    Public Property ColorAngle() As Integer
        Get
            Return xColorAngle
        End Get
        Set(ByVal Value As Integer)
            xColorAngle = Value
            ReCreateBrushes()
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Width. Values below 1 show a MsgBox and change nothing. Otherwise xWidth
    ''' and the base width are set and the brushes rebuilt, since ButtonBrush's gradient rectangle
    ''' is built from width and height. Changing the base width also raises Resize, which writes
    ''' xWidth back to it.
    ''' </summary>
    Public Shadows Property width() As Integer
        Get
            Return xWidth
        End Get
        Set(ByVal Value As Integer)
            If Value < 1 Then
                MsgBox("Width Cannot be less than 1")
            Else
                xWidth = Value
                MyBase.Width = Value
                ReCreateBrushes()
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as width, for the vertical size. The resize code in MouseMove and MouseUp sets
    ''' this property, so every resize step rebuilds the brushes and repaints.
    ''' </summary>
    Public Shadows Property height() As Integer
        Get
            Return xHeight
        End Get
        Set(ByVal Value As Integer)
            If Value < 1 Then
                MsgBox("Height Cannot be less than 1")
            Else
                xHeight = Value
                MyBase.Height = Value
                ReCreateBrushes()
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing it does not repaint; the outline appears or disappears at the next Paint.
    ''' </summary>
    Public Property ShowFocus() As Boolean
        Get
            Return xShowFocus
        End Get
        Set(ByVal Value As Boolean)
            xShowFocus = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides passing the value to the base control, switches TextBrush between ForeColor and
    ''' Color.LightGray through ReCreateBrushes.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return xEnabled
        End Get
        Set(ByVal Value As Boolean)
            xEnabled = Value
            MyBase.Enabled = Value
            ReCreateBrushes()
            Refresh()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds all three brushes from the current colours, angle, size and enabled state,
    ''' disposing each old brush first. The focus brush is a solid inverted colour when both colours
    ''' share a Name and a reversed gradient otherwise; with the default colours it runs from
    ''' Color.Blue to Color.Magenta.
    ''' </summary>
    Private Sub ReCreateBrushes()
        'Neuerstellen der Pinsel für Buttonbeschriftung und Button
        Dim r As New Rectangle(0, 0, width, height)
        ButtonBrush.Dispose()
        ButtonBrush = New System.Drawing.Drawing2D.LinearGradientBrush(r, xStartColor, xEndColor, xColorAngle)
        Dim oppForeColor As Color = Color.FromArgb(255, 255 - xStartColor.R, 255 - xStartColor.G, 255 - xStartColor.B)
        FocusBrush.Dispose()
        ' Color.Name compares names, not values. A known colour such as Color.White is named
        ' "White", while a colour built with FromArgb has a hexadecimal name, so equal ARGB values
        ' that come from different sources still take the gradient branch.
        If xStartColor.Name = xEndColor.Name Then FocusBrush = New SolidBrush(oppForeColor) Else FocusBrush = New System.Drawing.Drawing2D.LinearGradientBrush(r, xEndColor, xStartColor, xColorAngle)
        ' oppForeColor is reused here for the text colour: ForeColor while enabled,
        ' Color.LightGray while disabled.
        If xEnabled Then
            oppForeColor = ForeColor
        Else
            oppForeColor = Color.LightGray
        End If
        TextBrush.Dispose()
        TextBrush = New SolidBrush(oppForeColor)
    End Sub


    ''' <summary>
    ''' Trims the tag and compares its first six characters with "Zusatz", returning False for such
    ''' tags and True for all others. A trimmed tag shorter than six characters makes Substring
    ''' throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Function Button_enabled(ByVal bTag As String) As Boolean
        bTag = Trim(bTag)
        Dim textlaenge As String = bTag.Substring(0, 6)
        If textlaenge = "Zusatz" Then Button_enabled = False Else Button_enabled = True


    End Function

#Region "Control Mouse"
    ''' <summary>
    ''' Acts only when none of the listed Tischplan mode flags is set. A pending ExitOvalbutton is
    ''' consumed here by resetting it; otherwise Button_enabled is evaluated on the tag.
    ''' </summary>
    Private Sub OvalButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        If frmTischplanPVSW.Tischplan.Verschieben = False And frmTischplanPVSW.Tischplan.Veraendern = False And _
           frmTischplanPVSW.Tischplan.Einfaerben = False And frmTischplanPVSW.Tischplan.Tischnummer = False And _
           frmTischplanPVSW.Tischplan.Tisch_Komma = False And frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = False And _
           frmTischplanPVSW.Tischplan.TischKopieren = False Then
            ' Option Strict Off lets sender convert from Object without a cast. Since the handlers
            ' only handle this control's own events, sender is the control itself.
            Dim MyOB As OvalButton = sender
            Dim buttonTag As String
            MyOB.BringToFront()
            buttonTag = MyOB.Tag
            If frmTischplanPVSW.Tischplan.ExitOvalbutton Then
                frmTischplanPVSW.Tischplan.ExitOvalbutton = False
            Else
                Button_enabled(buttonTag)
            End If
        End If
    End Sub


    ''' <summary>
    ''' First highlights the button when no editing mode is active, then resolves the table number
    ''' from the tag and dispatches on the Tischplan flags in this order: picking a source for
    ''' copying settings, applying copied settings, Tischnummer, Loeschen, Einfaerben, Tisch_Komma,
    ''' room or guest assignment, Tischzusammenaufheben, Winkel, Verschieben, Veraendern, and
    ''' finally selecting the table. Most branches end with Exit Sub. The drag and resize starts,
    ''' and a few assignment and selection cases, fall through to the direct redraw at the end.
    ''' </summary>
    Private Sub OvalButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Dim TischonlyTag As Integer
        Dim sTouchnr As String

        Dim ot As Integer

        ' The pen is built from FocusBrush when the event starts and is disposed in the Finally
        ' block. Only the direct redraw near the end draws with it.
        Dim MyPen As New Pen(FocusBrush)
        Dim MyOB As OvalButton = sender
        Dim MySBstartFarbe, MySBendFarbe As Integer

        If frmTischplanPVSW.Tischplan.Tischnummer = False And frmTischplanPVSW.Tischplan.Einfaerben = False And _
           frmTischplanPVSW.Tischplan.Tisch_Komma = False And _
           frmTischplanPVSW.Tischplan.Winkel = False And frmTischplanPVSW.Tischplan.Veraendern = False And _
           frmTischplanPVSW.Tischplan.Einfaerben_beginn = False And frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = False And _
           frmTischplanPVSW.Tischplan.TischKopieren = False Then

            ' The original colours are saved before they are replaced, so MouseUp and the refusal
            ' paths below can put them back. The highlight is skipped in the listed modes, which
            ' change or read the real colours.
            origStartColor = MyOB.xStartColor
            origEndColor = MyOB.xEndColor
            origForecolor = MyOB.ForeColor
            MySBstartFarbe = origStartColor.ToArgb()
            MySBendFarbe = origEndColor.ToArgb()

            ' Three highlight cases. If both colours equal -1, the button turns Yellow with Black
            ' text. If the start colour comes from the set of four values, it turns White with
            ' Black text, and if the end colour also comes from that set, Tischfarbe_rot is set as
            ' well. Anything else turns White with Black text.
            If MySBstartFarbe = -1 And MySBendFarbe = -1 Then ' weiss
                ' ForeColor is assigned after the gradient fields in every case. xStartColor and
                ' xEndColor alone do not rebuild any brush; ForeColorChanged runs ReCreateBrushes,
                ' and that event fires only when the value actually changes.
                MyOB.xStartColor = Color.Yellow
                MyOB.xEndColor = Color.Yellow
                MyOB.ForeColor = Color.Black
            ElseIf (MySBstartFarbe = -65536 Or MySBstartFarbe = -4565549 Or MySBstartFarbe = -32640 Or MySBstartFarbe = -65281) Then
                If MySBendFarbe = -65536 Or MySBendFarbe = -4565549 Or MySBendFarbe = -32640 Or MySBendFarbe = -65281 Then
                    ' Me is the same object as MyOB. Setting ForeColor to White first makes the
                    ' later assignment of Black a change, so ForeColorChanged runs ReCreateBrushes
                    ' after the gradient colours have been replaced and ButtonBrush shows them.
                    ForeColor = Color.White
                    MyOB.xStartColor = Color.White
                    MyOB.xEndColor = Color.White
                    MyOB.ForeColor = Color.Black
                    Tischfarbe_rot = True
                Else
                    MyOB.xStartColor = Color.White
                    MyOB.xEndColor = Color.White
                    MyOB.ForeColor = Color.Black
                End If
            Else
                MyOB.xStartColor = Color.White
                MyOB.xEndColor = Color.White
                MyOB.ForeColor = Color.Black
            End If
        End If

        ' Resolved through ButtonTag_Bezeichnungauslesen from the trimmed tag before the Try, so
        ' an exception from this call is not handled by the Catch below. Several branches later
        ' replace sTouchnr with the trimmed tag itself.
        sTouchnr = frmTischplanPVSW.Tischplan.ButtonTag_Bezeichnungauslesen(Trim(MyOB.Tag))

        Try


            MyOB.BringToFront()
            ' First click of a settings copy: the clicked table becomes the source. Occupied
            ' tables are skipped. TischKopieren is set so that the next click goes to the applying
            ' branch, and a new frmProperty is kept in the shared clsCopyProperty.frmProp for that
            ' branch.
            If frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = True And frmTischplanPVSW.Tischplan.TischKopieren = False Then
                '02/08/06 Revision 108 : neu
                'Kopieren der Eigenschaften für alle anderen Tische
                If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then
                    Exit Sub
                End If
                frmTischplanPVSW.Tischplan.TischKopieren = True
                clsCopyProperty.frmProp = New frmProperty
                Dim ovalerbutton As Boolean = False
                ' The same call is compared with numbers elsewhere, with zero and with CLng
                ' values. Here it is used as a condition, so under Option Strict Off any non-zero
                ' result selects the linked-table form.
                If frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr) Then
                    Dim dWert As Double = frmTischplanPVSW.Tischplan.Faktor_Maximieren
                    Dim oFont As String
                    Dim oFarbe1, oFarbe2 As Integer
                    Dim IntWert As Single
                    Dim oFarbeF2 As Integer

                    sTouchnr = Trim(MyOB.Tag)
                    ' Color.FromArgb(x.ToArgb()).ToArgb() gives back the same integer as
                    ' x.ToArgb(). The colours are passed on as ARGB integers.
                    oFarbe1 = Color.FromArgb(MyOB.StartColor.ToArgb()).ToArgb()
                    oFarbe2 = Color.FromArgb(MyOB.EndColor.ToArgb()).ToArgb()

                    oFarbeF2 = Color.FromArgb(MyOB.ForeColor.ToArgb()).ToArgb()
                    oFont = MyOB.Font.Name
                    dWert = frmTischplanPVSW.Tischplan.Faktor_Maximieren
                    ' Divides the font size by Faktor_Maximieren and rounds to two decimals,
                    ' giving the unscaled size; 12 with a factor of 1.5 gives 8.
                    IntWert = Math.Round(MyOB.Font.Size / dWert, 2)
                    If clsMaximieren.POSmax = False Then
                        ' Positions the property form relative to this control's Left and Top,
                        ' using fixed offsets scaled by clsFaktor. With FaktorX 1.25, CInt(398 ×
                        ' 1.25) = CInt(497.5) = 498, because CInt rounds halves to even.
                        ' clsMaximieren.POSmax selects the second pair of offsets.
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                    Else
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                    End If
                    clsCopyProperty.frmProp.Show_TischmitZuordnung(MyOB.width, MyOB.height, oFarbe1, oFarbe2, sTouchnr, oFarbeF2, oFont, IntWert)
                Else
                    sTouchnr = Trim(MyOB.Tag)
                    ' Kultur_Schweiz chooses "." or "," as the separator looked for in the tag.
                    ' When the separator is found, this branch does nothing more.
                    If frmTischplanPVSW.Tischplan.Kultur_Schweiz = True Then
                        ot = sTouchnr.IndexOf(".")
                    Else
                        ot = sTouchnr.IndexOf(",")
                    End If
                    If ot <> -1 Then
                    Else
                        Dim tischButtonNr, oFarbe1, oFarbe2 As Integer
                        Dim oText As String
                        oFarbe1 = Color.FromArgb(MyOB.StartColor.ToArgb()).ToArgb()
                        oFarbe2 = Color.FromArgb(MyOB.EndColor.ToArgb()).ToArgb()


                        ' The For Each uses the form's cRow field as its loop variable. After the
                        ' loop, cRow is left at the matching row, or at the last row when none
                        ' matched; in that case tischButtonNr keeps 0.
                        For Each frmTischplanPVSW.Tischplan.cRow In frmTischplanPVSW.Tischplan.dtAllgemein.Rows
                            If sTouchnr = Trim(frmTischplanPVSW.Tischplan.cRow.Item("ButtonTag")) Then
                                tischButtonNr = frmTischplanPVSW.Tischplan.cRow.Item("TischButton")
                                Exit For
                            End If
                        Next

                        oText = Trim(MyOB.text)
                        Dim oFarbeF2 As Integer
                        Dim IntWert As Single
                        Dim dWert As Double
                        Dim oFont As String
                        frmTischplanPVSW.Tischplan.Alle_Tischnummern()

                        oFarbeF2 = Color.FromArgb(MyOB.ForeColor.ToArgb()).ToArgb()
                        oFont = MyOB.Font.Name
                        dWert = frmTischplanPVSW.Tischplan.Faktor_Maximieren

                        IntWert = Math.Round(MyOB.Font.Size / dWert, 2)

                        '*******Tischplan Position hinzugefügt********
                        If clsMaximieren.POSmax = False Then
                            clsCopyProperty.frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                            clsCopyProperty.frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                        Else
                            clsCopyProperty.frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                            clsCopyProperty.frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                        End If
                        '*******Ende Tischplan Position************
                        If frmTischplanPVSW.Tischplan.TischButton_ausgeben(sTouchnr) = True Then
                            '02/08/06 Revision 108 : neu
                            'Bearbeitung der Tische bei denen Buttons flach geschaltet sind
                            If frmTischplanPVSW.Tischplan.TischButton_Flach(sTouchnr) = True Then
                                ' Alle_Tischnummern is called right before each use, so the
                                ' AlleTischnummern value passed along is current.
                                frmTischplanPVSW.Tischplan.Alle_Tischnummern()
                                If oText = "" Then
                                    ' Argument pattern for SetEinstellungen here and below: the
                                    ' text, or the Integer 0 when the text is empty; then 1 when
                                    ' TischButton_ausgeben is True and 0 otherwise; then 0 for
                                    ' flat buttons (TischButton_Flach) and 1 for others. The
                                    ' second-to-last argument is True only for rotated oval
                                    ' buttons reported by ovalerButton_rotiert.
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 1, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                Else
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 1, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                End If
                            Else
                                frmTischplanPVSW.Tischplan.Alle_Tischnummern()
                                If oText = "" Then
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 1, sTouchnr, 1, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                Else
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 1, sTouchnr, 1, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                End If
                            End If
                        Else
                            frmTischplanPVSW.Tischplan.Alle_Tischnummern()
                            'Revision 108 : neu
                            'Bearbeiten eingegebener Daten. Hier in Frmproperty share Variable
                            'SetEinstellungen gebildet die dann gelesen werden können
                            ovalerbutton = frmTischplanPVSW.Tischplan.ovalerButton_rotiert(Trim(MyOB.Tag))
                            If ovalerbutton = True Then
                                If oText = "" Then
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, True, False)
                                Else
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, True, False)
                                End If
                            Else
                                If oText = "" Then
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                Else
                                    clsCopyProperty.frmProp.SetEinstellungen(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oFarbeF2, oFont, IntWert, False, False)
                                End If
                            End If
                        End If
                    End If

                End If
                Exit Sub

            ElseIf frmTischplanPVSW.Tischplan.TischKopieren = True And frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = True Then

                'Einstellungen hier übergeben (Value)
                Dim tischButtonNr As Integer

                ' Second click of a settings copy: the clicked table receives the stored settings.
                ' Its TischButton number is looked up in dtAllgemein by the trimmed tag, and if no
                ' row matches, 0 is passed to EinstellungenUebernehmen.
                sTouchnr = Trim(MyOB.Tag)
                For Each frmTischplanPVSW.Tischplan.cRow In frmTischplanPVSW.Tischplan.dtAllgemein.Rows
                    If sTouchnr = Trim(frmTischplanPVSW.Tischplan.cRow.Item("ButtonTag")) Then
                        tischButtonNr = frmTischplanPVSW.Tischplan.cRow.Item("TischButton")
                        Exit For
                    End If
                Next

                clsCopyProperty.frmProp.EinstellungenUebernehmen(sTouchnr, tischButtonNr, 0, 0)
                Exit Sub

            Else 'RevisionsID : 111 Kopieren der Tischeinstellungen noch schöner in den vorhandenen Code integriert
                ' Tischnummer mode mirrors the source-picking branch above, with two differences.
                ' It builds a local frmProperty positioned from Tischplan_positionL and
                ' Tischplan_positionT instead of this control's position. It also calls Show with
                ' the same argument pattern instead of SetEinstellungen.
                If frmTischplanPVSW.Tischplan.Tischnummer = True Then
                    Dim oFont As String
                    Dim oFarbe1, oFarbe2 As Integer
                    Dim IntWert2 As Single
                    Dim dw As Double
                    Dim oF2 As Integer
                    Dim oText As String

                    Dim VariableL, VariableT As Integer
                    Dim frmProp As frmProperty
                    frmProp = New frmProperty
                    Dim ovalerbutton As Boolean = False


                    If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then
                        Exit Sub
                    End If
                    If frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr) Then
                        sTouchnr = Trim(MyOB.Tag)
                        oFarbe1 = Color.FromArgb(MyOB.StartColor.ToArgb()).ToArgb()
                        oFarbe2 = Color.FromArgb(MyOB.EndColor.ToArgb()).ToArgb()

                        oF2 = Color.FromArgb(MyOB.ForeColor.ToArgb()).ToArgb()
                        oFont = MyOB.Font.Name
                        dw = frmTischplanPVSW.Tischplan.Faktor_Maximieren
                        IntWert2 = Math.Round(MyOB.Font.Size / dw, 2)

                        VariableL = frmTischplanPVSW.Tischplan.Tischplan_positionL
                        VariableT = frmTischplanPVSW.Tischplan.Tischplan_positionT

                        '*******Tischplan Position hinzugefügt********
                        If clsMaximieren.POSmax = False Then
                            frmProp.Left = VariableL + CInt(398 * clsFaktor.FaktorX)
                            frmProp.Top = VariableT + CInt(156 * clsFaktor.FaktorY)
                        Else
                            frmProp.Left = VariableL + CInt(395 * clsFaktor.FaktorX)
                            frmProp.Top = VariableT + CInt(135 * clsFaktor.FaktorY)
                        End If
                        '*******Ende Tischplan Position************

                        frmProp.Show_TischmitZuordnung(MyOB.width, MyOB.height, oFarbe1, oFarbe2, sTouchnr, oF2, oFont, IntWert2)
                    Else
                        sTouchnr = Trim(MyOB.Tag)
                        oFarbe1 = Color.FromArgb(MyOB.StartColor.ToArgb()).ToArgb()
                        oFarbe2 = Color.FromArgb(MyOB.EndColor.ToArgb()).ToArgb()


                        oText = Trim(MyOB.text)

                        oF2 = Color.FromArgb(MyOB.ForeColor.ToArgb()).ToArgb()
                        oFont = MyOB.Font.Name
                        dw = frmTischplanPVSW.Tischplan.Faktor_Maximieren
                        IntWert2 = Math.Round(MyOB.Font.Size / dw, 2)

                        VariableL = frmTischplanPVSW.Tischplan.Tischplan_positionL
                        VariableT = frmTischplanPVSW.Tischplan.Tischplan_positionT
                        '*******Tischplan Position hinzugefügt********
                        If clsMaximieren.POSmax = False Then
                            frmProp.Left = VariableL + CInt(398 * clsFaktor.FaktorX)
                            frmProp.Top = VariableT + CInt(156 * clsFaktor.FaktorY)
                        Else
                            frmProp.Left = VariableL + CInt(395 * clsFaktor.FaktorX)
                            frmProp.Top = VariableT + CInt(135 * clsFaktor.FaktorY)
                        End If
                        '*******Ende Tischplan Position************

                        If frmTischplanPVSW.Tischplan.TischButton_ausgeben(sTouchnr) = True Then
                            If frmTischplanPVSW.Tischplan.TischButton_Flach(sTouchnr) = True Then
                                frmTischplanPVSW.Tischplan.Alle_Tischnummern()

                                If oText = "" Then
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 1, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                Else
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 1, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                End If
                            Else
                                frmTischplanPVSW.Tischplan.Alle_Tischnummern()
                                If oText = "" Then
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 1, sTouchnr, 1, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                Else
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 1, sTouchnr, 1, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                End If
                            End If
                        Else

                            frmTischplanPVSW.Tischplan.Alle_Tischnummern()

                            ovalerbutton = frmTischplanPVSW.Tischplan.ovalerButton_rotiert(Trim(MyOB.Tag))


                            If ovalerbutton = True Then
                                If oText = "" Then
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, True, False)
                                Else
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, True, False)
                                End If
                            Else
                                If oText = "" Then
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, 0, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                Else
                                    frmProp.Show(MyOB.width, MyOB.height, oFarbe1, oFarbe2, oText, 0, sTouchnr, 0, frmTischplanPVSW.Tischplan.AlleTischnummern, oF2, oFont, IntWert2, False, False)
                                End If
                            End If
                        End If
                    End If
                    Exit Sub

                ElseIf frmTischplanPVSW.Tischplan.Loeschen = True Then

                    'Zusammengelegte Tische dürfen innerhalb der Löschung nicht gelöscht werden
                    If (frmTischplanPVSW.Tischplan.zusammengelegteTische_ausgeben(Trim(MyOB.Name)) = True) Then
                        ' Merged tables, detected by control Name, and occupied tables are never
                        ' deleted here. Tables still linked through Tischnr_Zimmerauslesen are
                        ' refused with a message, and their colours are restored.
                        Exit Sub
                    End If

                    If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then
                        Exit Sub
                    End If
                    If frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr) Then
                        Dim frmMsg As frmMessagebox
                        frmMsg = New frmMessagebox("Bitte heben Sie vor dem Löschen die Zimmerverknüpfung auf!", "Tischplan", 4, 1)
                        frmMsg.ShowDialog()
                        If Tischfarbe_rot = True Then
                            Me.ForeColor = Color.Red
                        End If
                        ' The gradient fields are restored before ForeColor, so the
                        ' ForeColorChanged raised by the ForeColor assignment rebuilds ButtonBrush
                        ' from the original colours. The Red assignment just before is replaced at
                        ' once by origForecolor.
                        MyOB.xStartColor = origStartColor
                        MyOB.xEndColor = origEndColor
                        MyOB.ForeColor = origForecolor
                        Exit Sub
                    Else
                        ' Deletion uses the untrimmed tag, marks the plan as changed and hides the
                        ' control rather than removing it from its parent.
                        sTouchnr = MyOB.Tag
                        frmTischplanPVSW.Tischplan.Button_loeschen(sTouchnr)
                        frmTischplanPVSW.Tischplan.Tischplan_geaendert = True
                        MyOB.Visible = False
                    End If
                    Exit Sub
                ElseIf frmTischplanPVSW.Tischplan.Einfaerben = True Then
                    ' Colouring ignores occupied tables. Because Einfaerben is in the highlight
                    ' exclusion list, the current colours are the real ones, and the new colours
                    ' become permanent. ReCreateBrushes is called explicitly because the fields
                    ' alone do not rebuild ButtonBrush.
                    If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then
                        Exit Sub
                    End If
                    Dim mausFarbe1, mausFarbe2 As Integer
                    sTouchnr = MyOB.Tag
                    ' With ZweiFarben set, both Aktuelle_Farbe and Aktuelle_Farbe2 are used.
                    ' Otherwise the single colour fills both ends, giving a uniform fill, and
                    ' equal Names give a solid focus brush.
                    If frmTischplanPVSW.Tischplan.ZweiFarben = True Then
                        mausFarbe1 = Color.FromArgb(frmTischplanPVSW.Tischplan.Aktuelle_Farbe.ToArgb()).ToArgb()
                        mausFarbe2 = Color.FromArgb(frmTischplanPVSW.Tischplan.Aktuelle_Farbe2.ToArgb()).ToArgb()
                    Else
                        mausFarbe1 = Color.FromArgb(frmTischplanPVSW.Tischplan.Aktuelle_Farbe.ToArgb()).ToArgb()
                        mausFarbe2 = Color.FromArgb(frmTischplanPVSW.Tischplan.Aktuelle_Farbe.ToArgb()).ToArgb()
                    End If
                    xStartColor = Color.FromArgb(mausFarbe1)
                    xEndColor = Color.FromArgb(mausFarbe2)
                    ReCreateBrushes()

                    ' Persists the two ARGB values under the untrimmed tag and marks the plan as
                    ' changed.
                    frmTischplanPVSW.Tischplan.FarbeSpeichern(mausFarbe1, mausFarbe2, sTouchnr)

                    frmTischplanPVSW.Tischplan.Tischplan_geaendert = True
                    Exit Sub
                ElseIf frmTischplanPVSW.Tischplan.Tisch_Komma = True Then

                    If frmTischplanPVSW.Tischplan.Verschieben = True Then
                        Exit Sub
                    End If
                    ' A name shorter than four characters makes Substring(0, 4) throw, and the
                    ' Catch below handles that; the same holds for every "Zusa" test further down.
                    If MyOB.text = "" Then
                        If MyOB.Name.Substring(0, 4) = "Zusa" Then
                            Exit Sub
                        Else
                            Dim frmMsg As frmMessagebox

                            frmMsg = New frmMessagebox("Bitte weisen Sie dem Tisch eine Nummer zu!", "Tischplan", 4, 1)
                            frmMsg.ShowDialog()

                        End If
                    Else
                        ' TischonlyTag is a local that starts at 0 on every event, so the Else
                        ' branch runs for any table number other than 0. CInt throws for a
                        ' non-numeric sTouchnr.
                        If TischonlyTag = CInt(sTouchnr) Then
                        Else
                            TischonlyTag = CInt(sTouchnr)
                            frmTischplanPVSW.Tischplan.TischTeilungen_auslesen(Trim(MyOB.Tag))
                            frmTischplanPVSW.Tischplan.RundeKommatische_anlegen(MyOB.Name)
                        End If
                    End If
                    Exit Sub

                Else

                    ' Set to True when no room or guest is selected but the button text already
                    ' contains "/". The checks below that need a Zimmernr are then skipped.
                    Dim zimmerallein As Boolean = False


                    'Wenn Zimmer oder Stammgast dem Tisch zugeordnet werden soll
                    If frmTischplanPVSW.Tischplan.Zimmerauf_Tischzuordnen = True Then

                        If MyOB.text = "" Then
                            If MyOB.Name.Substring(0, 4) = "Zusa" Then
                                Exit Sub
                            Else
                                Dim frmMsg As frmMessagebox

                                frmMsg = New frmMessagebox("Bitte weisen Sie dem Tisch eine Nummer zu!", "Tischplan", 4, 1)

                                frmMsg.ShowDialog()

                                MyOB.xStartColor = origStartColor
                                MyOB.xEndColor = origEndColor
                                MyOB.ForeColor = origForecolor
                                Exit Sub
                            End If
                        Else
                            ' Tables whose number no longer exists are refused, and the assignment
                            ' is cancelled through Abbrechen4.
                            If frmTischplanPVSW.Tischplan.Tischnummer_vorhanden(sTouchnr) Then
                            Else
                                Dim frmMsg As frmMessagebox

                                frmMsg = New frmMessagebox("Dieser Tisch ist nicht mehr vorhanden!", "Fehler bei der Zimmerzuordnung", 5, 1)

                                frmMsg.ShowDialog()
                                frmTischplanPVSW.Tischplan.Abbrechen4()
                                Exit Sub
                            End If
                        End If

                        Dim Zimmernr As Long
                        ' Zero means nothing is selected.
                        Zimmernr = frmTischplanPVSW.Tischplan.ausgewaehlte_Zimmerzuordnung()
                        If Zimmernr = 0 Then
                            If MyOB.xtext.IndexOf("/") = -1 Then
                                Dim frmMsg As frmMessagebox

                                frmMsg = New frmMessagebox("Bitte wählen Sie ein Zimmer / einen Stammgast aus!", "Tischplan", 4, 1)

                                frmMsg.ShowDialog()
                                If Tischfarbe_rot = True Then
                                    Me.ForeColor = Color.Red
                                End If
                                MyOB.xStartColor = origStartColor
                                MyOB.xEndColor = origEndColor
                                MyOB.ForeColor = origForecolor
                                Exit Sub
                            Else
                                '25/10/06 Revision 95 : neu
                                zimmerallein = True
                            End If
                        End If
                        ' Cleared before Zimmer_Tisch_zugeordnet, so a True read in the check
                        ' below cannot be left over from an earlier click; the choice between the
                        ' two messages depends on it.
                        frmTischplanPVSW.Tischplan.Tischauf_Zimmer = False

                        'Unterscheidung zimmer zu Tisch oder Tisch zu Zimmer?
                        '17/04/07 Revision 126 : neu
                        If frmTischplanPVSW.Tischplan.Zimmer_Tisch_zugeordnet(CLng(sTouchnr), Zimmernr) Then

                            ' A link already exists. With a chosen room, the click is refused with
                            ' one of two messages. With zimmerallein set, the number in the text
                            ' is compared with the stored link, and on a match both flags for the
                            ' removal further down are set.
                            If zimmerallein = False Then
                                If frmTischplanPVSW.Tischplan.Tischauf_Zimmer = True Then
                                    Dim frmMsg As frmMessagebox

                                    frmMsg = New frmMessagebox("Tischnummer " & sTouchnr & " ist bereits mit einem Zimmer/Stammgast verknüpft!", "Tischplan", 4, 1)

                                    frmMsg.ShowDialog()
                                    frmTischplanPVSW.Tischplan.Abbrechen5()
                                    frmTischplanPVSW.Tischplan.lstZimmer_neu()
                                Else
                                    Dim frmMsg As frmMessagebox

                                    frmMsg = New frmMessagebox("Zimmernummer " & Zimmernr & " ist bereits mit einem Tisch verknüpft!", "Tischplan", 4, 1)

                                    frmMsg.ShowDialog()
                                    frmTischplanPVSW.Tischplan.Abbrechen5()
                                    frmTischplanPVSW.Tischplan.lstZimmer_neu()

                                End If
                                If Tischfarbe_rot = True Then
                                    Me.ForeColor = Color.Red
                                End If
                                MyOB.xStartColor = origStartColor
                                MyOB.xEndColor = origEndColor
                                MyOB.ForeColor = origForecolor
                                Exit Sub
                            Else
                                'Zimmer Touchnr
                                Dim aPos, aPos2 As Integer
                                Dim tZtNr As String

                                ' Extracts a number from the text between "/" and "-". With "/" at
                                ' index 3 and "-" at index 12, aPos2 becomes 9, and the substring
                                ' starts at 7 with length 4. Without "-", the length is negative,
                                ' Substring throws, and the Catch handles it.
                                aPos = MyOB.text.IndexOf("/")
                                aPos2 = MyOB.text.IndexOf("-")
                                aPos2 = aPos2 - aPos
                                tZtNr = MyOB.text.Substring(aPos + 4, aPos2 - 5)
                                If frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr) = CLng(tZtNr) Then
                                    If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then

                                        'Wenn Tisch belegt ist abfragen ob Stammgast verknuepft ist
                                        If frmTischplanPVSW.Tischplan.Zimmernr_istStammgast(tZtNr) Then
                                            Dim frmMsg As frmMessagebox
                                            frmMsg = New frmMessagebox("Bitte rechnen Sie zuerst den Stammgast ab!", "Tischplan", 4, 1)
                                            frmMsg.ShowDialog()
                                            If Tischfarbe_rot = True Then
                                                Me.ForeColor = Color.Red
                                            End If
                                            MyOB.xStartColor = origStartColor
                                            MyOB.xEndColor = origEndColor
                                            MyOB.ForeColor = origForecolor

                                            Exit Sub
                                        Else
                                            ' Both flags make the Tischzusammenaufheben check
                                            ' further down call Abbrechen_nachZuordnungloeschen
                                            ' instead of the plain cancel.
                                            frmTischplanPVSW.Tischplan.Tischzusammenaufheben = True
                                            frmTischplanPVSW.Tischplan.Zimmerzuordnungaufheben = True
                                        End If

                                    Else
                                        frmTischplanPVSW.Tischplan.Tischzusammenaufheben = True
                                        frmTischplanPVSW.Tischplan.Zimmerzuordnungaufheben = True
                                    End If


                                End If
                            End If
                        End If
                        ' Saving a new link. When the table number equals Zimmernr, the checks are
                        ' skipped; otherwise the link is refused if the table number already
                        ' exists as a room or as a guest. For Stammgast links, an occupied table
                        ' is refused as well. A successful save restores the colours and sets
                        ' Tisch_nicht_oeffnen.
                        If zimmerallein = False Then
                            If frmTischplanPVSW.Tischplan.Zimmernr_istStammgast(Zimmernr) = False Then
                                ' sTouchnr is compared as a Double with the Long Zimmernr, so the
                                ' text "12" equals the number 12. The empty branch means no
                                ' further check is needed when they match.
                                If CDbl(Trim(sTouchnr)) = Zimmernr Then


                                Else
                                    'Vorsicht Stammgast
                                    If frmTischplanPVSW.Tischplan.Tischnummer_alsZimmervorhanden(sTouchnr) Then


                                        Dim frmMsg As frmMessagebox

                                        frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)

                                        frmMsg.ShowDialog()
                                        If Tischfarbe_rot = True Then
                                            Me.ForeColor = Color.Red
                                        End If
                                        MyOB.xStartColor = origStartColor
                                        MyOB.xEndColor = origEndColor
                                        MyOB.ForeColor = origForecolor
                                        Exit Sub
                                    End If
                                    'Ende Vorsicht Stammgast
                                    If frmTischplanPVSW.Tischplan.Tischnummer_alsGastvorhanden(sTouchnr) Then
                                        Dim frmMsg As frmMessagebox

                                        frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)

                                        frmMsg.ShowDialog()
                                        If Tischfarbe_rot = True Then
                                            Me.ForeColor = Color.Red
                                        End If
                                        MyOB.xStartColor = origStartColor
                                        MyOB.xEndColor = origEndColor
                                        MyOB.ForeColor = origForecolor
                                        Exit Sub
                                    End If
                                End If
                                frmTischplanPVSW.Tischplan.Zimmerzuordnung_speichern(CLng(sTouchnr), Zimmernr)
                                If Tischfarbe_rot = True Then
                                    Me.ForeColor = Color.Red
                                End If
                                MyOB.xStartColor = origStartColor
                                MyOB.xEndColor = origEndColor
                                MyOB.ForeColor = origForecolor
                                ' Tisch_nicht_oeffnen keeps the second condition block in MouseUp
                                ' from opening the table after this assignment.
                                frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = True
                                Exit Sub
                            Else
                                If CDbl(Trim(sTouchnr)) = Zimmernr Then


                                Else
                                    'Vorsicht Stammgast
                                    If frmTischplanPVSW.Tischplan.Tischnummer_alsZimmervorhanden(sTouchnr) Then


                                        Dim frmMsg As frmMessagebox

                                        frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)

                                        frmMsg.ShowDialog()
                                        If Tischfarbe_rot = True Then
                                            Me.ForeColor = Color.Red
                                        End If
                                        MyOB.xStartColor = origStartColor
                                        MyOB.xEndColor = origEndColor
                                        MyOB.ForeColor = origForecolor
                                        Exit Sub
                                    End If
                                    'Ende Vorsicht Stammgast
                                    If frmTischplanPVSW.Tischplan.Tischnummer_alsGastvorhanden(sTouchnr) Then
                                        Dim frmMsg As frmMessagebox

                                        frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)

                                        frmMsg.ShowDialog()
                                        If Tischfarbe_rot = True Then
                                            Me.ForeColor = Color.Red
                                        End If
                                        MyOB.xStartColor = origStartColor
                                        MyOB.xEndColor = origEndColor
                                        MyOB.ForeColor = origForecolor
                                        Exit Sub
                                    End If
                                End If
                                If frmTischplanPVSW.Tischplan.Tisch_belegt(sTouchnr) = True Then
                                    Dim frmMsg As frmMessagebox
                                    frmMsg = New frmMessagebox("Bereits belegte Tische können nicht mit einem Stammgast verknüpft werden!", "Tischplan", 3, 1)
                                    frmMsg.ShowDialog()
                                    If Tischfarbe_rot = True Then
                                        Me.ForeColor = Color.Red
                                    End If
                                    MyOB.xStartColor = origStartColor
                                    MyOB.xEndColor = origEndColor
                                    MyOB.ForeColor = origForecolor

                                    Exit Sub
                                End If

                                frmTischplanPVSW.Tischplan.Zimmerzuordnung_speichern(CLng(sTouchnr), Zimmernr)
                                If Tischfarbe_rot = True Then
                                    Me.ForeColor = Color.Red
                                End If
                                MyOB.xStartColor = origStartColor
                                MyOB.xEndColor = origEndColor
                                MyOB.ForeColor = origForecolor
                                frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = True
                                Exit Sub

                            End If
                        End If
                    End If

                    ' Reached when a branch above set Tischzusammenaufheben. If
                    ' Zimmerzuordnungaufheben is also set, the link is removed through
                    ' Abbrechen_nachZuordnungloeschen; otherwise TischZugehoerigkeit_auslesen and
                    ' Abbrechen2 run. Either way the table is not opened.
                    If frmTischplanPVSW.Tischplan.Tischzusammenaufheben = True Then

                        If frmTischplanPVSW.Tischplan.Zimmerzuordnungaufheben = True Then
                            '23/06/08 Revision 202 : neu
                            'statt spezieller Rücknahmefunktion neue Prozedur, die bewirkt, dass wie nach einer Ordercard
                            'Veränderungen widergespiegelt werden
                            frmTischplanPVSW.Tischplan.Abbrechen_nachZuordnungloeschen(sTouchnr)

                        Else
                            frmTischplanPVSW.Tischplan.TischZugehoerigkeit_auslesen(sender, MyOB.Tag)
                            frmTischplanPVSW.Tischplan.Abbrechen2()
                        End If
                        frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = True
                        Exit Sub
                    Else
                        If frmTischplanPVSW.Tischplan.Winkel = True Then
                            ' Only rectangles can be rotated; ellipses get a message instead.
                            If oButtonAussehen = 1 Then
                                Dim frmMsg As frmMessagebox
                                frmMsg = New frmMessagebox("Es können nur eckige Buttons gedreht werden!", "Tischplan", 4, 1)
                                frmMsg.ShowDialog()
                            Else
                                ' The name is read before Dispose because the control is disposed
                                ' here, and Winkel_aendern then works by name. The third argument
                                ' is True only when clsRotieren.aktRotButton holds another button
                                ' name, which is then replaced; the value "Button" there leads to
                                ' False, just as the same name does.
                                Dim name2 As String
                                name2 = MyOB.Name
                                MyOB.Dispose(True)

                                If clsRotieren.aktRotButton = "Button" Then
                                    clsRotieren.aktRotButton = name2
                                    frmTischplanPVSW.Tischplan.Winkel_aendern(name2, False)
                                ElseIf name2 = clsRotieren.aktRotButton Then
                                    frmTischplanPVSW.Tischplan.Winkel_aendern(name2, False)
                                Else
                                    clsRotieren.aktRotButton = name2
                                    frmTischplanPVSW.Tischplan.Winkel_aendern(name2, True)
                                End If
                                frmTischplanPVSW.Tischplan.Tischplan_geaendert = True
                            End If
                            Exit Sub

                        ElseIf frmTischplanPVSW.Tischplan.Verschieben = True Then
                            '######## Verschieben *************
                            OBXanfang = MyOB.Left
                            ' Drag start. The position is saved for a possible reset in MouseUp,
                            ' and the grab point together with MoveMouseDown lets MouseMove follow
                            ' the pointer.
                            OBYanfang = MyOB.Top

                            MoveMouseDown = True
                            MoveX = e.X
                            MoveY = e.Y
                        ElseIf frmTischplanPVSW.Tischplan.Veraendern = True Then
                            '######### Veraendern (aufziehen) **********
                            'Breite und Hoehe werden auf die aktuellen gesetzt
                            MoveX = e.X
                            ' Resize start. The grab point and the current size become the base
                            ' for MouseMove, and the minimums are read again from clsMaximieren so
                            ' that later changes to those values apply.
                            MoveY = e.Y

                            obWidth = MyOB.width
                            obHeight = MyOB.height

                            'Mindestwerte ermitteln in allen Größenstufen
                            obuttonMindestWidth = clsMaximieren.Tischlaenge
                            obuttonMindestHeight = clsMaximieren.Tischhoehe

                        Else
                            ' Selection with no mode active. RundeKommatische_sichtbar runs first.
                            ' With ExitOvalbutton set, or for tags that Button_enabled rejects,
                            ' nothing else happens except the direct redraw at the end.
                            Dim bTag As String
                            bTag = MyOB.Tag
                            frmTischplanPVSW.Tischplan.RundeKommatische_sichtbar(MyOB.Name)
                            If frmTischplanPVSW.Tischplan.ExitOvalbutton Then
                                ' 20/06/08 Revision 181 : neu
                                ' Focus auf Ovalbutton wenn ExitOvalbutton=true
                            ElseIf Button_enabled(bTag) = True Then

                                ' Tables without text cannot be selected. Their colours are
                                ' restored without the Tischfarbe_rot step.
                                If Trim(MyOB.text) = "" Then
                                    Dim frmMsg As frmMessagebox

                                    frmMsg = New frmMessagebox("Bitte geben Sie für diesen Tisch eine Tischnummer an!", "Fehler bei der Tischanmeldung", 5, 1)
                                    frmMsg.ShowDialog()
                                    MyOB.xStartColor = origStartColor
                                    MyOB.xEndColor = origEndColor
                                    MyOB.ForeColor = origForecolor
                                    Exit Sub
                                End If

                                '10.02.2008 Revision : 141 keine gemeinschaftlichen Tische mehr aufrufen können
                                If frmTischplanPVSW.Tischplan.zusammengelegtenTisch_ausgeben(MyOB.Name) = True Then
                                    ' Merged tables and tables that no longer exist end with
                                    ' Abbrechen3.
                                    Dim frmMsg As frmMessagebox
                                    frmMsg = New frmMessagebox("Dieser Tisch wurde mit einem anderen zusammengelegt!", "Fehler bei der Tischanmeldung", 5, 1)
                                    frmMsg.ShowDialog()
                                    frmTischplanPVSW.Tischplan.Abbrechen3()
                                    Exit Sub
                                Else
                                    If frmTischplanPVSW.Tischplan.Tischnummer_vorhanden(sTouchnr) Then
                                    Else
                                        '05.02.2008 Revision : 137
                                        Dim frmMsg As frmMessagebox

                                        frmMsg = New frmMessagebox("Dieser Tisch ist nicht mehr vorhanden!", "Fehler bei der Tischanmeldung", 5, 1)

                                        frmMsg.ShowDialog()
                                        frmTischplanPVSW.Tischplan.Abbrechen3()
                                        Exit Sub
                                    End If

                                    'Zimmer oder Stammgast?
                                    '06/02/2006 Revision 42 : neu
                                    Dim Zimmernr As Long

                                    ' When Zimmer_grafisch_aufgebaut is set, the room checks are
                                    ' skipped entirely.
                                    If frmTischplanPVSW.Tischplan.Zimmer_grafisch_aufgebaut = True Then
                                        'seltene Fälle nach und nach abwickeln, erstmal umschiffen
                                    Else


                                        ' For a number known as a room there are three outcomes. A
                                        ' link of 0 means the assignment was removed; this is
                                        ' reported only if the text still contains "/", and the
                                        ' click ends either way. A link other than the table
                                        ' number is refused with Abbrechen_nachZuordnungloeschen.
                                        ' A link equal to the table number lets selection
                                        ' continue.
                                        If frmTischplanPVSW.Tischplan.Tischnummer_alsZimmervorhanden(sTouchnr) Then
                                            Zimmernr = frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr)
                                            If Zimmernr = 0 Then
                                                If MyOB.text.IndexOf("/") <> -1 Then
                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Zuordnung für Tisch " & sTouchnr & " wurde aufgehoben!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    If Tischfarbe_rot = True Then
                                                        Me.ForeColor = Color.Red
                                                    End If
                                                    MyOB.xStartColor = origStartColor
                                                    MyOB.xEndColor = origEndColor
                                                    MyOB.ForeColor = origForecolor
                                                    frmTischplanPVSW.Tischplan.Abbrechen5()
                                                End If
                                                Exit Sub
                                            Else
                                                If Zimmernr = CLng(sTouchnr) Then
                                                Else
                                                    'Vorsicht Stammgast

                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    frmTischplanPVSW.Tischplan.Abbrechen_nachZuordnungloeschen(sTouchnr)
                                                    frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    End If

                                    '---Start Stammgast---
                                    If frmTischplanPVSW.Tischplan.Stammgast_grafisch_aufgebaut = True Then
                                        ' Guest checks with the same three outcomes. With
                                        ' Stammgast_grafisch_aufgebaut set, a link of 0 always
                                        ' shows a message, worded according to whether the text
                                        ' contains "/".
                                        If frmTischplanPVSW.Tischplan.Tischnummer_alsGastvorhanden(sTouchnr) Then

                                            Zimmernr = frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr)
                                            If Zimmernr = 0 Then
                                                If MyOB.text.IndexOf("/") <> -1 Then
                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Zuordnung für Tisch " & sTouchnr & " wurde aufgehoben, bitte über den zugehörigen Stammgastbutton öffnen!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    If Tischfarbe_rot = True Then
                                                        Me.ForeColor = Color.Red
                                                    End If
                                                    MyOB.xStartColor = origStartColor
                                                    MyOB.xEndColor = origEndColor
                                                    MyOB.ForeColor = origForecolor
                                                    frmTischplanPVSW.Tischplan.Abbrechen5()
                                                Else
                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Bitte über den zugehörigen Stammgastbutton öffnen!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    If Tischfarbe_rot = True Then
                                                        Me.ForeColor = Color.Red
                                                    End If
                                                    MyOB.xStartColor = origStartColor
                                                    MyOB.xEndColor = origEndColor
                                                    MyOB.ForeColor = origForecolor
                                                End If

                                                Exit Sub
                                            Else
                                                If Zimmernr = CLng(sTouchnr) Then
                                                Else
                                                    'Vorsicht Stammgast

                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    frmTischplanPVSW.Tischplan.Abbrechen_nachZuordnungloeschen(sTouchnr)
                                                    frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    Else 'seltene Fälle abwickeln, erstmal umschiffen
                                        ' The same guest checks when Stammgast_grafisch_aufgebaut
                                        ' is not set, with the room-style message for a link of 0.
                                        If frmTischplanPVSW.Tischplan.Tischnummer_alsGastvorhanden(sTouchnr) Then
                                            Zimmernr = frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(sTouchnr)

                                            If Zimmernr = 0 Then
                                                If MyOB.text.IndexOf("/") <> -1 Then
                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Zuordnung für Tisch " & sTouchnr & " wurde aufgehoben!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    If Tischfarbe_rot = True Then
                                                        Me.ForeColor = Color.Red
                                                    End If
                                                    MyOB.xStartColor = origStartColor
                                                    MyOB.xEndColor = origEndColor
                                                    MyOB.ForeColor = origForecolor
                                                    frmTischplanPVSW.Tischplan.Abbrechen5()
                                                End If

                                                Exit Sub
                                            Else
                                                If Zimmernr = CLng(sTouchnr) Then
                                                Else
                                                    'Vorsicht Stammgast

                                                    Dim frmMsg As frmMessagebox
                                                    frmMsg = New frmMessagebox("Dieser Tisch ist einem Zimmer/Stammgast zugeordnet!", "Fehler bei der Tischanmeldung", 5, 1)
                                                    frmMsg.ShowDialog()
                                                    frmTischplanPVSW.Tischplan.Abbrechen_nachZuordnungloeschen(sTouchnr)
                                                    frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False

                                                    Exit Sub
                                                End If
                                            End If

                                        End If
                                    End If
                                    '---Ende Stammgast---

                                    Dim ltouchnr As Long
                                    ' Multiplying the string converts it numerically under Option
                                    ' Strict Off, so a non-numeric sTouchnr throws here and ends
                                    ' in the Catch.
                                    ltouchnr = sTouchnr * 100

                                    ' Text starting with "," marks a split table: its current
                                    ' number is Aktueller_Splittisch followed by the trimmed text,
                                    ' so "200" and ",3" give "200,3". Empty text cannot reach this
                                    ' Substring because it was refused above.
                                    If Trim(MyOB.text.Substring(0, 1)) = "," Then
                                        Dim splitTischnummer As String
                                        splitTischnummer = CStr(clsAktuellerTisch.Aktueller_Splittisch) & Trim(MyOB.text)
                                        clsAktuellerTisch.Aktuelle_Tischnummer = splitTischnummer
                                        Exit Sub
                                    End If

                                    ' Otherwise the table number itself becomes current. Both
                                    ' cases exit before the direct redraw.
                                    clsAktuellerTisch.Aktuelle_Tischnummer = Trim(sTouchnr)
                                    Exit Sub

                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' Direct redraw for the paths that fall through. It draws on a Graphics from
            ' CreateGraphics, outside Paint, with the ellipse or rectangle inset by 1 pixel and
            ' the focus outline inset by 3. The Refresh below then repaints through Paint.
            Dim g As Graphics

            g = CreateGraphics()
            Dim s As System.Drawing.SizeF
            s = g.MeasureString(xtext, Me.Font)


            g.Clear(MyBase.BackColor)
            If oButtonAussehen = 1 Then
                g.FillEllipse(ButtonBrush, 1, 1, width - 2, height - 2)
                If HaveFocus And xShowFocus Then g.DrawEllipse(MyPen, 3, 3, width - 6, height - 6)

            Else
                g.FillRectangle(ButtonBrush, 1, 1, width - 2, height - 2)
                If HaveFocus And xShowFocus Then g.DrawRectangle(MyPen, 3, 3, width - 6, height - 6)

            End If

            ' Centres the text using the measured size: for width 80, height 35 and a string
            ' measuring 40 by 14, it starts at (20, 10.5).
            g.DrawString(xtext, Font, TextBrush, (width - s.Width) / 2, (height - s.Height) / 2)
            g.Dispose()

            ' Empty text is tested first because Substring(0, 1) throws on an empty string. For
            ' other texts that do not start with ",", Aktueller_Splittisch is set to this table,
            ' so a later split button can use it as its prefix.
            If MyOB.text = "" Then
                Me.Refresh()
            Else
                '24/01/06 Revision 18
                'hier darf kein Zahlenvergleich stattfinden, sonst wird z.B. 200.1,3 falsch verglichen
                If Trim(MyOB.text.Substring(0, 1)) = "," Then
                Else
                    '01/02/06 Revision 31 : Neu
                    'clsAktuellerTisch.Aktueller_Splittisch auch bei der 1. Auswahl füllen
                    clsAktuellerTisch.Aktueller_Splittisch = sTouchnr
                End If
                Me.Refresh()
            End If

        Catch ex As Exception
            ' Both branches report the exception, pass "E" through Tischnummer_uebergeben, cancel
            ' with Abbrechen2 and close the form; only the message depends on
            ' Datenbank_nichtgefunden. MouseMove and MouseUp repeat the same handling.
            If frmTischplanPVSW.Tischplan.Datenbank_nichtgefunden Then
                Dim frmMsg As frmMessagebox

                frmMsg = New frmMessagebox("Es konnte keine Verbindung zur Datenbank hergestellt werden! " & ex.Message & "!", "Tischplan", 2, 1)

                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()

                Exit Sub
            Else
                Dim frmMsg As frmMessagebox

                frmMsg = New frmMessagebox("Es ist ein allgemeiner Fehler aufgetreten: " & ex.Message & "!", "Tischplan", 2, 1)

                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()

                Exit Sub
            End If
        Finally
            ' Finally also runs on every Exit Sub inside the Try, so the pen is disposed on each
            ' path.
            MyPen.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Drags while MoveMouseDown is set and, independently, resizes while Veraendern is set and the
    ''' left button is held.
    ''' </summary>
    Private Sub OvalButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Try
            If MoveMouseDown = True Then

                Dim MyOB As OvalButton

                MyOB = sender
                MyOB.BringToFront()
                ' e.X is relative to the control, which has moved since mouse-down, so the delta
                ' is the movement since the last event. Grabbed at (10, 5), a pointer now at (14,
                ' 5) adds 4 to Left, after which the pointer sits at (10, 5) relative to the
                ' control again.
                MyOB.Left = (MyOB.Left + (e.X - MoveX))
                MyOB.Top = (MyOB.Top + (e.Y - MoveY))
            End If

            If frmTischplanPVSW.Tischplan.Veraendern = True Then
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    '******Beginn GroessenÄnderung**********************
                    'Sperre bei aufziehen zu breit bzw. zu hoch
                    Dim Posx, Posy As Integer
                    Dim MyOB As OvalButton

                    MyOB = sender

                    '*** damit zusammengelegt Tisch nicht verändert werden darf ***
                    If frmTischplanPVSW.Tischplan.zusammengelegteTische_ausgeben(Trim(MyOB.Name)) = True Then
                        ' Merged tables are not resized.
                        Exit Sub
                    Else
                        Dim RotButtonliste As New System.Collections.ArrayList
                        RotButtonliste = clsRotierteButtons.Rotierte_Buttons
                        'Ermitteln der hoechsten Position 
                        Posx = maxXPosition * frmTischplanPVSW.Tischplan.Faktor_Maximieren
                        ' Assigning the scaled limits to Integer rounds them; with a factor of
                        ' 1.25, Posx is 1000.
                        Posy = maxYPosition * frmTischplanPVSW.Tischplan.Faktor_MaximierenY

                        ' The test uses the size before this step, so once the right or bottom
                        ' edge is past the limit, no further step is applied in either direction.
                        If (MyOB.Left + MyOB.width > Posx) Then
                            Exit Sub
                        ElseIf (MyOB.Top + MyOB.height > Posy) Then
                            Exit Sub
                        Else

                            Dim rotButtonstring As String
                            ' Rotated buttons listed in clsRotierteButtons keep their size; a null
                            ' list skips the check.
                            If IsNothing(RotButtonliste) Then
                            Else
                                'Alle rotierten Buttons durchgehen; ein rotierter Button darf nicht vergrößert werden
                                For Each rotButtonstring In RotButtonliste
                                    If rotButtonstring = MyOB.Name Then
                                        Exit Sub
                                    End If
                                Next
                            End If

                            MyOB.BringToFront()
                            ' Controls whose names start with "Zusa" use small fixed minimums, 12
                            ' for ellipses and 3 otherwise. All others use obuttonMindestWidth and
                            ' obuttonMindestHeight.
                            If MyOB.Name.Substring(0, 4) = "Zusa" Then
                                Dim verschiebungX As Integer
                                Dim verschiebungY As Integer
                                If oButtonAussehen = 1 Then
                                    verschiebungX = 12
                                    verschiebungY = 12
                                Else
                                    verschiebungX = 3
                                    verschiebungY = 3
                                End If

                                ' The new size is the start size plus the pointer delta, applied
                                ' only while it stays above the minimum; otherwise a size already
                                ' below the minimum is raised to it. With obHeight 40, MoveY 10
                                ' and a minimum of 30, a pointer at y = 1 gives 31. At y = 0 the
                                ' delta is -10, which is not greater than -10, so nothing changes.
                                If ((e.Y - MoveY) > (verschiebungY - obHeight)) Then
                                    ' The control's top does not move while resizing, so e.Y stays
                                    ' measured from the same origin as MoveY. Each assignment runs
                                    ' the shadowed height setter, which rebuilds the brushes and
                                    ' repaints.
                                    MyOB.height = (obHeight) + ((e.Y - MoveY))
                                ElseIf MyOB.height < verschiebungY Then
                                    MyOB.height = verschiebungY
                                End If

                                If (e.X - MoveX > verschiebungX - obWidth) Then
                                    MyOB.width = (obWidth + (e.X - MoveX))
                                ElseIf MyOB.width < verschiebungX Then
                                    MyOB.width = verschiebungX
                                End If
                            Else
                                '20/12/06 Revision 104 : geändert
                                If ((e.Y - MoveY > obuttonMindestHeight - obHeight)) Then
                                    MyOB.height = obHeight + (e.Y - MoveY)
                                ElseIf MyOB.height < obuttonMindestHeight Then
                                    MyOB.height = obuttonMindestHeight
                                End If

                                If (e.X - MoveX > obuttonMindestWidth - obWidth) Then
                                    MyOB.width = obWidth + (e.X - MoveX)
                                ElseIf MyOB.width < obuttonMindestWidth Then
                                    MyOB.width = obuttonMindestWidth
                                End If

                            End If
                        End If
                    End If
                End If
                '******ENDE GroessenÄnderung************************
            End If
        Catch ex As Exception

            'Fehlermeldung Message Box Allgemein

            If frmTischplanPVSW.Tischplan.Datenbank_nichtgefunden Then

                Dim frmMsg As frmMessagebox


                frmMsg = New frmMessagebox("Es konnte keine Verbindung zur Datenbank hergestellt werden! " & ex.Message & "!", "Tischplan", 2, 1)

                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()

                Exit Sub

            Else

                Dim frmMsg As frmMessagebox

                frmMsg = New frmMessagebox("Es ist ein allgemeiner Fehler aufgetreten: " & ex.Message & "!", "Tischplan", 2, 1)

                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()

                Exit Sub
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Handles reservation lookups first. It then finishes a drag or resize by clamping and saving
    ''' the result, and restores the highlight colours. When no mode flag is set, it checks the
    ''' table's assignment and hands the table number to the form before closing it.
    ''' </summary>
    Private Sub OvalButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp


        Dim MyOB As OvalButton
        MyOB = sender
        Dim positionX, positionY As Integer
        Dim RbtnsListe As New System.Collections.ArrayList

        Dim stouchnr As String

        ' Resolved before the Try, as in MouseDown, so errors from this call are not handled by
        ' the Catch.
        stouchnr = frmTischplanPVSW.Tischplan.ButtonTag_Bezeichnungauslesen(Trim(MyOB.Tag))


        Try


            If frmTischplanPVSW.Tischplan.isReservierung = True And frmTischplanPVSW.Tischplan.isSofortResAktiv = True And frmTischplanPVSW.Tischplan.isResInfoAktiv = False Then

                ' Long.Parse throws FormatException for a non-numeric table number, and the Catch
                ' handles it.
                frmTischplanPVSW.Tischplan.resHandler.ShowReservierungDetails(frmTischplanPVSW.Tischplan.dtpRes.Value, Long.Parse(stouchnr), clsVariablen.useZimmer)
                MyOB.xStartColor = origStartColor
                MyOB.xEndColor = origEndColor
                MyOB.ForeColor = origForecolor
                Exit Sub

            ElseIf frmTischplanPVSW.Tischplan.isReservierung = True And frmTischplanPVSW.Tischplan.isResInfoAktiv = True Then
                Dim resExists As Boolean = False
                ' The result chooses between a message and btnAufhebenClick; the colours are
                ' restored in both cases before leaving.
                resExists = frmTischplanPVSW.Tischplan.resHandler.GetResFromTableNr(frmTischplanPVSW.Tischplan.dtpRes.Value, stouchnr)
                If resExists = False Then
                    Dim frmMsg As frmMessagebox

                    frmMsg = New frmMessagebox("Es sind keine Reservierungen vorhanden", "Meldung", 4, 1)
                    frmMsg.ShowDialog()
                Else

                    frmTischplanPVSW.Tischplan.btnAufhebenClick()
                End If
                MyOB.xStartColor = origStartColor
                MyOB.xEndColor = origEndColor
                MyOB.ForeColor = origForecolor
                Exit Sub
            End If

            RbtnsListe = clsRotierteButtons.Rotierte_Buttons
            ' The refresh and the two events come before MoveMouseDown is cleared and before any
            ' clamping.
            Refresh()

            RaiseEvent MouseUp()

            RaiseEvent Click()

            MoveMouseDown = False

            MyOB.BringToFront()
            ' Negative positions are clamped to 0.
            If MyOB.Left < 0 Then MyOB.Left = 0
            If MyOB.Top < 0 Then MyOB.Top = 0

            positionX = maxXPosition * frmTischplanPVSW.Tischplan.Faktor_Maximieren
            positionY = maxYPosition * frmTischplanPVSW.Tischplan.Faktor_MaximierenY

            '###### Begrenzung rechte Fensterseite ##############
            If MyOB.Left + MyOB.width >= positionX Then
                ' Right edge: in resize mode the width shrinks to fit; otherwise the control moves
                ' left. With a limit of 800, Left 750 and width 80, resizing gives width 50 and
                ' Left 750, while moving gives Left 720.
                If frmTischplanPVSW.Tischplan.Veraendern = True Then ' oder im Programm über hoehe und breite begrenzen
                    MyOB.width = positionX - MyOB.Left
                End If
                MyOB.Left = positionX - MyOB.width
            End If
            '###### Begrenzung untere Fensterseite ##############
            If MyOB.Top + MyOB.height >= positionY Then
                If frmTischplanPVSW.Tischplan.Veraendern = True Then ' oder im Programm über hoehe und breite begrenzen
                    ' Same rule for the bottom edge, applied to the height.
                    MyOB.height = positionY - MyOB.Top
                End If
                MyOB.Top = positionY - MyOB.height

            End If

            If MyOB.Name.Substring(0, 4) = "Zusa" Then
            Else
                ' ButtonPosition_pruefen gets the final bounds, and its last argument is True when
                ' the text contains "/". Controls with "Zusa" names are not checked.
                If MyOB.text.IndexOf("/") = -1 Then
                    frmTischplanPVSW.Tischplan.ButtonPosition_pruefen(MyOB.Left, MyOB.Top, MyOB.width, MyOB.height, MyOB.Name, sender, True, stouchnr, False)
                Else
                    frmTischplanPVSW.Tischplan.ButtonPosition_pruefen(MyOB.Left, MyOB.Top, MyOB.width, MyOB.height, MyOB.Name, sender, True, stouchnr, True)
                End If
            End If

            '28.01.2008 : fehler : Tischnummer wurde fälschlicherweise an der Rechnungspositionsdatei zugewiesen
            If frmTischplanPVSW.Tischplan.Tischzusammen = False Then

                ' When Tischzusammen is not set, a drag saves the position and a resize saves the
                ' size, with height before width in the call; both then move the Kommatische
                ' through Kommatische_verschieben. Verschieben or Veraendern is set to True again,
                ' so the mode stays set.
                If frmTischplanPVSW.Tischplan.Verschieben = True Then
                    frmTischplanPVSW.Tischplan.PositionsaenderungSpeichern(MyOB.Left, MyOB.Top, MyOB.Tag)

                    frmTischplanPVSW.Tischplan.Kommatische_verschieben(Trim(MyOB.Tag), True)

                    frmTischplanPVSW.Tischplan.Verschieben = True
                ElseIf frmTischplanPVSW.Tischplan.Veraendern = True Then
                    '13.01.2008
                    Dim rotButtonstring As String
                    ' Rotated buttons leave MouseUp here, before the size is saved and before the
                    ' colour restore below.
                    If IsNothing(RbtnsListe) Then
                    Else
                        'Alle rotierten Buttons durchgehen; ein rotierter Button darf nicht vergrößert werden
                        For Each rotButtonstring In RbtnsListe
                            If rotButtonstring = MyOB.Name Then
                                Exit Sub
                            End If
                        Next
                    End If
                    frmTischplanPVSW.Tischplan.GroessenaenderungSpeichern(MyOB.height, MyOB.width, MyOB.Tag, 1)

                    frmTischplanPVSW.Tischplan.Kommatische_verschieben(Trim(MyOB.Tag), True)

                    frmTischplanPVSW.Tischplan.Veraendern = True
                    frmTischplanPVSW.Tischplan.Tischplan_geaendert = True

                End If

            Else
                ' When Tischzusammen is set, the drag is undone to the start position saved in
                ' MouseDown and Tischzusammen is cleared. Depending on Tisch_nichtzusammengelegt,
                ' the mode is then kept with alleButtons_enablen, or cancelled with Abbrechen and
                ' Zusatzelemente_disablen.
                MyOB.Left = OBXanfang
                MyOB.Top = OBYanfang
                'Nach Zusammenlegen die Ausgangsposition setzen
                frmTischplanPVSW.Tischplan.Abbrechen_nachzusammenlegen()
                frmTischplanPVSW.Tischplan.Tischzusammen = False
                If frmTischplanPVSW.Tischplan.Tisch_nichtzusammengelegt = True Then
                    If frmTischplanPVSW.Tischplan.Veraendern = True Then
                        frmTischplanPVSW.Tischplan.Veraendern = True
                        frmTischplanPVSW.Tischplan.alleButtons_enablen()

                    ElseIf frmTischplanPVSW.Tischplan.Verschieben = True Then
                        frmTischplanPVSW.Tischplan.Verschieben = True
                        frmTischplanPVSW.Tischplan.alleButtons_enablen()

                    End If
                Else

                    If frmTischplanPVSW.Tischplan.Veraendern = True Then
                        frmTischplanPVSW.Tischplan.Abbrechen()
                    ElseIf frmTischplanPVSW.Tischplan.Verschieben = True Then
                        frmTischplanPVSW.Tischplan.Abbrechen()
                    End If
                    frmTischplanPVSW.Tischplan.Zusatzelemente_disablen()
                End If
            End If

            ' Controls with "Zusa" names are sent behind the others after every release.
            If MyOB.Name.Substring(0, 4) = "Zusa" Then
                MyOB.SendToBack()
            End If
            '24/03/07 Revision 121 : neu
            'nur wenn nicht in sonderfunktion zurückschaltung der form auf Ausgangsposition
            If frmTischplanPVSW.Tischplan.Tischnummer = False And frmTischplanPVSW.Tischplan.Einfaerben = False And frmTischplanPVSW.Tischplan.Tisch_Komma = False And _
                frmTischplanPVSW.Tischplan.Winkel = False And frmTischplanPVSW.Tischplan.Veraendern = False And _
                frmTischplanPVSW.Tischplan.Einfaerben_beginn = False And frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False And frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = False And _
                frmTischplanPVSW.Tischplan.TischKopieren = False Then
                ' Restores the colours when no editing mode is active and the table is not blocked
                ' from opening. Tischfarbe_rot is then cleared, so the next click starts from
                ' False.
                If Tischfarbe_rot = True Then
                    Me.ForeColor = Color.Red
                    MyOB.xStartColor = origStartColor
                    MyOB.xEndColor = origEndColor
                    MyOB.ForeColor = origForecolor

                Else
                    MyOB.xStartColor = origStartColor
                    MyOB.xEndColor = origEndColor
                    MyOB.ForeColor = origForecolor
                End If
                Tischfarbe_rot = False
            End If
            ' Opening the table needs every listed flag to be False, including Loeschen,
            ' Tischzusammenaufheben and Verschieben, which the restore block above does not test.
            If frmTischplanPVSW.Tischplan.Tischnummer = False And frmTischplanPVSW.Tischplan.Loeschen = False And frmTischplanPVSW.Tischplan.Einfaerben = False And _
                    frmTischplanPVSW.Tischplan.Tisch_Komma = False And frmTischplanPVSW.Tischplan.Tischzusammenaufheben = False And _
                        frmTischplanPVSW.Tischplan.Winkel = False And frmTischplanPVSW.Tischplan.Verschieben = False And frmTischplanPVSW.Tischplan.Veraendern = False And _
                        frmTischplanPVSW.Tischplan.Einfaerben_beginn = False And frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False And frmTischplanPVSW.Tischplan.TischEinstellungenKopieren = False And _
                        frmTischplanPVSW.Tischplan.TischKopieren = False Then
                '31.01.2008 Fehler : Verschieben von Tischen : Rechnungsträger durfte nur geschrieben werden
                'wenn ein Stammgast vorhanden war

                '18.03.2009 : neu eingebaut : /-Tisch
                Dim zuordnungTeil As String
                Dim akttouchnr As String
                ' With "/" in the text, zuordnungTeil starts just after "/" and stops two
                ' characters before "-": with "/" at index 3 and "-" at index 10, Substring(4, 5)
                ' takes indices 4 to 8. When "-" is missing or no more than two places after "/",
                ' zuordnungTeil stays Nothing.
                If MyOB.text.IndexOf("/") <> -1 Then
                    Dim indexStrich As Integer
                    Dim indexMinus As Integer
                    indexStrich = MyOB.text.IndexOf("/")
                    indexMinus = MyOB.text.IndexOf("-")
                    If indexStrich + 2 < indexMinus Then
                        zuordnungTeil = MyOB.text.Substring(indexStrich + 1, indexMinus - indexStrich - 2)

                    End If
                Else
                    zuordnungTeil = Trim(MyOB.text)
                End If
                ' A zuordnungTeil equal to the table number means the text shows no other
                ' assignment. The table must then have no link, and Rechnungstraeger_uebergeben(0)
                ' is used.
                If zuordnungTeil = stouchnr Then

                    ' A non-zero link for a table whose text shows none is reported; the open is
                    ' cancelled with Abbrechen5, and Tisch_nicht_oeffnen is cleared.
                    If frmTischplanPVSW.Tischplan.Tischnr_Zimmerauslesen(stouchnr) = 0 Then
                        frmTischplanPVSW.Tischplan.Rechnungstraeger_uebergeben(0)
                    Else

                        ' Zimmerzuordnung nicht für diesen Tisch
                        '01.08.2005 : falls abgewiesen wird Flagge : Tisch_nicht_oeffnen gesetzt 
                        'da sonst der Tisch nach der Meldung geöffnet wird
                        Dim frmMsg As frmMessagebox
                        frmMsg = New frmMessagebox("Neue Zuordnung für Tisch " & stouchnr & " vorhanden!", "Tischplan", 4, 1)
                        frmMsg.ShowDialog()
                        frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False
                        '12/06/2006 Revision 74 : neu : Zimmer / Stammgast ändern 
                        frmTischplanPVSW.Tischplan.Abbrechen5()
                        Exit Sub
                    End If
                Else

                    akttouchnr = zuordnungTeil
                    ' Drops the first three characters to get the number. The link must point back
                    ' to this table before Rechnungstraeger_uebergeben is called; otherwise the
                    ' change is reported and the open cancelled. A part shorter than three
                    ' characters makes Substring throw, and the Catch handles it.
                    akttouchnr = akttouchnr.Substring(3)
                    '1/04/07 Revision 120 : neu
                    If frmTischplanPVSW.Tischplan.Zimmernr_Tischauslesen(akttouchnr) = CLng(stouchnr) Then
                        frmTischplanPVSW.Tischplan.Rechnungstraeger_uebergeben(akttouchnr)

                    Else
                        ' Zimmerzuordnung nicht für diesen Tisch

                        Dim frmMsg As frmMessagebox
                        frmMsg = New frmMessagebox("Zuordnung für Tisch " & stouchnr & " wurde geändert / aufgehoben!", "Tischplan", 4, 1)
                        frmMsg.ShowDialog()
                        '01.08.2005 : falls abgewiesen wird Flagge : Tisch_nicht_oeffnen gesetzt 
                        'da sonst der Tisch nach der Meldung geöffnet wird
                        frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False
                        '12/06/2006 Revision 74 : neu : Zimmer / Stammgast ändern
                        frmTischplanPVSW.Tischplan.Abbrechen5()
                        Exit Sub
                    End If
                End If


                ' Passes the table number to the form, cancels the mode state with Abbrechen2,
                ' restores the colours and closes the form; both branches of mitKellnerschloss
                ' lead to Close.
                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben(stouchnr)

                frmTischplanPVSW.Tischplan.Abbrechen2()

                If Tischfarbe_rot = True Then
                    Me.ForeColor = Color.Red
                    MyOB.xStartColor = origStartColor
                    MyOB.xEndColor = origEndColor
                    MyOB.ForeColor = origForecolor
                Else
                    MyOB.xStartColor = origStartColor
                    MyOB.xEndColor = origEndColor
                    MyOB.ForeColor = origForecolor
                End If
                Tischfarbe_rot = False
                If frmTischplanPVSW.Tischplan.mitKellnerschloss Then

                    frmTischplanPVSW.Tischplan.Close()

                Else

                    frmTischplanPVSW.Tischplan.Close()
                End If
            End If
            ' Cleared on every path that reaches here, so a Tisch_nicht_oeffnen set during
            ' MouseDown blocks only the current click.
            frmTischplanPVSW.Tischplan.Tisch_nicht_oeffnen = False

        Catch ex As Exception
            If frmTischplanPVSW.Tischplan.Datenbank_nichtgefunden Then

                Dim frmMsg As frmMessagebox

                frmMsg = New frmMessagebox("Es konnte keine Verbindung zur Datenbank hergestellt werden! " & ex.Message & "!", "Tischplan", 2, 1)
                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()
                Exit Sub

            Else

                Dim frmMsg As frmMessagebox

                frmMsg = New frmMessagebox("Es ist ein allgemeiner Fehler aufgetreten: " & ex.Message & "!", "Tischplan", 2, 1)
                frmMsg.ShowDialog()

                frmTischplanPVSW.Tischplan.Tischnummer_uebergeben("E")
                frmTischplanPVSW.Tischplan.Abbrechen2()
                frmTischplanPVSW.Tischplan.Close()

                Exit Sub

            End If

        End Try

    End Sub


    ''' <summary>
    ''' Writes xWidth and xHeight back through the shadowed properties, so a size set directly on
    ''' the base control reverts to the logical size. It then draws a fill over the whole box, plus
    ''' the centred text, through CreateGraphics.
    ''' </summary>
    Private Sub OvalButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim g As Graphics
        g = CreateGraphics()
        Dim s As System.Drawing.SizeF
        s = g.MeasureString(xtext, Me.Font)
        width = xWidth
        height = xHeight
        g.Clear(MyBase.BackColor)
        If oButtonAussehen = 1 Then
            g.FillEllipse(ButtonBrush, 0, 0, xWidth, xHeight)
        Else
            g.FillRectangle(ButtonBrush, 0, 0, xWidth, xHeight)
        End If

        g.DrawString(xtext, Font, TextBrush, (width - s.Width) / 2.0!, (height - s.Height) / 2.0!)
        g.Dispose()

    End Sub

#End Region


#Region "Paint OwizadButton"

    ''' <summary>
    ''' Builds the whole image in back_buffer, sets the control Region to the drawn shape so only
    ''' that shape is shown and receives mouse input, and copies the buffer to the screen. Ellipses
    ''' and rectangles at 0 or 180 degrees share the text drawing at the end; 90 degrees and other
    ''' angles draw their text inline and return early.
    ''' </summary>
    Private Sub OvalButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The previous frame's buffer is disposed before a new one of xWidth by xHeight is made.
        ' Bitmap needs positive sizes, and the shadowed setters refuse values below 1.
        If back_buffer IsNot Nothing Then back_buffer.Dispose()
        back_buffer = New Bitmap(xWidth, xHeight)
        Dim g As Graphics = Graphics.FromImage(back_buffer)
        ' The Region in place before this paint is kept, so the Finally can dispose it once a new
        ' Region has replaced it.
        Dim oldRegion As System.Drawing.Region = MyBase.Region
        Dim focusPen As Pen = Nothing

        Dim MyOB As OvalButton
        MyOB = sender

        Dim mypath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath

        Dim reg As System.Drawing.Region
        Dim r As Rectangle

        Dim myStringFormat As New StringFormat
        myStringFormat.Alignment = StringAlignment.Center
        Dim s As SizeF
        s = g.MeasureString(xtext, Me.Font)
        g.Clear(MyBase.BackColor)
        Dim oFarbe1, oFarbe2 As Integer
        Dim oText As String
        oFarbe1 = MyOB.xStartColor.ToArgb()
        oFarbe2 = MyOB.xEndColor.ToArgb()
        oText = xtext

        Try
            '14/05/07 Revision 139 : neu
            If (oFarbe1 = -65536 Or oFarbe1 = -4565549 Or oFarbe1 = -32640 Or oFarbe1 = -65281) AndAlso (oFarbe2 = -65536 Or oFarbe2 = -4565549 Or oFarbe2 = -32640 Or oFarbe2 = -65281) Then
                ' When both colours belong to the same set of four values tested in MouseDown,
                ' FocusBrush becomes solid black. It stays black until ReCreateBrushes runs again.
                FocusBrush.Dispose()
                FocusBrush = New SolidBrush(Color.Black)
            End If
            focusPen = New Pen(FocusBrush)

            If oButtonAussehen = 1 Then

                ' Ellipses are antialiased. The outline is inset by 2 and drawn for all names
                ' except those starting with "Zusa", and the focus outline repeats the same
                ' ellipse.
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                g.FillEllipse(ButtonBrush, 0, 0, xWidth, xHeight)

                If MyOB.Name.Substring(0, 4) = "Zusa" Then
                Else
                    g.DrawEllipse(focusPen, 2, 2, width - 4, height - 4)
                End If

                If HaveFocus And xShowFocus Then g.DrawEllipse(focusPen, 2, 2, width - 4, height - 4)
                ' The Region follows the ellipse, so the corners outside it are neither painted
                ' nor reached by the mouse.
                mypath.AddEllipse(0, 0, xWidth, xHeight)
                reg = New Region(mypath)
                MyBase.Region = reg
            Else

                'hier werden die Werte der Mausposition überprüft und wenn diese größer sind
                'werden sie wieder im Programm gespeichert
                'so daß sie nicht aus dem sichtbaren Bereich getrieben werden können

                If frmTischplanPVSW.Tischplan.Veraendern Then

                Else

                    ' Outside resize mode, a rectangle sticking out past the scaled limits is
                    ' pulled back inside and its new position saved: with a limit of 800, Left 760
                    ' and xWidth 80, Left becomes 720.
                    Dim verschiebung As Boolean = False
                    Dim positionX, positionY As Integer

                    positionX = maxXPosition * frmTischplanPVSW.Tischplan.Faktor_Maximieren
                    positionY = maxYPosition * frmTischplanPVSW.Tischplan.Faktor_MaximierenY

                    If (MyOB.Left + xWidth > positionX) Then
                        MyOB.Left = positionX - xWidth
                        verschiebung = True
                    End If
                    If (MyOB.Top + xHeight > positionY) Then
                        MyOB.Top = positionY - xHeight
                        verschiebung = True
                    End If

                    If verschiebung = True Then
                        frmTischplanPVSW.Tischplan.PositionsaenderungSpeichern(MyOB.Left, MyOB.Top, MyOB.Tag)
                    End If

                End If

                ' At 0 and 180 degrees the rectangle is filled unrotated, and r, the layout
                ' rectangle used for the text at the end, is set to the full box.
                If aktWinkel = 0 Or aktWinkel = 180 Then

                    g.FillRectangle(ButtonBrush, 0, 0, xWidth, xHeight)

                    If MyOB.Name.Substring(0, 4) = "Zusa" Then
                    Else
                        g.DrawRectangle(focusPen, 2, 2, width - 4, height - 4)
                    End If

                    If HaveFocus And xShowFocus Then g.DrawRectangle(focusPen, 2, 2, width - 4, height - 4)
                    r = New Rectangle(0, 0, xWidth, xHeight)
                    mypath.AddRectangle(r)
                    reg = New Region(mypath)
                    MyBase.Region = reg

                Else

                    ' gr1 is a second Graphics on the same bitmap, so its rotated drawing and g's
                    ' unrotated drawing end up in one image. Antialiasing is enabled only on gr1.
                    Dim gr1 As Graphics = Graphics.FromImage(back_buffer)

                    gr1.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

                    Dim s1 As SizeF
                    s1 = gr1.MeasureString(xtext, Me.Font)
                    gr1.Clear(MyBase.BackColor)

                    ' At 90 degrees, OB_rechteck_berechnen has already swapped xWidth and xHeight,
                    ' so a plain fill of the box is enough and the text stays horizontal.
                    If aktWinkel = 90 Then

                        g.FillRectangle(ButtonBrush, 0, 0, xWidth, xHeight)

                        If MyOB.Name.Substring(0, 4) = "Zusa" Then
                        Else
                            g.DrawRectangle(focusPen, 2, 2, width - 4, height - 4)
                        End If

                        If HaveFocus And xShowFocus Then g.DrawRectangle(focusPen, 2, 2, width - 4, height - 4)

                        If MyOB.text.IndexOf("/") = -1 Then
                            If useIco = True Then
                                g.DrawIcon(ico, (width - s.Width) / 2.0!, (height - s.Height) / 2.0!)
                            End If
                            g.DrawString(xtext, Font, TextBrush, (width - s.Width) / 2.0!, (height - s.Height) / 2.0!)
                        Else
                            'Revision 108 : Begin
                            'Bei Rechtecken wird der Text in 2 Zeilen umgebrochen, wenn der Platz zu klein ist
                            If CSng(Oheight / clsFaktor.FaktorX) < 30.0! Then

                                ' All three threshold outcomes here draw the text the same way:
                                ' centred horizontally in a rectangle starting at (2, 2) with the
                                ' box size, wrapping as needed.
                                Dim rect1 As New RectangleF(2, 2, width, height)
                                If useIco = True Then
                                    g.DrawIcon(ico, rect1.X, rect1.Y)
                                End If
                                g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                            Else
                                If CSng(Owidth / clsFaktor.FaktorX) < 30.0! Then
                                    Dim rect1 As New RectangleF(2, 2, width, height)
                                    If useIco = True Then
                                        g.DrawIcon(ico, rect1.X, rect1.Y)
                                    End If
                                    g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                                Else
                                    Dim rect1 As New RectangleF(2, 2, width, height)
                                    If useIco = True Then
                                        g.DrawIcon(ico, rect1.X, rect1.Y)
                                    End If
                                    g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                                End If
                            End If
                            'Revision 108 : end
                        End If
                        r = New Rectangle(0, 0, xWidth, xHeight)
                        mypath.AddRectangle(r)
                        reg = New Region(mypath)
                        MyBase.Region = reg

                        ' g and gr1 are disposed before the buffer is copied; the Finally then
                        ' disposes g again.
                        g.Dispose()
                        gr1.Dispose()
                        e.Graphics.DrawImageUnscaled(back_buffer, 0, 0)
                        Return
                    Else

                        Dim groupPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                        Dim myMatrix As System.Drawing.Drawing2D.Matrix = New System.Drawing.Drawing2D.Matrix

                        ' Angles below 91 (other than 0 and 90) shift the origin right by a2
                        ' before rotating. Rotating by a positive angle in screen coordinates
                        ' swings the height side towards negative x by about a2. For 80 by 35 at
                        ' 30 degrees, a2 = 18 puts the corner at (18, 0) and the leftmost corner
                        ' near x = 0.5.
                        If aktWinkel < 91 Then

                            gr1.TranslateTransform(CInt(a2), 0)
                            ' Stores 0 in the shared clsRotieren.ErsterWert; the branch for larger
                            ' angles stores xWidth.
                            clsRotieren.ErsterWert = 0
                            gr1.RotateTransform(aktWinkel)

                            ' The unrotated Owidth by Oheight rectangle is drawn in the rotated
                            ' frame, so it appears turned inside the bounding box.
                            gr1.FillRectangle(ButtonBrush, 0, 0, Owidth, Oheight)

                            If MyOB.Name.Substring(0, 4) = "Zusa" Then
                            Else
                                gr1.DrawRectangle(focusPen, 2, 2, Owidth - 4, Oheight - 4)
                            End If

                            If MyOB.text.IndexOf("/") = -1 Then
                                ' Text without "/" is drawn after ResetTransform, so it stays
                                ' horizontal and centred in the box. Text with "/" is drawn in the
                                ' rotated frame and turns with the rectangle. The icon is drawn
                                ' through g at a quarter offset.
                                gr1.ResetTransform()
                                If useIco = True Then
                                    g.DrawIcon(ico, (width - s.Width) / 4.0!, (height - s.Height) / 4.0!)
                                End If
                                gr1.DrawString(xtext, Font, TextBrush, (width - s1.Width) / 2.0!, (height - s1.Height) / 2.0!)
                            Else
                                'Revision 108
                                If CSng(Oheight / clsFaktor.FaktorX) < 30.0! Then

                                    Dim rect1 As New RectangleF(2, 2, Owidth, Oheight)
                                    If useIco = True Then
                                        g.DrawIcon(ico, rect1.X, rect1.Y)
                                    End If
                                    gr1.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                                    gr1.ResetTransform()
                                Else
                                    If CSng(Owidth / clsFaktor.FaktorX) < 30.0! Then
                                        Dim rect1 As New RectangleF(2, 2, Owidth, Oheight)
                                        If useIco = True Then
                                            g.DrawIcon(ico, rect1.X, rect1.Y)
                                        End If
                                        gr1.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                                        gr1.ResetTransform()
                                    Else
                                        Dim rect1 As New RectangleF(2, 2, Owidth, Oheight)
                                        If useIco = True Then
                                            g.DrawIcon(ico, rect1.X, rect1.Y)
                                        End If
                                        gr1.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                                        gr1.ResetTransform()
                                    End If
                                End If
                            End If

                            r = New Rectangle()
                            r = New Rectangle(0, 0, Owidth, Oheight)

                            groupPath.AddRectangle(r)

                            ' The Region path gets the same translation and rotation as the
                            ' drawing, so the clickable area matches the rotated rectangle rather
                            ' than the whole box.
                            myMatrix.Translate(CInt(a2), 0)
                            myMatrix.Rotate(aktWinkel)

                            groupPath.Transform(myMatrix)


                            reg = New Region(groupPath)
                            MyBase.Region = reg
                            gr1.Dispose()
                            groupPath.Dispose()
                            myMatrix.Dispose()
                            e.Graphics.DrawImageUnscaled(back_buffer, 0, 0)
                            Return

                        Else

                            ' Larger angles shift the origin to (xWidth, b2). For 80 by 35 at 135
                            ' degrees the box is 82 by 82, and the corners land near (82, 25),
                            ' (25.4, 81.6), (57.3, 0.3) and (0.7, 56.8), all inside it.
                            gr1.TranslateTransform(xWidth, CInt(b2))
                            clsRotieren.ErsterWert = xWidth
                            gr1.RotateTransform(aktWinkel)

                            gr1.FillRectangle(ButtonBrush, 0, 0, Owidth, Oheight)

                            If MyOB.Name.Substring(0, 4) = "Zusa" Then
                            Else
                                gr1.DrawRectangle(focusPen, 2, 2, Owidth - 4, Oheight - 4)
                            End If

                            ' Text is always drawn horizontally in this branch, centred with the
                            ' size measured on gr1.
                            gr1.ResetTransform()
                            If useIco = True Then
                                g.DrawIcon(ico, (width - s1.Width) / 2.0!, (height - s1.Height) / 2.0!)
                            End If

                            gr1.DrawString(xtext, Font, TextBrush, (width - s1.Width) / 2.0!, (height - s1.Height) / 2.0!)
                            r = New Rectangle()
                            r = New Rectangle(0, 0, Owidth, Oheight)


                            groupPath.AddRectangle(r)

                            myMatrix.Translate(xWidth, CInt(b2))
                            myMatrix.Rotate(aktWinkel)

                            groupPath.Transform(myMatrix)


                            reg = New Region(groupPath)
                            MyBase.Region = reg
                            gr1.Dispose()
                            groupPath.Dispose()
                            myMatrix.Dispose()
                            e.Graphics.DrawImageUnscaled(back_buffer, 0, 0)
                            Return

                        End If

                    End If

                End If

            End If

            ' Shared text drawing for ellipses and for rectangles at 0 or 180 degrees. Ellipse
            ' text is centred on width / 2 by the Center alignment.
            If oButtonAussehen = 1 Then
                If useIco = True Then
                    g.DrawIcon(ico, CInt(width / 4), (height - s.Height) / 4.0!)
                End If
                g.DrawString(xtext, Font, TextBrush, width / 2.0, (height - s.Height) / 2.0!, myStringFormat)
            Else
                '14/05/07 
                If MyOB.text.IndexOf("/") = -1 Then

                    ' Rectangle text without "/" is laid out in r, starting at the vertically
                    ' centred y. r is set only on this rectangle path; the ellipse branch never
                    ' sets it.
                    Dim rect1 As New RectangleF(r.X, (height - s.Height) / 2.0!, r.Width, r.Height)
                    If useIco = True Then
                        g.DrawIcon(ico, r.X, r.Y)
                    End If

                    g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                Else
                    'Revision 108 : neues Verkürzen bei text zu klein 
                    If CSng(height / clsFaktor.FaktorX) < 25.0! Then

                        ' Text with "/" is lowered by 10 when height divided by clsFaktor.FaktorX
                        ' is below 25, starts at r.Y + 10 when the scaled width is below 55, and
                        ' is centred vertically otherwise. With FaktorX 1.0 and height 20, the
                        ' first case applies.
                        Dim rect1 As New RectangleF(r.X, (height - s.Height) / 2.0! + 10, r.Width, r.Height)
                        If useIco = True Then
                            g.DrawIcon(ico, r.X, r.Y)
                        End If

                        g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                    Else
                        If CSng(width / clsFaktor.FaktorX) < 55.0! Then
                            Dim rect1 As New RectangleF(r.X, r.Y + 10, r.Width, r.Height)
                            If useIco = True Then
                                g.DrawIcon(ico, r.X, r.Y)
                            End If

                            g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                        Else
                            Dim rect1 As New RectangleF(r.X, (height - s.Height) / 2.0!, r.Width, r.Height)
                            If useIco = True Then
                                g.DrawIcon(ico, r.X, r.Y)
                            End If

                            g.DrawString(xtext, Font, TextBrush, rect1, myStringFormat)
                        End If
                    End If
                    'Revision 108 : Ende neu
                End If
            End If
            g.Dispose()
            e.Graphics.DrawImageUnscaled(back_buffer, 0, 0)

        Catch ex As Exception
            ' Exceptions during painting are swallowed: the message goes into a local, and if the
            ' failure comes before the final copy, nothing of this frame reaches the screen.
            Dim message As String
            message = ex.Message
        Finally
            ' g is disposed again after the normal path already disposed it. focusPen, the path
            ' and the StringFormat are released on every exit, including the early Returns.
            g.Dispose()
            If focusPen IsNot Nothing Then focusPen.Dispose()
            mypath.Dispose()
            myStringFormat.Dispose()
            ' The old Region is disposed only when a new one has replaced it; disposing the
            ' current Region would leave the control holding a freed object.
            If oldRegion IsNot Nothing AndAlso oldRegion IsNot MyBase.Region Then oldRegion.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refresh, rather than Invalidate, makes the focus outline appear at once.
    ''' </summary>
    Private Sub OvalButton_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        HaveFocus = True
        Refresh()
    End Sub


    Private Sub OvalButton_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        HaveFocus = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Makes colour changes through ForeColor visible: ReCreateBrushes rebuilds ButtonBrush from
    ''' xStartColor and xEndColor as well as TextBrush. MouseDown relies on this for the highlight.
    ''' </summary>
    Private Sub OvalButton_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ForeColorChanged
        ReCreateBrushes()
        Refresh()
    End Sub

    ''' <summary>
    ''' The brushes do not depend on BackColor, but Paint clears the buffer with it, so the Refresh
    ''' shows the new background.
    ''' </summary>
    Private Sub OvalButton_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.BackColorChanged
        ReCreateBrushes()
        Refresh()
    End Sub

End Class
