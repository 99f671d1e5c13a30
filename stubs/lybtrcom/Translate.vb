' Stand-in fuer lybtrcom.Translate: Umwandlungen zwischen Werten und Bytes im nicht verwalteten
' Speicher der Btrieve-Puffer, und zwischen Ziffern und Zeichen. Nur die Mitglieder, die die
' Tabellenklassen von VeltaTo aufrufen.

Imports System.Runtime.InteropServices

Public Module Translate

    ''' <summary>Ziffernzeichen '0' bis '9' als Zahl 0 bis 9.</summary>
    Public Function Cmmn_ChrToInt(ByVal Zeichen As Char) As Integer
        Return AscW(Zeichen) - AscW("0"c)
    End Function

    ''' <summary>True nur fuer die Ziffern '0' bis '9'.</summary>
    Public Function Cmmn_IsDigit(ByVal Zeichen As Char) As Boolean
        Return Zeichen >= "0"c AndAlso Zeichen <= "9"c
    End Function

    ''' <summary>Das Zeichen mit dem Code Code (32 ist das Leerzeichen).</summary>
    Public Function Cmmn_GetChar(ByVal Code As Integer) As Char
        Return ChrW(Code)
    End Function

    Public Function Cmmn_ReadByte(ByVal Puffer As IntPtr, ByVal Offset As Integer) As Byte
        Return Marshal.ReadByte(Puffer, Offset)
    End Function

    Public Sub Cmmn_WriteByte(ByVal Puffer As IntPtr, ByVal Offset As Integer, ByVal Wert As Byte)
        Marshal.WriteByte(Puffer, Offset, Wert)
    End Sub

    Public Function Cmmn_ReadInt16(ByVal Puffer As IntPtr, ByVal Offset As Integer) As Short
        Return Marshal.ReadInt16(Puffer, Offset)
    End Function

    Public Sub Cmmn_WriteInt16(ByVal Puffer As IntPtr, ByVal Offset As Integer, ByVal Wert As Short)
        Marshal.WriteInt16(Puffer, Offset, Wert)
    End Sub

    Public Function Cmmn_ReadInt32(ByVal Puffer As IntPtr, ByVal Offset As Integer) As Integer
        Return Marshal.ReadInt32(Puffer, Offset)
    End Function

    Public Sub Cmmn_WriteInt32(ByVal Puffer As IntPtr, ByVal Offset As Integer, ByVal Wert As Integer)
        Marshal.WriteInt32(Puffer, Offset, Wert)
    End Sub

End Module
