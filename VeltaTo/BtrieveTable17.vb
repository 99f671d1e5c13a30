Option Explicit On 

Imports System.IO
Imports System.Runtime.InteropServices

Imports lybtrcom

Partial Public Class BtrieveTable17
    ''' <summary>
    ''' This is the 128-byte Btrieve position block. Every call on the opened file passes this same
    ''' array, so one instance stands for one open file and its current record.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' This is the length of every key buffer allocated below, 255 bytes.
    ''' </summary>
    Private pbKBL As Int16 = &HFF '= 256 -1

    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Default full path of the data file. The constructors that take a directory keep only its
    ''' file name part, while the DataPath property replaces the whole value. btrOpen reads whatever
    ''' is stored at the moment it runs.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasseuser\psql\kaprboxsql.mkd"
    ''' <summary>
    ''' btrSetDirectory sends this as a zero-terminated ANSI string, and btrGetDirectory replaces it
    ''' after a successful call. Left empty, btrSetDirectory sends a buffer holding just the
    ''' terminating zero.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' btrOpen reads this. An empty value or one made only of spaces means no owner name is sent;
    ''' any other value is sent zero-terminated.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Each member is converted with CShort and passed as the key number of the engine call, so the
    ''' numeric value, not the name, is what reaches the engine.
    ''' </summary>
    Public Enum KeyName
        ''' <summary>
        ''' Key 0 is the key whose two segments KeysStruct.PrimaryKeyRecord mirrors.
        ''' </summary>
        PrimaryKey = 0
        ''' <summary>
        ''' This is passed as the key number to insert and update; being below 0, it also makes them
        ''' skip KBtoVar.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Holds the segments of key 0: the identifier and the row number.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' Both segments start at an empty string and zero, so a fresh instance describes an empty
        ''' key rather than holding Nothing.
        ''' </summary>
        Public Class PrimaryKeyRecord
            Private sgm00_prboxguid_priv As String = String.Empty
            Private sgm01_prboxzeilennr_priv As Decimal = Convert.ToDecimal(0)
            ''' <summary>
            ''' A plain get and set with no change event, unlike FieldsClass, so an assigned Nothing
            ''' is stored as Nothing.
            ''' </summary>
            Public Property sgm00_prboxguid() As String
                Get
                    Return sgm00_prboxguid_priv
                End Get
                Set(ByVal value As String)
                    sgm00_prboxguid_priv = value
                End Set
            End Property
            Public Property sgm01_prboxzeilennr() As Decimal
                Get
                    Return sgm01_prboxzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_prboxzeilennr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created together with the outer object so that Keys.idx00_key0 can be read and written
        ''' at once. The setter below can still put Nothing in its place.
        ''' </summary>
        Private idx00_key0_priv As New PrimaryKeyRecord
        Public Property idx00_key0() As PrimaryKeyRecord
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As PrimaryKeyRecord)
                idx00_key0_priv = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The Boolean constructors and TrimStrings set this. DBtoStruct reads it after each read to
    ''' decide whether to trim the identifier, while a save pads to 50 characters either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The current record's values. DBtoStruct writes into this object, StructtoDB reads from it
    ''' and the outer class's field properties forward to it, so handlers attached to it see every
    ''' read that changes a value.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is assigned. Its Length sets the buffer size of
    ''' btrInsertExtended.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' This is the record layout as the engine stores it: 67 bytes, packed with no gaps, with
    ''' offsets in the trailing comments counted from 1. Because the structure keeps the default
    ''' ANSI character set, each of the 50 identifier characters marshals to one byte. Any change to
    ''' size or order must match the data buffer length of 67 used by every call below and the 69
    ''' per record in btrInsertExtended.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=67)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' The ten fields add up to 50 + 3 + 1 + 2 + 1 + 4 + 1 + 1 + 1 + 3 = 67 bytes, which is the
        ''' Size given above, so Pack:=1 leaves no padding between them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend _guidChars() As Char                           ' 1           50          tblkaprbox.prboxguid
        ''' <summary>
        ''' Three packed-decimal bytes hold five digits plus a sign nibble, so the largest row
        ''' number that survives a save is 99999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _rowNumberBytes() As Byte                      ' 51          3           tblkaprbox.prboxzeilennr
        ''' <summary>
        ''' Each of the five bytes named _nullable sits directly before its column. StructtoDB
        ''' writes them as 0 on every save, and DBtoStruct never reads them.
        ''' </summary>
        Friend z_053_prboxpauwgnr_nullable As Byte
        ''' <summary>
        ''' Two bytes give three digits and a sign, so the value can be at most 999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _pauGroupNumberBytes() As Byte                 ' 55          2           tblkaprbox.prboxpauwgnr
        Friend z_056_prboxpauprozent_nullable As Byte
        ''' <summary>
        ''' Four bytes give seven digits, three of them after the separator, so the value can be at
        ''' most 9999.999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _pauPercentBytes() As Byte                     ' 58          4           tblkaprbox.prboxpauprozent
        Friend z_061_prboxpaumwkz_nullable As Byte
        ''' <summary>
        ''' One byte gives one digit and a sign, so only 0 to 9 can be stored.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _pauMwstCodeBytes() As Byte                    ' 63          1           tblkaprbox.prboxpaumwkz
        Friend z_063_prboxpaumwpr_nullable As Byte
        ''' <summary>
        ''' Three bytes give five digits, two of them after the separator, so the value can be at
        ''' most 999.99.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _pauMwstRateBytes() As Byte                    ' 65          3           tblkaprbox.prboxpaumwpr
        ''' <summary>
        ''' StructtoDB writes into these arrays by index, so they must exist before the first save,
        ''' which is why every constructor calls this. After a read, PtrToStructure replaces them
        ''' with arrays of the marshalled sizes.
        ''' </summary>
        Friend Sub initi()
            ' Each bound is one less than the byte count because ReDim takes the upper index: 3,
            ' 2, 4, 1 and 3 bytes, matching the SizeConst values above.
            ReDim _rowNumberBytes(2)
            ReDim _pauGroupNumberBytes(1)
            ReDim _pauPercentBytes(3)
            ReDim _pauMwstCodeBytes(0)
            ReDim _pauMwstRateBytes(2)
        End Sub
    End Structure
    ''' <summary>
    ''' The marshalled image of one record, shared by DBtoStruct and StructtoDB. A read replaces it
    ''' as a whole, and a save overwrites every field before copying it out, so no value carries
    ''' from one call to the next except through pvFields.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Holds the field values of the current record. Each setter raises PropertyChanged only when
    ''' the value actually changes, so loading a record with the same values raises nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' With these defaults an untouched record is saved as 50 spaces and zero numbers carrying
        ''' the positive sign nibble 12.
        ''' </summary>
        Private fldprboxguid_priv As String = String.Empty
        Private fldprboxzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Private fldprboxpauwgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldprboxpauprozent_priv As Decimal = Convert.ToDecimal(0)
        Private fldprboxpaumwkz_priv As Decimal = Convert.ToDecimal(0)
        Private fldprboxpaumwpr_priv As Decimal = Convert.ToDecimal(0)

        Public Property Guid() As String
            Get
                Return fldprboxguid_priv
            End Get
            Set(ByVal value As String)
                ' VB's <> treats Nothing and an empty string as equal. Setting Nothing while the
                ' value is empty therefore changes nothing and raises no event. Setting Nothing
                ' over a non-empty value does store Nothing, and the next save then fails at
                ' PadRight.
                If fldprboxguid_priv <> value Then
                    fldprboxguid_priv = value
                    OnPropertyChanged("Guid")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal &lt;&gt; compares values and ignores scale, so setting 1.00 over 1.0 keeps 1.0
        ''' and raises no event. The scale never reaches the file anyway, because StructtoDB formats
        ''' with a fixed number of decimals.
        ''' </summary>
        Public Property RowNumber() As Decimal
            Get
                Return fldprboxzeilennr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldprboxzeilennr_priv <> value Then
                    fldprboxzeilennr_priv = value
                    OnPropertyChanged("RowNumber")
                End If
            End Set
        End Property
        Public Property PauGroupNumber() As Decimal
            Get
                Return fldprboxpauwgnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldprboxpauwgnr_priv <> value Then
                    fldprboxpauwgnr_priv = value
                    OnPropertyChanged("PauGroupNumber")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The event carries the property's own name, as with the other properties, so a binding
        ''' keyed on that name finds it.
        ''' </summary>
        Public Property fldprboxpauprozent() As Decimal
            Get
                Return fldprboxpauprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If fldprboxpauprozent_priv <> value Then
                    fldprboxpauprozent_priv = value
                    OnPropertyChanged("fldprboxpauprozent")
                End If
            End Set
        End Property
        Public Property PauMwstCode() As Decimal
            Get
                Return fldprboxpaumwkz_priv
            End Get
            Set(ByVal value As Decimal)
                If fldprboxpaumwkz_priv <> value Then
                    fldprboxpaumwkz_priv = value
                    OnPropertyChanged("PauMwstCode")
                End If
            End Set
        End Property
        Public Property PauMwstRate() As Decimal
            Get
                Return fldprboxpaumwpr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldprboxpaumwpr_priv <> value Then
                    fldprboxpaumwpr_priv = value
                    OnPropertyChanged("PauMwstRate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setters raise this with the FieldsClass instance as sender, not the outer table
        ''' object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets code in the same assembly raise the event for any property name it
        ''' passes.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' This only sets the initial trim setting. TrimStrings can change it later, and the new
    ''' setting applies from the next read.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Only the directory is replaced and the file name of the default path is kept, so "d:\data"
    ''' gives "d:\data\kaprboxsql.mkd". The DataPath property, by contrast, replaces the whole path.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' If the DataPath argument is empty, Path.Combine returns just the file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' These record properties forward to pvFields, so once Fields is replaced they read and write
    ''' the new object.
    ''' </summary>
    Public Property Guid() As String
        Get
            Return pvFields.Guid
        End Get
        Set(ByVal value As String)
            pvFields.Guid = value
        End Set
    End Property
    Public Property RowNumber() As Decimal
        Get
            Return pvFields.RowNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.RowNumber = value
        End Set
    End Property
    Public Property PauGroupNumber() As Decimal
        Get
            Return pvFields.PauGroupNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.PauGroupNumber = value
        End Set
    End Property
    Public Property fldprboxpauprozent() As Decimal
        Get
            Return pvFields.fldprboxpauprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldprboxpauprozent = value
        End Set
    End Property
    Public Property PauMwstCode() As Decimal
        Get
            Return pvFields.PauMwstCode
        End Get
        Set(ByVal value As Decimal)
            pvFields.PauMwstCode = value
        End Set
    End Property
    Public Property PauMwstRate() As Decimal
        Get
            Return pvFields.PauMwstRate
        End Get
        Set(ByVal value As Decimal)
            pvFields.PauMwstRate = value
        End Set
    End Property

    ''' <summary>
    ''' btrOpen reads this each time it runs. A new value applies to the next open and leaves a file
    ''' already open through pvPB as it is.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' btrOpen reads this; blank and non-blank values are sent as described at pvOwnerName.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' The chosen mode is passed as the key number of the open call.
    ''' </summary>
    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Replacing Keys swaps the object that KBtoVar fills after successful keyed reads. A caller
    ''' still holding the old object no longer sees those updates.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Setting a new FieldsClass here leaves any PropertyChanged handlers attached to the old one.
    ''' Reads and saves always use whichever object is current.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Fields_ext must be set before btrInsertExtended, whose buffer size comes from its Length.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Only btrInsertExtended fills this.
    ''' </summary>
    Private pvStatExt As StatExtended
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Private pvStatInfo As StatInfo
    ''' <summary>
    ''' btrGetStat sets this one field at a time on status 0. Until a call succeeds it holds default
    ''' values.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Unpacks one 67-byte record into pvFields. Every number is packed decimal: two digits per
    ''' byte, high nibble first. The low nibble of the last byte holds the sign, where 13 means
    ''' negative and any other value is read as positive. pDBL is not used.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        ' PtrToStructure builds a new structure from the 67 bytes at pPtr1, with fresh arrays of
        ' the marshalled sizes. It replaces whatever StructtoDB last left in pvFieldsIntern.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        If pvTrimStrings Then
            pvFields.Guid = (New String(pvFieldsIntern._guidChars)).Trim
        Else
            ' Without trimming, the string keeps all 50 characters, including the spaces
            ' StructtoDB padded it with.
            pvFields.Guid = New String(pvFieldsIntern._guidChars)
        End If
        ' Digits are collected right to left by inserting at the front, and the loop walks byte 1
        ' and then byte 0. For row number bytes 00 12 3C, the last byte gives "3", byte 1 turns it
        ' into "23" and then "123", and byte 0 makes "00123", which parses to 123. The sign nibble
        ' C keeps it positive.
        Dim pvStB As New System.Text.StringBuilder(3)
        ' The high nibble of the last byte is the lowest digit. Masking with F0 leaves a multiple
        ' of 16, so the division is exact and CInt cannot round: 0x3C And F0 = 48, and 48 / 16 =
        ' 3.
        Dim v_pbt_i As Integer = CInt(CInt(pvFieldsIntern._rowNumberBytes(2) And CByte(&HF0)) / 16)
        pvStB.Insert(0, v_pbt_i)
        ' The counter runs from 2 to 3 so that 3 - v_pb_i gives byte 1 and then byte 0. The last
        ' byte is left to the separate sign step.
        Dim v_pb_i As Integer = 2
        Do While v_pb_i <= 3
            Dim v_pbt_b As Integer = pvFieldsIntern._rowNumberBytes(3 - v_pb_i)
            ' Within a byte the low nibble is inserted first and the high nibble second. Because
            ' each insert goes to the front, the high nibble ends up ahead as the more significant
            ' digit.
            v_pbt_i = v_pbt_b And CByte(&HF)
            pvStB.Insert(0, v_pbt_i)
            v_pbt_i = CInt(CInt(v_pbt_b And CByte(&HF0)) / 16)
            pvStB.Insert(0, v_pbt_i)
            v_pb_i += 1
        Loop
        ' The string holds only digits, so parsing gives the magnitude, and the sign is applied
        ' afterwards.
        pvFields.RowNumber = Decimal.Parse(pvStB.ToString)
        v_pbt_i = pvFieldsIntern._rowNumberBytes(2) And CByte(&HF)
        ' Any sign nibble other than 13, such as 12 or 15, leaves the value positive.
        If v_pbt_i = 13 Then pvFields.RowNumber = Decimal.Negate(pvFields.RowNumber)
        ' The capacity argument is only a starting size; the builder grows to hold all the digits
        ' inserted.
        pvStB = New System.Text.StringBuilder(2)
        ' Two bytes hold three digits. Bytes 04 2C read as "042", so 42.
        v_pbt_i = CInt(CInt(pvFieldsIntern._pauGroupNumberBytes(1) And CByte(&HF0)) / 16)
        pvStB.Insert(0, v_pbt_i)
        v_pb_i = 2
        ' This runs once, with 2 - v_pb_i pointing at byte 0.
        Do While v_pb_i <= 2
            Dim v_pbt_b As Integer = pvFieldsIntern._pauGroupNumberBytes(2 - v_pb_i)
            v_pbt_i = v_pbt_b And CByte(&HF)
            pvStB.Insert(0, v_pbt_i)
            v_pbt_i = CInt(CInt(v_pbt_b And CByte(&HF0)) / 16)
            pvStB.Insert(0, v_pbt_i)
            v_pb_i += 1
        Loop
        pvFields.PauGroupNumber = Decimal.Parse(pvStB.ToString)
        v_pbt_i = pvFieldsIntern._pauGroupNumberBytes(1) And CByte(&HF)
        If v_pbt_i = 13 Then pvFields.PauGroupNumber = Decimal.Negate(pvFields.PauGroupNumber)
        ' Four bytes hold seven digits, the last three of which are decimals.
        pvStB = New System.Text.StringBuilder(4)
        v_pbt_i = CInt(CInt(pvFieldsIntern._pauPercentBytes(3) And CByte(&HF0)) / 16)
        pvStB.Insert(0, v_pbt_i)
        v_pb_i = 2
        ' The counter runs from 2 to 4, so 4 - v_pb_i visits bytes 2, 1 and 0.
        Do While v_pb_i <= 4
            Dim v_pbt_b As Integer = pvFieldsIntern._pauPercentBytes(4 - v_pb_i)
            v_pbt_i = v_pbt_b And CByte(&HF)
            pvStB.Insert(0, v_pbt_i)
            v_pbt_i = CInt(CInt(v_pbt_b And CByte(&HF0)) / 16)
            pvStB.Insert(0, v_pbt_i)
            v_pb_i += 1
        Loop
        ' The separator goes in after the fourth digit. Bytes 00 12 50 0C read as "0012500",
        ' become "0012.500" and parse to 12.5. The current culture's separator is used because
        ' Decimal.Parse reads with the current culture as well.
        pvFields.fldprboxpauprozent = Decimal.Parse(pvStB.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        v_pbt_i = pvFieldsIntern._pauPercentBytes(3) And CByte(&HF)
        If v_pbt_i = 13 Then pvFields.fldprboxpauprozent = Decimal.Negate(pvFields.fldprboxpauprozent)
        ' One byte holds a single digit in its high nibble. The loop below never runs because its
        ' start is above its end.
        pvStB = New System.Text.StringBuilder(1)
        v_pbt_i = CInt(CInt(pvFieldsIntern._pauMwstCodeBytes(0) And CByte(&HF0)) / 16)
        pvStB.Insert(0, v_pbt_i)
        v_pb_i = 2
        Do While v_pb_i <= 1
            Dim v_pbt_b As Integer = pvFieldsIntern._pauMwstCodeBytes(1 - v_pb_i)
            v_pbt_i = v_pbt_b And CByte(&HF)
            pvStB.Insert(0, v_pbt_i)
            v_pbt_i = CInt(CInt(v_pbt_b And CByte(&HF0)) / 16)
            pvStB.Insert(0, v_pbt_i)
            v_pb_i += 1
        Loop
        ' For the byte 0x7C the string is "7", giving 7. The sign nibble is checked on the next
        ' line.
        pvFields.PauMwstCode = Decimal.Parse(pvStB.ToString)
        v_pbt_i = pvFieldsIntern._pauMwstCodeBytes(0) And CByte(&HF)
        If v_pbt_i = 13 Then pvFields.PauMwstCode = Decimal.Negate(pvFields.PauMwstCode)
        ' Three bytes hold five digits, two of them decimals. Bytes 01 90 0C read as "01900",
        ' become "019.00" and parse to 19.
        pvStB = New System.Text.StringBuilder(3)
        v_pbt_i = CInt(CInt(pvFieldsIntern._pauMwstRateBytes(2) And CByte(&HF0)) / 16)
        pvStB.Insert(0, v_pbt_i)
        v_pb_i = 2
        ' The counter runs from 2 to 3, so 3 - v_pb_i visits bytes 1 and 0. For bytes 01 95 0C
        ' this reads "01950", which becomes "019.50" and parses to 19.5.
        Do While v_pb_i <= 3
            Dim v_pbt_b As Integer = pvFieldsIntern._pauMwstRateBytes(3 - v_pb_i)
            v_pbt_i = v_pbt_b And CByte(&HF)
            pvStB.Insert(0, v_pbt_i)
            v_pbt_i = CInt(CInt(v_pbt_b And CByte(&HF0)) / 16)
            pvStB.Insert(0, v_pbt_i)
            v_pb_i += 1
        Loop
        ' The separator goes in after the third of the five digits, which leaves two decimals.
        pvFields.PauMwstRate = Decimal.Parse(pvStB.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        v_pbt_i = pvFieldsIntern._pauMwstRateBytes(2) And CByte(&HF)
        If v_pbt_i = 13 Then pvFields.PauMwstRate = Decimal.Negate(pvFields.PauMwstRate)
    End Sub
    ''' <summary>
    ''' Packs pvFields into the 67 bytes at pPtr2, the reverse of DBtoStruct. For each number it
    ''' formats with the column's fixed count of decimals, takes the sign from a leading minus,
    ''' strips every non-digit (the minus and the decimal separator, whatever the culture uses),
    ''' then fills the bytes from the last one backwards.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' The identifier is padded with spaces to the fixed 50 characters, so a value read back
        ' keeps these spaces unless TrimStrings is on.
        pvFieldsIntern._guidChars = pvFields.Guid.PadRight(50).ToCharArray()
        ' F0 leaves no decimals, so any fraction in RowNumber is not stored.
        Dim v_pbt_cms As String = pvFields.RowNumber.ToString("F0")
        ' v_pbt_cvli walks indices of the digit string, and v_pbt_cvla holds the more significant
        ' digit of the pair being packed.
        Dim v_pbt_cvli As Integer
        Dim v_pbt_cvla As Integer
        Dim v_pbt_sg As Integer
        ' 13 marks negative and 12 positive, in the sign nibble of the last byte.
        If v_pbt_cms.Chars(0) = "-"c Then
            v_pbt_sg = 13
        Else
            v_pbt_sg = 12
        End If
        ' Walking from the end keeps every index still to be checked valid after a Remove, because
        ' removing a character shifts only the ones after it. For "-123" the minus at index 0 is
        ' removed last, leaving "123".
        v_pbt_cvli = v_pbt_cms.Length - 1
        Do While v_pbt_cvli >= 0
            If Cmmn_IsDigit(v_pbt_cms.Chars(v_pbt_cvli)) = False Then
                v_pbt_cms = v_pbt_cms.Remove(v_pbt_cvli, 1)
            End If
            v_pbt_cvli = v_pbt_cvli - 1
        Loop
        ' Byte 2 is written separately together with the sign, so pairing starts at byte 1.
        Dim v_pbt_i As Integer = 1                             ' first byte
        ' The last digit shares the final byte with the sign: for 123 this byte is 3 * 16 + 12 =
        ' 0x3C.
        Dim v_pbt_n As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cms.Length - 1))
        pvFieldsIntern._rowNumberBytes(2) = CByte(v_pbt_sg + (v_pbt_n * 16))
        ' This is the index of the digit just before the one that went into the last byte.
        v_pbt_cvli = v_pbt_cms.Length - 2
        ' Pairs of digits fill the remaining bytes right to left. The loop stops when one digit or
        ' none is left, or when byte 0 has been filled. For 123, byte 1 becomes 0x12.
        Do While v_pbt_cvli > 0 And v_pbt_i >= 0
            ' The digit at v_pbt_cvli goes into the low nibble and the digit before it into the
            ' high nibble.
            Dim v_pbt_t As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))
            v_pbt_cvla = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli - 1))
            pvFieldsIntern._rowNumberBytes(v_pbt_i) = CByte(v_pbt_t + (v_pbt_cvla * 16))
            ' When there are more than five digits, the loop stops once byte 0 is filled and the
            ' leading digits are not stored. 123456 is written as 23 45 6C and reads back as
            ' 23456.
            v_pbt_i = v_pbt_i - 1
            v_pbt_cvli = v_pbt_cvli - 2
        Loop
        ' An odd leading digit goes into the low nibble of the next free byte.
        If v_pbt_cvli >= 0 AndAlso v_pbt_i >= 0 Then
            ' For 1234 the last byte is 0x4C and the pair loop writes 0x23 into byte 1. The lone 1
            ' lands here in byte 0, giving 01 23 4C, which reads back as 1234.
            pvFieldsIntern._rowNumberBytes(v_pbt_i) = CByte((Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))))
            v_pbt_i = v_pbt_i - 1
        End If
        ' Leading bytes that received no digit are zeroed, so 123 is stored as 00 12 3C.
        While v_pbt_i >= 0
            pvFieldsIntern._rowNumberBytes(v_pbt_i) = 0
            v_pbt_i = v_pbt_i - 1
        End While
        pvFieldsIntern.z_053_prboxpauwgnr_nullable = 0
        ' The group number goes through the same steps as the row number, with only one pair byte
        ' ahead of the last byte.
        v_pbt_cms = pvFields.PauGroupNumber.ToString("F0")
        If v_pbt_cms.Chars(0) = "-"c Then
            v_pbt_sg = 13
        Else
            v_pbt_sg = 12
        End If
        v_pbt_cvli = v_pbt_cms.Length - 1
        Do While v_pbt_cvli >= 0
            If Cmmn_IsDigit(v_pbt_cms.Chars(v_pbt_cvli)) = False Then
                v_pbt_cms = v_pbt_cms.Remove(v_pbt_cvli, 1)
            End If
            v_pbt_cvli = v_pbt_cvli - 1
        Loop
        ' For 42 the last byte is 0x2C and the leading digit lands in byte 0, giving 04 2C; for
        ' 123 the pair loop fills byte 0, giving 12 3C.
        v_pbt_i = 0                             ' first byte
        v_pbt_n = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cms.Length - 1))
        pvFieldsIntern._pauGroupNumberBytes(1) = CByte(v_pbt_sg + (v_pbt_n * 16))
        v_pbt_cvli = v_pbt_cms.Length - 2
        ' Only byte 0 is left for pairs, so this loop runs at most once.
        Do While v_pbt_cvli > 0 And v_pbt_i >= 0
            Dim v_pbt_t As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))
            v_pbt_cvla = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli - 1))
            pvFieldsIntern._pauGroupNumberBytes(v_pbt_i) = CByte(v_pbt_t + (v_pbt_cvla * 16))
            v_pbt_i = v_pbt_i - 1
            v_pbt_cvli = v_pbt_cvli - 2
        Loop
        ' For 1234 the last byte is 0x4C and the pair loop puts 0x23 into byte 0. The leading 1
        ' finds no byte left, so the value reads back as 234.
        If v_pbt_cvli >= 0 AndAlso v_pbt_i >= 0 Then
            pvFieldsIntern._pauGroupNumberBytes(v_pbt_i) = CByte((Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))))
            v_pbt_i = v_pbt_i - 1
        End If
        ' For 5 the last byte is 0x5C, and byte 0 receives no digit, so it is zeroed here, giving
        ' 00 5C.
        While v_pbt_i >= 0
            pvFieldsIntern._pauGroupNumberBytes(v_pbt_i) = 0
            v_pbt_i = v_pbt_i - 1
        End While
        pvFieldsIntern.z_056_prboxpauprozent_nullable = 0
        ' Three decimals: 12.5 becomes "12.500", then the digits "12500", stored as 00 12 50 0C.
        v_pbt_cms = pvFields.fldprboxpauprozent.ToString("F3")
        If v_pbt_cms.Chars(0) = "-"c Then
            v_pbt_sg = 13
        Else
            v_pbt_sg = 12
        End If
        v_pbt_cvli = v_pbt_cms.Length - 1
        Do While v_pbt_cvli >= 0
            If Cmmn_IsDigit(v_pbt_cms.Chars(v_pbt_cvli)) = False Then
                v_pbt_cms = v_pbt_cms.Remove(v_pbt_cvli, 1)
            End If
            v_pbt_cvli = v_pbt_cvli - 1
        Loop
        ' Pairs start at byte 2 and can fill bytes 2, 1 and 0, so seven digits fit.
        v_pbt_i = 2                             ' first byte
        v_pbt_n = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cms.Length - 1))
        pvFieldsIntern._pauPercentBytes(3) = CByte(v_pbt_sg + (v_pbt_n * 16))
        v_pbt_cvli = v_pbt_cms.Length - 2
        ' For -0.5 the text "-0.500" gives sign 13 and the digits "0500". The last byte becomes
        ' 0x0D and this loop writes 0x50 into byte 2.
        Do While v_pbt_cvli > 0 And v_pbt_i >= 0
            Dim v_pbt_t As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))
            v_pbt_cvla = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli - 1))
            pvFieldsIntern._pauPercentBytes(v_pbt_i) = CByte(v_pbt_t + (v_pbt_cvla * 16))
            v_pbt_i = v_pbt_i - 1
            v_pbt_cvli = v_pbt_cvli - 2
        Loop
        ' In the -0.5 case the leading 0 lands in byte 1, and byte 0 is zeroed next, giving 00 00
        ' 50 0D. DBtoStruct turns this back into "0000.500", which is negated to -0.5.
        If v_pbt_cvli >= 0 AndAlso v_pbt_i >= 0 Then
            pvFieldsIntern._pauPercentBytes(v_pbt_i) = CByte((Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))))
            v_pbt_i = v_pbt_i - 1
        End If
        While v_pbt_i >= 0
            pvFieldsIntern._pauPercentBytes(v_pbt_i) = 0
            v_pbt_i = v_pbt_i - 1
        End While
        pvFieldsIntern.z_061_prboxpaumwkz_nullable = 0
        ' Only the last digit survives the steps below, so 12 is saved as 0x2C and reads back as
        ' 2.
        v_pbt_cms = pvFields.PauMwstCode.ToString("F0")
        If v_pbt_cms.Chars(0) = "-"c Then
            v_pbt_sg = 13
        Else
            v_pbt_sg = 12
        End If
        v_pbt_cvli = v_pbt_cms.Length - 1
        Do While v_pbt_cvli >= 0
            If Cmmn_IsDigit(v_pbt_cms.Chars(v_pbt_cvli)) = False Then
                v_pbt_cms = v_pbt_cms.Remove(v_pbt_cvli, 1)
            End If
            v_pbt_cvli = v_pbt_cvli - 1
        Loop
        ' For this one-byte column only the last digit and the sign are stored, so 7 becomes the
        ' byte 0x7C.
        v_pbt_i = -1                             ' first byte
        v_pbt_n = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cms.Length - 1))
        pvFieldsIntern._pauMwstCodeBytes(0) = CByte(v_pbt_sg + (v_pbt_n * 16))
        v_pbt_cvli = v_pbt_cms.Length - 2
        ' The pair loop, the odd-digit step and the zero fill below all need v_pbt_i to be 0 or
        ' more. Starting from -1, none of them runs, and byte 0 keeps just the value written
        ' above.
        Do While v_pbt_cvli > 0 And v_pbt_i > 0
            Dim v_pbt_t As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))
            v_pbt_cvla = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli - 1))
            pvFieldsIntern._pauMwstCodeBytes(v_pbt_i) = CByte(v_pbt_t + (v_pbt_cvla * 16))
            v_pbt_i = v_pbt_i - 1
            v_pbt_cvli = v_pbt_cvli - 2
        Loop
        If v_pbt_cvli >= 0 AndAlso v_pbt_i >= 0 Then
            pvFieldsIntern._pauMwstCodeBytes(v_pbt_i) = CByte((Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))))
            v_pbt_i = v_pbt_i - 1
        End If
        While v_pbt_i >= 0
            pvFieldsIntern._pauMwstCodeBytes(v_pbt_i) = 0
            v_pbt_i = v_pbt_i - 1
        End While
        pvFieldsIntern.z_063_prboxpaumwpr_nullable = 0
        ' Two decimals: 19 becomes "19.00", then the digits "1900", stored as 01 90 0C.
        v_pbt_cms = pvFields.PauMwstRate.ToString("F2")
        If v_pbt_cms.Chars(0) = "-"c Then
            v_pbt_sg = 13
        Else
            v_pbt_sg = 12
        End If
        v_pbt_cvli = v_pbt_cms.Length - 1
        Do While v_pbt_cvli >= 0
            If Cmmn_IsDigit(v_pbt_cms.Chars(v_pbt_cvli)) = False Then
                v_pbt_cms = v_pbt_cms.Remove(v_pbt_cvli, 1)
            End If
            v_pbt_cvli = v_pbt_cvli - 1
        Loop
        ' Pairs start at byte 1, so five digits fit together with the last byte. For 19.5 the
        ' digits "1950" give 0x0C in the last byte and 0x95 in byte 1, and the lone 1 goes into
        ' byte 0, giving 01 95 0C.
        v_pbt_i = 1                             ' first byte
        v_pbt_n = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cms.Length - 1))
        pvFieldsIntern._pauMwstRateBytes(2) = CByte(v_pbt_sg + (v_pbt_n * 16))
        v_pbt_cvli = v_pbt_cms.Length - 2
        ' 1000 gives "1000.00", which is six digits. The leading 1 finds no byte left, so the
        ' bytes are 00 00 0C and the value reads back as 0.
        Do While v_pbt_cvli > 0 And v_pbt_i >= 0
            Dim v_pbt_t As Integer = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))
            v_pbt_cvla = Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli - 1))
            pvFieldsIntern._pauMwstRateBytes(v_pbt_i) = CByte(v_pbt_t + (v_pbt_cvla * 16))
            v_pbt_i = v_pbt_i - 1
            v_pbt_cvli = v_pbt_cvli - 2
        Loop
        If v_pbt_cvli >= 0 AndAlso v_pbt_i >= 0 Then
            pvFieldsIntern._pauMwstRateBytes(v_pbt_i) = CByte((Cmmn_ChrToInt(v_pbt_cms.Chars(v_pbt_cvli))))
            v_pbt_i = v_pbt_i - 1
        End If
        While v_pbt_i >= 0
            pvFieldsIntern._pauMwstRateBytes(v_pbt_i) = 0
            v_pbt_i = v_pbt_i - 1
        End While
        ' This copies the finished structure into the caller's buffer. It must come after every
        ' field above has been set, because the buffer receives only what the structure holds at
        ' this point.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Opens DataPath as operation 0, sending the name as ANSI bytes. The zero written at v_pb_fnl
    ''' - 2 overwrites the appended character, so the name ends right after pvDataPath.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
        Dim v_pbtstr As String = pvDataPath & Cmmn_GetChar(32)
        Dim pDataFileName As IntPtr
        ' For a path of 20 ANSI bytes the string with its appended character is 21 bytes, so
        ' v_pb_fnl is 22. Then 21 bytes are copied and byte 20 is set to 0.
        Dim v_pb_fnl As Int16 = CType(System.Text.Encoding.Default.GetByteCount(v_pbtstr) + 1, Int16)
        ' The file name buffer is unmanaged memory and is released once the call returns, whatever
        ' the status.
        pDataFileName = Marshal.AllocHGlobal(CType(v_pb_fnl, Integer))
        Dim pOwnerName As IntPtr
        Dim v_pb_onl As Int16
        ' An owner name made only of spaces counts as none, and a null pointer with length 0 is
        ' sent. Otherwise a zero-terminated copy is sent; a length above 0 marks that allocation,
        ' so only then is it freed after the call.
        If pvOwnerName.Trim.Length = 0 Then
            v_pb_onl = 0
            pOwnerName = IntPtr.Zero
        Else
            ' The length counts the characters plus one for the terminating zero. For "abc" it is
            ' 4: three bytes are copied and a zero is written at index 3.
            v_pb_onl = CType(pvOwnerName.Length + 1, Int16)
            pOwnerName = Marshal.AllocHGlobal(CType(v_pb_onl, Integer))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, v_pb_onl - 1)
            Cmmn_WriteByte(pOwnerName, v_pb_onl - 1, CType(0, Byte))
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(v_pbtstr), 0, pDataFileName, v_pb_fnl - 1)
        Cmmn_WriteByte(pDataFileName, v_pb_fnl - 2, CType(0, Byte))
        ' The file name travels in the key buffer slot with 255 as its length, and the open mode
        ' goes in the key number slot.
        btrOpen = BTRCALLID(0, pvPB, pOwnerName, v_pb_onl, pDataFileName, 255, CShort(Mode), ClientId)
        ' The owner buffer exists only when v_pb_onl is above 0, so this test frees exactly what
        ' the branch above allocated.
        If v_pb_onl > 0 Then Marshal.FreeHGlobal(pOwnerName)
        Marshal.FreeHGlobal(pDataFileName)
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL, which takes no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim v_pbtstr As String = pvDataPath & Cmmn_GetChar(32)
        Dim pDataFileName As IntPtr
        Dim v_pb_fnl As Int16 = CType(System.Text.Encoding.Default.GetByteCount(v_pbtstr) + 1, Int16)
        pDataFileName = Marshal.AllocHGlobal(CType(v_pb_fnl, Integer))
        Dim pOwnerName As IntPtr
        Dim v_pb_onl As Int16
        If pvOwnerName.Trim.Length = 0 Then
            v_pb_onl = 0
            pOwnerName = IntPtr.Zero
        Else
            v_pb_onl = CType(pvOwnerName.Length + 1, Int16)
            pOwnerName = Marshal.AllocHGlobal(CType(v_pb_onl, Integer))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, v_pb_onl - 1)
            Cmmn_WriteByte(pOwnerName, v_pb_onl - 1, CType(0, Byte))
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(v_pbtstr), 0, pDataFileName, v_pb_fnl - 1)
        Cmmn_WriteByte(pDataFileName, v_pb_fnl - 2, CType(0, Byte))
        btrOpen = BTRCALL(0, pvPB, pOwnerName, v_pb_onl, pDataFileName, 255, CShort(Mode))
        If v_pb_onl > 0 Then Marshal.FreeHGlobal(pOwnerName)
        Marshal.FreeHGlobal(pDataFileName)
    End Function
    ''' <summary>
    ''' Operation 1 on the position block, with no data or key buffer. After a successful close,
    ''' other operations on this instance need btrOpen again.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Int16
        btrClose = BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same close, without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        btrClose = BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Packs pvFields and inserts it as operation 2. KBtoVar runs only on status 0 and only for a
    ''' key number of 0 or above, so with NoCurrencyChange the Keys object keeps its old values.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        ' 67 matches the structure Size. Both buffers are unmanaged memory and are freed after the
        ' call.
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        ' The key buffer is not filled before the call. On success the engine returns the new
        ' record's key in it, and KBtoVar copies that key back.
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' StructtoDB has to run before the call, because the engine reads the record from this
        ' buffer.
        StructtoDB(pDatenBuffer)
        btrInsert = BTRCALLID(2, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso (btrInsert = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same insert, without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        StructtoDB(pDatenBuffer)
        btrInsert = BTRCALL(2, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso (btrInsert = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Operation 3 rewrites the record the position block currently stands on, so a successful read
    ''' or insert on this instance must come first. The buffer is packed from pvFields just as for
    ''' an insert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        StructtoDB(pDatenBuffer)
        btrUpdate = BTRCALLID(3, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' As with insert, a negative key number skips KBtoVar.
        If Key_nr >= 0 AndAlso (btrUpdate = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        StructtoDB(pDatenBuffer)
        btrUpdate = BTRCALL(3, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso (btrUpdate = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Operation 4 deletes the record the position block stands on. No buffers are sent, so
    ''' pvFields and Keys still hold the deleted record's values afterwards.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Int16
        btrDelete = BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Overloads without Lock_Bias pass NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends operation 5 plus the lock bias, so Single_No_Wait_Record_Lock gives 205. VartoKB runs
    ''' before the call; pvFields and Keys change only on status 0, and otherwise they keep the
    ''' previous record.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' VartoKB fills the key buffer before the call, because Get Equal searches for the value
        ' placed there.
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetEqual = BTRCALLID(CShort(Lock_Bias) + 5, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' On a nonzero status neither the record nor Keys changes, so callers must check the
        ' returned status before trusting Fields.
        If btrGetEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same lookup, without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetEqual = BTRCALL(CShort(Lock_Bias) + 5, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Operation 6 plus the lock bias. VartoKB fills a fresh key buffer before each call and
    ''' KBtoVar takes the key back on success. Repeated calls with the same key number move through
    ''' the file in key order from the current record.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetNext = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same step, without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetNext = BTRCALL(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetNext = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' The lock defaults to NoRecordLock, so the plain operation code 6 is sent.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' This variant walks the file with a key buffer the caller keeps. When KeyBuffer is zero, a
    ''' buffer of pbKBL bytes is allocated, seeded by VartoKB and handed back through the ByRef
    ''' parameter. This method never frees it, so the caller must release it with
    ''' Marshal.FreeHGlobal after the last step. Keys is not updated here; the engine's key stays in
    ''' that buffer for the next call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        ' On the first call a new buffer is seeded and handed back. Later calls pass the same
        ' pointer, so the engine sees the key it left there the last time.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetNext = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        Else
            ' The caller's buffer is passed through untouched, and on success only pvFields
            ' changes.
            btrGetNext = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        End If
        ' Only the data buffer is freed here; KeyBuffer stays with the caller.
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same caller-held key buffer handling, without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetNext = BTRCALL(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        Else
            btrGetNext = BTRCALL(CShort(Lock_Bias) + 6, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 is the backward counterpart of btrGetNext, with the same buffer handling and the
    ''' same update of pvFields and Keys on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetPrevious = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same step backwards, without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetPrevious = BTRCALL(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetPrevious = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' This follows the same key buffer contract as the btrGetNext overload that takes KeyBuffer. A
    ''' zero pointer gets a newly allocated, seeded buffer that is handed back, and the caller frees
    ''' it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetPrevious = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        Else
            btrGetPrevious = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        End If
        ' Only the data buffer is released; the key buffer remains the caller's to free.
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetPrevious = BTRCALL(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        Else
            btrGetPrevious = BTRCALL(CShort(Lock_Bias) + 7, pvPB, pDatenBuffer, v_pb_dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(pDatenBuffer, v_pb_dbl)
            End If
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 finds the first record whose key is greater than the value VartoKB placed in the
    ''' key buffer. On success KBtoVar takes the found key back.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetGreater = BTRCALLID(CShort(Lock_Bias) + 8, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same search, without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetGreater = BTRCALL(CShort(Lock_Bias) + 8, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetGreater = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 works like Get Greater but also matches an equal key.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetGreaterThanOrEqual = BTRCALLID(CShort(Lock_Bias) + 9, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetGreaterThanOrEqual = BTRCALL(CShort(Lock_Bias) + 9, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 finds the nearest record whose key is smaller than the search value.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetLessThan = BTRCALLID(CShort(Lock_Bias) + 10, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetLessThan = BTRCALL(CShort(Lock_Bias) + 10, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLessThan = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 finds the nearest record whose key is smaller than or equal to the search
    ''' value.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetLessThanOrEqual = BTRCALLID(CShort(Lock_Bias) + 11, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrGetLessThanOrEqual = BTRCALL(CShort(Lock_Bias) + 11, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' There is no VartoKB call here because Get First takes no search key. The key buffer only
    ''' receives the key of the record found.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetFirst = BTRCALLID(CShort(Lock_Bias) + 12, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetFirst = BTRCALL(CShort(Lock_Bias) + 12, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetFirst = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 works like btrGetFirst and sends no search key. The key buffer receives the key
    ''' of the last record in the chosen key order.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetLast = BTRCALLID(CShort(Lock_Bias) + 13, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetLast = BTRCALL(CShort(Lock_Bias) + 13, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLast = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Runs operation 15 with key number -1. The StatInfo fields are read from fixed offsets 0, 2,
    ''' 4, 5 and 6 of the returned buffer and keep their old values when the status is not 0. Only a
    ''' variant without ClientId exists.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        ' The data buffer is the size of a record. The values read below occupy only bytes 0
        ' through 9.
        Dim v_pb_dbl As Int16 = 67 ' buffer length
        Dim pDataBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' -1 goes in the key number slot. The key buffer is allocated, but nothing is read back
        ' from it.
        btrGetStat = BTRCALL(15, pvPB, pDataBuffer, v_pb_dbl, pKeyBuffer, pbKBL, -1)
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pDataBuffer, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pDataBuffer, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pDataBuffer, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pDataBuffer, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pDataBuffer, 6)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
    End Function
    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string in operation 17, without a position
    ''' block.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
        ' The buffer is one byte longer than the encoded directory so it can hold the terminating
        ' zero. "d:\data" is 7 bytes, so 8 are allocated and byte 7 is set to 0.
        Dim pDirectory As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' Nothing goes in the position block slot and the key length is zero, because operation 17
        ' takes only the directory, passed in the key buffer slot.
        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pDirectory, 0, 0, ClientId)
        Marshal.FreeHGlobal(pDirectory)
    End Function
    Public Overridable Function btrSetDirectory() As Int16
        Dim pDirectory As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pDirectory, 0, 0)
        Marshal.FreeHGlobal(pDirectory)
    End Function
    ''' <summary>
    ''' Disk_Drive_nr goes in the key number slot, and pvDirectory is replaced only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId As Byte()) As Int16
        ' The pbKBL bytes receive the directory, and PtrToStringAnsi reads up to the first zero
        ' byte.
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pKeyBuffer, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pKeyBuffer)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, pKeyBuffer, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pKeyBuffer)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
    End Function
    ''' <summary>
    ''' Position must point to at least 4 bytes owned by the caller, because the engine writes the
    ''' 4-byte position there.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
        ' Position is sent as the data buffer with length 4, and the pointer itself is not
        ' reassigned here.
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The data buffer works both ways: its first 4 bytes carry the position copied from Position,
    ''' and the engine then overwrites them with the record. The key buffer receives the key.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' The 4 bytes at Position are copied to the start of the data buffer, so Position must
        ' point to a value saved from btrGetPosition.
        Cmmn_WriteInt32(pDatenBuffer, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALLID(CShort(Lock_Bias) + 23, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' On success only pvFields is updated. Keys is not, even though the key buffer receives
        ' the key.
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' Same position copy, without a client id.
        Cmmn_WriteInt32(pDatenBuffer, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALL(CShort(Lock_Bias) + 23, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step operations pass no key buffer, so Keys is not touched, only pvFields on status 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        ' Operation 24 moves to the next record in physical order. The key number is 0 and no key
        ' buffer is passed.
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepNext = BTRCALLID(CShort(Lock_Bias) + 24, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepNext = BTRCALL(CShort(Lock_Bias) + 24, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' With a zero Position no data length is sent; otherwise 4 bytes are sent from it. UnlockKey
    ''' travels in the key number slot, and with -1 the lock to release is named by Position.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        Dim v_pb_pnl As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            v_pb_pnl = 0
        Else
            v_pb_pnl = 4
        End If
        ' The unlock mode goes in the key number slot and no key buffer is sent, so Keys and
        ' pvFields are untouched.
        btrUnlock = BTRCALLID(27, pvPB, Position, v_pb_pnl, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim v_pb_pnl As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            v_pb_pnl = 0
        Else
            v_pb_pnl = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, v_pb_pnl, IntPtr.Zero, 0, CShort(UnlockKey))
    End Function
    ''' <summary>
    ''' Operation 30 removes the owner name from the open file, and no buffers are sent.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 goes to the first record in physical order. Like the other steps it passes no
    ''' key buffer, so Keys keeps its previous values.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepFirst = BTRCALLID(CShort(Lock_Bias) + 33, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepFirst = BTRCALL(CShort(Lock_Bias) + 33, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 goes to the last record in physical order and fills only pvFields on success.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepLast = BTRCALLID(CShort(Lock_Bias) + 34, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepLast = BTRCALL(CShort(Lock_Bias) + 34, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 steps back one record in physical order from the current position.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepPrevious = BTRCALLID(CShort(Lock_Bias) + 35, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        btrStepPrevious = BTRCALL(CShort(Lock_Bias) + 35, pvPB, pDatenBuffer, v_pb_dbl, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' The buffer for operation 40 has 2 bytes for the count plus 69 per record, which covers a
    ''' 2-byte length and the 67-byte record. Three records give 69 * 3 + 2 = 209 bytes. CShort
    ''' overflows from 475 records upward (69 * 475 + 2 = 32777), so a batch must stay at 474
    ''' records or fewer. Fields_ext must not be Nothing, since its Length is read here.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        ' An empty Fields_ext array gives 69 * 0 + 2 = 2, a buffer with room for the count alone.
        Dim v_pb_dbl As Int16 = CShort(69 * pvFieldsExtr.Length + 2)
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' VartoDB_ext fills the buffer from Fields_ext before the call. The engine then reports
        ' the number of inserted records in the buffer's first 2 bytes.
        VartoDB_ext(pDatenBuffer)
        btrInsertExtended = BTRCALLID(40, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' As with btrInsert, a negative key number leaves Keys unchanged.
        If Key_nr >= 0 AndAlso (btrInsertExtended = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        ' AmountInserted is taken from the first 2 bytes whatever the returned status.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDatenBuffer, 0)
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    ''' <summary>
    ''' Same batch insert, without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim v_pb_dbl As Int16 = CShort(69 * pvFieldsExtr.Length + 2)
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoDB_ext(pDatenBuffer)
        btrInsertExtended = BTRCALL(40, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso (btrInsertExtended = 0) Then
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDatenBuffer, 0)
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId As Byte()) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Percentage goes in the first 2 bytes of the data buffer, which the returned record then
    ''' overwrites. Btrieve counts it in hundredths of a percent, from 0 to 10000, so 5000 means
    ''' halfway.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' The 2-byte Percentage is written at offset 0 before the call; the remaining 65 bytes are
        ' not set.
        Cmmn_WriteInt16(pDatenBuffer, 0, Percentage)
        btrGetByPercentage = BTRCALLID(CShort(Lock_Bias) + 44, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' Keys is not updated here, even on success.
        If btrGetByPercentage = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim v_pb_dbl As Int16 = 67
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Cmmn_WriteInt16(pDatenBuffer, 0, Percentage)
        btrGetByPercentage = BTRCALL(CShort(Lock_Bias) + 44, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetByPercentage = 0 Then
            DBtoStruct(pDatenBuffer, v_pb_dbl)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function

    ''' <summary>
    ''' The 4-byte data buffer receives the position of the key set by VartoKB as a percentage, in
    ''' the same unit as btrGetByPercentage. Percentage changes only on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
        ' Only 4 bytes are needed because the engine returns just the percentage, which is read
        ' from the first 2 of them.
        Dim v_pb_dbl As Int16 = 4
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' VartoKB places the key to locate, and the result tells where that key falls among all
        ' keys of Key_nr.
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrFindPercentage = BTRCALLID(45, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pDatenBuffer, 0)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim v_pb_dbl As Int16 = 4
        Dim pDatenBuffer As IntPtr = Marshal.AllocHGlobal(CType(v_pb_dbl, Integer))
        Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrFindPercentage = BTRCALL(45, pvPB, pDatenBuffer, v_pb_dbl, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pDatenBuffer, 0)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDatenBuffer)
    End Function

    ''' <summary>
    ''' btrUnlock passes this value in the key number slot.
    ''' </summary>
    Public Enum Unlock
        ''' <summary>
        ''' 0 releases a single-record lock. -1 releases one record of a multiple-record lock,
        ''' located by Position. -2 releases every multiple-record lock of this position block.
        ''' </summary>
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' The lock value is added to the operation code of reads and steps, so btrStepNext with
    ''' Multiple_Wait_Record_Lock sends 24 + 300 = 324.
    ''' </summary>
    Public Enum RecordLocks
        ''' <summary>
        ''' Adding 0 leaves the operation code unchanged, so the overloads without Lock_Bias send
        ''' the plain code.
        ''' </summary>
        NoRecordLock = 0
        ''' <summary>
        ''' Wait and No_Wait differ by 100, so for Get Equal they give 5 + 100 = 105 and 5 + 200 =
        ''' 205.
        ''' </summary>
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
End Class
