''' <summary>
''' Plain record of two Doubles, three Strings and the isZimmer flag.
''' </summary>
Public Class clsTischDaten
    Public tinr As Double
    Public tina As String
    Public tibed2 As String
    Public tiretr As String
    Public tiretrD As Double
    Public isZimmer As Boolean
End Class
