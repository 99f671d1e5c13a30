' Stand-in fuer lybtrcom.Func, den Aufruf der Btrieve-Engine (BTRCALL, BTRCALLID): eine kleine Btrieve-Engine
' ueber dem Speicher des Pervasive-Stand-ins (eine SQLite-Datei je Dictionary-Pfad). Zeilen und Position
' fuehrt ein Satz von BtLib (stubs/BtLib), Spalten und Indizes liest das Dictionary des Pervasive-Stand-ins.
' Open sucht die Tabelle, deren .mkd-Datei im Schluesselpuffer steht (t.mkd ist die Tabelle t; Status 12, wenn
' es sie nicht gibt), und legt eine Nummer in den Positionsblock; Close gibt sie frei. Get Equal, Next,
' Previous, Greater, Greater or Equal, Less Than, Less or Equal, First und Last lesen nach dem Index keyN der
' Schluesselnummer, Insert, Update und Delete schreiben die Zeile. Status: 0, 3 Datei nicht geoeffnet, 4
' Schluessel fehlt, 5 doppelter Schluessel, 6 falsche Schluesselnummer, 8 keine Position, 9 Dateiende, 1 fuer
' jede andere Operation. Der Datenpuffer haelt die Zeile im Satzformat von Pervasive, Spalte fuer Spalte:
' vor jeder Spalte, die NULL sein darf, ein Null-Byte (0 Wert vorhanden), CHAR(n) n Bytes mit Leerzeichen
' aufgefuellt, DECIMAL(p,s) gepackt in p\2+1 Bytes (Ziffern, im letzten Halbbyte das Vorzeichen C bzw. D); der
' Schluesselpuffer die Spalten des Schluessels ebenso. Andere Spaltentypen bildet der Stand-in nicht ab. Ein
' Satz, der laenger ist als der Puffer, wird an dessen Ende abgeschnitten; beim Schreiben bleiben Spalten
' hinter dem Puffer, wie sie sind (neue Zeile: ihre Vorgabe).

Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text
Imports Pervasive.Data.SqlClient

Public Module Func

    ''' <summary>Btrieve-Status: ungueltige Operation.</summary>
    Private Const B_INVALID_OPERATION As Short = 1
    ''' <summary>Btrieve-Status: Datei nicht geoeffnet.</summary>
    Private Const B_FILE_NOT_OPEN As Short = 3
    ''' <summary>Btrieve-Status: falsche Schluesselnummer.</summary>
    Private Const B_INVALID_KEY_NUMBER As Short = 6
    Private Const B_GetLast As Short = 13

    ''' <summary>Eine geoeffnete Datei: ihre Tabelle im Speicher, Spalten, Indizes und der Satz mit der Position.</summary>
    Private Class Datei
        Public Ddf As BtLib.Ddf
        Public Satz As BtLib.Record
        Public Spalten As List(Of PsqlSpalte)
        Public Indizes As List(Of PsqlIndex)
    End Class

    ''' <summary>Die geoeffneten Dateien nach der Nummer in den ersten vier Bytes ihres Positionsblocks.</summary>
    Private ReadOnly Dateien As New Dictionary(Of Integer, Datei)
    Private LetzteNummer As Integer

    ''' <summary>
    ''' Ein Btrieve-Aufruf: Operation (mit Sperr-Zuschlag), Positionsblock, Datenpuffer mit Laenge,
    ''' Schluesselpuffer mit Laenge und Schluesselnummer (bei Open der Oeffnungsmodus).
    ''' </summary>
    Public Function BTRCALL(ByVal Operation As Short, ByVal PosBlock() As Byte, ByVal DataBuffer As IntPtr, ByRef DataLength As Short,
                            ByVal KeyBuffer As IntPtr, ByVal KeyLength As Short, ByVal KeyNumber As Short) As Short
        Dim Op As Short = CShort(Operation Mod 100)     ' ohne Sperr-Zuschlag
        If Op = B_OPEN Then Return Oeffnen(PosBlock, Marshal.PtrToStringAnsi(KeyBuffer))
        Dim d As Datei = Nothing
        If Not Dateien.TryGetValue(BitConverter.ToInt32(PosBlock, 0), d) Then Return B_FILE_NOT_OPEN
        Dim Satz As BtLib.Record = d.Satz
        Dim Schluessel As PsqlIndex = If(KeyNumber < 0, Nothing, PsqlIndex.Nummer(d.Indizes, KeyNumber))
        Dim Status As Short
        Select Case Op
            Case B_CLOSE
                Dateien.Remove(BitConverter.ToInt32(PosBlock, 0))
                Array.Clear(PosBlock, 0, 4)
                d.Ddf.Verbindung.Dispose()
                Return 0
            Case B_INSERT, B_UPDATE
                ' neue Zeile: Spalten hinter dem Puffer nehmen ihre Vorgabe, die Position bleibt bis zum Erfolg
                If Op = B_INSERT Then d.Spalten.ForEach(Sub(Spalte) Satz(Spalte.Name) = Nothing)
                Dim Daten(DataLength - 1) As Byte
                Marshal.Copy(DataBuffer, Daten, 0, DataLength)
                Lesen(d.Spalten, Daten, Satz)
                Status = Satz.Write(CType(Op, BtLib.Operation))
            Case B_DELETE
                Return Satz.Delete()
            Case B_GetEqual To B_GetLast
                If Schluessel Is Nothing Then Return B_INVALID_KEY_NUMBER
                Satz.IndexNumber = KeyNumber
                Dim Suche() As Byte = Nothing
                If Op <> B_GetNext AndAlso Op <> B_GetPrevious AndAlso Op < B_GetFirst Then
                    ' der gesuchte Schluessel in die Felder des Satzes
                    Dim Puffer(KeyLength - 1) As Byte
                    Marshal.Copy(KeyBuffer, Puffer, 0, KeyLength)
                    Lesen(KeySpalten(d, Schluessel), Puffer, Satz)
                    Suche = Bild(KeySpalten(d, Schluessel), Satz)
                End If
                Select Case Op
                    Case B_GetGreater, B_GetLessThan
                        ' der erste Satz ab dem Schluessel, dann weiter, solange der Schluessel gleich ist
                        Status = Satz.Read(If(Op = B_GetGreater, BtLib.Operation.GetGreaterOrEqual, BtLib.Operation.GetLessOrEqual))
                        While Status = 0 AndAlso Bild(KeySpalten(d, Schluessel), Satz).SequenceEqual(Suche)
                            Status = Satz.Read(If(Op = B_GetGreater, BtLib.Operation.GetNext, BtLib.Operation.GetPrevious))
                        End While
                    Case Else
                        Status = Satz.Read(CType(Op, BtLib.Operation))
                End Select
                If Status = 0 Then
                    Dim Zeile() As Byte = Bild(d.Spalten, Satz)
                    DataLength = CShort(Math.Min(Zeile.Length, DataLength))
                    Marshal.Copy(Zeile, 0, DataBuffer, DataLength)
                End If
            Case Else
                Return B_INVALID_OPERATION
        End Select
        If Status = 0 AndAlso Schluessel IsNot Nothing Then
            Dim Puffer() As Byte = Bild(KeySpalten(d, Schluessel), Satz)
            Marshal.Copy(Puffer, 0, KeyBuffer, Math.Min(Puffer.Length, KeyLength))
        End If
        Return Status
    End Function

    ''' <summary>
    ''' Wie BTRCALL, unter einer Client-ID (der Stand-in unterscheidet die Clients nicht: die Datei gehoert
    ''' dem Positionsblock).
    ''' </summary>
    Public Function BTRCALLID(ByVal Operation As Short, ByVal PosBlock() As Byte, ByVal DataBuffer As IntPtr, ByRef DataLength As Short,
                              ByVal KeyBuffer As IntPtr, ByVal KeyLength As Short, ByVal KeyNumber As Short, ByVal ClientId() As Byte) As Short
        Return BTRCALL(Operation, PosBlock, DataBuffer, DataLength, KeyBuffer, KeyLength, KeyNumber)
    End Function

    ''' <summary>Open: die Tabelle zur .mkd-Datei im Ordner der Datenbank; 12, wenn es Datenbank oder Tabelle nicht gibt.</summary>
    Private Function Oeffnen(ByVal PosBlock() As Byte, ByVal Pfad As String) As Short
        Pfad = PsqlStore.Pfad(Pfad)
        Dim Tabelle As String = IO.Path.GetFileNameWithoutExtension(Pfad)
        Dim d As New Datei With {.Ddf = New BtLib.Ddf(IO.Path.GetDirectoryName(Pfad))}
        d.Satz = d.Ddf.GetRecord(Tabelle)
        Try
            d.Satz.Open()
        Catch ex As BtLib.Exception
            Return CShort(ex.ErrorCode)
        End Try
        d.Spalten = PsqlSpalte.Lesen(d.Ddf.Verbindung, "main", Tabelle)
        d.Indizes = PsqlIndex.Lesen(d.Ddf.Verbindung, "main", Tabelle)
        LetzteNummer += 1
        Dateien(LetzteNummer) = d
        BitConverter.GetBytes(LetzteNummer).CopyTo(PosBlock, 0)
        Return 0
    End Function

    ''' <summary>Die Spalten des Schluessels in ihrer Folge.</summary>
    Private Function KeySpalten(ByVal d As Datei, ByVal Schluessel As PsqlIndex) As List(Of PsqlSpalte)
        Return Schluessel.Spalten.ConvertAll(Function(n) d.Spalten.Find(Function(s) String.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>Laenge einer Spalte im Satz, ohne ihr Null-Byte.</summary>
    Private Function Laenge(ByVal Spalte As PsqlSpalte) As Integer
        Select Case Spalte.Typname
            Case "CHAR" : Return Spalte.Praezision.Value
            Case "DECIMAL" : Return Spalte.Praezision.Value \ 2 + 1
        End Select
        Throw New NotSupportedException("Spaltentyp " & Spalte.Decl & " (" & Spalte.Name & ") bildet der Btrieve-Stand-in nicht ab")
    End Function

    ''' <summary>Die Felder der Spalten aus dem Satz als Bytes im Satzformat, eine Spalte hinter der anderen.</summary>
    Private Function Bild(ByVal Spalten As List(Of PsqlSpalte), ByVal Satz As BtLib.Record) As Byte()
        Dim Bytes As New List(Of Byte)
        For Each Spalte As PsqlSpalte In Spalten
            Dim Wert As Object = Satz(Spalte.Name)
            Dim Leer As Boolean = Wert Is Nothing OrElse TypeOf Wert Is DBNull
            If Not Spalte.NotNull Then Bytes.Add(If(Leer, CByte(1), CByte(0)))
            Dim n As Integer = Laenge(Spalte)
            If Spalte.Typname = "CHAR" Then
                Dim Text() As Byte = Encoding.Default.GetBytes(If(Leer, "", CStr(Wert)).PadRight(n))
                Array.Resize(Text, n)
                Bytes.AddRange(Text)
            Else
                Dim Zahl As Decimal = If(Leer, 0D, Convert.ToDecimal(Wert))
                Dim Ziffern As String = Decimal.Round(Math.Abs(Zahl) * CDec(10 ^ Spalte.Skala), MidpointRounding.AwayFromZero).ToString("0", Globalization.CultureInfo.InvariantCulture)
                Ziffern = Right(Ziffern.PadLeft(2 * n - 1, "0"c), 2 * n - 1) & If(Zahl < 0, "D", "C")
                For i As Integer = 0 To n - 1
                    Bytes.Add(Convert.ToByte(Ziffern.Substring(2 * i, 2), 16))
                Next
            End If
        Next
        Return Bytes.ToArray()
    End Function

    ''' <summary>Umkehrung von Bild: setzt die Felder der Spalten, die ganz im Puffer liegen, im Satz.</summary>
    Private Sub Lesen(ByVal Spalten As List(Of PsqlSpalte), ByVal Puffer() As Byte, ByVal Satz As BtLib.Record)
        Dim Offset As Integer = 0
        For Each Spalte As PsqlSpalte In Spalten
            Dim Leer As Boolean = False
            If Not Spalte.NotNull Then
                If Offset < Puffer.Length Then Leer = Puffer(Offset) <> 0
                Offset += 1
            End If
            Dim n As Integer = Laenge(Spalte)
            If Offset + n > Puffer.Length Then Exit For
            If Leer Then
                Satz(Spalte.Name) = DBNull.Value
            ElseIf Spalte.Typname = "CHAR" Then
                Satz(Spalte.Name) = Encoding.Default.GetString(Puffer, Offset, n).TrimEnd(" "c, ChrW(0))
            Else
                ' Halbbyte fuer Halbbyte, hohes zuerst; das letzte ist das Vorzeichen (D oder B negativ)
                Dim Zahl As Decimal = 0
                For i As Integer = 0 To 2 * n - 2
                    Zahl = Zahl * 10 + If(i Mod 2 = 0, Puffer(Offset + i \ 2) >> 4, Puffer(Offset + i \ 2) And &HF)
                Next
                Zahl /= CDec(10 ^ Spalte.Skala)
                Dim Vorzeichen As Integer = Puffer(Offset + n - 1) And &HF
                Satz(Spalte.Name) = If(Vorzeichen = &HD OrElse Vorzeichen = &HB, -Zahl, Zahl)
            End If
            Offset += n
        Next
    End Sub

End Module
