' Holds a single background colour for a property grid; the constructor unpacks an ARGB integer
' into the Color that BackColor exposes.
Imports System.Windows
Imports System.ComponentModel

Public Class clsPropertyTischplan

	Protected back_Color As System.Drawing.Color
		
	Public Sub New(ByVal rColor1 As Integer)

		Me.BackColor = System.Drawing.Color.FromArgb((rColor1))

	End Sub

	<Category("Einstellungen"), Description("BackColor des Buttons"), DefaultValue("unknown")> _
	Public Property BackColor() As System.Drawing.Color
		Get
			Return back_Color
		End Get
		Set(ByVal Value As System.Drawing.Color)
			back_Color = Value
		End Set
	End Property

End Class
