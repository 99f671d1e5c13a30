' Holds the values of key 0, made of a guid text segment and a line-number segment, for the key
' buffers of BtrieveTable18.
Partial Public Class BtrieveTable18

Public Class KeysStruct

#Region "Id00 (Primary)"

	Public Class KeyZeroSegments

		Private sgm00_przlquguid_priv As String = String.Empty
		''' <summary>
		''' Setters store values as given, without padding or change notices.
		''' </summary>
		Public Property Guid() As String
			Get
				Return sgm00_przlquguid_priv
			End Get

			Set(ByVal pNewVal As String)
				sgm00_przlquguid_priv = pNewVal
			End Set

		End Property

		Private sgm01_przlquzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
		Public Property LineNumber() As Decimal
			Get
				Return sgm01_przlquzeilennr_priv
			End Get

			Set(ByVal pNewVal As Decimal)
				sgm01_przlquzeilennr_priv = pNewVal
			End Set

		End Property

	End Class	'KeyZeroSegments

	Public Property idx00_key0() As KeyZeroSegments
		Get
			Return idx00_key0_priv
		End Get

		Set(ByVal pNewVal As KeyZeroSegments)
			idx00_key0_priv = pNewVal
		End Set

	End Property
	''' <summary>
	''' Created together with the object, so idx00_key0 is Nothing only if a caller sets it so.
	''' </summary>
	Private idx00_key0_priv As New KeyZeroSegments


#End Region

End Class	'KeysStruct

End Class	'BtrieveTable18
