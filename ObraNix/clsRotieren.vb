''' <summary>
''' Shared rotation angles, all starting at zero, plus a current button name, reachable without an
''' instance.
''' </summary>
Public Class clsRotieren
    Public Shared rotWinkel As Integer = 0
    Public Shared ErsterWert As Integer = 0
    Public Shared aktRotWinkel As Integer = 0
    Public Shared zuRotWinkel As Integer = 0
    Public Shared aktRotButton As String = "Button"
End Class
