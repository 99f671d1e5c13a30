' Exposes one record's fields as typed properties that raise change notifications, and defines
' named integer codes for keys, open modes, record locks and unlocking. Each property in the
' nested FieldsClass reads and writes a private backing field. A setter stores the new value and
' calls OnPropertyChanged with the property's own name only when the value differs, so bound views
' refresh only on real changes. All state lives in those backing fields, and there is no required
' call order. The enums carry no logic: their explicit numbers are the values that casts to and
' from Integer produce.
Partial Public Class BtrieveTable21

    'Felder aus Structure in typisierte Variable umsetzen
    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Every property below follows the same pattern. The getter returns its backing field. The
        ''' setter writes the field and raises PropertyChanged only when the new value is unequal,
        ''' so assigning the same value twice gives at most one notification. Values are stored as
        ''' given, with no parsing, trimming or range checks.
        ''' </summary>
        Public Property TimeText As String
            Get
                Return fldrztextuhrzeit_priv
            End Get
            Set(value As String)
                ' VB string inequality treats Nothing and an empty string as equal. Assigning ""
                ' while the field holds Nothing therefore keeps Nothing and raises no event. The
                ' comparison also follows the file's Option Compare setting, which decides whether
                ' a change in letter case alone counts as a change.
                If fldrztextuhrzeit_priv <> value Then
                    fldrztextuhrzeit_priv = value
                    ' The name passed here must match the property name exactly, because binding
                    ' clients compare the event's PropertyName with it. Renaming the property
                    ' without changing this string silently stops updates.
                    OnPropertyChanged("TimeText")
                End If
            End Set
        End Property

        ''' <summary>
        ''' BookingDate is held as text, so equality is textual. Two strings that describe the same
        ''' day in different formats count as different values, and switching between them raises a
        ''' change.
        ''' </summary>
        Public Property BookingDate As String
            Get
                Return fldrzbd_priv
            End Get
            Set(value As String)
                If fldrzbd_priv <> value Then
                    fldrzbd_priv = value
                    OnPropertyChanged("BookingDate")
                End If
            End Set
        End Property

        Public Property BookingDateAlt As String
            Get
                Return fldrzbd2_priv
            End Get
            Set(value As String)
                If fldrzbd2_priv <> value Then
                    fldrzbd2_priv = value
                    OnPropertyChanged("BookingDateAlt")
                End If
            End Set
        End Property

        Public Property BookingDateName As String
            Get
                Return fldrzbdname_priv
            End Get
            Set(value As String)
                If fldrzbdname_priv <> value Then
                    fldrzbdname_priv = value
                    OnPropertyChanged("BookingDateName")
                End If
            End Set
        End Property

        Public Property RoundingDiffBefore As Decimal
            Get
                Return fldrzrundungsdiffvorh_priv
            End Get
            Set(value As Decimal)
                ' Decimal inequality compares numeric value, not scale. If 1.0 is stored and 1.00
                ' is assigned, the values are equal, so the stored 1.0 with its single decimal
                ' place is kept and no event fires.
                If fldrzrundungsdiffvorh_priv <> value Then
                    fldrzrundungsdiffvorh_priv = value
                    OnPropertyChanged("RoundingDiffBefore")
                End If
            End Set
        End Property

        Public Property Cancellation As Decimal
            Get
                Return fldrzstorno_priv
            End Get
            Set(value As Decimal)
                If fldrzstorno_priv <> value Then
                    fldrzstorno_priv = value
                    OnPropertyChanged("Cancellation")
                End If
            End Set
        End Property

        Public Property NetAmount As Decimal
            Get
                Return fldrznotba_priv
            End Get
            Set(value As Decimal)
                If fldrznotba_priv <> value Then
                    fldrznotba_priv = value
                    OnPropertyChanged("NetAmount")
                End If
            End Set
        End Property

        Public Property AmountExclVat As Decimal
            Get
                Return fldrzbaohnemwst_priv
            End Get
            Set(value As Decimal)
                If fldrzbaohnemwst_priv <> value Then
                    fldrzbaohnemwst_priv = value
                    OnPropertyChanged("AmountExclVat")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Properties that keep a raw field name also notify under that exact raw name, so bindings
        ''' and handlers must use it as written.
        ''' </summary>
        Public Property fldrzfibuverbucht As Decimal
            Get
                Return fldrzfibuverbucht_priv
            End Get
            Set(value As Decimal)
                If fldrzfibuverbucht_priv <> value Then
                    fldrzfibuverbucht_priv = value
                    OnPropertyChanged("fldrzfibuverbucht")
                End If
            End Set
        End Property

        Public Property fldrzhotelverbucht As String
            Get
                Return fldrzhotelverbucht_priv
            End Get
            Set(value As String)
                If fldrzhotelverbucht_priv <> value Then
                    fldrzhotelverbucht_priv = value
                    OnPropertyChanged("fldrzhotelverbucht")
                End If
            End Set
        End Property

        Public Property fldrzreart As String
            Get
                Return fldrzreart_priv
            End Get
            Set(value As String)
                If fldrzreart_priv <> value Then
                    fldrzreart_priv = value
                    OnPropertyChanged("fldrzreart")
                End If
            End Set
        End Property

        ''' <summary>
        ''' PaymentDate is a Decimal while BookingDate, BookingDateAlt and TimeText are strings.
        ''' Code that compares or sorts dates across these properties has to convert one form to the
        ''' other first.
        ''' </summary>
        Public Property PaymentDate As Decimal
            Get
                Return fldrzzahlungsdatum_priv
            End Get
            Set(value As Decimal)
                If fldrzzahlungsdatum_priv <> value Then
                    fldrzzahlungsdatum_priv = value
                    OnPropertyChanged("PaymentDate")
                End If
            End Set
        End Property

        Public Property GuestCount As Decimal
            Get
                Return fldrzanzg_priv
            End Get
            Set(value As Decimal)
                If fldrzanzg_priv <> value Then
                    fldrzanzg_priv = value
                    OnPropertyChanged("GuestCount")
                End If
            End Set
        End Property

        Public Property GlAccount As Decimal
            Get
                Return fldrzgakonto_priv
            End Get
            Set(value As Decimal)
                If fldrzgakonto_priv <> value Then
                    fldrzgakonto_priv = value
                    OnPropertyChanged("GlAccount")
                End If
            End Set
        End Property

        Public Property WorkstationNo As Decimal
            Get
                Return fldrzwsnr_priv
            End Get
            Set(value As Decimal)
                If fldrzwsnr_priv <> value Then
                    fldrzwsnr_priv = value
                    OnPropertyChanged("WorkstationNo")
                End If
            End Set
        End Property

        Public Property WorkstationName As String
            Get
                Return fldrzwsbez_priv
            End Get
            Set(value As String)
                If fldrzwsbez_priv <> value Then
                    fldrzwsbez_priv = value
                    OnPropertyChanged("WorkstationName")
                End If
            End Set
        End Property

        Public Property ServiceName As String
            Get
                Return fldrzbebez_priv
            End Get
            Set(value As String)
                If fldrzbebez_priv <> value Then
                    fldrzbebez_priv = value
                    OnPropertyChanged("ServiceName")
                End If
            End Set
        End Property

        Public Property fldrznamemanuell As String
            Get
                Return fldrznamemanuell_priv
            End Get
            Set(value As String)
                If fldrznamemanuell_priv <> value Then
                    fldrznamemanuell_priv = value
                    OnPropertyChanged("fldrznamemanuell")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A setter touches only its own field and its own event. Changing TransactionNo does not
        ''' update fldrztinrvorumbuintern or any other property, so related values must each be
        ''' assigned separately, and each assignment raises its own notification.
        ''' </summary>
        Public Property TransactionNo As Decimal
            Get
                Return fldrztinr_priv
            End Get
            Set(value As Decimal)
                If fldrztinr_priv <> value Then
                    fldrztinr_priv = value
                    OnPropertyChanged("TransactionNo")
                End If
            End Set
        End Property

        Public Property fldrztinrvorumbuintern As Decimal
            Get
                Return fldrztinrvorumbuintern_priv
            End Get
            Set(value As Decimal)
                If fldrztinrvorumbuintern_priv <> value Then
                    fldrztinrvorumbuintern_priv = value
                    OnPropertyChanged("fldrztinrvorumbuintern")
                End If
            End Set
        End Property

        Public Property DuplicateText As String
            Get
                Return fldrztextduplikat_priv
            End Get
            Set(value As String)
                If fldrztextduplikat_priv <> value Then
                    fldrztextduplikat_priv = value
                    OnPropertyChanged("DuplicateText")
                End If
            End Set
        End Property

        Public Property fldrzsalecodehks As String
            Get
                Return fldrzsalecodehks_priv
            End Get
            Set(value As String)
                If fldrzsalecodehks_priv <> value Then
                    fldrzsalecodehks_priv = value
                    OnPropertyChanged("fldrzsalecodehks")
                End If
            End Set
        End Property

        Public Property ChipPersonnelNo As String
            Get
                Return fldrzchippersonalnr_priv
            End Get
            Set(value As String)
                If fldrzchippersonalnr_priv <> value Then
                    fldrzchippersonalnr_priv = value
                    OnPropertyChanged("ChipPersonnelNo")
                End If
            End Set
        End Property

        Public Property ChipUniqueId As String
            Get
                Return fldrzchipuniqueid_priv
            End Get
            Set(value As String)
                If fldrzchipuniqueid_priv <> value Then
                    fldrzchipuniqueid_priv = value
                    OnPropertyChanged("ChipUniqueId")
                End If
            End Set
        End Property

        Public Property ChipUserNo As Decimal
            Get
                Return fldrzchipbenutzernr_priv
            End Get
            Set(value As Decimal)
                If fldrzchipbenutzernr_priv <> value Then
                    fldrzchipbenutzernr_priv = value
                    OnPropertyChanged("ChipUserNo")
                End If
            End Set
        End Property

        Public Property ChipUserCategory As Decimal
            Get
                Return fldrzchipbenutzerkat_priv
            End Get
            Set(value As Decimal)
                If fldrzchipbenutzerkat_priv <> value Then
                    fldrzchipbenutzerkat_priv = value
                    OnPropertyChanged("ChipUserCategory")
                End If
            End Set
        End Property

        Public Property ChipCostCenterNo As Decimal
            Get
                Return fldrzchipkostenstnr_priv
            End Get
            Set(value As Decimal)
                If fldrzchipkostenstnr_priv <> value Then
                    fldrzchipkostenstnr_priv = value
                    OnPropertyChanged("ChipCostCenterNo")
                End If
            End Set
        End Property

        Public Property ChipPriceCategory As Decimal
            Get
                Return fldrzchippreiskat_priv
            End Get
            Set(value As Decimal)
                If fldrzchippreiskat_priv <> value Then
                    fldrzchippreiskat_priv = value
                    OnPropertyChanged("ChipPriceCategory")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ChipSub1 reads and writes the backing field without a numeral, while ChipSub2 and
        ''' ChipSub3 use numbered fields. Keep this mapping intact when renaming or adding
        ''' properties, or two properties could end up sharing one field.
        ''' </summary>
        Public Property ChipSub1 As Decimal
            Get
                Return fldrzchipsub_priv
            End Get
            Set(value As Decimal)
                If fldrzchipsub_priv <> value Then
                    fldrzchipsub_priv = value
                    OnPropertyChanged("ChipSub1")
                End If
            End Set
        End Property

        Public Property ChipSub2 As Decimal
            Get
                Return fldrzchipsub2_priv
            End Get
            Set(value As Decimal)
                If fldrzchipsub2_priv <> value Then
                    fldrzchipsub2_priv = value
                    OnPropertyChanged("ChipSub2")
                End If
            End Set
        End Property

        Public Property ChipSub3 As Decimal
            Get
                Return fldrzchipsub3_priv
            End Get
            Set(value As Decimal)
                If fldrzchipsub3_priv <> value Then
                    fldrzchipsub3_priv = value
                    OnPropertyChanged("ChipSub3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ChipAmountBefore and ChipAmountAfter are independent. Neither setter computes, checks or
        ''' notifies for the other, so any relation between the two values is left to the code that
        ''' assigns them.
        ''' </summary>
        Public Property ChipAmountBefore As Decimal
            Get
                Return fldrzchipbetrvor_priv
            End Get
            Set(value As Decimal)
                If fldrzchipbetrvor_priv <> value Then
                    fldrzchipbetrvor_priv = value
                    OnPropertyChanged("ChipAmountBefore")
                End If
            End Set
        End Property

        Public Property ChipAmountAfter As Decimal
            Get
                Return fldrzchipbetrnach_priv
            End Get
            Set(value As Decimal)
                If fldrzchipbetrnach_priv <> value Then
                    fldrzchipbetrnach_priv = value
                    OnPropertyChanged("ChipAmountAfter")
                End If
            End Set
        End Property

        Public Property ChipDebitType As Decimal
            Get
                Return fldrzchipabbuchungsart_priv
            End Get
            Set(value As Decimal)
                If fldrzchipabbuchungsart_priv <> value Then
                    fldrzchipabbuchungsart_priv = value
                    OnPropertyChanged("ChipDebitType")
                End If
            End Set
        End Property

        Public Property fldrzanzrepositionen As Decimal
            Get
                Return fldrzanzrepositionen_priv
            End Get
            Set(value As Decimal)
                If fldrzanzrepositionen_priv <> value Then
                    fldrzanzrepositionen_priv = value
                    OnPropertyChanged("fldrzanzrepositionen")
                End If
            End Set
        End Property

        Public Property fldrzanzreposkueche As Decimal
            Get
                Return fldrzanzreposkueche_priv
            End Get
            Set(value As Decimal)
                If fldrzanzreposkueche_priv <> value Then
                    fldrzanzreposkueche_priv = value
                    OnPropertyChanged("fldrzanzreposkueche")
                End If
            End Set
        End Property

        Public Property fldrzanzreposgetraenke As Decimal
            Get
                Return fldrzanzreposgetraenke_priv
            End Get
            Set(value As Decimal)
                If fldrzanzreposgetraenke_priv <> value Then
                    fldrzanzreposgetraenke_priv = value
                    OnPropertyChanged("fldrzanzreposgetraenke")
                End If
            End Set
        End Property

        Public Property fldrzexportmarketing As Decimal
            Get
                Return fldrzexportmarketing_priv
            End Get
            Set(value As Decimal)
                If fldrzexportmarketing_priv <> value Then
                    fldrzexportmarketing_priv = value
                    OnPropertyChanged("fldrzexportmarketing")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldfiller is stored and notified like any other string property. Nothing here pads it,
        ''' trims it or fixes its length.
        ''' </summary>
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Protected Friend lets derived classes and any code in the same assembly raise the event.
        ''' Code that writes backing fields directly, bypassing the setters, needs this to keep
        ''' bound views current. RaiseEvent does nothing when no handler is attached, so callers
        ''' need no null check.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            ' The sender is Me, so one handler attached to several FieldsClass instances can tell
            ' which record changed. A new EventArgs object is created on every call.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class


    ''' <summary>
    ''' An unassigned KeyName variable holds 0, which is KeyZero, not NoCurrencyChange. Casting an
    ''' unlisted integer such as 2 to KeyName still compiles and keeps the number, even though it
    ''' matches no named member.
    ''' </summary>
    Enum KeyName
        NoCurrencyChange = -1
        KeyZero = 0
        KeyOne = 1
    End Enum


    ''' <summary>
    ''' OpenModes uses zero and negative values, and its default of 0 is Normal. Because every value
    ''' is explicit, reordering the members leaves their numbers unchanged. Changing a number,
    ''' however, changes the meaning of every value already cast or stored.
    ''' </summary>
    Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        ''' <summary>
        ''' The values jump from -4 to -32 and -64. A loop over a contiguous numeric range would
        ''' miss these two members, so enumerate with [Enum].GetValues instead.
        ''' </summary>
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' RecordLocks values are distinct multiples of 100, with NoRecordLock as the default of 0. If
    ''' one of them is added to a number below 100, the sum still separates cleanly. For example,
    ''' 205 gives 200 with integer division by 100 and multiplication back, and 5 with Mod 100.
    ''' </summary>
    Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' An unassigned Unlock variable holds 0, which is SingleRecordLock. The other two members are
    ''' negative, so checks such as value &gt; 0 match none of them.
    ''' </summary>
    Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

End Class
