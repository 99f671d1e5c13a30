Imports System.Runtime.InteropServices

''' <summary>
''' Umwandlung der Satz- und Schlüsselfelder für die Btrieve-Puffer der Tabellenklassen: gepackte
''' Dezimalzahlen (BCD) und Textfelder fester Länge. Eine gepackte Zahl aus n Bytes hält 2n-1
''' Ziffern: je Byte zwei Ziffern (hohes Halbbyte zuerst), im letzten Byte die letzte Ziffer im
''' hohen und das Vorzeichen im niedrigen Halbbyte (&amp;HC positiv, &amp;HD negativ), wie
''' DBtoStruct und StructtoDB der Klassen sie lesen und schreiben.
''' </summary>
Friend Module Feldumwandlung

    ''' <summary>
    ''' Packt Wert in Feld. Die Nachkommastellen sind implizit: 12,5 mit 2 Stellen wird 1250.
    ''' Ziffern über die Feldlänge hinaus entfallen vorne.
    ''' </summary>
    Friend Sub BcdPacken(ByVal Wert As Decimal, ByVal Nachkommastellen As Integer, ByVal Feld() As Byte)
        Dim Stellen As Integer = 2 * Feld.Length - 1
        Dim Ziffern As String = Decimal.Round(Math.Abs(Wert) * CDec(10 ^ Nachkommastellen), MidpointRounding.AwayFromZero).ToString("0", Globalization.CultureInfo.InvariantCulture)
        Ziffern = Right(Ziffern.PadLeft(Stellen, "0"c), Stellen)
        For i As Integer = 0 To Feld.Length - 2
            Feld(i) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(Ziffern(2 * i)) * 16 + lybtrcom.Translate.Cmmn_ChrToInt(Ziffern(2 * i + 1)))
        Next
        Feld(Feld.Length - 1) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(Ziffern(Stellen - 1)) * 16 + If(Wert < 0, &HD, &HC))
    End Sub

    ''' <summary>Liest eine gepackte ganze Zahl aus Laenge Bytes ab Offset.</summary>
    Friend Function BcdLesen(ByVal pPtr As IntPtr, ByVal Offset As Integer, ByVal Laenge As Integer) As Decimal
        Dim Wert As Decimal = 0
        Dim b As Integer
        For i As Integer = 0 To Laenge - 1
            b = lybtrcom.Translate.Cmmn_ReadByte(pPtr, Offset + i)
            Wert = Wert * 10 + (b >> 4)
            If i < Laenge - 1 Then Wert = Wert * 10 + (b And &HF)
        Next
        If (b And &HF) = &HD Then Wert = Decimal.Negate(Wert)
        Return Wert
    End Function

    ''' <summary>Schreibt Wert gepackt in Laenge Bytes ab Offset.</summary>
    Friend Sub BcdSchreiben(ByVal pPtr As IntPtr, ByVal Offset As Integer, ByVal Laenge As Integer, ByVal Wert As Decimal)
        Dim Feld(Laenge - 1) As Byte
        BcdPacken(Wert, 0, Feld)
        Marshal.Copy(Feld, 0, IntPtr.Add(pPtr, Offset), Laenge)
    End Sub

    ''' <summary>Text auf Laenge Zeichen gekürzt bzw. mit Leerzeichen aufgefüllt; Nothing wird leer.</summary>
    Friend Function TextFeld(ByVal Wert As String, ByVal Laenge As Integer) As Char()
        Return Left(Wert, Laenge).PadRight(Laenge).ToCharArray()
    End Function

    ''' <summary>Schreibt Wert als Textfeld von Laenge Bytes ab Offset.</summary>
    Friend Sub TextSchreiben(ByVal pPtr As IntPtr, ByVal Offset As Integer, ByVal Laenge As Integer, ByVal Wert As String)
        Dim Bytes() As Byte = System.Text.Encoding.Default.GetBytes(TextFeld(Wert, Laenge))
        Marshal.Copy(Bytes, 0, IntPtr.Add(pPtr, Offset), Math.Min(Bytes.Length, Laenge))
    End Sub

    ''' <summary>Liest ein Textfeld von Laenge Bytes ab Offset.</summary>
    Friend Function TextLesen(ByVal pPtr As IntPtr, ByVal Offset As Integer, ByVal Laenge As Integer, ByVal Trimmen As Boolean) As String
        Dim Text As String = Marshal.PtrToStringAnsi(IntPtr.Add(pPtr, Offset), Laenge)
        Return If(Trimmen, Text.Trim, Text)
    End Function

End Module
