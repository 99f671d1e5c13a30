Imports System.Windows.Forms

''' <summary>
''' A Label subclass that paints its own text vertically in gold Arial. The text is kept in lblText
''' rather than in the base Label. Setting it invalidates the control so that OnPaint redraws. At
''' paint time Faktor scales the base size of 10 points and Schrift picks the style.
''' </summary>
Public Class clsLabeldrehen

    Inherits Label

    Private lblText As String
    Private XFaktor As Double
    Private lSchrift As Integer


    Overrides Property Text() As String
        Get
            Return lblText
        End Get
        Set(ByVal Wert As String)
            lblText = Wert
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Unlike Text, changing this does not repaint; the new value takes effect on the next paint.
    ''' </summary>
    Property Faktor() As Double
        Get
            Return XFaktor
        End Get
        Set(ByVal value As Double)
            XFaktor = value
        End Set
    End Property

    Property Schrift() As Integer
        Get
            Return lSchrift
        End Get
        Set(ByVal value As Integer)
            lSchrift = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gr As Graphics = e.Graphics
        Dim tFont As Font
        ' Schrift 0 gives regular, 1 bold and 2 italic; any other value gives bold italic.
        If lSchrift = 0 Then
            ' CInt rounds half to even: Faktor 1.25 gives 12.5 and so a 12-point font.
            tFont = New Font("Arial", CInt(10 * Faktor), FontStyle.Regular)
        ElseIf lSchrift = 1 Then
            tFont = New Font("Arial", CInt(10 * Faktor), FontStyle.Bold)
        ElseIf lSchrift = 2 Then
            tFont = New Font("Arial", CInt(10 * Faktor), FontStyle.Italic)
        Else
            tFont = New Font("Arial", CInt(10 * Faktor), FontStyle.Bold Or FontStyle.Italic)
        End If

        Dim b As New SolidBrush(Color.Gold)
        Dim format As New StringFormat(StringFormatFlags.DirectionVertical)
        gr.DrawString(Text, tFont, b, 0, 0, format)

        'Freigeben
        tFont.Dispose()
        b.Dispose()
        format.Dispose()
    End Sub

End Class
