''' <summary>
''' A blank form without a control box; it has no controls or logic of its own.
''' </summary>
Public Class frmLock
    Inherits System.Windows.Forms.Form

#Region " Windows Designer Generated Code "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub


#End Region

End Class
