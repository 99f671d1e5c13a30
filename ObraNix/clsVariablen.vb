''' <summary>
''' Shared room-usage flag and Form reference, empty until assigned.
''' </summary>
Public Class clsVariablen
    Public Shared useZimmer As Boolean
    Public Shared stathintergrundmaske As System.Windows.Forms.Form

End Class
