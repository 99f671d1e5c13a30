''' <summary>
''' Shared ArrayList that remains Nothing until code assigns one.
''' </summary>
Public Class clsRotierteButtons

    Public Shared Rotierte_Buttons As ArrayList

End Class
