' Describes a button for a property grid: size, two colours, text colour, font and a hidden tag.
' The constructor unpacks ARGB integers into colours and builds the font from a name and size.
' Width and height can only be set there, so the grid shows them but cannot change them.
Imports System.Windows
Imports System.ComponentModel

''' <summary>
''' DefaultProperty makes Color1 the entry a PropertyGrid selects first.
''' </summary>
<DefaultProperty("Color1")> _
Public Class clsPropertyZuordnung

    Protected bWidth As Integer
    Protected bHeight As Integer
    Protected bColor1 As System.Drawing.Color
    Protected bColor2 As System.Drawing.Color
    Protected bTag As String
    ''' <summary>
    ''' Arial 8 stays only until the constructor builds the requested font.
    ''' </summary>
    Protected windowFont As New Font("Arial", 8, FontStyle.Regular)
    Protected fore_Color As System.Drawing.Color
    Protected PTag As String

    Public Sub New(ByVal pWidth As Integer, _
                   ByVal pHeight As Integer, _
                   ByVal pColor1 As Integer, _
                   ByVal pColor2 As Integer, _
                   ByVal opTag As String, _
                   ByVal fColor As Integer, _
                   ByVal fSchriftart As String, _
                   ByVal fSchriftgroesse As Single)


        bWidth = pWidth
        bHeight = pHeight
        bColor1 = System.Drawing.Color.FromArgb((pColor1))
        bColor2 = System.Drawing.Color.FromArgb((pColor2))
        Me.ForeColor = System.Drawing.Color.FromArgb((fColor))
        bTag = opTag

        ' Font name and size come straight from the caller; only the style is fixed to Regular.
        windowFont = New Font("" & fSchriftart & "", fSchriftgroesse, FontStyle.Regular)


    End Sub

    ''' <summary>
    ''' The numeric prefixes "01", "02" and "03" order the categories, since a categorised
    ''' PropertyGrid sorts category names alphabetically. ReadOnly keeps Breite at the constructor
    ''' value.
    ''' </summary>
    <Category("03 Groesse"), Description("Breite des Buttons"), DefaultValue("unknown")> _
    Public ReadOnly Property Breite() As Integer
        Get
            Return bWidth
        End Get
    End Property

    <Category("03 Groesse"), Description("Höhe des Buttons"), DefaultValue("unknown")> _
    Public ReadOnly Property Hoehe() As Integer
        Get
            Return bHeight
        End Get
    End Property

    <Category("01 Aussehen"), Description("1.Farbe des Buttons"), DefaultValue("unknown")> _
    Public Property Color1() As System.Drawing.Color
        Get
            Return bColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            bColor1 = Value
        End Set
    End Property

    <Category("01 Aussehen"), Description("2.Farbe des Buttons"), DefaultValue("unknown")> _
    Public Property Color2() As System.Drawing.Color
        Get
            Return bColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            bColor2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The tag set by the constructor is hidden from the grid but stays readable and writable from
    ''' code.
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

    <Category("02 Einstellungen"), Description("ForeColor des Buttons"), DefaultValue("unknown")> _
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return fore_Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            fore_Color = Value
        End Set
    End Property

    <Category("02 Einstellungen"), Description("Schriftart"), DefaultValue("unknown")> _
    Public Property Schriftart() As Font
        Get
            Return windowFont
        End Get
        Set(ByVal Value As Font)
            windowFont = Value
        End Set
    End Property
End Class
