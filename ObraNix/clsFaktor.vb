''' <summary>
''' Shares two Double scale factors, FaktorX and FaktorY, which stay zero until assigned.
''' </summary>
Public Class clsFaktor
    Public Shared FaktorX As Double
    Public Shared FaktorY As Double
End Class
