' Wraps one Btrieve data file whose records are exactly 120 bytes, and moves those records between
' managed properties and the engine through lybtrcom.Func.BTRCALL or BTRCALLID. FieldsClass holds
' the readable values and FieldsClass_priv holds the byte image. StructtoDB packs the values into
' that image before an insert or update, and DBtoStruct unpacks them after every successful read.
' Each btr* method allocates unmanaged data and key buffers, sends an operation code plus an
' optional lock bias, and frees the buffers. All of them share the position block pvPB, so btrOpen
' must run first and one instance serves one open file at a time.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports lybtrcom

Partial Public Class BtrieveTable30

  ''' <summary>
  ''' Keeps the default data path and untrimmed strings. initi gives the packed-number arrays of the
  ''' byte image their fixed lengths, so StructtoDB can write into them by index even before any
  ''' record has been read.
  ''' </summary>
  Public Sub New()
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Sets whether DBtoStruct trims the fixed-width text it unpacks. The choice can be changed later
  ''' through TrimStrings and affects only later reads.
  ''' </summary>
  Public Sub New(ByVal Trim_Strings As Boolean)
    MyBase.New()
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Field initializers have already run at this point, so pvDataPath still holds the default path.
  ''' Only its file name is kept and joined to the given directory: passing a directory D makes
  ''' btrOpen use D followed by the default file name.
  ''' </summary>
  Public Sub New(ByVal DataPath As String)
    MyBase.New()
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Combines the two constructors above. The path is rebuilt from the default file name in the
  ''' same way, and the trim flag is stored for later reads.
  ''' </summary>
  Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
    MyBase.New()
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub

  ' Structures
#Region "Keys Structure"
  ''' <summary>
  ''' Holds the value of the file's only key, key 0, whose single segment is the two-character short
  ''' name. Keys exposes an instance, and VartoKB and KBtoVar are called around the keyed get
  ''' operations with the key number.
  ''' </summary>
  Public Class KeysStruct
    '
    ' Key: zakurz
    '
    Public Class PrimaryKeyIndex
      ''' <summary>
      ''' Starts as an empty string rather than Nothing, so the segment can be read or compared
      ''' before any key value has been set.
      ''' </summary>
      Private sgm00_zakurz_priv As String = String.Empty
      Public Property ShortNameSegment() As String
        Get
          Return sgm00_zakurz_priv
        End Get
        Set(ByVal pValue As String)
          sgm00_zakurz_priv = pValue
        End Set
      End Property
    End Class

    ''' <summary>
    ''' Created together with the KeysStruct, so callers can assign Keys.idx00_key0.ShortNameSegment
    ''' directly without first constructing the index object.
    ''' </summary>
    Private idx00_key0_priv As New PrimaryKeyIndex
    Public Property idx00_key0() As PrimaryKeyIndex
      Get
        Return idx00_key0_priv
      End Get
      Set(ByVal pValue As PrimaryKeyIndex)
        idx00_key0_priv = pValue
      End Set
    End Property

  End Class

#End Region

#Region "Field Structures"
  ''' <summary>
  ''' Pack 1 and Size 120 make this structure match the record byte for byte, with no padding. The
  ''' Ansi charset with I1 array elements marshals each Char as one byte. The order of the fields is
  ''' the byte order of the record, so inserting, removing or resizing a field shifts every later
  ''' offset and breaks the match with the file.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Size:=120, Pack:=1)> _
  Friend Structure FieldsClass_priv
    ''' <summary>
    ''' Occupies offsets 0 and 1 and carries the same two characters that form key 0.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=2)> _
    Friend _shortNameChars() As Char
    ''' <summary>
    ''' The digits in each z_ name equal that byte's offset in the record: this byte sits at offset
    ''' 2, and the description follows at 3 through 42. StructtoDB writes 0 into every one of these
    ''' bytes, and DBtoStruct does not read them.
    ''' </summary>
    Friend z_002_zabez_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=40)> _
    Friend _descriptionChars() As Char
    ''' <summary>
    ''' Offset 43. The article type follows at offset 44 as a single packed byte, which holds one
    ''' digit in its high nibble and the sign in its low nibble.
    ''' </summary>
    Friend z_043_zaart_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _articleTypeBcd() As Byte
    ''' <summary>
    ''' Offset 45. The total amount follows at 46 through 49: four packed bytes hold seven digits
    ''' plus a sign, and DBtoStruct reads the last two digits as decimals.
    ''' </summary>
    Friend z_045_zagsbetrag_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=4)> _
    Friend _totalAmountBcd() As Byte
    ''' <summary>
    ''' Offset 50. The sort order follows at 51 and 52 and holds three digits plus a sign.
    ''' </summary>
    Friend z_050_zasortierung_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=2)> _
    Friend _sortOrderBcd() As Byte
    ''' <summary>
    ''' Offset 53. From here through offset 59, each one-byte packed field (form, duplicate count,
    ''' duplicate form) follows its own zero byte.
    ''' </summary>
    Friend z_053_zaformular_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _formTemplateBcd() As Byte
    Friend z_055_zaanzduplikate_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _duplicateCountBcd() As Byte
    Friend z_057_zaformularduplikat_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _duplicateFormBcd() As Byte
    ''' <summary>
    ''' Offset 59. The discount follows at 60 through 62 and holds five digits, the last two read as
    ''' decimals.
    ''' </summary>
    Friend z_059_zarabatt_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=3)> _
    Friend _discountBcd() As Byte
    ''' <summary>
    ''' Offset 63. The surcharge follows at 64 through 66, with the same two-decimal layout as the
    ''' discount.
    ''' </summary>
    Friend z_063_zaaufschlag_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=3)> _
    Friend _surchargeBcd() As Byte
    ''' <summary>
    ''' Offset 67. The hotel value follows at 68 through 70 and holds five digits read as a whole
    ''' number.
    ''' </summary>
    Friend z_067_zahotel_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=3)> _
    Friend _hotelAmountBcd() As Byte
    ''' <summary>
    ''' Offset 71. The account follows at 72 through 74, with the same whole-number layout as the
    ''' hotel value.
    ''' </summary>
    Friend z_071_zakonto_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=3)> _
    Friend _accountBcd() As Byte
    ''' <summary>
    ''' Offset 75. From here through offset 90, the remaining fields are one-byte packed values,
    ''' each after its own zero byte.
    ''' </summary>
    Friend z_075_zalade_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _loadAmountBcd() As Byte
    Friend z_077_zaomsign_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _turnoverSignBcd() As Byte
    Friend z_079_zaomsignchip_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _turnoverSignChipBcd() As Byte
    Friend z_081_zaomrechnunganzeigen_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _turnoverCalcDisplayBcd() As Byte
    Friend z_083_zabdabrrgeinzeln_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _individualChargeBcd() As Byte
    Friend z_085_zagsanzahl_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _totalCountBcd() As Byte
    Friend z_087_zaadruebersicht_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _adOverviewBcd() As Byte
    Friend z_089_zaoffeneposten_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=1)> _
    Friend _openItemsBcd() As Byte
    ''' <summary>
    ''' Offset 91. The 28 reserved characters follow at 92 through 119, which brings the record to
    ''' exactly 120 bytes.
    ''' </summary>
    Friend z_091_filler1_nullable As Byte
    <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=28)> _
    Friend _reservedChars() As Char

    ''' <summary>
    ''' ReDim x(n) creates n+1 elements, so each array here matches its SizeConst: ReDim
    ''' _totalAmountBcd(3) gives the four bytes at 46 to 49. The char arrays are left out because
    ''' StructtoDB assigns them whole from padded strings. DBtoStruct replaces the whole structure
    ''' with freshly marshalled arrays, so these lengths matter only until the first read.
    ''' </summary>
    Friend Sub initi()
      ReDim _articleTypeBcd(0)
      ReDim _totalAmountBcd(3)
      ReDim _sortOrderBcd(1)
      ReDim _formTemplateBcd(0)
      ReDim _duplicateCountBcd(0)
      ReDim _duplicateFormBcd(0)
      ReDim _discountBcd(2)
      ReDim _surchargeBcd(2)
      ReDim _hotelAmountBcd(2)
      ReDim _accountBcd(2)
      ReDim _loadAmountBcd(0)
      ReDim _turnoverSignBcd(0)
      ReDim _turnoverSignChipBcd(0)
      ReDim _turnoverCalcDisplayBcd(0)
      ReDim _individualChargeBcd(0)
      ReDim _totalCountBcd(0)
      ReDim _adOverviewBcd(0)
      ReDim _openItemsBcd(0)
    End Sub
  End Structure

  ''' <summary>
  ''' The managed view of one record, with one property per record field. Text fields are Strings
  ''' and every packed numeric field is a Decimal. Each setter raises PropertyChanged only when the
  ''' value actually differs, so loading a record through DBtoStruct notifies only the fields that
  ''' changed. The comment above each backing field gives the record field name, a type letter (C
  ''' for characters, $ for the packed decimals handled in DBtoStruct) and the byte length.
  ''' </summary>
  Public Class FieldsClass
    Implements INotifyPropertyChanged

#Region "Field Properties"
    ' fieldname: zakurz
    ' type: C
    ' length: 2
    Private fldzakurz_priv As String = String.Empty
    Public Property ShortName() As String
      Get
        Return fldzakurz_priv
      End Get
      Set(ByVal Value As String)
        ' VB string equality treats Nothing and "" as equal, so setting Nothing over an empty
        ' value changes nothing. Setting Nothing over a non-empty value stores Nothing, and
        ' StructtoDB then throws when it calls PadRight on it. Assign empty strings to clear a
        ' text field.
        If Not (fldzakurz_priv = Value) Then
          fldzakurz_priv = Value
          OnPropertyChanged("ShortName")
        End If
      End Set
    End Property
    ' fieldname: zabez
    ' type: C
    ' length: 40
    Private fldzabez_priv As String = String.Empty
    Public Property Description() As String
      Get
        Return fldzabez_priv
      End Get
      Set(ByVal Value As String)
        If Not (fldzabez_priv = Value) Then
          fldzabez_priv = Value
          OnPropertyChanged("Description")
        End If
      End Set
    End Property
    ' fieldname: zaart
    ' type: $
    ' length: 1
    Private fldzaart_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' One packed byte holds one digit, so only whole values from -9 to 9 survive a write followed
    ''' by a read. StructtoDB keeps only the last digit of a larger value.
    ''' </summary>
    Public Property ArticleType() As Decimal
      Get
        Return fldzaart_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaart_priv = Value) Then
          fldzaart_priv = Value
          OnPropertyChanged("ArticleType")
        End If
      End Set
    End Property
    ' fieldname: zagsbetrag
    ' type: $
    ' length: 4
    Private fldzagsbetrag_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Seven packed digits with two decimals allow -99999.99 through 99999.99. The F2 format in
    ''' StructtoDB rounds any finer fraction before packing.
    ''' </summary>
    Public Property fldzagsbetrag() As Decimal
      Get
        Return fldzagsbetrag_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzagsbetrag_priv = Value) Then
          fldzagsbetrag_priv = Value
          OnPropertyChanged("fldzagsbetrag")
        End If
      End Set
    End Property
    ' fieldname: zasortierung
    ' type: $
    ' length: 2
    Private fldzasortierung_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Three packed digits allow -999 through 999. The F0 format in StructtoDB rounds away any
    ''' fraction.
    ''' </summary>
    Public Property fldzasortierung() As Decimal
      Get
        Return fldzasortierung_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzasortierung_priv = Value) Then
          fldzasortierung_priv = Value
          OnPropertyChanged("fldzasortierung")
        End If
      End Set
    End Property
    ' fieldname: zaformular
    ' type: $
    ' length: 1
    Private fldzaformular_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' A one-digit field like ArticleType: a write keeps only -9 through 9, and StructtoDB drops
    ''' higher digits.
    ''' </summary>
    Public Property fldzaformular() As Decimal
      Get
        Return fldzaformular_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaformular_priv = Value) Then
          fldzaformular_priv = Value
          OnPropertyChanged("fldzaformular")
        End If
      End Set
    End Property
    ' fieldname: zaanzduplikate
    ' type: $
    ' length: 1
    Private fldzaanzduplikate_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaanzduplikate() As Decimal
      Get
        Return fldzaanzduplikate_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaanzduplikate_priv = Value) Then
          fldzaanzduplikate_priv = Value
          OnPropertyChanged("fldzaanzduplikate")
        End If
      End Set
    End Property
    ' fieldname: zaformularduplikat
    ' type: $
    ' length: 1
    Private fldzaformularduplikat_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaformularduplikat() As Decimal
      Get
        Return fldzaformularduplikat_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaformularduplikat_priv = Value) Then
          fldzaformularduplikat_priv = Value
          OnPropertyChanged("fldzaformularduplikat")
        End If
      End Set
    End Property
    ' fieldname: zarabatt
    ' type: $
    ' length: 3
    Private fldzarabatt_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Five packed digits with two decimals give a range of -999.99 through 999.99 that survives a
    ''' round trip.
    ''' </summary>
    Public Property fldzarabatt() As Decimal
      Get
        Return fldzarabatt_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzarabatt_priv = Value) Then
          fldzarabatt_priv = Value
          OnPropertyChanged("fldzarabatt")
        End If
      End Set
    End Property
    ' fieldname: zaaufschlag
    ' type: $
    ' length: 3
    Private fldzaaufschlag_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Same layout and range as the discount: five digits, two of them decimals.
    ''' </summary>
    Public Property Surcharge() As Decimal
      Get
        Return fldzaaufschlag_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaaufschlag_priv = Value) Then
          fldzaaufschlag_priv = Value
          OnPropertyChanged("Surcharge")
        End If
      End Set
    End Property
    ' fieldname: zahotel
    ' type: $
    ' length: 3
    Private fldzahotel_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Five packed digits read as a whole number allow -99999 through 99999. Fractions are rounded
    ''' by F0 when the record is written.
    ''' </summary>
    Public Property fldzahotel() As Decimal
      Get
        Return fldzahotel_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzahotel_priv = Value) Then
          fldzahotel_priv = Value
          OnPropertyChanged("fldzahotel")
        End If
      End Set
    End Property
    ' fieldname: zakonto
    ' type: $
    ' length: 3
    Private fldzakonto_priv As Decimal = Convert.ToDecimal(0)
    ''' <summary>
    ''' Same layout as the hotel value: five whole digits plus a sign.
    ''' </summary>
    Public Property fldzakonto() As Decimal
      Get
        Return fldzakonto_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzakonto_priv = Value) Then
          fldzakonto_priv = Value
          OnPropertyChanged("fldzakonto")
        End If
      End Set
    End Property
    ' fieldname: zalade
    ' type: $
    ' length: 1
    Private fldzalade_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzalade() As Decimal
      Get
        Return fldzalade_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzalade_priv = Value) Then
          fldzalade_priv = Value
          OnPropertyChanged("fldzalade")
        End If
      End Set
    End Property
    ' fieldname: zaomsign
    ' type: $
    ' length: 1
    Private fldzaomsign_priv As Decimal = Convert.ToDecimal(0)
    Public Property TurnoverSign() As Decimal
      Get
        Return fldzaomsign_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaomsign_priv = Value) Then
          fldzaomsign_priv = Value
          OnPropertyChanged("TurnoverSign")
        End If
      End Set
    End Property
    ' fieldname: zaomsignchip
    ' type: $
    ' length: 1
    Private fldzaomsignchip_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaomsignchip() As Decimal
      Get
        Return fldzaomsignchip_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaomsignchip_priv = Value) Then
          fldzaomsignchip_priv = Value
          OnPropertyChanged("fldzaomsignchip")
        End If
      End Set
    End Property
    ' fieldname: zaomrechnunganzeigen
    ' type: $
    ' length: 1
    Private fldzaomrechnunganzeigen_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaomrechnunganzeigen() As Decimal
      Get
        Return fldzaomrechnunganzeigen_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaomrechnunganzeigen_priv = Value) Then
          fldzaomrechnunganzeigen_priv = Value
          OnPropertyChanged("fldzaomrechnunganzeigen")
        End If
      End Set
    End Property
    ' fieldname: zabdabrrgeinzeln
    ' type: $
    ' length: 1
    Private fldzabdabrrgeinzeln_priv As Decimal = Convert.ToDecimal(0)
    Public Property IndividualCharge() As Decimal
      Get
        Return fldzabdabrrgeinzeln_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzabdabrrgeinzeln_priv = Value) Then
          fldzabdabrrgeinzeln_priv = Value
          OnPropertyChanged("IndividualCharge")
        End If
      End Set
    End Property
    ' fieldname: zagsanzahl
    ' type: $
    ' length: 1
    Private fldzagsanzahl_priv As Decimal = Convert.ToDecimal(0)
    Public Property TotalCount() As Decimal
      Get
        Return fldzagsanzahl_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzagsanzahl_priv = Value) Then
          fldzagsanzahl_priv = Value
          OnPropertyChanged("TotalCount")
        End If
      End Set
    End Property
    ' fieldname: zaadruebersicht
    ' type: $
    ' length: 1
    Private fldzaadruebersicht_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaadruebersicht() As Decimal
      Get
        Return fldzaadruebersicht_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaadruebersicht_priv = Value) Then
          fldzaadruebersicht_priv = Value
          OnPropertyChanged("fldzaadruebersicht")
        End If
      End Set
    End Property
    ' fieldname: zaoffeneposten
    ' type: $
    ' length: 1
    Private fldzaoffeneposten_priv As Decimal = Convert.ToDecimal(0)
    Public Property fldzaoffeneposten() As Decimal
      Get
        Return fldzaoffeneposten_priv
      End Get
      Set(ByVal Value As Decimal)
        If Not (fldzaoffeneposten_priv = Value) Then
          fldzaoffeneposten_priv = Value
          OnPropertyChanged("fldzaoffeneposten")
        End If
      End Set
    End Property
    ' fieldname: filler1
    ' type: C
    ' length: 28
    Private fldfiller1_priv As String = String.Empty
    ''' <summary>
    ''' Written as 28 characters padded with blanks. With TrimStrings off, it reads back at that
    ''' full width.
    ''' </summary>
    Public Property fldfiller1() As String
      Get
        Return fldfiller1_priv
      End Get
      Set(ByVal Value As String)
        If Not (fldfiller1_priv = Value) Then
          fldfiller1_priv = Value
          OnPropertyChanged("fldfiller1")
        End If
      End Set
    End Property
#End Region

#Region "Event"
    ' Event
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' A property name passed here must match the property exactly for bindings to refresh. The
    ''' setters above pass their own names, including the fld-prefixed ones.
    ''' </summary>
    Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
    End Sub
#End Region

  End Class

#End Region

#Region "Key Name Enumeration"
  ''' <summary>
  ''' FirstKey selects key 0. NoCurrencyChange sends -1 as the key number, and btrInsert and
  ''' btrUpdate test Key_nr &gt;= 0, so with -1 they skip KBtoVar and leave Keys unchanged.
  ''' </summary>
  Public Enum KeyName
    FirstKey = 0
    NoCurrencyChange = -1
  End Enum
#End Region

#Region "Record Lock Enumeration"
  ''' <summary>
  ''' Returns pvStatInfo, which only a successful btrGetStat fills. Until then it holds its default
  ''' values, and a failed btrGetStat leaves the previous values in place.
  ''' </summary>
  Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
    Get
      Return pvStatInfo
    End Get
  End Property
  ''' <summary>
  ''' A lock value is added to the operation code of the get and step calls. For example,
  ''' btrGetEqual with Single_No_Wait_Record_Lock sends 5 + 200 = 205, and NoRecordLock leaves the
  ''' plain code.
  ''' </summary>
  Public Enum RecordLocks
    NoRecordLock = 0
    Single_Wait_Record_Lock = 100
    Single_No_Wait_Record_Lock = 200
    Multiple_Wait_Record_Lock = 300
    Multiple_No_Wait_Record_Lock = 400
  End Enum

  ' Enumerations
  Public Enum OpenModes
    ''' <summary>
    ''' An open mode is passed in the key-number argument of the open call, not in a buffer; Normal
    ''' sends 0.
    ''' </summary>
    Normal = 0
    Accelerated = -1
    Read_Only = -2
    Verify = -3
    Exclusive = -4
    Single_Engine_File_Sharing = -32
    Multi_Engine_File_Sharing = -64
  End Enum
  Public Enum Unlock
    ''' <summary>
    ''' Passed in the key-number argument of btrUnlock. It says whether a single lock, one of
    ''' several locks, or all multiple-record locks are released.
    ''' </summary>
    SingleRecordLock = 0
    OneRecordFromMultipleRecordLock = -1
    AllMultipleRecordLocks = -2
  End Enum
#End Region
  ' Deklarationen
  Private pvPB(127) As Byte
  ''' <summary>
  ''' The 128-byte pvPB array declared above is passed to every file operation and links them to the
  ''' file btrOpen opened, so it must not be shared between files. pbKBL is the length, 255 bytes,
  ''' of every key buffer allocated here and passed along with it. btrGetDirectory also uses it as
  ''' the size of its result buffer.
  ''' </summary>
  Private pbKBL As Short = 255
  Private pvStBld As New StringBuilder
  Private pvPtr As IntPtr
  Private pvPtr2 As IntPtr
  Private pvGC As GCHandle
  Private pvaBt(39) As Byte
  Private pva16(0) As UInt16
  Private pva32(0) As UInt32
  Private pva64(0) As UInt64
  Private pvaSng(0) As Single
  Private pvaDbl(0) As Double
  ''' <summary>
  ''' Read only inside btrOpen, so a new value set through DataPath takes effect on the next open.
  ''' The directory-taking constructors keep only this default's file name.
  ''' </summary>
  Private pvDataPath As String = "k:\testkassedemo\psql\kazasql.mkd"
  ''' <summary>
  ''' The input of btrSetDirectory and the place where a successful btrGetDirectory stores its
  ''' result.
  ''' </summary>
  Private pvDirectory As String = String.Empty
  ''' <summary>
  ''' When empty or all blanks, btrOpen passes no owner buffer and a length of zero.
  ''' </summary>
  Private pvOwnerName As String = String.Empty
  ' Keys
  Private pvKeys As New KeysStruct
  ' Trim Strings
  Private pvTrimStrings As Boolean = False
  ''' <summary>
  ''' Holds the current record: StructtoDB reads it, DBtoStruct overwrites it, and the forwarding
  ''' properties below read and write it.
  ''' </summary>
  Private pvFields As New FieldsClass
  ''' <summary>
  ''' The byte-exact staging copy reused by every conversion. Each read replaces it whole with the
  ''' structure marshalled from the data buffer.
  ''' </summary>
  Private pvFieldsIntern As FieldsClass_priv
  ''' <summary>
  ''' The records for btrInsertExtended. They stay Nothing until Fields_ext is assigned, and
  ''' btrInsertExtended reads their Length, so they must be set first.
  ''' </summary>
  Private pvFieldsExtr() As FieldsClass
  ''' <summary>
  ''' Copies the 120 bytes at pPtr1 into pvFieldsIntern, then unpacks each field into pvFields,
  ''' whose setters raise change events. Each packed number is rebuilt as a digit string from right
  ''' to left. The high nibble of the field's last byte is the least significant digit, and its low
  ''' nibble is the sign. The earlier bytes then add two digits each, low nibble before high nibble,
  ''' always inserted at the front.
  ''' </summary>
  Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
    pvFieldsIntern = CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
    Dim pvByte, pvLoLoHi As Integer
    Dim pvSb As Text.StringBuilder
    Dim pvDigit As Integer
    '
    ' Fields
    '
    If pvTrimStrings Then
      ' With trimming off, text keeps its fixed width. A one-letter short name written by
      ' StructtoDB comes back as that letter plus a blank, which matters when comparing it with
      ' the value first assigned. Trim also removes leading blanks.
      pvFields.ShortName = New String(pvFieldsIntern._shortNameChars).Trim
    Else
      pvFields.ShortName = New String(pvFieldsIntern._shortNameChars)
    End If
    If pvTrimStrings Then
      pvFields.Description = New String(pvFieldsIntern._descriptionChars).Trim
    Else
      pvFields.Description = New String(pvFieldsIntern._descriptionChars)
    End If
    pvSb = New Text.StringBuilder(1)
    ' For a one-byte field the loop below runs from 2 to 1 and so never executes, and the value is
    ' just this high nibble. A byte with high nibble 7 and low nibble 13 reads as "7", and the
    ' sign test then turns it into -7.
    pvDigit = CInt((pvFieldsIntern._articleTypeBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._articleTypeBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.ArticleType = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._articleTypeBcd(0) And 15
    ' A low nibble of 13 marks a negative value. Any other nibble, including the 12 that
    ' StructtoDB writes for non-negative values, leaves the value positive.
    If pvDigit = 13 Then
      pvFields.ArticleType = -pvFields.ArticleType
    End If
    pvSb = New Text.StringBuilder(4)
    ' Byte 3 supplies the last digit, then the loop visits bytes 2, 1 and 0 in that order. Bytes
    ' 00 12 34 5C build "5", "45", "345", "2345", "12345", "012345" and finally "0012345".
    pvDigit = CInt((pvFieldsIntern._totalAmountBcd(3) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 4
      pvByte = pvFieldsIntern._totalAmountBcd(4 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    ' The separator goes after the fifth of the seven characters, which leaves two decimals:
    ' "0012345" becomes "00123.45" and parses as 123.45. The current culture's separator is used
    ' because Decimal.Parse reads with that same culture.
    pvFields.fldzagsbetrag = Decimal.Parse(pvSb.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    pvDigit = pvFieldsIntern._totalAmountBcd(3) And 15
    If pvDigit = 13 Then
      pvFields.fldzagsbetrag = -pvFields.fldzagsbetrag
    End If
    pvSb = New Text.StringBuilder(2)
    ' Two bytes give three digits: the high nibble of byte 1, then the low and high nibbles of
    ' byte 0. Bytes 04 2C read as "042", which is 42.
    pvDigit = CInt((pvFieldsIntern._sortOrderBcd(1) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 2
      pvByte = pvFieldsIntern._sortOrderBcd(2 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzasortierung = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._sortOrderBcd(1) And 15
    If pvDigit = 13 Then
      pvFields.fldzasortierung = -pvFields.fldzasortierung
    End If
    pvSb = New Text.StringBuilder(1)
    ' Another one-byte field: the empty loop leaves a single digit, and the sign test that follows
    ' decides only its sign.
    pvDigit = CInt((pvFieldsIntern._formTemplateBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._formTemplateBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaformular = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._formTemplateBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaformular = -pvFields.fldzaformular
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._duplicateCountBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._duplicateCountBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaanzduplikate = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._duplicateCountBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaanzduplikate = -pvFields.fldzaanzduplikate
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._duplicateFormBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._duplicateFormBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaformularduplikat = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._duplicateFormBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaformularduplikat = -pvFields.fldzaformularduplikat
    End If
    pvSb = New Text.StringBuilder(3)
    ' Three bytes give five digits, and the separator goes after the third. Bytes 01 23 4C build
    ' "01234", which becomes "012.34" and parses as 12.34.
    pvDigit = CInt((pvFieldsIntern._discountBcd(2) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 3
      pvByte = pvFieldsIntern._discountBcd(3 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzarabatt = Decimal.Parse(pvSb.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    pvDigit = pvFieldsIntern._discountBcd(2) And 15
    If pvDigit = 13 Then
      pvFields.fldzarabatt = -pvFields.fldzarabatt
    End If
    pvSb = New Text.StringBuilder(3)
    ' Unpacked exactly like the discount, so the same bytes 01 23 4C give a surcharge of 12.34.
    pvDigit = CInt((pvFieldsIntern._surchargeBcd(2) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 3
      pvByte = pvFieldsIntern._surchargeBcd(3 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.Surcharge = Decimal.Parse(pvSb.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    pvDigit = pvFieldsIntern._surchargeBcd(2) And 15
    If pvDigit = 13 Then
      pvFields.Surcharge = -pvFields.Surcharge
    End If
    pvSb = New Text.StringBuilder(3)
    ' The same three-byte unpacking as the discount, but with no separator. Bytes 01 23 4C give
    ' the whole number 1234.
    pvDigit = CInt((pvFieldsIntern._hotelAmountBcd(2) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 3
      pvByte = pvFieldsIntern._hotelAmountBcd(3 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzahotel = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._hotelAmountBcd(2) And 15
    If pvDigit = 13 Then
      pvFields.fldzahotel = -pvFields.fldzahotel
    End If
    pvSb = New Text.StringBuilder(3)
    pvDigit = CInt((pvFieldsIntern._accountBcd(2) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 3
      pvByte = pvFieldsIntern._accountBcd(3 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzakonto = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._accountBcd(2) And 15
    If pvDigit = 13 Then
      pvFields.fldzakonto = -pvFields.fldzakonto
    End If
    pvSb = New Text.StringBuilder(1)
    ' From here to the filler, each field is a single packed byte handled like the article type:
    ' one digit, then the sign from the low nibble.
    pvDigit = CInt((pvFieldsIntern._loadAmountBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._loadAmountBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzalade = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._loadAmountBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzalade = -pvFields.fldzalade
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._turnoverSignBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._turnoverSignBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.TurnoverSign = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._turnoverSignBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.TurnoverSign = -pvFields.TurnoverSign
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._turnoverSignChipBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._turnoverSignChipBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaomsignchip = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._turnoverSignChipBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaomsignchip = -pvFields.fldzaomsignchip
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._turnoverCalcDisplayBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._turnoverCalcDisplayBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaomrechnunganzeigen = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._turnoverCalcDisplayBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaomrechnunganzeigen = -pvFields.fldzaomrechnunganzeigen
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._individualChargeBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._individualChargeBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.IndividualCharge = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._individualChargeBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.IndividualCharge = -pvFields.IndividualCharge
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._totalCountBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._totalCountBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.TotalCount = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._totalCountBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.TotalCount = -pvFields.TotalCount
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._adOverviewBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._adOverviewBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaadruebersicht = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._adOverviewBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaadruebersicht = -pvFields.fldzaadruebersicht
    End If
    pvSb = New Text.StringBuilder(1)
    pvDigit = CInt((pvFieldsIntern._openItemsBcd(0) And 240) / 16)
    pvSb.Insert(0, pvDigit)
    For pvLoLoHi = 2 To 1
      pvByte = pvFieldsIntern._openItemsBcd(1 - pvLoLoHi)
      pvDigit = pvByte And 15
      pvSb.Insert(0, pvDigit)
      pvDigit = CInt((pvByte And 240) / 16)
      pvSb.Insert(0, pvDigit)
    Next
    pvFields.fldzaoffeneposten = Decimal.Parse(pvSb.ToString)
    pvDigit = pvFieldsIntern._openItemsBcd(0) And 15
    If pvDigit = 13 Then
      pvFields.fldzaoffeneposten = -pvFields.fldzaoffeneposten
    End If
    ' The reserved text is trimmed or kept at full width under the same flag as the other text
    ' fields.
    If pvTrimStrings Then
      pvFields.fldfiller1 = New String(pvFieldsIntern._reservedChars).Trim
    Else
      pvFields.fldfiller1 = New String(pvFieldsIntern._reservedChars)
    End If
  End Sub
  ''' <summary>
  ''' Packs pvFields into pvFieldsIntern and marshals it to pPtr2, which must point to at least 120
  ''' writable bytes. Every numeric field goes through the same steps: format with F0 or F2 in the
  ''' current culture, note the sign, strip the non-digits, fill the bytes from the last one
  ''' backwards, and zero whatever bytes remain at the front.
  ''' </summary>
  Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
    '
    ' Fields
    '
    pvFieldsIntern._shortNameChars = pvFields.ShortName.PadRight(2).ToCharArray
    ' Every zero byte before a field is written as 0 here, regardless of the field's value.
    pvFieldsIntern.z_002_zabez_nullable = 0
    pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(40).ToCharArray
    pvFieldsIntern.z_043_zaart_nullable = 0
    Dim pvPrcLoop, pvBstLoop As Integer
    ' F0 rounds away any fraction, so only whole digits reach the packed byte.
    Dim pvStr As String = pvFields.ArticleType.ToString("F0")
    Dim pvHi, pvLoLoHi, pvSign As Integer
    ' The sign has to be read from the formatted text before the loop below strips the minus sign
    ' along with everything else.
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    ' Walking from the end keeps the indexes still to visit valid while Remove shortens the
    ' string. The loop drops the minus sign and any culture decimal separator, which leaves only
    ' digits.
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    ' For a one-byte field the starting index -1 means neither the pair loop nor the single-digit
    ' step runs, so only the last digit is stored. Both 7 and 17 end up as a high nibble 7 with
    ' sign 12, i.e. 12 + 7*16 = 124.
    pvPrcLoop = -1
    ' The last digit shares its byte with the sign, digit in the high nibble and sign in the low
    ' nibble. For example -3 gives 13 + 3*16 = 61.
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._articleTypeBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    ' Fills whole bytes right to left, two digits each. It stops when one digit or none is left,
    ' or once byte 0 is filled.
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._articleTypeBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    ' After the pairs, one digit may remain when the digit count is odd. It goes alone into the
    ' low nibble of the next byte, with a zero high nibble.
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._articleTypeBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    ' Zeroing the remaining leading bytes keeps a shorter value from inheriting digits left over
    ' from the previous record in the reused staging structure.
    Do While pvPrcLoop >= 0
      pvFieldsIntern._articleTypeBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_045_zagsbetrag_nullable = 0
    ' F2 keeps exactly two decimals, so the stripped digits are the amount in hundredths: 123.45
    ' becomes "12345".
    pvStr = pvFields.fldzagsbetrag.ToString("F2")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    ' Starts at byte 2 because byte 3 already holds the last digit and the sign. Tracing "12345":
    ' byte 3 = 12 + 5*16 = 92 (5C), the pair "34" goes to byte 2 and "12" to byte 1, no digit is
    ' left, and byte 0 is zeroed, giving 00 12 34 5C. Above seven digits the highest ones are
    ' dropped: 123456.78 is stored as 23456.78.
    pvPrcLoop = 2
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._totalAmountBcd(3) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._totalAmountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    ' An odd count of digits reaches this step. For 1234.50, "123450" puts 45 in byte 2 and 23 in
    ' byte 1, and the leftover 1 goes into byte 0, giving 01 23 45 0C.
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._totalAmountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._totalAmountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_050_zasortierung_nullable = 0
    ' Sort order uses F0 and two bytes, so at most three digits are kept.
    pvStr = pvFields.fldzasortierung.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    ' Starts at byte 0, the only byte before the sign byte. For 42, byte 1 becomes 2C, the pair
    ' loop is skipped because index 0 is not above zero, and the leftover 4 fills byte 0, giving
    ' 04 2C. For 1234 the value 234 is stored.
    pvPrcLoop = 0
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._sortOrderBcd(1) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._sortOrderBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._sortOrderBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._sortOrderBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_053_zaformular_nullable = 0
    ' Form is another one-digit field: the same steps as the article type, ending with only the
    ' last digit and the sign.
    pvStr = pvFields.fldzaformular.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._formTemplateBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._formTemplateBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._formTemplateBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._formTemplateBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_055_zaanzduplikate_nullable = 0
    pvStr = pvFields.fldzaanzduplikate.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._duplicateCountBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._duplicateCountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._duplicateCountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._duplicateCountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_057_zaformularduplikat_nullable = 0
    pvStr = pvFields.fldzaformularduplikat.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._duplicateFormBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._duplicateFormBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._duplicateFormBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._duplicateFormBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_059_zarabatt_nullable = 0
    ' F2 and three bytes: 12.34 becomes "1234", byte 2 becomes 4C, the pair 23 goes to byte 1 and
    ' the leftover 1 to byte 0. The result, 01 23 4C, is what DBtoStruct reads back as 12.34.
    pvStr = pvFields.fldzarabatt.ToString("F2")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = 1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._discountBcd(2) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._discountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._discountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._discountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_063_zaaufschlag_nullable = 0
    ' Packed exactly like the discount, from the F2 text of the surcharge.
    pvStr = pvFields.Surcharge.ToString("F2")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = 1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._surchargeBcd(2) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._surchargeBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._surchargeBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._surchargeBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_067_zahotel_nullable = 0
    ' F0 with three bytes: up to five whole digits, so 1234 becomes 01 23 4C.
    pvStr = pvFields.fldzahotel.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = 1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._hotelAmountBcd(2) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._hotelAmountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._hotelAmountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._hotelAmountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_071_zakonto_nullable = 0
    ' The account is packed like the hotel value, five whole digits at most.
    pvStr = pvFields.fldzakonto.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = 1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._accountBcd(2) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._accountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._accountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._accountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_075_zalade_nullable = 0
    ' One-digit field: a value of 10 or more keeps only its last digit here.
    pvStr = pvFields.fldzalade.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._loadAmountBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._loadAmountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._loadAmountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._loadAmountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_077_zaomsign_nullable = 0
    ' Same one-digit packing; a negative value still gets sign 13, e.g. -1 becomes 13 + 1*16 = 29.
    pvStr = pvFields.TurnoverSign.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._turnoverSignBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._turnoverSignBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._turnoverSignBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._turnoverSignBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_079_zaomsignchip_nullable = 0
    pvStr = pvFields.fldzaomsignchip.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._turnoverSignChipBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._turnoverSignChipBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._turnoverSignChipBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._turnoverSignChipBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_081_zaomrechnunganzeigen_nullable = 0
    pvStr = pvFields.fldzaomrechnunganzeigen.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._turnoverCalcDisplayBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._turnoverCalcDisplayBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._turnoverCalcDisplayBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._turnoverCalcDisplayBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_083_zabdabrrgeinzeln_nullable = 0
    ' Same one-digit packing as the other single-byte fields.
    pvStr = pvFields.IndividualCharge.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._individualChargeBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._individualChargeBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._individualChargeBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._individualChargeBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_085_zagsanzahl_nullable = 0
    ' Same one-digit packing; the count is limited to -9 through 9 after a round trip.
    pvStr = pvFields.TotalCount.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._totalCountBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._totalCountBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._totalCountBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._totalCountBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_087_zaadruebersicht_nullable = 0
    pvStr = pvFields.fldzaadruebersicht.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._adOverviewBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._adOverviewBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._adOverviewBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._adOverviewBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_089_zaoffeneposten_nullable = 0
    ' The last packed field; the filler is written after it.
    pvStr = pvFields.fldzaoffeneposten.ToString("F0")
    If pvStr.Chars(0) = "-" Then
      pvSign = 13
    Else
      pvSign = 12
    End If
    For pvBstLoop = pvStr.Length - 1 To 0 Step -1
      If Not lybtrcom.Translate.Cmmn_IsDigit(pvStr.Chars(pvBstLoop)) Then
        pvStr = pvStr.Remove(pvBstLoop, 1)
      End If
    Next
    pvPrcLoop = -1
    pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
    pvFieldsIntern._openItemsBcd(0) = CByte(pvSign + pvHi * 16)
    pvBstLoop = pvStr.Length - 2
    Do While pvBstLoop > 0 And pvPrcLoop >= 0
      pvLoLoHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop))
      pvHi = lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop - 1))
      pvFieldsIntern._openItemsBcd(pvPrcLoop) = CByte(pvLoLoHi + pvHi * 16)
      pvPrcLoop -= 1 : pvBstLoop -= 2
    Loop
    If (pvBstLoop >= 0) And (pvPrcLoop >= 0) Then
      pvFieldsIntern._openItemsBcd(pvPrcLoop) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pvStr.Chars(pvBstLoop)))
      pvPrcLoop -= 1
    End If
    pvPrcLoop = pvPrcLoop
    Do While pvPrcLoop >= 0
      pvFieldsIntern._openItemsBcd(pvPrcLoop) = 0
      pvPrcLoop -= 1
    Loop
    pvFieldsIntern.z_091_filler1_nullable = 0
    ' Padded to 28 characters, the width of the reserved region at offsets 92 to 119.
    pvFieldsIntern._reservedChars = pvFields.fldfiller1.PadRight(28).ToCharArray
    ' Writes the staging structure in field order into the caller's buffer. The insert and update
    ' calls then hand that buffer to the engine.
    Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
  End Sub

  ' Properties
  Public Property ShortName() As String
    Get
      ' These properties forward to whatever object pvFields holds at the moment, so assigning
      ' Fields redirects all of them at once.
      Return pvFields.ShortName
    End Get
    Set(ByVal Value As String)
      pvFields.ShortName = Value
    End Set
  End Property
  Public Property Description() As String
    Get
      Return pvFields.Description
    End Get
    Set(ByVal Value As String)
      pvFields.Description = Value
    End Set
  End Property
  Public Property ArticleType() As Decimal
    Get
      Return pvFields.ArticleType
    End Get
    Set(ByVal Value As Decimal)
      pvFields.ArticleType = Value
    End Set
  End Property
  Public Property fldzagsbetrag() As Decimal
    Get
      Return pvFields.fldzagsbetrag
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzagsbetrag = Value
    End Set
  End Property
  Public Property fldzasortierung() As Decimal
    Get
      Return pvFields.fldzasortierung
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzasortierung = Value
    End Set
  End Property
  Public Property fldzaformular() As Decimal
    Get
      Return pvFields.fldzaformular
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaformular = Value
    End Set
  End Property
  Public Property fldzaanzduplikate() As Decimal
    Get
      Return pvFields.fldzaanzduplikate
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaanzduplikate = Value
    End Set
  End Property
  Public Property fldzaformularduplikat() As Decimal
    Get
      Return pvFields.fldzaformularduplikat
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaformularduplikat = Value
    End Set
  End Property
  Public Property fldzarabatt() As Decimal
    Get
      Return pvFields.fldzarabatt
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzarabatt = Value
    End Set
  End Property
  Public Property Surcharge() As Decimal
    Get
      Return pvFields.Surcharge
    End Get
    Set(ByVal Value As Decimal)
      pvFields.Surcharge = Value
    End Set
  End Property
  Public Property fldzahotel() As Decimal
    Get
      Return pvFields.fldzahotel
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzahotel = Value
    End Set
  End Property
  Public Property fldzakonto() As Decimal
    Get
      Return pvFields.fldzakonto
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzakonto = Value
    End Set
  End Property
  Public Property fldzalade() As Decimal
    Get
      Return pvFields.fldzalade
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzalade = Value
    End Set
  End Property
  Public Property TurnoverSign() As Decimal
    Get
      Return pvFields.TurnoverSign
    End Get
    Set(ByVal Value As Decimal)
      pvFields.TurnoverSign = Value
    End Set
  End Property
  Public Property fldzaomsignchip() As Decimal
    Get
      Return pvFields.fldzaomsignchip
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaomsignchip = Value
    End Set
  End Property
  Public Property fldzaomrechnunganzeigen() As Decimal
    Get
      Return pvFields.fldzaomrechnunganzeigen
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaomrechnunganzeigen = Value
    End Set
  End Property
  Public Property IndividualCharge() As Decimal
    Get
      Return pvFields.IndividualCharge
    End Get
    Set(ByVal Value As Decimal)
      pvFields.IndividualCharge = Value
    End Set
  End Property
  Public Property TotalCount() As Decimal
    Get
      Return pvFields.TotalCount
    End Get
    Set(ByVal Value As Decimal)
      pvFields.TotalCount = Value
    End Set
  End Property
  Public Property fldzaadruebersicht() As Decimal
    Get
      Return pvFields.fldzaadruebersicht
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaadruebersicht = Value
    End Set
  End Property
  Public Property fldzaoffeneposten() As Decimal
    Get
      Return pvFields.fldzaoffeneposten
    End Get
    Set(ByVal Value As Decimal)
      pvFields.fldzaoffeneposten = Value
    End Set
  End Property
  Public Property fldfiller1() As String
    Get
      Return pvFields.fldfiller1
    End Get
    Set(ByVal Value As String)
      pvFields.fldfiller1 = Value
    End Set
  End Property
  Public Property DataPath() As String
    Get
      ' Changing the path does not touch a file already opened through pvPB; it is read again only
      ' by the next btrOpen.
      Return pvDataPath
    End Get
    Set(ByVal Value As String)
      pvDataPath = Value
    End Set
  End Property
  ' Owner
  Public Property Owner() As String
    Get
      ' Read by btrOpen only; an owner of blanks is treated as no owner.
      Return pvOwnerName
    End Get
    Set(ByVal Value As String)
      pvOwnerName = Value
    End Set
  End Property
  ' Directory
  Public Property Directory() As String
    Get
      ' Also overwritten by a successful btrGetDirectory.
      Return pvDirectory
    End Get
    Set(ByVal Value As String)
      pvDirectory = Value
    End Set
  End Property
  ' Keys
  Public Property Keys() As KeysStruct
    Get
      ' Replacing the object changes the key values that VartoKB and KBtoVar are called with on
      ' the next keyed operation.
      Return pvKeys
    End Get
    Set(ByVal Value As KeysStruct)
      pvKeys = Value
    End Set
  End Property
  ' Trim Strings
  Public Property TrimStrings() As Boolean
    Get
      ' Affects only records unpacked after the change; values already in Fields keep their
      ' current padding.
      Return pvTrimStrings
    End Get
    Set(ByVal Value As Boolean)
      pvTrimStrings = Value
    End Set
  End Property
  '
  ' Fields Structure
  Public Property Fields() As FieldsClass
    Get
      ' Replacing the object means handlers attached to the old FieldsClass no longer receive
      ' change events from reads, and the forwarding properties now use the new object.
      Return pvFields
    End Get
    Set(ByVal Value As FieldsClass)
      pvFields = Value
    End Set
  End Property
  Public Property Fields_ext() As FieldsClass()
    Get
      ' Must be assigned before btrInsertExtended, which sizes its buffer from this array's
      ' Length.
      Return pvFieldsExtr
    End Get
    Set(ByVal Value As FieldsClass())
      pvFieldsExtr = Value
    End Set
  End Property
  '
  ' Extended Statistic Information
  Private pvStatExt As lybtrcom.Globals.StatExtended
  '
  ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
    Get
      ' AmountInserted is overwritten after every btrInsertExtended, whether the call succeeded or
      ' not.
      Return pvStatExt
    End Get
  End Property
  '
  ' Statistic Information
  Private pvStatInfo As lybtrcom.Globals.StatInfo

  ' Methods
  Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
    ' Builds a zero-terminated path and an optional zero-terminated owner name in unmanaged
    ' memory, then calls operation 0 through BTRCALLID with the open mode in the key-number slot
    ' and the client identifier appended. Both buffers are freed afterwards. pvPB, passed here, is
    ' the position block that every later call on this file must receive.
    Dim pvFll As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
    Dim pvBufHnd, pvDtaPth As IntPtr
    Dim pvOwnLen As Short
    ' One byte beyond the path and blank. The copy below fills exactly the encoded bytes of pvFll.
    pvDtaPth = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvFll) + 1)
    ' The trimmed length is used only for this test: an owner made of blanks counts as none, and a
    ' null pointer with length 0 is sent.
    If pvOwnerName.Trim.Length = 0 Then
      pvOwnLen = 0 : pvBufHnd = IntPtr.Zero
    Else
      ' One byte more than the character count, for the terminator: an owner of three characters
      ' gets four bytes, the last one written as 0 just below.
      pvOwnLen = CShort(pvOwnerName.Length + 1)
      pvBufHnd = Marshal.AllocHGlobal(pvOwnLen)
      Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvBufHnd, pvOwnLen - 1)
      lybtrcom.Translate.Cmmn_WriteByte(pvBufHnd, pvOwnLen - 1, 0)
    End If
    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvFll), 0, pvDtaPth, System.Text.Encoding.Default.GetByteCount(pvFll))
    ' The last copied byte is the appended blank, now replaced by the terminator.
    lybtrcom.Translate.Cmmn_WriteByte(pvDtaPth, System.Text.Encoding.Default.GetByteCount(pvFll) - 1, 0)
    Dim pvRet As Short
    ' The path buffer goes in the key-buffer slot and the open mode in the key-number slot. The
    ' return code passes straight through to the caller.
    pvRet = lybtrcom.Func.BTRCALLID(CShort(0), pvPB, pvBufHnd, pvOwnLen, pvDtaPth, pbKBL, CType(Mode, Short), ClientId)
    If pvOwnLen > 0 Then
      Marshal.FreeHGlobal(pvBufHnd)
    End If
    Marshal.FreeHGlobal(pvDtaPth)
    Return pvRet
  End Function
  ''' <summary>
  ''' The same steps as the overload above, but through BTRCALL without a client identifier.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
    Dim pvFll As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
    Dim pvBufHnd, pvDtaPth As IntPtr
    Dim pvOwnLen As Short
    pvDtaPth = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvFll) + 1)
    If pvOwnerName.Trim.Length = 0 Then
      pvOwnLen = 0 : pvBufHnd = IntPtr.Zero
    Else
      pvOwnLen = CShort(pvOwnerName.Length + 1)
      pvBufHnd = Marshal.AllocHGlobal(pvOwnLen)
      Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvBufHnd, pvOwnLen - 1)
      lybtrcom.Translate.Cmmn_WriteByte(pvBufHnd, pvOwnLen - 1, 0)
    End If
    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvFll), 0, pvDtaPth, System.Text.Encoding.Default.GetByteCount(pvFll))
    lybtrcom.Translate.Cmmn_WriteByte(pvDtaPth, System.Text.Encoding.Default.GetByteCount(pvFll) - 1, 0)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CShort(0), pvPB, pvBufHnd, pvOwnLen, pvDtaPth, pbKBL, CType(Mode, Short))
    If pvOwnLen > 0 Then
      Marshal.FreeHGlobal(pvBufHnd)
    End If
    Marshal.FreeHGlobal(pvDtaPth)
    Return pvRet
  End Function
  Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
    ' Operation 1 needs only the position block. Data and key buffers are passed as Nothing with
    ' zero lengths.
    Return lybtrcom.Func.BTRCALLID(CInt(1), pvPB, Nothing, CShort(0), Nothing, CShort(0), 0, ClientId)
  End Function
  Public Overridable Function btrClose() As Short
    ' Closes through BTRCALL without a client identifier, sending only the position block.
    Return lybtrcom.Func.BTRCALL(CInt(1), pvPB, Nothing, CShort(0), Nothing, CShort(0), 0)
  End Function
  ''' <summary>
  ''' Packs pvFields into a fresh 120-byte buffer with StructtoDB and sends operation 2 together
  ''' with a key buffer of pbKBL bytes. The Finally block frees both buffers even if packing or the
  ''' call throws.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Try
      StructtoDB(pvDPk)
      Dim pvRet As Short
      pvRet = lybtrcom.Func.BTRCALLID(CType(2, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
      ' Only after a successful call with a real key number is the returned key buffer handed to
      ' KBtoVar. NoCurrencyChange (-1) skips this step.
      If Key_nr >= 0 AndAlso pvRet = 0 Then
        KBtoVar(pvKPt, CShort(Key_nr))
      End If
      Return pvRet
    Finally
      Marshal.FreeHGlobal(pvKPt)
      Marshal.FreeHGlobal(pvDPk)
    End Try
  End Function
  ''' <summary>
  ''' Identical to the insert above, but sent through BTRCALL without a client identifier.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Try
      StructtoDB(pvDPk)
      Dim pvRet As Short
      pvRet = lybtrcom.Func.BTRCALL(CType(2, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
      If Key_nr >= 0 AndAlso pvRet = 0 Then
        KBtoVar(pvKPt, CShort(Key_nr))
      End If
      Return pvRet
    Finally
      Marshal.FreeHGlobal(pvKPt)
      Marshal.FreeHGlobal(pvDPk)
    End Try
  End Function
  ''' <summary>
  ''' Operation 3 writes the packed pvFields over the record at the current position in pvPB, so a
  ''' successful get or step must come first. Buffer handling matches btrInsert.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Try
      StructtoDB(pvDPk)
      Dim pvRet As Short
      pvRet = lybtrcom.Func.BTRCALLID(CType(3, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
      If Key_nr >= 0 AndAlso pvRet = 0 Then
        KBtoVar(pvKPt, CShort(Key_nr))
      End If
      Return pvRet
    Finally
      Marshal.FreeHGlobal(pvKPt)
      Marshal.FreeHGlobal(pvDPk)
    End Try
  End Function
  ''' <summary>
  ''' The update without a client identifier; the same Try/Finally frees both buffers.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Try
      StructtoDB(pvDPk)
      Dim pvRet As Short
      pvRet = lybtrcom.Func.BTRCALL(CType(3, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
      If Key_nr >= 0 AndAlso pvRet = 0 Then
        KBtoVar(pvKPt, CShort(Key_nr))
      End If
      Return pvRet
    Finally
      Marshal.FreeHGlobal(pvKPt)
      Marshal.FreeHGlobal(pvDPk)
    End Try
  End Function
  Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
    ' Operation 4 removes the record at the current position. Like update, it relies on a previous
    ' successful read through the same position block.
    Return lybtrcom.Func.BTRCALLID(CInt(4), pvPB, Nothing, CShort(0), Nothing, CShort(0), 0, ClientId)
  End Function
  Public Overridable Function btrDelete() As Short
    Return lybtrcom.Func.BTRCALL(CInt(4), pvPB, Nothing, CShort(0), Nothing, CShort(0), 0)
  End Function
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    ' Defaults to no lock and forwards to the four-argument overload.
    Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
    Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Calls VartoKB to fill the key buffer with the key number before the call, then sends 5 plus
  ''' the lock bias. On success DBtoStruct loads the record and KBtoVar takes the returned key. On
  ''' failure pvFields keeps its previous values. Both buffers are freed either way.
  ''' </summary>
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    ' With Single_Wait_Record_Lock the code sent is 5 + 100 = 105; without a lock it is 5.
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 5, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    ' The same search without a client identifier. The buffers are freed on both paths, but
    ' without a Finally block.
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 5, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' Sends 6 plus the lock bias and reads the record that follows the current one in the order of
  ''' the chosen key. A previous positioning call must have established that current record in pvPB.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
    Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, pbKBL bytes
  ''' are allocated, filled through VartoKB and handed back ByRef; the caller then owns the buffer
  ''' and must free it with Marshal.FreeHGlobal. Later calls send the buffer as the engine left it.
  ''' KBtoVar is not called, so Keys is not updated.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CShort(Key_nr))
      pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    Else
      pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' The same caller-owned key buffer variant, through BTRCALL.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CShort(Key_nr))
      pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr))
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    Else
      pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 6, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr))
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
    Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
    Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 7 plus the lock bias and reads the record before the current one in the chosen key's
  ''' order. On success both the record and Keys are refreshed.
  ''' </summary>
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
    Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' The backward counterpart of the caller-owned buffer variant of btrGetNext: it allocates on
  ''' IntPtr.Zero and leaves freeing to the caller.
  ''' </summary>
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CShort(Key_nr))
      pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    Else
      pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CShort(Key_nr))
      pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr))
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    Else
      pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 7, Short), pvPB, pvDPk, pvDLn, KeyBuffer, pbKBL, CShort(Key_nr))
      If pvRet = 0 Then
        DBtoStruct(pvDPk, pvDLn)
      End If
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
    Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
    Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
  End Function
  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
    Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 8 plus the lock bias and reads the first record whose key is strictly greater than the
  ''' value VartoKB puts in the buffer.
  ''' </summary>
  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 8, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 8, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
    Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 9 plus the lock bias and finds the first key equal to or above the search value, so it
  ''' also succeeds when there is no exact match.
  ''' </summary>
  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 9, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 9, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
    Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 10 plus the lock bias and reads the nearest record whose key lies below the search
  ''' value.
  ''' </summary>
  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 10, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 10, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
    Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 11 plus the lock bias and reads the nearest record at or below the search value.
  ''' </summary>
  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 11, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 11, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
    Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 12 plus the lock bias. VartoKB is not called because the first record of a key does not
  ''' depend on a search value. On success the returned key goes through KBtoVar.
  ''' </summary>
  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 12, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 12, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
    Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Sends 13 plus the lock bias and, like btrGetFirst, needs no search value.
  ''' </summary>
  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 13, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 13, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' Sends operation 15 with the 120-byte data buffer. On success it reads the record length (Int16
  ''' at offset 0), page size (Int16 at 2), index count (byte 4), file version (byte 5) and record
  ''' count (Int32 at 6). Every check tests the same return code, so either all five values are
  ''' updated or none are.
  ''' </summary>
  Public Overridable Function btrGetStat() As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    ' Key number -1 is sent, and this method has no client-identifier overload.
    pvRet = lybtrcom.Func.BTRCALL(CType(15, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(-1))
    If pvRet = 0 Then
      pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 0)
    End If
    If pvRet = 0 Then
      pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 2)
    End If
    If pvRet = 0 Then
      pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pvDPk, 4)
    End If
    If pvRet = 0 Then
      pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pvDPk, 5)
    End If
    If pvRet = 0 Then
      pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pvDPk, 6)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
    ' Sends pvDirectory zero-terminated in the key-buffer slot with operation 17. No position
    ' block and zero lengths are passed, so this does not use pvPB.
    Dim pvBfr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvBfr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
    ' The terminator goes right after the encoded bytes, in the extra byte allocated above.
    lybtrcom.Translate.Cmmn_WriteByte(pvBfr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    Dim pvRet As Short = lybtrcom.Func.BTRCALLID(17, Nothing, Nothing, 0, pvBfr, 0, 0, ClientId)
    Marshal.FreeHGlobal(pvBfr)
    Return pvRet
  End Function
  Public Overridable Function btrSetDirectory() As Short
    ' The same directory call without a client identifier.
    Dim pvBfr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvBfr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
    lybtrcom.Translate.Cmmn_WriteByte(pvBfr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    Dim pvRet As Short = lybtrcom.Func.BTRCALL(17, Nothing, Nothing, 0, pvBfr, 0, 0)
    Marshal.FreeHGlobal(pvBfr)
    Return pvRet
  End Function
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
    ' Operation 18 with the drive number in the key-number slot fills a buffer of pbKBL bytes. The
    ' text is read as ANSI up to the first zero byte and stored in pvDirectory only on success.
    Dim pvBfr As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short = lybtrcom.Func.BTRCALLID(18, Nothing, Nothing, 0, pvBfr, pbKBL, Disk_Drive_nr, ClientId)
    If pvRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvBfr)
    Marshal.FreeHGlobal(pvBfr)
    Return pvRet
  End Function
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
    ' Same as above, through BTRCALL.
    Dim pvBfr As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short = lybtrcom.Func.BTRCALL(18, Nothing, Nothing, 0, pvBfr, pbKBL, Disk_Drive_nr)
    If pvRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvBfr)
    Marshal.FreeHGlobal(pvBfr)
    Return pvRet
  End Function
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
    ' Operation 22 with a data length of 4, so Position must point to at least four writable bytes
    ' owned by the caller. The value it receives is what btrGetDirectRecord and btrUnlock take as
    ' their Position.
    Return lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)
  End Function
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
    ' The position query without a client identifier; the same four-byte requirement applies.
    Return lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
    Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
    Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Copies the four bytes at Position to the start of the data buffer, because operation 23 plus
  ''' the lock bias takes the position there and returns the record in the same buffer. On success
  ''' only DBtoStruct runs; KBtoVar is not called, so Keys keeps its earlier value.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    lybtrcom.Translate.Cmmn_WriteInt32(pvDPk, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 23, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    ' Same position copy before the call, which here goes through BTRCALL.
    lybtrcom.Translate.Cmmn_WriteInt32(pvDPk, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 23, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
    Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepNext() As Short
    Return btrStepNext(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Operation 24 plus the lock bias steps to the next record in physical order, with no key
  ''' buffer. With Multiple_Wait_Record_Lock the code sent is 324.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 24, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    ' The step without a client identifier; only the data buffer is allocated and freed.
    pvRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 24, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' A zero Position sends a data length of 0; any other pointer sends its four position bytes, as
  ''' needed to release one lock out of several. Nothing for an IntPtr equals IntPtr.Zero, so both
  ''' tests check the same condition. The Unlock value travels in the key-number slot.
  ''' </summary>
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short
    If Position = Nothing OrElse Position = IntPtr.Zero Then
      pvDLn = 0
    Else
      pvDLn = 4
    End If
    Return lybtrcom.Func.BTRCALLID(27, pvPB, Position, pvDLn, Nothing, 0, UnlockKey, ClientId)
  End Function
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
    Dim pvDLn As Short
    If Position = Nothing OrElse Position = IntPtr.Zero Then
      pvDLn = 0
    Else
      pvDLn = 4
    End If
    Return lybtrcom.Func.BTRCALL(27, pvPB, Position, pvDLn, Nothing, 0, UnlockKey)
  End Function
  Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
    ' Operation 30 sends only the position block and returns the engine's result code unchanged.
    Return lybtrcom.Func.BTRCALLID(30, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
  End Function
  Public Overridable Function btrClearOwner() As Short
    Return lybtrcom.Func.BTRCALL(30, pvPB, Nothing, 0, Nothing, 0, 0)
  End Function
  Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
    Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepFirst() As Short
    Return btrStepFirst(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Operation 33 plus the lock bias reads the first record in physical order. Only the record is
  ''' unpacked; there is no key to read back.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 33, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 33, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
    Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepLast() As Short
    Return btrStepLast(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Operation 34 plus the lock bias reads the last record in physical order.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 34, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 34, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
    Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepPrevious() As Short
    Return btrStepPrevious(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Operation 35 plus the lock bias steps backwards in physical order from the current record.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 35, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 35, pvPB, pvDPk, pvDLn, Nothing, CShort(0), CShort(0))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' The buffer is 2 bytes plus 122 per record in Fields_ext, so 3 records need 368 bytes. CShort
  ''' overflows from 269 records upward, since 122*269+2 = 32820 exceeds 32767. VartoDB_ext fills
  ''' the buffer before operation 40 is sent, and KBtoVar runs only on success with a real key
  ''' number.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = CShort(122 * pvFieldsExtr.Length + 2)
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(pvDPk)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(40, pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If Key_nr >= 0 AndAlso pvRet = 0 Then
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    ' Read whether or not the call succeeded. The first two bytes of the returned buffer become
    ' AmountInserted before the buffer is freed.
    pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 0)
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' The extended insert without a client identifier, with the same sizing limit of 268 records.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
    Dim pvDLn As Short = CShort(122 * pvFieldsExtr.Length + 2)
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(pvDPk)
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(40, pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If Key_nr >= 0 AndAlso pvRet = 0 Then
      KBtoVar(pvKPt, CShort(Key_nr))
    End If
    pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 0)
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' Defaults to no lock and forwards to the overload that writes the percentage into the data
  ''' buffer.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
    Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
    Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Writes Percentage as an Int16 at offset 0 of the data buffer, which operation 44 plus the lock
  ''' bias reads as its input. On success the record returned in the same buffer is unpacked;
  ''' KBtoVar is not called.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    lybtrcom.Translate.Cmmn_WriteInt16(pvDPk, 0, Percentage)
    pvRet = lybtrcom.Func.BTRCALLID(CType(CShort(Lock_Bias) + 44, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
    Dim pvDLn As Short = 120
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Dim pvRet As Short
    lybtrcom.Translate.Cmmn_WriteInt16(pvDPk, 0, Percentage)
    pvRet = lybtrcom.Func.BTRCALL(CType(CShort(Lock_Bias) + 44, Short), pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      DBtoStruct(pvDPk, pvDLn)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' VartoKB fills the key buffer, and operation 45 answers in a 4-byte data buffer whose first
  ''' Int16 is copied into Percentage on success. On failure Percentage keeps the caller's value.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
    Dim pvDLn As Short = 4
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALLID(45, pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr), ClientId)
    If pvRet = 0 Then
      Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 0)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function
  ''' <summary>
  ''' The same percentage lookup through BTRCALL, with the same four-byte answer buffer.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
    Dim pvDLn As Short = 4
    Dim pvDPk As IntPtr = Marshal.AllocHGlobal(pvDLn)
    Dim pvKPt As IntPtr = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pvKPt, CShort(Key_nr))
    Dim pvRet As Short
    pvRet = lybtrcom.Func.BTRCALL(45, pvPB, pvDPk, pvDLn, pvKPt, pbKBL, CShort(Key_nr))
    If pvRet = 0 Then
      Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvDPk, 0)
    End If
    Marshal.FreeHGlobal(pvKPt)
    Marshal.FreeHGlobal(pvDPk)
    Return pvRet
  End Function

End Class
