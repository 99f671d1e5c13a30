' Holds the caller-facing record of BtrieveTable18 as plain .NET values and announces each change
' through INotifyPropertyChanged, so listeners see every field that DBtoStruct alters.
Partial Public Class BtrieveTable18

''' <summary>
''' One instance is the current record exposed through BtrieveTable18.Fields, and Fields_ext holds
''' an array of them for extended inserts. Values here are unbounded; the file limits them to fixed
''' widths and digit counts when StructtoDB packs them.
''' </summary>
Public Class FieldsClass
	Implements System.ComponentModel.INotifyPropertyChanged

#Region "Fields"

	''' <summary>
	''' Backing fields start as empty strings and zero. If a record is inserted before any field is
	''' set, StructtoDB writes these as spaces and positive zero.
	''' </summary>
	Private fldprzlquguid_priv As String = String.Empty
	Private fldprzlquzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
	Private fldprzlqubetr_priv As Decimal = System.Convert.ToDecimal(0)
	Private fldprzlqubetr3nachk_priv As Decimal = System.Convert.ToDecimal(0)
	Private fldprzlquart_priv As String = String.Empty
	Private fldprzlqufw_priv As String = String.Empty
	Private fldprzlqufwkurs_priv As Decimal = System.Convert.ToDecimal(0)
	Private fldprzlquzacode_priv As Decimal = System.Convert.ToDecimal(0)
	Private fldfiller_priv As String = String.Empty

#End Region	'Fields

#Region "Properties"

	Public Property RecordGuid() As String
		Get
			Return fldprzlquguid_priv
		End Get

		Set(ByVal pNewVal As String)
			' Each setter raises PropertyChanged only when the value differs, so a read that
			' returns the same value as before raises nothing for that field. Decimal comparison
			' treats 1.0 and 1.00 as equal.
			If fldprzlquguid_priv <> pNewVal Then
				fldprzlquguid_priv = pNewVal
				OnPropertyChanged("RecordGuid")
			End If
		End Set

	End Property

	Public Property LineNumber() As Decimal
		Get
			Return fldprzlquzeilennr_priv
		End Get

		Set(ByVal pNewVal As Decimal)
			If fldprzlquzeilennr_priv <> pNewVal Then
				fldprzlquzeilennr_priv = pNewVal
				OnPropertyChanged("LineNumber")
			End If
		End Set

	End Property

	Public Property Amount() As Decimal
		Get
			Return fldprzlqubetr_priv
		End Get

		Set(ByVal pNewVal As Decimal)
			If fldprzlqubetr_priv <> pNewVal Then
				fldprzlqubetr_priv = pNewVal
				OnPropertyChanged("Amount")
			End If
		End Set

	End Property

	Public Property fldprzlqubetr3nachk() As Decimal
		Get
			Return fldprzlqubetr3nachk_priv
		End Get

		Set(ByVal pNewVal As Decimal)
			If fldprzlqubetr3nachk_priv <> pNewVal Then
				fldprzlqubetr3nachk_priv = pNewVal
				OnPropertyChanged("fldprzlqubetr3nachk")
			End If
		End Set

	End Property

	Public Property ArticleCode() As String
		Get
			Return fldprzlquart_priv
		End Get

		Set(ByVal pNewVal As String)
			If fldprzlquart_priv <> pNewVal Then
				fldprzlquart_priv = pNewVal
				OnPropertyChanged("ArticleCode")
			End If
		End Set

	End Property

	Public Property ForeignCurrency() As String
		Get
			Return fldprzlqufw_priv
		End Get

		Set(ByVal pNewVal As String)
			If fldprzlqufw_priv <> pNewVal Then
				fldprzlqufw_priv = pNewVal
				OnPropertyChanged("ForeignCurrency")
			End If
		End Set

	End Property

	Public Property ForeignRate() As Decimal
		Get
			Return fldprzlqufwkurs_priv
		End Get

		Set(ByVal pNewVal As Decimal)
			If fldprzlqufwkurs_priv <> pNewVal Then
				fldprzlqufwkurs_priv = pNewVal
				OnPropertyChanged("ForeignRate")
			End If
		End Set

	End Property

	Public Property PaymentCode() As Decimal
		Get
			Return fldprzlquzacode_priv
		End Get

		Set(ByVal pNewVal As Decimal)
			If fldprzlquzacode_priv <> pNewVal Then
				fldprzlquzacode_priv = pNewVal
				OnPropertyChanged("PaymentCode")
			End If
		End Set

	End Property

	Public Property fldfiller() As String
		Get
			Return fldfiller_priv
		End Get

		Set(ByVal pNewVal As String)
			If fldfiller_priv <> pNewVal Then
				fldfiller_priv = pNewVal
				OnPropertyChanged("fldfiller")
			End If
		End Set

	End Property

#End Region	'Properties

	#Region "INotifyPropertyChanged Members"

		''' <summary>
		''' Raised with the property's public name, e.g. RecordGuid, not the name of its backing
		''' field.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	#End Region	'INotifyPropertyChanged Members

	#Region "Methods"

	''' <summary>
	''' Being Protected Friend, it can also be called from elsewhere in the assembly, raising a
	''' notice without any value change.
	''' </summary>
	Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)

	RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))

	End Sub	'OnPropertyChanged

	#End Region	'Methods

End Class	'FieldsClass

End Class	'BtrieveTable18
