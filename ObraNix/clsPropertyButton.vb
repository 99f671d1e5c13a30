Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel

''' <summary>
''' An edit model for one button, laid out for a property grid through Category, Description,
''' Browsable and DefaultProperty attributes. The constructor turns integer sizes and packed ARGB
''' colours into the text and Color values the grid edits, and it snapshots number, width and height
''' as originals. Each validating setter either accepts the new text or shows a modal frmMessagebox
''' and falls back to that original, so a rejected edit never stays. Two constructor flags can
''' freeze size and shape. Tischnummer also refuses numbers already listed in AlleTischnummern.
''' </summary>
<DefaultPropertyAttribute("Tischnummer")> _
Public Class clsPropertyButton

    ''' <summary>
    ''' Width and height are kept as text because the setters validate the typed string before
    ''' storing it.
    ''' </summary>
    Protected bWidth As String
    Protected bHeight As String
    Protected bColor1 As Color
    Protected bColor2 As Color
    Protected bTischnummer As String

    Protected bRund As Boolean
    Protected bTag As String
    Protected bTischButton As Integer
    Protected bOriginalForm As Integer
    ''' <summary>
    ''' Numbers already in use, checked by the Tischnummer setter; the list may be Nothing, which
    ''' skips the check.
    ''' </summary>
    Protected AlleTischnummern As String()
    ''' <summary>
    ''' Baselines that rejected input falls back to; they are set by the constructor and the
    ''' Original* properties, not by SetNewButton.
    ''' </summary>
    Protected bOriginalTischnummer As String
    Protected bOriginalTischbreite As String
    Protected bOriginalTischhoehe As String
    Protected windowFont As New Font("Arial", 8, FontStyle.Regular)
    Protected fore_Color As Color
    ''' <summary>
    ''' Decimal values for Tischnummer pass only when this is True; it starts False and no member
    ''' here sets it.
    ''' </summary>
    Private MitKomma As Boolean = False
    ''' <summary>
    ''' When True, the Breite and Hoehe setters ignore every write without a message.
    ''' </summary>
    Private Groesse_nichtveraendern As Boolean = False
    ''' <summary>
    ''' When True, the Rund setter ignores writes.
    ''' </summary>
    Private Form_nichtveraendern As Boolean = False
    Protected PTag As String
    Protected PTischButton As Integer
    Protected POriginalForm As Integer

    ''' <summary>
    ''' Colours come from packed ARGB integers, so &amp;HFF0000FF (-16776961) is opaque blue. The
    ''' font is always built in the regular style at size fSchriftgroesse.
    ''' </summary>
    Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer, ByVal pColor1 As Integer, _
    ByVal pColor2 As Integer, ByVal pTischnr As String, ByVal pRund As Boolean, ByVal opTag As String, _
    ByVal opTischButton As Integer, ByVal opOriginalForm As Integer, _
    ByVal opAlleTischNummern As String(), ByVal fColor As Integer, _
    ByVal fSchriftart As String, ByVal fSchriftgroesse As Single, Optional ByVal KeineGroessenaend As Boolean = False, Optional ByVal keineFormaend As Boolean = False)
        Groesse_nichtveraendern = KeineGroessenaend
        Form_nichtveraendern = keineFormaend
        ' An Integer such as 120 becomes the text "120".
        bWidth = Trim(CType(pWidth, String))
        bHeight = Trim(CType(pHeight, String))
        bColor1 = System.Drawing.Color.FromArgb(pColor1)
        bColor2 = System.Drawing.Color.FromArgb(pColor2)
        ' Goes through the ForeColor property, which only stores the value into fore_Color.
        ForeColor = System.Drawing.Color.FromArgb(fColor)
        bTischnummer = pTischnr
        bRund = pRund
        bTag = opTag
        bTischButton = opTischButton
        bOriginalForm = opOriginalForm
        bOriginalTischnummer = pTischnr
        bOriginalTischbreite = Trim(CType(pWidth, String))
        bOriginalTischhoehe = Trim(CType(pHeight, String))
        windowFont = New Font("" & fSchriftart & "", fSchriftgroesse, FontStyle.Regular)
        AlleTischnummern = opAlleTischNummern
    End Sub

    ''' <summary>
    ''' Rebinds tag, button, form and number without validation. The originals stay, so a later
    ''' rejected edit reverts to the constructor's values.
    ''' </summary>
    Public Sub SetNewButton(ByVal opTag As String, ByVal opTischButton As Integer, ByVal opOriginalForm As Integer, ByVal pTischnr As String)
        bTag = opTag
        bTischButton = opTischButton
        bOriginalForm = opOriginalForm
        bTischnummer = pTischnr
    End Sub

    ''' <summary>
    ''' Breite accepts only whole numbers of at most three characters: "250" is stored, while "12,5"
    ''' and "1000" show a message and restore OriginalTischbreite. The fallback is the original
    ''' value, not the last accepted one, so a rejected edit also discards an earlier good one.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("04 Groesse"), System.ComponentModel.DefaultValueAttribute("unknown"), System.ComponentModel.DescriptionAttribute("Breite des Buttons")> _
    Public Property Breite() As String
        Get
            Return bWidth
        End Get
        Set(ByVal Value As String)
            If Not Groesse_nichtveraendern Then
                If IsNumeric(Value) Then
                    ' Both comma and dot are refused, since IsNumeric can accept either as a
                    ' separator.
                    If Value.ToString.IndexOf(",") <> -1 Or Value.ToString.IndexOf(".") <> -1 Then
                        Dim MsgBox As New frmMessagebox("Bitte nur ganzzahlige Nummern eingeben!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bWidth = OriginalTischbreite
                        Exit Property
                    End If
                    ' The limit applies to the raw text length, so "999" is the largest value
                    ' allowed.
                    If Value.ToString.Length > 3 Then
                        Dim MsgBox As New frmMessagebox("Maximal 3-stellige Zahlen erlaubt!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bWidth = OriginalTischbreite
                        Exit Property
                    End If
                    bWidth = Value
                Else
                    Dim MsgBox As New frmMessagebox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", "Tischplan", 4, 1)
                    MsgBox.ShowDialog()
                    bWidth = OriginalTischbreite
                End If
            Else
                Exit Property
            End If

        End Set
    End Property

    ''' <summary>
    ''' Follows the same rules as Breite, restoring OriginalTischhoehe on rejection.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("Höhe des Buttons"), System.ComponentModel.CategoryAttribute("04 Groesse"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property Hoehe() As String
        Get
            Return bHeight
        End Get
        Set(ByVal Value As String)
            If Not Groesse_nichtveraendern Then
                If IsNumeric(Value) Then
                    If Value.ToString.IndexOf(",") <> -1 Or Value.ToString.IndexOf(".") <> -1 Then
                        Dim MsgBox As New frmMessagebox("Bitte nur ganzzahlige Nummern eingeben!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bHeight = OriginalTischhoehe
                        Exit Property
                    End If
                    If Value.ToString.Length > 3 Then
                        Dim MsgBox As New frmMessagebox("Maximal 3-stellige Zahlen erlaubt!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bHeight = OriginalTischhoehe
                        Exit Property
                    End If
                    bHeight = Value
                Else
                    Dim MsgBox As New frmMessagebox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", "Tischplan", 4, 1)
                    MsgBox.ShowDialog()
                    bHeight = OriginalTischhoehe
                End If
            Else
                Exit Property
            End If

        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute("1.Farbe des Buttons"), System.ComponentModel.DefaultValueAttribute("unknown"), System.ComponentModel.CategoryAttribute("02 Aussehen")> _
    Public Property Color1() As Color
        Get
            Return bColor1
        End Get
        Set(ByVal Value As Color)
            bColor1 = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("02 Aussehen"), System.ComponentModel.DescriptionAttribute("2.Farbe des Buttons"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property Color2() As Color
        Get
            Return bColor2
        End Get
        Set(ByVal Value As Color)
            bColor2 = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("02 Aussehen"), System.ComponentModel.DescriptionAttribute("Form des Buttons"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property Rund() As Boolean
        Get
            Return bRund
        End Get
        Set(ByVal Value As Boolean)
            ' A frozen shape drops the write silently, with no message.
            If Form_nichtveraendern Then
                Exit Property
            Else
                bRund = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normalises and validates the typed number: leading zeros are removed, the separator follows
    ''' the Kultur_Schweiz setting, decimals need MitKomma, and a duplicate in AlleTischnummern is
    ''' refused. Every rejection shows a message and restores OriginalTischnummer.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("01 Tischnummer"), System.ComponentModel.DescriptionAttribute("Tischnummer des Buttons"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property Tischnummer() As String
        Get
            Return bTischnummer
        End Get
        Set(ByVal Value As String)
            Dim strTischnummer As String
            Dim i As Integer
            Dim k As Integer

            Dim laenge As Integer = Value.Length

            ' Strips one leading zero per pass, at most as many times as the original length:
            ' "007" becomes "7".
            For i = 1 To laenge Step 1
                If Not Value.StartsWith("0") Then
                    Exit For
                Else
                    Value = Value.Remove(0, 1)
                End If
            Next

            ' The seven-character limit applies after the zeros are gone, so "00012" counts as 2
            ' characters.
            If Value.Length > 7 Then
                Dim MsgBox As New frmMessagebox("Bitte maximal 7-stellige Tischnummern eingeben!", "Tischplan", 4, 1)
                MsgBox.ShowDialog()
                bTischnummer = OriginalTischnummer
                Exit Property
            End If

            ' In Swiss mode a comma is turned into a dot before IsNumeric. The other branch later
            ' turns dots into commas, so each mode works with a single separator.
            If frmTischplanPVSW.Tischplan.Kultur_Schweiz Then
                Value = Value.Replace(",", ".")
            End If

            If IsNumeric(Value) Then
                If frmTischplanPVSW.Tischplan.Kultur_Schweiz Then
                    ' Compares as strings, not numbers: ".5" sorts before "1" and is refused,
                    ' while "10" passes.
                    If Value < CStr(1) Then
                        Dim MsgBox As New frmMessagebox("Tischnummer darf nicht kleiner als 1 sein!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bTischnummer = OriginalTischnummer
                        Exit Property
                    End If
                    ' No separator means a whole number, which is stored as typed after zero
                    ' stripping.
                    If Value.IndexOf(".", 0) = -1 Then
                        bTischnummer = Value
                    Else
                        If Not Me.MitKomma Then
                            Dim MsgBox As New frmMessagebox("Bitte nur ganzzahlige Tischnummern eingeben!", "Tischplan", 4, 1)
                            MsgBox.ShowDialog()
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        End If
                        ' The first and last dot at the same index means exactly one dot, so
                        ' "1.2.3" is refused.
                        If Value.IndexOf(".", 0) = Value.LastIndexOf(".") Then
                            bTischnummer = Value
                        Else
                            MsgBox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", MsgBoxStyle.Information)
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        End If
                        laenge = bTischnummer.Length
                        ' Length minus the dot index counts the dot plus the decimals: "12.345"
                        ' gives 6 - 2 = 4 and is refused, "12.5" gives 2 and becomes "12.50", and
                        ' "12.34" gives 3 and stays.
                        If laenge - bTischnummer.IndexOf(".", 0) > 3 Then
                            Dim MsgBox As New frmMessagebox("Tischnummer darf maximal 2 Nachkommastellen haben!", "Tischplan", 4, 1)
                            MsgBox.ShowDialog()
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        ElseIf laenge - bTischnummer.IndexOf(".", 0) = 2 Then
                            bTischnummer = bTischnummer + "0"
                        End If
                    End If
                Else
                    ' Applies the same rules as the Swiss branch with a comma as the separator,
                    ' after "7.5" is first rewritten to "7,5".
                    Value = Value.Replace(".", ",")
                    If Value < CStr(1) Then
                        Dim MsgBox As New frmMessagebox("Tischnummer darf nicht kleiner als 1 sein!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bTischnummer = OriginalTischnummer
                        Exit Property
                    End If
                    If Value.IndexOf(",", 0) = -1 Then
                        bTischnummer = Value
                    Else
                        If Not Me.MitKomma Then
                            Dim MsgBox As New frmMessagebox("Bitte nur ganzzahlige Tischnummern eingeben!", "Tischplan", 4, 1)
                            MsgBox.ShowDialog()
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        End If
                        If Value.IndexOf(",", 0) = Value.LastIndexOf(",") Then
                            bTischnummer = Value
                        Else
                            MsgBox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", MsgBoxStyle.Information)
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        End If
                        laenge = bTischnummer.Length
                        If laenge - bTischnummer.IndexOf(",", 0) > 3 Then
                            Dim MsgBox As New frmMessagebox("Tischnummer darf maximal 2 Nachkommastellen haben!", "Tischplan", 4, 1)
                            MsgBox.ShowDialog()
                            bTischnummer = OriginalTischnummer
                            Exit Property
                        ElseIf laenge - bTischnummer.IndexOf(",", 0) = 2 Then
                            bTischnummer = bTischnummer + "0"
                        End If
                    End If
                End If

                ' With no list there is nothing to compare against, and the number set above
                ' stays.
                If IsNothing(AlleTischnummern) Then Exit Property
                ' The loop ends at Length - 2, so the last element of AlleTischnummern is never
                ' compared.
                For k = 0 To AlleTischnummern.Length - 2
                    strTischnummer = AlleTischnummern(k)
                    ' This is an exact string match. With original "5" and list {"5", "7", ""},
                    ' entering "7" restores "5". Entering "5" is kept because it equals the
                    ' original.
                    If strTischnummer = bTischnummer Then
                        If bTischnummer = OriginalTischnummer Then
                            Continue For
                        End If
                        Dim MsgBox As New frmMessagebox("Diese Tischnummer existiert bereits!", "Tischplan", 4, 1)
                        MsgBox.ShowDialog()
                        bTischnummer = OriginalTischnummer
                    End If
                Next
            Else
                ' Anything IsNumeric rejects, such as "A3", ends here.
                Dim MsgBox As New frmMessagebox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", "Tischplan", 4, 1)
                MsgBox.ShowDialog()
                bTischnummer = OriginalTischnummer
            End If

        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides this and the following bookkeeping properties from the grid; they
    ''' store values without checks.
    ''' </summary>
    <Browsable(False)> _
    Public Property Tag() As String
        Get
            Return bTag
        End Get
        Set(ByVal Value As String)
            bTag = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property TischButton() As Integer
        Get
            Return bTischButton
        End Get
        Set(ByVal Value As Integer)
            bTischButton = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property OriginalForm() As Integer
        Get
            Return bOriginalForm
        End Get
        Set(ByVal Value As Integer)
            bOriginalForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this moves the baseline that rejected Tischnummer input reverts to.
    ''' </summary>
    <Browsable(False)> _
    Public Property OriginalTischnummer() As String
        Get
            Return bOriginalTischnummer
        End Get
        Set(ByVal Value As String)
            bOriginalTischnummer = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the baseline for rejected Breite input.
    ''' </summary>
    <Browsable(False)> _
    Public Property OriginalTischbreite() As String
        Get
            Return bOriginalTischbreite
        End Get
        Set(ByVal Value As String)
            bOriginalTischbreite = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the baseline for rejected Hoehe input.
    ''' </summary>
    <Browsable(False)> _
    Public Property OriginalTischhoehe() As String
        Get
            Return bOriginalTischhoehe
        End Get
        Set(ByVal Value As String)
            bOriginalTischhoehe = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("03 Einstellungen"), System.ComponentModel.DescriptionAttribute("ForeColor des Buttons"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property ForeColor() As Color
        Get
            Return fore_Color
        End Get
        Set(ByVal Value As Color)
            fore_Color = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the given Font reference as it is; the constructor's font is its starting value.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("03 Einstellungen"), System.ComponentModel.DescriptionAttribute("Schriftart"), System.ComponentModel.DefaultValueAttribute("unknown")> _
    Public Property Schriftart() As System.Drawing.Font
        Get
            Return windowFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            windowFont = Value
        End Set
    End Property

End Class
