''' <summary>
''' Holds one shared frmProperty instance, created when the class is first accessed.
''' </summary>
Public Class clsCopyProperty

    Public Shared frmProp As New frmProperty

End Class
