''' <summary>
''' Shares layout state: the POSmax and Tischplan_erzeugt flags, Tischlaenge and Tischhoehe both
''' starting at 25, and twelve flags Pnl1_akt to Pnl12_akt. Every Boolean starts False.
''' </summary>
Public Class clsMaximieren
    Public Shared POSmax As Boolean
    Public Shared Tischplan_erzeugt As Boolean = False
    Public Shared Tischlaenge As Integer = 25
    Public Shared Tischhoehe As Integer = 25
    Public Shared Pnl1_akt As Boolean = False
    Public Shared Pnl2_akt As Boolean = False
    Public Shared Pnl3_akt As Boolean = False
    Public Shared Pnl4_akt As Boolean = False
    Public Shared Pnl5_akt As Boolean = False
    Public Shared Pnl6_akt As Boolean = False
    Public Shared Pnl7_akt As Boolean = False
    Public Shared Pnl8_akt As Boolean = False
    Public Shared Pnl9_akt As Boolean = False
    Public Shared Pnl10_akt As Boolean = False
    Public Shared Pnl11_akt As Boolean = False
    Public Shared Pnl12_akt As Boolean = False

End Class
