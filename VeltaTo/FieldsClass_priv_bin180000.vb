' Defines the exact 109-byte record layout that StructtoDB writes and DBtoStruct reads through
' Marshal.
Partial Public Class BtrieveTable18

''' <summary>
''' Pack 1 keeps the fields back to back, and with one byte per Char they add up to 109 bytes. The
''' number in each z_ name is that byte's offset, e.g. 50 + 3 = 53 for the byte after GuidText and
''' LineNumberPacked.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack := 1, Size := 109)> _
Friend Structure FieldsClass_priv
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 50)> Friend GuidText() As Char
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 3)> Friend LineNumberPacked() As Byte
	Friend z_053_przlqubetr_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 5)> Friend AmountPacked() As Byte
	Friend z_059_przlqubetr3nachk_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 6)> Friend Amount3Packed() As Byte
	Friend z_066_przlquart_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 2)> Friend ArticleText() As Char
	Friend z_069_przlqufw_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 3)> Friend ForeignText() As Char
	Friend z_073_przlqufwkurs_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 4)> Friend ForeignRatePacked() As Byte
	Friend z_078_przlquzacode_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 2)> Friend PaymentPacked() As Byte
	Friend z_081_filler_nullable As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst := 27)> Friend FillerText() As Char

	''' <summary>
	''' Allocates the packed byte arrays at their declared sizes so StructtoDB can write into them
	''' by index; StructtoDB replaces the Char arrays whole instead.
	''' </summary>
	Friend Sub initi()
		ReDim LineNumberPacked(2)
		ReDim AmountPacked(4)
		ReDim Amount3Packed(5)
		ReDim ForeignRatePacked(3)
		ReDim PaymentPacked(1)
	End Sub	'initi

End Structure	'FieldsClass_priv
End Class	'BtrieveTable18
