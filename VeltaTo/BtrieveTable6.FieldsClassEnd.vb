' Exposes the fields of one table record as properties of the nested FieldsClass, and reports each
' change to any listener through INotifyPropertyChanged. Each property reads and writes its own
' private backing field. A setter stores a value only when it differs from the current one, then
' calls OnPropertyChanged with the property's own name, which raises PropertyChanged so bound
' views or other listeners can refresh. Most properties are Decimal, while ShortTapName,
' CardNumber and fldfiller are String. The backing fields are the shared state, so code that
' assigns them directly rather than through the properties raises no notification.
Partial Public Class BtrieveTable6
 Partial Public Class FieldsClass
  Implements System.ComponentModel.INotifyPropertyChanged

#Region "Properties"

  ''' <summary>
  ''' Decimal equality ignores scale, so setting 1.00 when 1.0 is stored counts as no change: the
  ''' stored 1.0 is kept and no event fires.
  ''' </summary>
  Public Property SettlementAmount() As Decimal
   Get
    Return fldbdsqlabrsatisch_priv
   End Get
   Set(ByVal value As Decimal)
    ' Comparing first means that assigning an unchanged value neither rewrites the field nor
    ' triggers listeners, which avoids redundant refreshes in bound views.
    If (fldbdsqlabrsatisch_priv <> value) Then
     fldbdsqlabrsatisch_priv = value
     ' The name passed here must match the property name exactly, because listeners use it to
     ' decide which value to re-read. Renaming the property without changing this string silently
     ' breaks those updates.
     OnPropertyChanged("SettlementAmount")
    End If
   End Set
  End Property
  Public Property VoucherBonus() As Decimal
   Get
    Return fldbdsqlzwbonsb_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlzwbonsb_priv <> value) Then
     fldbdsqlzwbonsb_priv = value
     OnPropertyChanged("VoucherBonus")
    End If
   End Set
  End Property
  Public Property HouseAccount() As Decimal
   Get
    Return fldbdsqlmaison_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlmaison_priv <> value) Then
     ' The field is assigned before notifying, so a handler that reads HouseAccount during the
     ' event already sees the new value.
     fldbdsqlmaison_priv = value
     OnPropertyChanged("HouseAccount")
    End If
   End Set
  End Property
  Public Property OnlyOwnEntries() As Decimal
   Get
    Return fldbdsqlnureigeneti_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlnureigeneti_priv <> value) Then
     fldbdsqlnureigeneti_priv = value
     OnPropertyChanged("OnlyOwnEntries")
    End If
   End Set
  End Property
  Public Property SettleAllTips() As Decimal
   Get
    Return fldbdsqlalletiabrechnen_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlalletiabrechnen_priv <> value) Then
     fldbdsqlalletiabrechnen_priv = value
     OnPropertyChanged("SettleAllTips")
    End If
   End Set
  End Property
  Public Property CardChange() As Decimal
   Get
    Return fldbdsqlkartenwechsel_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlkartenwechsel_priv <> value) Then
     fldbdsqlkartenwechsel_priv = value
     OnPropertyChanged("CardChange")
    End If
   End Set
  End Property
  Public Property ImmediateCorrection() As Decimal
   Get
    Return fldbdsqlsofortkorr_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlsofortkorr_priv <> value) Then
     fldbdsqlsofortkorr_priv = value
     OnPropertyChanged("ImmediateCorrection")
    End If
   End Set
  End Property
  Public Property ReceiptPrintedTime() As Decimal
   Get
    Return fldbdsqlbelegtetidruck_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlbelegtetidruck_priv <> value) Then
     fldbdsqlbelegtetidruck_priv = value
     OnPropertyChanged("ReceiptPrintedTime")
    End If
   End Set
  End Property
  Public Property CardFile() As Decimal
   Get
    Return fldbdsqlkartei_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlkartei_priv <> value) Then
     fldbdsqlkartei_priv = value
     OnPropertyChanged("CardFile")
    End If
   End Set
  End Property
  Public Property AdOverview() As Decimal
   Get
    Return fldbdsqladruebersicht_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqladruebersicht_priv <> value) Then
     fldbdsqladruebersicht_priv = value
     OnPropertyChanged("AdOverview")
    End If
   End Set
  End Property
  Public Property SalesQuery() As Decimal
   Get
    Return fldbdsqlumsatzabfrage_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlumsatzabfrage_priv <> value) Then
     fldbdsqlumsatzabfrage_priv = value
     OnPropertyChanged("SalesQuery")
    End If
   End Set
  End Property
  Public Property Prepayment() As Decimal
   Get
    Return fldbdsqlanzahlung_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlanzahlung_priv <> value) Then
     fldbdsqlanzahlung_priv = value
     OnPropertyChanged("Prepayment")
    End If
   End Set
  End Property
  Public Property MenuTransfer() As Decimal
   Get
    Return fldbdsqlmenuebestuebern_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlmenuebestuebern_priv <> value) Then
     fldbdsqlmenuebestuebern_priv = value
     OnPropertyChanged("MenuTransfer")
    End If
   End Set
  End Property
  Public Property CreditCardJournal() As Decimal
   Get
    Return fldbdsqlccjourn_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlccjourn_priv <> value) Then
     fldbdsqlccjourn_priv = value
     OnPropertyChanged("CreditCardJournal")
    End If
   End Set
  End Property
  Public Property ProgramCode() As Decimal
   Get
    Return fldbdsqlpgm_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlpgm_priv <> value) Then
     fldbdsqlpgm_priv = value
     OnPropertyChanged("ProgramCode")
    End If
   End Set
  End Property
  Public Property PriceChange() As Decimal
   Get
    Return fldbdsqlpreisaenderung_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlpreisaenderung_priv <> value) Then
     fldbdsqlpreisaenderung_priv = value
     OnPropertyChanged("PriceChange")
    End If
   End Set
  End Property
  Public Property TapLogoff() As Decimal
   Get
    Return fldbdsqlschankanabmeld_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlschankanabmeld_priv <> value) Then
     fldbdsqlschankanabmeld_priv = value
     OnPropertyChanged("TapLogoff")
    End If
   End Set
  End Property
  Public Property TapTimeMode() As Decimal
   Get
    Return fldbdsqlschanktimode_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlschanktimode_priv <> value) Then
     fldbdsqlschanktimode_priv = value
     OnPropertyChanged("TapTimeMode")
    End If
   End Set
  End Property
  Public Property ChipOpen() As Decimal
   Get
    Return fldbdsqlchipauf_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlchipauf_priv <> value) Then
     fldbdsqlchipauf_priv = value
     OnPropertyChanged("ChipOpen")
    End If
   End Set
  End Property
  Public Property ChipErase() As Decimal
   Get
    Return fldbdsqlchiploe_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlchiploe_priv <> value) Then
     fldbdsqlchiploe_priv = value
     OnPropertyChanged("ChipErase")
    End If
   End Set
  End Property
  Public Property ChipData() As Decimal
   Get
    Return fldbdsqlchipdat_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlchipdat_priv <> value) Then
     fldbdsqlchipdat_priv = value
     OnPropertyChanged("ChipData")
    End If
   End Set
  End Property
  Public Property StockOnHand() As Decimal
   Get
    Return fldbdsqlistbestand_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdsqlistbestand_priv <> value) Then
     fldbdsqlistbestand_priv = value
     OnPropertyChanged("StockOnHand")
    End If
   End Set
  End Property
  ''' <summary>
  ''' String &lt;&gt; uses Visual Basic's comparison rules, which follow the project's Option
  ''' Compare setting. Under Option Compare Text, a change in letter case alone would not be stored
  ''' or reported.
  ''' </summary>
  Public Property ShortTapName() As String
   Get
    Return fldbdsqlkurzschank_priv
   End Get
   Set(ByVal value As String)
    If (fldbdsqlkurzschank_priv <> value) Then
     fldbdsqlkurzschank_priv = value
     OnPropertyChanged("ShortTapName")
    End If
   End Set
  End Property
  ''' <summary>
  ''' The same comparison rule as ShortTapName applies to CardNumber, so whether a case-only
  ''' difference counts as a change depends on Option Compare.
  ''' </summary>
  Public Property CardNumber() As String
   Get
    Return fldbdsqlkarte_priv
   End Get
   Set(ByVal value As String)
    If (fldbdsqlkarte_priv <> value) Then
     fldbdsqlkarte_priv = value
     OnPropertyChanged("CardNumber")
    End If
   End Set
  End Property
  ''' <summary>
  ''' This property is named like its backing field without the _priv suffix. Listeners and bindings
  ''' must therefore refer to the raw name fldbdheutebarkassiert, which is also the string sent in
  ''' the notification.
  ''' </summary>
  Public Property fldbdheutebarkassiert() As Decimal
   Get
    Return fldbdheutebarkassiert_priv
   End Get
   Set(ByVal value As Decimal)
    If (fldbdheutebarkassiert_priv <> value) Then
     fldbdheutebarkassiert_priv = value
     OnPropertyChanged("fldbdheutebarkassiert")
    End If
   End Set
  End Property
  ''' <summary>
  ''' fldfiller follows the same notify-on-change pattern and string comparison rule as the other
  ''' String properties, so a listener is told of every effective change.
  ''' </summary>
  Public Property fldfiller() As String
   Get
    Return fldfiller_priv
   End Get
   Set(ByVal value As String)
    If (fldfiller_priv <> value) Then
     fldfiller_priv = value
     OnPropertyChanged("fldfiller")
    End If
   End Set
  End Property
#End Region

#Region "INotifyPropertyChanged"

  ''' <summary>
  ''' Protected Friend lets other code in the assembly and derived classes raise a notification
  ''' without changing a value. For example, it can force bound views to re-read a property after
  ''' its backing field was written directly.
  ''' </summary>
  Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
   ' RaiseEvent does nothing when no handler is attached, so no null check is needed. Attached
   ' handlers run synchronously on the caller's thread before the setter returns.
   RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
  End Sub

#End Region

 End Class
End Class
