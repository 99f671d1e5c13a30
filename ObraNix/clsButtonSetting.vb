''' <summary>
''' Bundles colours, a caption, an OvalButton, a plain Button and an isOvalButton flag.
''' </summary>
Public Class clsButtonSetting
    Public backColor As Color
    Public backColor2 As Color
    Public forecolor As Color
    Public ButtonOval As OvalButton
    Public buttonNormal As Button
    Public isOvalButton As Boolean
    Public bezeichnung As String
End Class
