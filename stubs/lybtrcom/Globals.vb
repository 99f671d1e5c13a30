' Stand-in fuer lybtrcom.Globals: die Btrieve-Operationscodes, die die Tabellenklassen von
' VeltaTo als Konstanten nennen, und die Strukturen der Statusabfragen (Stat, Insert Extended).

Public Module Globals

    Public Const B_OPEN As Short = 0
    Public Const B_CLOSE As Short = 1
    Public Const B_INSERT As Short = 2
    Public Const B_UPDATE As Short = 3
    Public Const B_DELETE As Short = 4
    Public Const B_GetEqual As Short = 5
    Public Const B_GetNext As Short = 6
    Public Const B_GetPrevious As Short = 7
    Public Const B_GetGreater As Short = 8
    Public Const B_GetGreaterThanOrEqual As Short = 9
    Public Const B_GetLessThan As Short = 10
    Public Const B_GetLessThanOrEqual As Short = 11
    Public Const B_GetFirst As Short = 12

    ''' <summary>Ergebnis der Stat-Operation (15).</summary>
    Public Structure StatInfo
        Public RecordLength As Short
        Public PageSize As Short
        Public NrOfIndexes As Byte
        Public FileVersion As Byte
        Public RecordCount As Integer
    End Structure

    ''' <summary>Ergebnis von Insert Extended (40): Zahl der eingefuegten Saetze.</summary>
    Public Structure StatExtended
        Public AmountInserted As Short
    End Structure

End Module
