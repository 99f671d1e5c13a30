' Wraps one room's display settings so a property grid can edit them. The constructor turns packed
' ARGB integers into colours and builds the font from a name and size. It also stores the start
' position twice: once as the current value and once as OriginalPosition, the value to fall back
' to. The RaumNr_Position setter normalises the typed text and checks it. Whenever input is
' rejected, it shows a message and restores the fallback, so the stored position is only ever a
' whole number from 1 up to HoechsteRaumnumer, or the starting value.
Imports System.ComponentModel


Public Class clsPropertyRaum

	''' <summary>
	''' Default font used only until the constructor replaces it with the requested font name and
	''' size.
	''' </summary>
	Protected windowFont As New Font("Arial", 8, FontStyle.Regular)

	Protected back_Color As System.Drawing.Color
    Protected fore_Color As System.Drawing.Color

    Protected raum_Bezeichnung As String
    Protected raumIndex As Integer
    Protected raumanderStelle As String
    Protected Original_Position As String
    ''' <summary>
    ''' Upper limit for a room position, checked by the RaumNr_Position setter.
    ''' </summary>
    Protected Hoechste_Raumnummer As Integer

    Public Sub New(ByVal rBezeichnung As String, _
                   ByVal rColor1 As Integer, _
                   ByVal rColor2 As Integer, _
                   ByVal rIndex As Integer, _
                   ByVal rSchriftart As String, _
                   ByVal rSchriftgroesse As Single, _
                   ByVal randerStelle As String, _
                   ByVal hoechsteRaumnr As Integer)

        raum_Bezeichnung = rBezeichnung
        Me.BackColor = System.Drawing.Color.FromArgb((rColor1))
        Me.ForeColor = System.Drawing.Color.FromArgb((rColor2))
        raumIndex = rIndex
        ' Assigned straight to the field, not through RaumNr_Position, so the starting value skips
        ' the zero stripping and range checks.
        raumanderStelle = randerStelle
        ' Kept as the fallback: each rejected edit in RaumNr_Position resets the position to this
        ' value, and the setter itself never changes it.
        Me.OriginalPosition() = randerStelle
        Me.HoechsteRaumnumer = hoechsteRaumnr

        windowFont = New Font("" & rSchriftart & "", rSchriftgroesse, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' Category and Description decide where and how a PropertyGrid lists the property.
    ''' </summary>
    <Category("Daten"), Description("Raumbezeichnung"), DefaultValue("unknown")> _
    Public Property RaumBezeichnung() As String
        Get
            Return raum_Bezeichnung
        End Get
        Set(ByVal Value As String)
            raum_Bezeichnung = Value
        End Set
    End Property

    <Category("Einstellungen"), Description("Schriftart"), DefaultValue("unknown")> _
    Public Property Schriftart() As Font
        Get
            Return windowFont
        End Get
        Set(ByVal Value As Font)
            windowFont = Value
        End Set
    End Property

	<Category("Einstellungen"), Description("BackColor des Buttons"), DefaultValue("unknown")> _
	Public Property BackColor() As System.Drawing.Color
		Get
			Return back_Color
		End Get
		Set(ByVal Value As System.Drawing.Color)
			back_Color = Value
		End Set
	End Property

    <Category("Einstellungen"), Description("ForeColor des Buttons"), DefaultValue("unknown")> _
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return fore_Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            fore_Color = Value
        End Set
    End Property

    <Category("Einstellungen"), Description("Raum/Position"), DefaultValue("unknown")> _
    Public Property RaumNr_Position() As String
        Get
            Return raumanderStelle
        End Get
        Set(ByVal Value As String)

            'führende "Nullen" abschneiden 
            Dim laenge As Integer
            laenge = Value.Length()
            ' Runs at most once per original character and removes one leading "0" per pass. "007"
            ' becomes "7"; "000" becomes empty, then fails IsNumeric and gets the input error.
            For i As Integer = 1 To laenge
                If (Value.StartsWith("0") = True) Then
                    Value = Value.Remove(0, 1)
                Else
                    Exit For
                End If
            Next

            ' In Swiss mode a comma typed as a decimal mark becomes a dot, so both marks end up as
            ' the one the next checks look for.
            If frmTischplanPVSW.Tischplan.Kultur_Schweiz = True Then
                'Kommastellen mit einem Punkt ersetzen ("." für Schweizer Kultur möglich)
                Value = Value.Replace(",", ".")
            End If

            'Alte Raumberechnung checken
            If IsNumeric(Value) Then

                If frmTischplanPVSW.Tischplan.Kultur_Schweiz = True Then

                    'Raumposition checken
                    If Value < CStr(1) Then
                        Dim msgboxFloppy As New frmMessagebox("Raumposition darf nicht kleiner als 1 sein!", "Tischplan", 4, 1)
                        msgboxFloppy.ShowDialog()
                        raumanderStelle = OriginalPosition
                        Exit Property
                    End If

                    ' A dot left in the text means a fraction; only whole numbers get through to
                    ' the range check.
                    If Value.IndexOf(".", 0) = -1 Then
                        'OK, also keine Kommazahl
                        'größte Raumnummer checken - nicht größer als die Anzahl der Räume aus der Tabelle
                        If CInt(Value) <= HoechsteRaumnumer Then
                            raumanderStelle = Value
                        Else
                            Dim msgboxFloppy As New frmMessagebox("Es sind nur " & HoechsteRaumnumer & " Räume angelegt", "Tischplan", 4, 1)
                            msgboxFloppy.ShowDialog()
                            raumanderStelle = OriginalPosition
                            Exit Property
                        End If
                    Else
                        'KeineKommazahlen
                        Dim msgboxFloppy As New frmMessagebox("Bitte keine Kommazahlen verwenden!", "Tischplan", 4, 1)
                        msgboxFloppy.ShowDialog()
                        raumanderStelle = OriginalPosition
                        Exit Property
                    End If

                Else

                    'Punkte mit einem Komma ersetzen
                    Value = Value.Replace(".", ",")

                    'Raumposition checken
                    If Value < CStr(1) Then
                        Dim msgboxFloppy As New frmMessagebox("Raumposition darf nicht kleiner als 1 sein!", "Tischplan", 4, 1)
                        msgboxFloppy.ShowDialog()
                        raumanderStelle = OriginalPosition
                        Exit Property
                    End If

                    If Value.IndexOf(",", 0) = -1 Then
                        'OK, also keine Kommazahl
                        'größte Raumnummer checken - nicht größer als die Anzahl der Räume aus der Tabelle
                        If CInt(Value) <= HoechsteRaumnumer Then
                            raumanderStelle = Value
                        Else
                            Dim msgboxFloppy As New frmMessagebox("Es sind nur " & HoechsteRaumnumer & " Räume angelegt", "Tischplan", 4, 1)
                            msgboxFloppy.ShowDialog()
                            raumanderStelle = OriginalPosition
                            Exit Property
                        End If
                    Else
                        'KeineKommazahlen
                        Dim msgboxFloppy As New frmMessagebox("Bitte keine Kommazahlen verwenden!", "Tischplan", 4, 1)
                        msgboxFloppy.ShowDialog()
                        raumanderStelle = OriginalPosition
                        Exit Property
                    End If

                End If

            Else
                ' Text that is not numeric at all, including an empty string after zero stripping,
                ' gets the general input error and reverts.
                Dim msgboxFloppy As New frmMessagebox("Es ist ein Eingabefehler aufgetreten - bitte überprüfen sie den entsprechenden Wert!", "Tischplan", 4, 1)
                msgboxFloppy.ShowDialog()
                raumanderStelle = OriginalPosition
            End If

        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides these bookkeeping values from the property grid while code can still
    ''' read and set them.
    ''' </summary>
    <Browsable(False)> _
    Public Property OriginalPosition() As String
        Get
            Return Original_Position
        End Get
        Set(ByVal Value As String)
            Original_Position = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property HoechsteRaumnumer() As Integer
        Get
            Return Hoechste_Raumnummer
        End Get
        Set(ByVal Value As Integer)
            Hoechste_Raumnummer = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Raum_index() As Integer
        Get
            Return raumIndex
        End Get
        Set(ByVal Value As Integer)
            raumIndex = Value
        End Set
    End Property

End Class
