' Stand-in fuer lybtrcom.Func, den Aufruf der Btrieve-Engine (BTRCALL, BTRCALLID). Die Engine selbst
' wird hier nicht nachgebaut: der Stand-in antwortet wie eine Engine, bei der es die Datei nicht gibt.
' Open (Operation 0) liefert Status 12 (Datei nicht gefunden), jede andere Operation Status 3 (Datei
' nicht geoeffnet), denn kein Positionsblock wird je geoeffnet. Puffer und Laengen bleiben unberuehrt.

Public Module Func

    ''' <summary>Btrieve-Status: Datei nicht geoeffnet.</summary>
    Private Const B_FILE_NOT_OPEN As Short = 3
    ''' <summary>Btrieve-Status: Datei nicht gefunden.</summary>
    Private Const B_FILE_NOT_FOUND As Short = 12

    ''' <summary>
    ''' Ein Btrieve-Aufruf: Operation (mit Sperr-Zuschlag), Positionsblock, Datenpuffer mit Laenge,
    ''' Schluesselpuffer mit Laenge und Schluesselnummer (bei Open der Oeffnungsmodus).
    ''' </summary>
    Public Function BTRCALL(ByVal Operation As Short, ByVal PosBlock() As Byte, ByVal DataBuffer As IntPtr, ByRef DataLength As Short,
                            ByVal KeyBuffer As IntPtr, ByVal KeyLength As Short, ByVal KeyNumber As Short) As Short
        If Operation = B_OPEN Then Return B_FILE_NOT_FOUND
        Return B_FILE_NOT_OPEN
    End Function

    ''' <summary>
    ''' Wie BTRCALL, unter einer Client-ID (ClientId ist bei der Engine ohne Datei ohne Wirkung).
    ''' </summary>
    Public Function BTRCALLID(ByVal Operation As Short, ByVal PosBlock() As Byte, ByVal DataBuffer As IntPtr, ByRef DataLength As Short,
                              ByVal KeyBuffer As IntPtr, ByVal KeyLength As Short, ByVal KeyNumber As Short, ByVal ClientId() As Byte) As Short
        Return BTRCALL(Operation, PosBlock, DataBuffer, DataLength, KeyBuffer, KeyLength, KeyNumber)
    End Function

End Module
