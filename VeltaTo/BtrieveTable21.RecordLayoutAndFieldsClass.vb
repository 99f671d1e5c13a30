' Describes one fixed-length record in two forms: FieldsClass_priv reproduces its 1118 bytes field
' by field so it can be marshaled to and from unmanaged memory, and FieldsClass holds values as
' Decimal and String properties that report changes. In the raw form, the first four fields sit
' back to back at offsets 0 to 19. Every later field is preceded by one flag byte whose name
' carries that byte's offset. Byte arrays in the raw form pair with Decimal private fields of
' FieldsClass, and Char arrays pair with String private fields. initi gives the Byte arrays their
' declared lengths, and FieldsClass setters store a value and raise PropertyChanged only when it
' differs from the stored one.
Imports System.Runtime.InteropServices


Partial Public Class BtrieveTable21

#Region "Fields Definition"
    ''' <summary>
    ''' Pack:=1 removes alignment padding and Size:=1118 fixes the total, so each field's position
    ''' is the sum of the sizes before it. For example, 4+6+4+6 gives 20 for the first flag byte,
    ''' and that flag plus the 8 characters of GakurzRaw puts the next flag at 29. These sums and
    ''' the final total only come out right if each Char is marshaled as one byte, as under the
    ''' default Ansi character set. Changing CharSet or any SizeConst shifts every later field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=1118)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' The four leading fields have no flag byte in front of them. DatumRaw holds bytes 0 to 3
        ''' of the record and is kept as raw bytes rather than as a number.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DatumRaw() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend RenrRaw() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend AdatumRaw() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend AlfnrRaw() As Byte
        ''' <summary>
        ''' Flag byte at offset 20, directly ahead of GakurzRaw. Each flag is a single Byte field,
        ''' so it adds exactly one byte to the layout and is marshaled as is.
        ''' </summary>
        Friend z_020_rzgakurz_nullable As Byte
        ''' <summary>
        ''' ByValArray with SizeConst makes the array an inline block of 8 characters inside the
        ''' record rather than a reference. The marshaler rejects an embedded array whose length
        ''' does not match the declared SizeConst, so the field is always 8 characters wide,
        ''' whatever text it is meant to hold.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend GakurzRaw() As Char
        Friend z_029_rzanrede_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend AnredeRaw() As Char
        Friend z_060_rztitelname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=90)> _
        Friend TitelnameRaw() As Char
        Friend z_151_rzname2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Name2Raw() As Char
        Friend z_212_rzname3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Name3Raw() As Char
        Friend z_273_rzstr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend StrRaw() As Char
        Friend z_334_rzstr2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Str2Raw() As Char
        Friend z_395_rzpostfach_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend PostfachRaw() As Char
        Friend z_456_rzplzort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend PlzortRaw() As Char
        Friend z_487_rzstaat_nullable As Byte
        ''' <summary>
        ''' StaatRaw is only 3 characters wide: its flag sits at 487, its characters at 488 to 490,
        ''' and the next flag at 491, as the neighbouring field names show.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend StaatRaw() As Char
        Friend z_491_rzuid_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend UidRaw() As Char
        Friend z_512_rzemail_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend EmailRaw() As Char
        Friend z_563_rzgakundennr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend GakundennrRaw() As Char
        Friend z_584_rztextzinr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> _
        Friend TextzinrRaw() As Char
        Friend z_596_rzzinrmitkomma_nullable As Byte
        ''' <summary>
        ''' From here on several values are Byte arrays rather than Char arrays, matching Decimal
        ''' private fields in FieldsClass such as fldrzzinrmitkomma_priv. With its flag at 596, this
        ''' 3-byte block covers 597 to 599 and the next flag lands on 600.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ZinrmitkommaRaw() As Byte
        Friend z_600_rzzisaldo_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend ZisaldoRaw() As Byte
        Friend z_606_rzzibelegnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ZibelegnrRaw() As Byte
        Friend z_611_rzziganr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend ZiganrRaw() As Char
        Friend z_632_rzretr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend RetrRaw() As Char
        Friend z_639_rztibez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend TibezRaw() As Char
        Friend z_670_rztextdatumkurz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend TextdatumkurzRaw() As Char
        Friend z_679_rztextdatumlang_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend TextdatumlangRaw() As Char
        Friend z_700_rztextuhrzeit_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend TextuhrzeitRaw() As Char
        Friend z_706_rzbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend BdRaw() As Char
        Friend z_709_rzbd2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend Bd2Raw() As Char
        Friend z_712_rzbdname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend BdnameRaw() As Char
        Friend z_743_rzrundungsdiffvorh_nullable As Byte
        ''' <summary>
        ''' One-byte values are still declared as arrays with SizeConst 1, so each takes one byte
        ''' after its flag. The flag is at 743, the value at 744 and the next flag at 745, which is
        ''' why these flags step by two.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend RundungsdiffvorhRaw() As Byte
        Friend z_745_rzstorno_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend StornoRaw() As Byte
        Friend z_747_rznotba_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend NotbaRaw() As Byte
        Friend z_749_rzbaohnemwst_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BaohnemwstRaw() As Byte
        Friend z_751_rzfibuverbucht_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend FibuverbuchtRaw() As Byte
        Friend z_753_rzhotelverbucht_nullable As Byte
        ''' <summary>
        ''' HotelverbuchtRaw and ReartRaw are single Char values among one-byte Byte fields, and
        ''' they pair with String rather than Decimal private fields in FieldsClass.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend HotelverbuchtRaw() As Char
        Friend z_755_rzreart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReartRaw() As Char
        Friend z_757_rzzahlungsdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ZahlungsdatumRaw() As Byte
        Friend z_762_rzanzg_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend AnzgRaw() As Byte
        Friend z_766_rzgakonto_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend GakontoRaw() As Byte
        Friend z_772_rzwsnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend WsnrRaw() As Byte
        Friend z_775_rzwsbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend WsbezRaw() As Char
        Friend z_806_rzbebez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend BebezRaw() As Char
        Friend z_837_rznamemanuell_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend NamemanuellRaw() As Char
        Friend z_846_rztinr_nullable As Byte
        ''' <summary>
        ''' TinrRaw and TinrvorumbuinternRaw are the widest Byte blocks at 9 bytes each; flag 846
        ''' plus 9 bytes brings the next flag to 856.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend TinrRaw() As Byte
        Friend z_856_rztinrvorumbuintern_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend TinrvorumbuinternRaw() As Byte
        Friend z_866_rztextduplikat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend TextduplikatRaw() As Char
        Friend z_887_rzsalecodehks_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend SalecodehksRaw() As Char
        Friend z_918_rzchippersonalnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend ChippersonalnrRaw() As Char
        Friend z_935_rzchipuniqueid_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
        Friend ChipuniqueidRaw() As Char
        Friend z_954_rzchipbenutzernr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend ChipbenutzernrRaw() As Byte
        Friend z_965_rzchipbenutzerkat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ChipbenutzerkatRaw() As Byte
        Friend z_968_rzchipkostenstnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ChipkostenstnrRaw() As Byte
        Friend z_971_rzchippreiskat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ChippreiskatRaw() As Byte
        Friend z_974_rzchipsub_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ChipsubRaw() As Byte
        Friend z_978_rzchipsub2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend Chipsub2Raw() As Byte
        Friend z_982_rzchipsub3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend Chipsub3Raw() As Byte
        Friend z_986_rzchipbetrvor_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend ChipbetrvorRaw() As Byte
        Friend z_993_rzchipbetrnach_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend ChipbetrnachRaw() As Byte
        Friend z_1000_rzchipabbuchungsart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ChipabbuchungsartRaw() As Byte
        Friend z_1002_rzanzrepositionen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend AnzrepositionenRaw() As Byte
        Friend z_1007_rzanzreposkueche_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend AnzreposkuecheRaw() As Byte
        Friend z_1012_rzanzreposgetraenke_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend AnzreposgetraenkeRaw() As Byte
        Friend z_1017_rzexportmarketing_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ExportmarketingRaw() As Byte
        ''' <summary>
        ''' FillerRaw takes the remaining space: its flag at 1019 plus 98 characters ends at byte
        ''' 1117, which gives exactly the 1118 bytes declared in StructLayout.
        ''' </summary>
        Friend z_1019_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=98)> _
        Friend FillerRaw() As Char

        ''' <summary>
        ''' A structure's array fields start as Nothing, so initi must run before the Byte arrays
        ''' are written to or marshaled. It allocates each Byte array at exactly its SizeConst
        ''' length so the lengths agree with the layout. The Char arrays are left untouched here.
        ''' </summary>
        Friend Sub initi()

            ' ReDim takes the upper bound, not the length, so each bound is SizeConst minus one.
            ' For example, DatumRaw(3) gives indexes 0 to 3, which is four bytes and matches
            ' SizeConst:=4. Without Preserve, any earlier contents are discarded and every element
            ' starts at zero, so calling initi again clears the Byte data.
            ReDim DatumRaw(3)
            ReDim RenrRaw(5)
            ReDim AdatumRaw(3)
            ReDim AlfnrRaw(5)
            ReDim ZinrmitkommaRaw(2)
            ReDim ZisaldoRaw(4)
            ReDim ZibelegnrRaw(3)
            ' A bound of 0 yields a one-element array, matching the SizeConst:=1 fields.
            ReDim RundungsdiffvorhRaw(0)
            ReDim StornoRaw(0)
            ReDim NotbaRaw(0)
            ReDim BaohnemwstRaw(0)
            ReDim FibuverbuchtRaw(0)
            ReDim ZahlungsdatumRaw(3)
            ReDim AnzgRaw(2)
            ReDim GakontoRaw(4)
            ReDim WsnrRaw(1)
            ReDim TinrRaw(8)
            ReDim TinrvorumbuinternRaw(8)
            ReDim ChipbenutzernrRaw(9)
            ReDim ChipbenutzerkatRaw(1)
            ReDim ChipkostenstnrRaw(1)
            ReDim ChippreiskatRaw(1)
            ReDim ChipsubRaw(2)
            ReDim Chipsub2Raw(2)
            ReDim Chipsub3Raw(2)
            ReDim ChipbetrvorRaw(5)
            ReDim ChipbetrnachRaw(5)
            ReDim ChipabbuchungsartRaw(0)
            ReDim AnzrepositionenRaw(3)
            ReDim AnzreposkuecheRaw(3)
            ReDim AnzreposgetraenkeRaw(3)
            ReDim ExportmarketingRaw(0)
        End Sub
    End Structure
#End Region

#Region "Class FieldsClass"
    Partial Public Class FieldsClass
                  Implements System.ComponentModel.INotifyPropertyChanged

#Region "Private Fields"
        ''' <summary>
        ''' Decimal fields start at zero and String fields at String.Empty, so a getter on a new
        ''' instance never returns Nothing. Setting a property to 0 or an empty string right after
        ''' construction raises no PropertyChanged.
        ''' </summary>
        Dim fldrzdatum_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzrenr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzadatum_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzalfnr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzgakurz_priv As String = String.Empty
        Dim fldrzanrede_priv As String = String.Empty
        Dim fldrztitelname_priv As String = String.Empty
        Dim fldrzname2_priv As String = String.Empty
        Dim fldrzname3_priv As String = String.Empty
        Dim fldrzstr_priv As String = String.Empty
        Dim fldrzstr2_priv As String = String.Empty
        Dim fldrzpostfach_priv As String = String.Empty
        Dim fldrzplzort_priv As String = String.Empty
        Dim fldrzstaat_priv As String = String.Empty
        Dim fldrzuid_priv As String = String.Empty
        Dim fldrzemail_priv As String = String.Empty
        Dim fldrzgakundennr_priv As String = String.Empty
        Dim fldrztextzinr_priv As String = String.Empty
        Dim fldrzzinrmitkomma_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzzisaldo_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzzibelegnr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzziganr_priv As String = String.Empty
        Dim fldrzretr_priv As String = String.Empty
        Dim fldrztibez_priv As String = String.Empty
        Dim fldrztextdatumkurz_priv As String = String.Empty
        Dim fldrztextdatumlang_priv As String = String.Empty
        Dim fldrztextuhrzeit_priv As String = String.Empty
        Dim fldrzbd_priv As String = String.Empty
        Dim fldrzbd2_priv As String = String.Empty
        Dim fldrzbdname_priv As String = String.Empty
        Dim fldrzrundungsdiffvorh_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzstorno_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrznotba_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzbaohnemwst_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzfibuverbucht_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzhotelverbucht_priv As String = String.Empty
        Dim fldrzreart_priv As String = String.Empty
        Dim fldrzzahlungsdatum_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzanzg_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzgakonto_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzwsnr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzwsbez_priv As String = String.Empty
        Dim fldrzbebez_priv As String = String.Empty
        Dim fldrznamemanuell_priv As String = String.Empty
        Dim fldrztinr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrztinrvorumbuintern_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrztextduplikat_priv As String = String.Empty
        Dim fldrzsalecodehks_priv As String = String.Empty
        Dim fldrzchippersonalnr_priv As String = String.Empty
        Dim fldrzchipuniqueid_priv As String = String.Empty
        Dim fldrzchipbenutzernr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipbenutzerkat_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipkostenstnr_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchippreiskat_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipsub_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipsub2_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipsub3_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipbetrvor_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipbetrnach_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzchipabbuchungsart_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzanzrepositionen_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzanzreposkueche_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzanzreposgetraenke_priv As Decimal = Convert.ToDecimal(0)
        Dim fldrzexportmarketing_priv As Decimal = Convert.ToDecimal(0)
        Dim fldfiller_priv As String = String.Empty

#End Region
        ''' <summary>
        ''' Raised through OnPropertyChanged with the property's own name as text, which is how data
        ''' binding finds the property to refresh.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Date is a Visual Basic keyword and so is bracketed in the declaration, while the
        ''' notification passes the plain text Date. Its value lives in fldrzdatum_priv.
        ''' </summary>
        Public Property [Date]() As Decimal
            Get
                Return Me.fldrzdatum_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal comparison ignores scale, so with 1.5 stored, setting 1.50 counts as
                ' equal. Neither the stored value nor its scale changes, and no event is raised.
                If (Me.fldrzdatum_priv <> value) Then
                    Me.fldrzdatum_priv = value
                    ' The field is updated before the notification, so a handler that reads the
                    ' property sees the new value.
                    Me.OnPropertyChanged("Date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' InvoiceNumber reads and writes fldrzrenr_priv. The property and its private field carry
        ''' different names, so search for the field name when tracing this value.
        ''' </summary>
        Public Property InvoiceNumber() As Decimal
            Get
                Return Me.fldrzrenr_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzrenr_priv <> value) Then
                    Me.fldrzrenr_priv = value
                    Me.OnPropertyChanged("InvoiceNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This property keeps the private field's name without the _priv suffix, and the
        ''' notification string repeats it. Renaming the property without changing that string would
        ''' leave bound controls listening for a name that no longer exists.
        ''' </summary>
        Public Property fldrzadatum() As Decimal
            Get
                Return Me.fldrzadatum_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzadatum_priv <> value) Then
                    Me.fldrzadatum_priv = value
                    Me.OnPropertyChanged("fldrzadatum")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ReferenceNumber is backed by fldrzalfnr_priv.
        ''' </summary>
        Public Property ReferenceNumber() As Decimal
            Get
                Return Me.fldrzalfnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzalfnr_priv <> value) Then
                    Me.fldrzalfnr_priv = value
                    Me.OnPropertyChanged("ReferenceNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' GuestCode is backed by fldrzgakurz_priv and, like every String setter here, compares
        ''' with the Visual Basic &lt;&gt; operator.
        ''' </summary>
        Public Property GuestCode() As String
            Get
                Return Me.fldrzgakurz_priv
            End Get
            Set(ByVal value As String)
                ' Visual Basic string comparison treats Nothing as equal to an empty string. With
                ' the default empty value stored, assigning Nothing is therefore ignored and the
                ' getter keeps returning String.Empty. Whether case-only changes count as
                ' different follows the project's Option Compare setting.
                If (Me.fldrzgakurz_priv <> value) Then
                    Me.fldrzgakurz_priv = value
                    Me.OnPropertyChanged("GuestCode")
                End If
            End Set
        End Property

        Public Property fldrzanrede() As String
            Get
                Return Me.fldrzanrede_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzanrede_priv <> value) Then
                    Me.fldrzanrede_priv = value
                    Me.OnPropertyChanged("fldrzanrede")
                End If
            End Set
        End Property

        Public Property fldrztitelname() As String
            Get
                Return Me.fldrztitelname_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrztitelname_priv <> value) Then
                    Me.fldrztitelname_priv = value
                    Me.OnPropertyChanged("fldrztitelname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' SecondName and ThirdName are backed by fldrzname2_priv and fldrzname3_priv respectively.
        ''' </summary>
        Public Property SecondName() As String
            Get
                Return Me.fldrzname2_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzname2_priv <> value) Then
                    Me.fldrzname2_priv = value
                    Me.OnPropertyChanged("SecondName")
                End If
            End Set
        End Property

        Public Property ThirdName() As String
            Get
                Return Me.fldrzname3_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzname3_priv <> value) Then
                    Me.fldrzname3_priv = value
                    Me.OnPropertyChanged("ThirdName")
                End If
            End Set
        End Property

        Public Property Street() As String
            Get
                Return Me.fldrzstr_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzstr_priv <> value) Then
                    Me.fldrzstr_priv = value
                    Me.OnPropertyChanged("Street")
                End If
            End Set
        End Property

        ''' <summary>
        ''' AddressLine2 is backed by fldrzstr2_priv, the second street field next to the
        ''' fldrzstr_priv used by Street.
        ''' </summary>
        Public Property AddressLine2() As String
            Get
                Return Me.fldrzstr2_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzstr2_priv <> value) Then
                    Me.fldrzstr2_priv = value
                    Me.OnPropertyChanged("AddressLine2")
                End If
            End Set
        End Property

        Public Property fldrzpostfach() As String
            Get
                Return Me.fldrzpostfach_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzpostfach_priv <> value) Then
                    Me.fldrzpostfach_priv = value
                    Me.OnPropertyChanged("fldrzpostfach")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ZipCity stores a single combined string in fldrzplzort_priv; nothing here splits it into
        ''' parts.
        ''' </summary>
        Public Property ZipCity() As String
            Get
                Return Me.fldrzplzort_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzplzort_priv <> value) Then
                    Me.fldrzplzort_priv = value
                    Me.OnPropertyChanged("ZipCity")
                End If
            End Set
        End Property

        Public Property Country() As String
            Get
                Return Me.fldrzstaat_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzstaat_priv <> value) Then
                    Me.fldrzstaat_priv = value
                    Me.OnPropertyChanged("Country")
                End If
            End Set
        End Property

        ''' <summary>
        ''' VatId is backed by fldrzuid_priv. No length or format check is made, so any string is
        ''' stored.
        ''' </summary>
        Public Property VatId() As String
            Get
                Return Me.fldrzuid_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzuid_priv <> value) Then
                    Me.fldrzuid_priv = value
                    Me.OnPropertyChanged("VatId")
                End If
            End Set
        End Property

        Public Property fldrzemail() As String
            Get
                Return Me.fldrzemail_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzemail_priv <> value) Then
                    Me.fldrzemail_priv = value
                    Me.OnPropertyChanged("fldrzemail")
                End If
            End Set
        End Property

        Public Property GuestNumber() As String
            Get
                Return Me.fldrzgakundennr_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzgakundennr_priv <> value) Then
                    Me.fldrzgakundennr_priv = value
                    Me.OnPropertyChanged("GuestNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' InterestText is a String kept in fldrztextzinr_priv, separate from the Decimal
        ''' InterestRate below; setting one does not update the other.
        ''' </summary>
        Public Property InterestText() As String
            Get
                Return Me.fldrztextzinr_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrztextzinr_priv <> value) Then
                    Me.fldrztextzinr_priv = value
                    Me.OnPropertyChanged("InterestText")
                End If
            End Set
        End Property

        ''' <summary>
        ''' InterestRate is backed by fldrzzinrmitkomma_priv. As with the other numeric setters,
        ''' setting 0.0 on a fresh instance equals the stored 0 and is ignored.
        ''' </summary>
        Public Property InterestRate() As Decimal
            Get
                Return Me.fldrzzinrmitkomma_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzzinrmitkomma_priv <> value) Then
                    Me.fldrzzinrmitkomma_priv = value
                    Me.OnPropertyChanged("InterestRate")
                End If
            End Set
        End Property

        Public Property fldrzzisaldo() As Decimal
            Get
                Return Me.fldrzzisaldo_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzzisaldo_priv <> value) Then
                    Me.fldrzzisaldo_priv = value
                    Me.OnPropertyChanged("fldrzzisaldo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' InterestDocumentNo is a Decimal, while InterestAccountNo below is a String, so the
        ''' account value keeps any leading zeros or letters it is given.
        ''' </summary>
        Public Property InterestDocumentNo() As Decimal
            Get
                Return Me.fldrzzibelegnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (Me.fldrzzibelegnr_priv <> value) Then
                    Me.fldrzzibelegnr_priv = value
                    Me.OnPropertyChanged("InterestDocumentNo")
                End If
            End Set
        End Property

        Public Property InterestAccountNo() As String
            Get
                Return Me.fldrzziganr_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzziganr_priv <> value) Then
                    Me.fldrzziganr_priv = value
                    Me.OnPropertyChanged("InterestAccountNo")
                End If
            End Set
        End Property

        Public Property fldrzretr() As String
            Get
                Return Me.fldrzretr_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrzretr_priv <> value) Then
                    Me.fldrzretr_priv = value
                    Me.OnPropertyChanged("fldrzretr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' TextDescription is backed by fldrztibez_priv.
        ''' </summary>
        Public Property TextDescription() As String
            Get
                Return Me.fldrztibez_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrztibez_priv <> value) Then
                    Me.fldrztibez_priv = value
                    Me.OnPropertyChanged("TextDescription")
                End If
            End Set
        End Property

        ''' <summary>
        ''' ShortDateText and fldrztextdatumlang hold date text as plain strings. No parsing, and no
        ''' check against the Decimal Date property, happens here.
        ''' </summary>
        Public Property ShortDateText() As String
            Get
                Return Me.fldrztextdatumkurz_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrztextdatumkurz_priv <> value) Then
                    Me.fldrztextdatumkurz_priv = value
                    Me.OnPropertyChanged("ShortDateText")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The notification name fldrztextdatumlang is this property's own name, so it must change
        ''' together with the property if the property is renamed.
        ''' </summary>
        Public Property fldrztextdatumlang() As String
            Get
                Return Me.fldrztextdatumlang_priv
            End Get
            Set(ByVal value As String)
                If (Me.fldrztextdatumlang_priv <> value) Then
                    Me.fldrztextdatumlang_priv = value
                    Me.OnPropertyChanged("fldrztextdatumlang")
                End If
            End Set
        End Property

    End Class
#End Region

End Class
