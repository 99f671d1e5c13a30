' Wraps one data file of 67-byte records behind typed properties: column values live in a
' FieldsClass, and the btr methods build unmanaged data and key buffers and call
' lybtrcom.Func.BTRCALL, or BTRCALLID when a client id is given, with an operation code. Writes
' first run StructtoDB, which packs the FieldsClass values into the FieldsClass_priv byte image as
' packed decimals with a sign nibble. Reads that return status 0 run DBtoStruct, which unpacks the
' image back into FieldsClass. Keyed reads fill the key buffer with VartoKB before the call and,
' for most of them, read it back with KBtoVar afterwards. The same 128-byte pvPB is passed to
' every operation except the two directory ones, so one instance stands for one file: btrOpen has
' to succeed before those calls and btrClose ends the session.
Partial Public Class BtrieveTable20
    ''' <summary>
    ''' The default path and untrimmed strings are kept. initi has to run in every constructor
    ''' because the byte arrays inside FieldsClass_priv start as Nothing, and StructtoDB writes into
    ''' them by index.
    ''' </summary>
    Public Sub New()
        Me.pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Like the default constructor, but also sets whether DBtoStruct strips the padding from the
    ''' guid text when a record is loaded.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Field initializers have already run at this point, so pvDataPath still holds the default
    ''' path. Only that path's file name is kept, and it is placed under the given directory: a
    ''' DataPath of C:\Data gives C:\Data\ followed by the default file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        Me.pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(Me.pvDataPath))
        Me.pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' The directory is combined the same way as in the DataPath constructor, and the trim option
    ''' is set before initi sizes the packed arrays.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        Me.pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(Me.pvDataPath))
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
#Region "PUBLICENUMS"
    ''' <summary>
    ''' Mode values travel unchanged in the key-number argument of operation 0 in btrOpen. Normal is
    ''' zero and the other modes are negative codes.
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' Key number sent with keyed operations. NoCurrencyChange (-1) is below PrimaryKey (0), so
    ''' btrInsert, btrUpdate and btrInsertExtended use that comparison to skip reading the key
    ''' buffer back.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0

        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' A lock bias is added to the operation code instead of being passed on its own. btrGetEqual
    ''' with Single_No_Wait_Record_Lock sends 5 + 200 = 205, and btrStepNext with
    ''' Multiple_Wait_Record_Lock sends 24 + 300 = 324. NoRecordLock adds nothing, so the plain code
    ''' goes out.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed as the key number of operation 27 in btrUnlock to choose which held locks are
    ''' released.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#End Region

#Region "PUBLICCLASSES"
    ''' <summary>
    ''' Container for key segment values, exposed through the Keys property, which can replace the
    ''' whole object.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' Created with the instance, so idx00_key0 is not Nothing unless a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Private idx00_key0_priv As New KeyZeroSegments
        Public Property idx00_key0() As KeyZeroSegments
            Set(ByVal value As KeyZeroSegments)
                Me.idx00_key0_priv = value
            End Set
            Get
                Return Me.idx00_key0_priv
            End Get
        End Property

        ''' <summary>
        ''' Two segments of key 0, a string and a decimal. They start as the empty string and zero
        ''' and are plain get/set wrappers around their private fields.
        ''' </summary>
        Public Class KeyZeroSegments
            Public Property KeyGuid() As String
                Get
                    Return Me.sgm00_rpxguid_priv
                End Get
                Set(ByVal value As String)
                    Me.sgm00_rpxguid_priv = value
                End Set
            End Property
            Private sgm00_rpxguid_priv As String = String.Empty
            Public Property KeyLineNumber() As Decimal
                Get
                    Return Me.sgm01_rpxzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm01_rpxzeilennr_priv = value
                End Set
            End Property
            Private sgm01_rpxzeilennr_priv As Decimal = Convert.ToDecimal(0)

        End Class
    End Class

    ''' <summary>
    ''' Managed copy of one record's six column values. Every setter compares the new value with the
    ''' stored one and raises PropertyChanged only on a real change, so when DBtoStruct reloads an
    ''' identical record no events fire.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Public Property fldrpxguid() As String
            Set(ByVal value As String)
                ' VB string equality treats Nothing and the empty string as equal. Assigning
                ' Nothing while the value is empty therefore neither stores Nothing nor raises the
                ' event, and the value stays an empty string.
                If Not Me.fldrpxguid_priv = value Then
                    Me.fldrpxguid_priv = value
                    Me.OnPropertyChanged("fldrpxguid")
                End If
            End Set
            Get
                Return Me.fldrpxguid_priv
            End Get
        End Property
        Private fldrpxguid_priv As String = String.Empty
        Public Property fldrpxzeilennr() As Decimal
            Set(ByVal value As Decimal)
                ' Decimal equality ignores scale, so assigning 1.00 over 1.0 counts as no change:
                ' no event fires and the stored value keeps its old scale.
                If Not Me.fldrpxzeilennr_priv = value Then
                    Me.fldrpxzeilennr_priv = value
                    Me.OnPropertyChanged("fldrpxzeilennr")
                End If
            End Set
            Get
                Return Me.fldrpxzeilennr_priv
            End Get
        End Property
        Private fldrpxzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldrpxpauwgnr() As Decimal
            Set(ByVal value As Decimal)
                If Not Me.fldrpxpauwgnr_priv = value Then
                    Me.fldrpxpauwgnr_priv = value
                    Me.OnPropertyChanged("fldrpxpauwgnr")
                End If
            End Set
            Get
                Return Me.fldrpxpauwgnr_priv
            End Get
        End Property
        Private fldrpxpauwgnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldrpxpauprozent() As Decimal
            Set(ByVal value As Decimal)
                If Not Me.fldrpxpauprozent_priv = value Then
                    Me.fldrpxpauprozent_priv = value
                    Me.OnPropertyChanged("fldrpxpauprozent")
                End If
            End Set
            Get
                Return Me.fldrpxpauprozent_priv
            End Get
        End Property
        Private fldrpxpauprozent_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldrpxpaumwkz() As Decimal
            Set(ByVal value As Decimal)
                If Not Me.fldrpxpaumwkz_priv = value Then
                    Me.fldrpxpaumwkz_priv = value
                    Me.OnPropertyChanged("fldrpxpaumwkz")
                End If
            End Set
            Get
                Return Me.fldrpxpaumwkz_priv
            End Get
        End Property
        Private fldrpxpaumwkz_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldrpxpaumwpr() As Decimal
            Set(ByVal value As Decimal)
                If Not Me.fldrpxpaumwpr_priv = value Then
                    Me.fldrpxpaumwpr_priv = value
                    Me.OnPropertyChanged("fldrpxpaumwpr")
                End If
            End Set
            Get
                Return Me.fldrpxpaumwpr_priv
            End Get
        End Property
        Private fldrpxpaumwpr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' The event is raised synchronously on the thread of the setter. Protected Friend lets
        ''' other code in the same assembly announce a change by property name without touching a
        ''' value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region

#Region "PROPERTIES"
    ''' <summary>
    ''' Forwards to the current Fields object, so a change here raises that object's
    ''' PropertyChanged. StructtoDB pads the value with spaces to 50 characters when a record is
    ''' written.
    ''' </summary>
    Public Property Guid() As String
        Get
            Return Me.pvFields.fldrpxguid
        End Get
        Set(ByVal value As String)
            Me.pvFields.fldrpxguid = value
        End Set
    End Property
    ''' <summary>
    ''' StructtoDB packs this into three bytes as a whole number, so fractions are rounded away and
    ''' only the lowest five digits are stored: 123456 is written as 23456.
    ''' </summary>
    Public Property LineNumber() As Decimal
        Get
            Return Me.pvFields.fldrpxzeilennr
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldrpxzeilennr = value
        End Set
    End Property
    ''' <summary>
    ''' Two packed bytes hold three digits plus the sign, so 1234 is written as bytes 23 4C and
    ''' comes back from DBtoStruct as 234.
    ''' </summary>
    Public Property PauNumber() As Decimal
        Get
            Return Me.pvFields.fldrpxpauwgnr
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldrpxpauwgnr = value
        End Set
    End Property
    ''' <summary>
    ''' Stored with exactly three decimals in four bytes, seven digits in all, so magnitudes up to
    ''' 9999.999 round-trip. Further decimals are rounded by the "F3" format in StructtoDB.
    ''' </summary>
    Public Property PauPercent() As Decimal
        Get
            Return Me.pvFields.fldrpxpauprozent
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldrpxpauprozent = value
        End Set
    End Property
    ''' <summary>
    ''' The packed field is a single byte: its high nibble is the only digit and its low nibble the
    ''' sign. Only 0 to 9 survive a round trip; 12 is written as 2*16+12 = 44 (hex 2C) and read back
    ''' as 2.
    ''' </summary>
    Public Property PauVatCode() As Decimal
        Get
            Return Me.pvFields.fldrpxpaumwkz
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldrpxpaumwkz = value
        End Set
    End Property
    ''' <summary>
    ''' Three packed bytes give five digits, two of them after the separator, so magnitudes up to
    ''' 999.99 round-trip.
    ''' </summary>
    Public Property PauVatPrice() As Decimal
        Get
            Return Me.pvFields.fldrpxpaumwpr
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldrpxpaumwpr = value
        End Set
    End Property
    ''' <summary>
    ''' Full file name that btrOpen reads when it builds the name buffer. No other operation uses
    ''' it, so changing it after a successful open does not affect the open file.
    ''' </summary>
    Public Property DataPath() As String
        Set(ByVal value As String)
            Me.pvDataPath = value
        End Set
        Get
            Return Me.pvDataPath
        End Get
    End Property
    ''' <summary>
    ''' Sent with operation 0 as the owner name. An empty or whitespace-only value makes btrOpen
    ''' pass a null owner buffer with length 0.
    ''' </summary>
    Public Property Owner() As String
        Set(ByVal value As String)
            Me.pvOwnerName = value
        End Set
        Get
            Return Me.pvOwnerName
        End Get
    End Property
    ''' <summary>
    ''' Input of btrSetDirectory, and overwritten by btrGetDirectory when that call returns 0.
    ''' </summary>
    Public Property Directory() As String
        Set(ByVal value As String)
            Me.pvDirectory = value
        End Set
        Get
            Return Me.pvDirectory
        End Get
    End Property
    Public Property Keys() As KeysStruct
        Set(ByVal value As KeysStruct)
            Me.pvKeys = value
        End Set
        Get
            Return Me.pvKeys
        End Get
    End Property
    ''' <summary>
    ''' Read only by DBtoStruct. It decides whether the space padding of the 50-character guid is
    ''' stripped when a record is loaded.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Set(ByVal value As Boolean)
            Me.pvTrimStrings = value
        End Set
        Get
            Return Me.pvTrimStrings
        End Get
    End Property
    ''' <summary>
    ''' Replacing the object moves every column property and all later reads and writes to the new
    ''' instance. Handlers attached to the old instance stop seeing changes.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Set(ByVal value As FieldsClass)
            Me.pvFields = value
        End Set
        Get
            Return Me.pvFields
        End Get
    End Property
    ''' <summary>
    ''' Source records for btrInsertExtended. It starts as Nothing and has to be set before that
    ''' call, because its Length sizes the buffer.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Set(ByVal value As FieldsClass())
            Me.pvFieldsExtr = value
        End Set
        Get
            Return Me.pvFieldsExtr
        End Get
    End Property
    ''' <summary>
    ''' Updated after each btrInsertExtended call with the count read from the first two bytes of
    ''' the returned buffer.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return Me.pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Filled by btrGetStat only when that call returns 0; otherwise it keeps the values of the
    ''' last successful call.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return Me.pvStatInfo
        End Get
    End Property
#End Region

#Region "PRIVATEMEMBERS"
    ''' <summary>
    ''' Position block of 128 bytes. It is shared by all file operations of this instance and passed
    ''' to each of them by the same array reference.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size of every unmanaged key buffer allocated by the read and write methods, and the
    ''' key-buffer length reported to the call.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr As IntPtr
    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    ''' <summary>
    ''' Default full path of the data file. The DataPath constructors keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\karpxsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Nothing until Fields_ext is assigned; btrInsertExtended reads its Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte image of one record: 67 bytes with no padding because of Pack 1. The guid takes offsets
    ''' 0-49 and the line number 50-52. Each later column has a null-indicator byte followed by its
    ''' packed value, at 53/54-55, 56/57-60, 61/62 and 63/64-66. The 67 here must match the record
    ''' length passed in every data call.
    ''' </summary>
    <Runtime.InteropServices.StructLayoutAttribute(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=67)> _
    Friend Structure FieldsClass_priv
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend RawGuid() As Char 'guid GUID(50) NOT NULL,
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend LineNumberBytes() As System.Byte 'zeilennr INTEGER(8) NOT NULL,
        ''' <summary>
        ''' StructtoDB writes 0 to each of these indicator bytes on every write, and DBtoStruct
        ''' never reads them.
        ''' </summary>
        Friend z_053_rpxpauwgnr_nullable As System.Byte 'nullable for rpxpauwgnr INTEGER(4),
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend PauNumberBytes() As System.Byte 'pauwgnr INTEGER(4),
        Friend z_056_rpxpauprozent_nullable As System.Byte 'nullable for rpxpauprozent DECIMAL(8, 3),
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend PauPercentBytes() As System.Byte 'pauprozent DECIMAL(8, 3),
        Friend z_061_rpxpaumwkz_nullable As System.Byte 'nullable for rpxpaumwkz INTEGER(2),
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend PauVatCodeBytes() As System.Byte 'paumwkz INTEGER(2),
        Friend z_063_rpxpaumwpr_nullable As System.Byte 'nullable for rpxpaumwpr DECIMAL(6, 2),
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend PauVatPriceBytes() As System.Byte 'paumwpr DECIMAL(6, 2),

        ''' <summary>
        ''' Sizes each packed array to its byte count, 3, 2, 4, 1 and 3, so StructtoDB can write
        ''' into them by index. RawGuid is not sized here because StructtoDB assigns it a whole new
        ''' array.
        ''' </summary>
        Friend Sub initi()
            ReDim Me.LineNumberBytes(2)
            ReDim Me.PauNumberBytes(1)
            ReDim Me.PauPercentBytes(3)
            ReDim Me.PauVatCodeBytes(0)
            ReDim Me.PauVatPriceBytes(2)
        End Sub
    End Structure
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo
    ''' <summary>
    ''' Working copy shared by StructtoDB and DBtoStruct. DBtoStruct replaces it entirely with the
    ''' marshaled structure, whose arrays already have their fixed lengths.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
#End Region

#Region "PRIVATEMETHODS"
    ''' <summary>
    ''' Turns the 67 bytes at pPtr1 into pvFields values. Each packed field is read from its sign
    ''' byte towards byte 0, and every nibble is inserted at the front of a string so the most
    ''' significant digit ends up first. The digit string is parsed, and a sign nibble of 13 negates
    ''' the result. Assignments go through the FieldsClass properties, so changed columns raise
    ''' PropertyChanged.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Me.pvFieldsIntern = CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim byteValue, i As Integer
        Dim digits As System.Text.StringBuilder
        Dim digit As Integer
        ' New String(RawGuid) always yields 50 characters, padding included. Trim strips spaces at
        ' both ends, so with TrimStrings on, a short guid comes back at its own length.
        If Me.pvTrimStrings Then
            Me.pvFields.fldrpxguid = New String(Me.pvFieldsIntern.RawGuid).Trim
        Else
            Me.pvFields.fldrpxguid = New String(Me.pvFieldsIntern.RawGuid)
        End If

        ' Five line-number digits: the high nibble of byte 2 is the units digit, then bytes 1 and
        ' 0 each add their low and then their high nibble at the front. Bytes 00 04 2C build "2",
        ' "42", "042", "0042" and "00042", which parses to 42; the C sign nibble keeps it
        ' positive.
        digits = New System.Text.StringBuilder(3)
        ' The value is masked with 240, so it is a multiple of 16 and dividing it by 16 as a
        ' Double is exact. CInt therefore yields exactly the high nibble.
        digit = CInt((Me.pvFieldsIntern.LineNumberBytes(2) And 240) / 16)
        digits.Insert(0, digit)
        For i = 2 To 3
            byteValue = Me.pvFieldsIntern.LineNumberBytes(3 - i)
            digit = byteValue And 15
            digits.Insert(0, digit)
            digit = CInt((byteValue And 240) / 16)
            digits.Insert(0, digit)
        Next
        ' A string made only of digits parses the same in every culture, and its leading zeros
        ' disappear in the Decimal.
        Me.pvFields.fldrpxzeilennr = Decimal.Parse(digits.ToString)
        digit = Me.pvFieldsIntern.LineNumberBytes(2) And 15
        ' Only 13 in the sign nibble negates the value. The 12 that StructtoDB writes, or any
        ' other nibble, leaves the number positive.
        If digit = 13 Then
            Me.pvFields.fldrpxzeilennr = Decimal.Negate(Me.pvFields.fldrpxzeilennr)
        End If

        ' Three digits from two bytes: the high nibble of byte 1, then both nibbles of byte 0.
        ' Bytes 23 4C build "4", "34" and "234".
        digits = New System.Text.StringBuilder(2)
        digit = CInt((Me.pvFieldsIntern.PauNumberBytes(1) And 240) / 16)
        digits.Insert(0, digit)
        For i = 2 To 2
            byteValue = Me.pvFieldsIntern.PauNumberBytes(2 - i)
            digit = byteValue And 15
            digits.Insert(0, digit)
            digit = CInt((byteValue And 240) / 16)
            digits.Insert(0, digit)
        Next
        Me.pvFields.fldrpxpauwgnr = Decimal.Parse(digits.ToString)
        digit = Me.pvFieldsIntern.PauNumberBytes(1) And 15
        If digit = 13 Then
            Me.pvFields.fldrpxpauwgnr = Decimal.Negate(Me.pvFields.fldrpxpauwgnr)
        End If

        ' Seven digits from four bytes, with the separator placed after the fourth digit so three
        ' decimals remain. Bytes 00 19 50 0C build "0019500", which becomes "0019.500" and parses
        ' to 19.5.
        digits = New System.Text.StringBuilder(4)
        digit = CInt((Me.pvFieldsIntern.PauPercentBytes(3) And 240) / 16)
        digits.Insert(0, digit)
        For i = 2 To 4
            byteValue = Me.pvFieldsIntern.PauPercentBytes(4 - i)
            digit = byteValue And 15
            digits.Insert(0, digit)
            digit = CInt((byteValue And 240) / 16)
            digits.Insert(0, digit)
        Next
        ' The separator is taken from the current culture, so Decimal.Parse, which also uses the
        ' current culture, reads it back as the decimal point.
        Me.pvFields.fldrpxpauprozent = Decimal.Parse(digits.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        digit = Me.pvFieldsIntern.PauPercentBytes(3) And 15
        If digit = 13 Then
            Me.pvFields.fldrpxpauprozent = Decimal.Negate(Me.pvFields.fldrpxpauprozent)
        End If

        ' A single byte gives a single digit, its high nibble. The loop from 2 to 1 never runs, so
        ' no further nibbles are read.
        digits = New System.Text.StringBuilder(1)
        digit = CInt((Me.pvFieldsIntern.PauVatCodeBytes(0) And 240) / 16)
        digits.Insert(0, digit)
        For i = 2 To 1
            byteValue = Me.pvFieldsIntern.PauVatCodeBytes(1 - i)
            digit = byteValue And 15
            digits.Insert(0, digit)
            digit = CInt((byteValue And 240) / 16)
            digits.Insert(0, digit)
        Next
        Me.pvFields.fldrpxpaumwkz = Decimal.Parse(digits.ToString)
        digit = Me.pvFieldsIntern.PauVatCodeBytes(0) And 15
        If digit = 13 Then
            Me.pvFields.fldrpxpaumwkz = Decimal.Negate(Me.pvFields.fldrpxpaumwkz)
        End If

        ' Five digits from three bytes with the separator after the third digit, giving two
        ' decimals. Bytes 00 75 0C build "00750", then "007.50", which parses to 7.5.
        digits = New System.Text.StringBuilder(3)
        digit = CInt((Me.pvFieldsIntern.PauVatPriceBytes(2) And 240) / 16)
        digits.Insert(0, digit)
        For i = 2 To 3
            byteValue = Me.pvFieldsIntern.PauVatPriceBytes(3 - i)
            digit = byteValue And 15
            digits.Insert(0, digit)
            digit = CInt((byteValue And 240) / 16)
            digits.Insert(0, digit)
        Next
        Me.pvFields.fldrpxpaumwpr = Decimal.Parse(digits.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        digit = Me.pvFieldsIntern.PauVatPriceBytes(2) And 15
        If digit = 13 Then
            Me.pvFields.fldrpxpaumwpr = Decimal.Negate(Me.pvFields.fldrpxpaumwpr)
        End If
    End Sub
    ''' <summary>
    ''' Builds the 67-byte record image at pPtr2 from pvFields; pPtr2 must point to at least 67
    ''' writable bytes. Each number is formatted with its column's decimals, stripped to its digits
    ''' and packed from the last byte backwards. The final digit goes into the high nibble of the
    ''' last byte next to the sign nibble, earlier digits go in pairs into the preceding bytes, and
    ''' a single leftover digit goes alone into a low nibble. Any bytes still in front are zeroed.
    ''' Digits that do not fit are dropped from the front without an error.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight fills a short guid with spaces up to the fixed 50 characters. DBtoStruct
        ' returns that padding unless TrimStrings is on.
        Me.pvFieldsIntern.RawGuid = Me.pvFields.fldrpxguid.PadRight(50).ToCharArray
        Dim position, index As Integer
        ' "F0" rounds to a whole number. Fixed-point format uses no group separators, so a minus
        ' sign is the only non-digit left to remove here.
        Dim text As String = Me.pvFields.fldrpxzeilennr.ToString("F0")
        Dim highDigit, lowDigit, signNibble As Integer
        ' The sign is decided before the minus is stripped: 13 for negative values, 12 for
        ' everything else, zero included.
        If text(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        ' The walk goes from the end so that removing a character does not shift the positions
        ' still to be checked. Every character that Cmmn_IsDigit rejects is removed before
        ' packing.
        For index = text.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(text(index)) Then
                text = text.Remove(index, 1)
            End If
        Next
        ' Starts at the byte just before the sign byte, which for the three-byte line number is
        ' byte 1.
        position = 1
        ' The units digit shares byte 2 with the sign nibble. For 42 the text is "42" and byte 2
        ' becomes 12 + 2*16 = 44 (hex 2C).
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(text.Length - 1))
        Me.pvFieldsIntern.LineNumberBytes(2) = CByte(signNibble + highDigit * 16)
        index = text.Length - 2
        ' Packs two digits per byte while at least two remain (index > 0) and a byte is still
        ' free, with the higher digit in the high nibble. For 123456 the loop writes 45 into byte
        ' 1 and 23 into byte 0, then stops at position -1, so the 1 is lost.
        Do While index > 0 And position >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index - 1))
            Me.pvFieldsIntern.LineNumberBytes(position) = CByte(lowDigit + highDigit * 16)
            position -= 1
            index -= 2
        Loop
        ' A leftover single digit goes alone into the low nibble of the next free byte; for 42,
        ' byte 1 becomes 4.
        If index >= 0 And position >= 0 Then
            Me.pvFieldsIntern.LineNumberBytes(position) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(text(index)))
            position -= 1
        End If
        ' Zeroes the bytes in front of the value so no digits from an earlier record remain. For
        ' 42, byte 0 becomes 0, giving 00 04 2C.
        For position = position To 0 Step -1
            Me.pvFieldsIntern.LineNumberBytes(position) = 0
        Next

        ' Set to 0 on every write, whatever the value, and ignored again by DBtoStruct on read.
        Me.pvFieldsIntern.z_053_rpxpauwgnr_nullable = 0
        text = Me.pvFields.fldrpxpauwgnr.ToString("F0")
        If text(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For index = text.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(text(index)) Then
                text = text.Remove(index, 1)
            End If
        Next
        ' Two bytes leave only byte 0 for digit pairs after the sign byte, so at most three digits
        ' are stored.
        position = 0
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(text.Length - 1))
        Me.pvFieldsIntern.PauNumberBytes(1) = CByte(signNibble + highDigit * 16)
        index = text.Length - 2
        Do While index > 0 And position >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index - 1))
            Me.pvFieldsIntern.PauNumberBytes(position) = CByte(lowDigit + highDigit * 16)
            position -= 1
            index -= 2
        Loop
        If index >= 0 And position >= 0 Then
            Me.pvFieldsIntern.PauNumberBytes(position) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(text(index)))
            position -= 1
        End If
        For position = position To 0 Step -1
            Me.pvFieldsIntern.PauNumberBytes(position) = 0
        Next

        Me.pvFieldsIntern.z_056_rpxpauprozent_nullable = 0
        ' "F3" fixes three decimals, so 19.5 becomes "19.500" and then "19500" once the separator
        ' is stripped. The fixed scale is what lets DBtoStruct put the separator back after the
        ' fourth of seven digits.
        text = Me.pvFields.fldrpxpauprozent.ToString("F3")
        If text(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For index = text.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(text(index)) Then
                text = text.Remove(index, 1)
            End If
        Next
        ' For 19500, byte 3 gets hex 0C (digit 0 and sign 12), the loop writes 50 into byte 2 and
        ' 19 into byte 1, and byte 0 is zeroed.
        position = 2
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(text.Length - 1))
        Me.pvFieldsIntern.PauPercentBytes(3) = CByte(signNibble + highDigit * 16)
        index = text.Length - 2
        Do While index > 0 And position >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index - 1))
            Me.pvFieldsIntern.PauPercentBytes(position) = CByte(lowDigit + highDigit * 16)
            position -= 1
            index -= 2
        Loop
        If index >= 0 And position >= 0 Then
            Me.pvFieldsIntern.PauPercentBytes(position) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(text(index)))
            position -= 1
        End If
        For position = position To 0 Step -1
            Me.pvFieldsIntern.PauPercentBytes(position) = 0
        Next

        Me.pvFieldsIntern.z_061_rpxpaumwkz_nullable = 0
        ' With "F0" this column is packed as a whole number, so any fraction is rounded away
        ' first.
        text = Me.pvFields.fldrpxpaumwkz.ToString("F0")
        If text(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For index = text.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(text(index)) Then
                text = text.Remove(index, 1)
            End If
        Next
        ' Position -1 means the single byte holds only the units digit and the sign. The pair
        ' loop, the leftover step and the zeroing loop all skip, so 12 is packed as 2*16+12 = 44.
        position = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(text.Length - 1))
        Me.pvFieldsIntern.PauVatCodeBytes(0) = CByte(signNibble + highDigit * 16)
        index = text.Length - 2
        Do While index > 0 And position >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index - 1))
            Me.pvFieldsIntern.PauVatCodeBytes(position) = CByte(lowDigit + highDigit * 16)
            position -= 1
            index -= 2
        Loop
        If index >= 0 And position >= 0 Then
            Me.pvFieldsIntern.PauVatCodeBytes(position) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(text(index)))
            position -= 1
        End If
        For position = position To 0 Step -1
            Me.pvFieldsIntern.PauVatCodeBytes(position) = 0
        Next

        Me.pvFieldsIntern.z_063_rpxpaumwpr_nullable = 0
        ' "F2" fixes two decimals: 7.5 becomes "7.50" and then "750", packed as 00 75 0C.
        text = Me.pvFields.fldrpxpaumwpr.ToString("F2")
        If text(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For index = text.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(text(index)) Then
                text = text.Remove(index, 1)
            End If
        Next
        ' Three bytes: byte 2 carries the last digit and the sign, and bytes 1 and 0 take up to
        ' four more digits.
        position = 1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(text.Length - 1))
        Me.pvFieldsIntern.PauVatPriceBytes(2) = CByte(signNibble + highDigit * 16)
        index = text.Length - 2
        Do While index > 0 And position >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(text(index - 1))
            Me.pvFieldsIntern.PauVatPriceBytes(position) = CByte(lowDigit + highDigit * 16)
            position -= 1
            index -= 2
        Loop
        If index >= 0 And position >= 0 Then
            Me.pvFieldsIntern.PauVatPriceBytes(position) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(text(index)))
            position -= 1
        End If
        For position = position To 0 Step -1
            Me.pvFieldsIntern.PauVatPriceBytes(position) = 0
        Next

        ' Copies the filled structure into the unmanaged memory at pPtr2. Only after this step do
        ' those bytes hold the record that the caller passes to the engine.
        Runtime.InteropServices.Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub
#End Region

    ''' <summary>
    ''' Opens DataPath with operation 0. The file name and an optional owner name are copied into
    ''' zero-terminated unmanaged buffers, the mode travels in the key-number argument, and both
    ''' buffers are freed after the call whatever the status. This overload sends the client id
    ''' through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' The appended character makes room for the terminator. The encoded name is copied whole
        ' and then its last byte, the appended character when that encodes to one byte, is
        ' overwritten with 0. A 10-byte path gives an 11-byte string, a 12-byte buffer and a 0 at
        ' offset 10.
        Dim strDBFN As String = Me.pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim dbfn As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(System.Text.Encoding.Default.GetByteCount(strDBFN) + 1, Integer))
        Dim negative As IntPtr
        Dim lng As Integer = System.Text.Encoding.Default.GetByteCount(strDBFN) + 1
        Dim lngUN As Short
        ' Whitespace-only owner names count as none: a null pointer and length 0 are passed. A
        ' non-blank name is copied without trimming.
        If Me.pvOwnerName.Trim.Length = 0 Then
            lngUN = 0
            negative = IntPtr.Zero
        Else
            ' The buffer size comes from the character count plus one terminator byte. A
            ' six-character name gets seven bytes, with six copied and a 0 written at offset 6.
            lngUN = Me.pvOwnerName.Length + 1
            negative = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(lngUN, Integer))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, negative, lngUN - 1)
            lybtrcom.Translate.Cmmn_WriteByte(negative, lngUN - 1, CType(0, Byte))
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(strDBFN), 0, dbfn, lng - 1)
        lybtrcom.Translate.Cmmn_WriteByte(dbfn, lng - 2, CType(0, Byte))
        ' The name buffer goes in the key-buffer slot with length 255 and the owner buffer in the
        ' data-buffer slot. The status is captured before anything is freed, so both buffers stay
        ' valid for the whole call.
        Dim i As Short = lybtrcom.Func.BTRCALLID(0, Me.pvPB, negative, lngUN, dbfn, 255, CType(Mode, Short), ClientId)
        ' The owner buffer exists only when lngUN > 0, which matches the branch that allocated it.
        If lngUN > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        Runtime.InteropServices.Marshal.FreeHGlobal(dbfn)
        Return i
    End Function
    ''' <summary>
    ''' Same buffer handling as the client-id overload, including the freeing; only the call goes
    ''' through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim strDBFN As String = Me.pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim dbfn As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(System.Text.Encoding.Default.GetByteCount(strDBFN) + 1, Integer))
        Dim negative As IntPtr
        Dim lng As Integer = System.Text.Encoding.Default.GetByteCount(strDBFN) + 1
        Dim lngUN As Short
        If Me.pvOwnerName.Trim.Length = 0 Then
            lngUN = 0
            negative = IntPtr.Zero
        Else
            lngUN = Me.pvOwnerName.Length + 1
            negative = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(lngUN, Integer))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, negative, lngUN - 1)
            lybtrcom.Translate.Cmmn_WriteByte(negative, lngUN - 1, CType(0, Byte))
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(strDBFN), 0, dbfn, lng - 1)
        lybtrcom.Translate.Cmmn_WriteByte(dbfn, lng - 2, CType(0, Byte))
        Dim i As Short = lybtrcom.Func.BTRCALL(0, Me.pvPB, negative, lngUN, dbfn, 255, CType(Mode, Short))
        If lngUN > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        Runtime.InteropServices.Marshal.FreeHGlobal(dbfn)
        Return i
    End Function
    ''' <summary>
    ''' Operation 1 sends only the position block, with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Return lybtrcom.Func.BTRCALLID(1, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function 'btrClose
    Public Overridable Function btrClose() As Short
        Return lybtrcom.Func.BTRCALL(1, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function 'btrClose
    ''' <summary>
    ''' Writes the current Fields as a new record. StructtoDB fills a 67-byte data buffer and
    ''' operation 2 inserts it. On status 0 with a real key number, KBtoVar reads the 255-byte key
    ''' buffer back. Both buffers are freed in Finally, so an exception in StructtoDB or the call
    ''' does not leak them.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            Me.StructtoDB(ptr1)
            Dim j As Short = lybtrcom.Func.BTRCALLID(2, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
            ' NoCurrencyChange (-1) fails the >= PrimaryKey test, so with it the key buffer is not
            ' read back even on success.
            If Key_nr >= KeyName.PrimaryKey AndAlso j = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
            Return j 'return result of insert operation
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as the client-id overload, with the call going through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            Me.StructtoDB(ptr1)
            Dim j As Short = lybtrcom.Func.BTRCALL(2, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
            If Key_nr >= KeyName.PrimaryKey AndAlso j = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
            Return j 'return result of insert operation
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as btrInsert with operation 3: the current Fields are packed, sent as the
    ''' replacement record, and the key is read back only on status 0 with a real key number.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            Me.StructtoDB(ptr1)
            Dim j As Short = lybtrcom.Func.BTRCALLID(3, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If Key_nr >= KeyName.PrimaryKey AndAlso j = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
            Return j
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        End Try
    End Function
    ''' <summary>
    ''' BTRCALL version of the update; buffers are freed in Finally as in the other overload.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            Me.StructtoDB(ptr1)
            Dim j As Short = lybtrcom.Func.BTRCALL(3, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
            If Key_nr >= KeyName.PrimaryKey AndAlso j = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
            Return j
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        End Try
    End Function
    ''' <summary>
    ''' Operation 4 passes only the position block, so it acts on the record that block currently
    ''' refers to.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Return lybtrcom.Func.BTRCALLID(4, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        Return lybtrcom.Func.BTRCALL(4, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock, which adds nothing to operation 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' VartoKB writes the key values for Key_nr into the key buffer, and operation 5 plus the lock
    ''' bias looks them up. On status 0 the record is unpacked into Fields and KBtoVar reads the key
    ''' buffer back. On a non-zero status Fields and keys are left as they were, and the status is
    ''' returned after both buffers are freed.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 5S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' BTRCALL version of the equal-key read with the same buffer steps.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 5S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' Operation 6 plus the lock bias. The key buffer is built fresh by VartoKB before each call
    ''' and read back by KBtoVar after a successful one, and the found record is unpacked into
    ''' Fields.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' BTRCALL version of the next-key read.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across repeated calls. If KeyBuffer is IntPtr.Zero, a
    ''' 255-byte buffer is allocated, filled by VartoKB and handed back through the ByRef parameter,
    ''' and later calls pass it in unchanged. This method never frees it, so the caller must release
    ''' it with Marshal.FreeHGlobal. KBtoVar is not called, so key values are not refreshed.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            j = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        Else
            ' A buffer handed in is sent as it stands, without VartoKB, so the engine sees
            ' whatever the previous call left in it.
            j = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' BTRCALL version; the caller owns and frees the returned KeyBuffer just the same.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            j = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        Else
            j = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 6S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' NoRecordLock default; the caller still owns the buffer returned through KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 plus the lock bias, with the same steps as btrGetNext: VartoKB before the call,
    ''' and DBtoStruct and KBtoVar after status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same buffer ownership as the KeyBuffer form of btrGetNext, with operation 7. A zero
    ''' KeyBuffer gets a new 255-byte buffer that the caller must free later.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            j = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        Else
            j = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            j = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        Else
            j = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 7S, Me.pvPB, ptr1, i, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If j = 0 Then
                Me.DBtoStruct(ptr1, i)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' NoRecordLock default; buffer ownership stays with the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias. The key values from VartoKB are the lower bound, and the
    ''' record found and its key are loaded on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 8S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 8S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias, otherwise identical to btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 9S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 9S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias. The key values from VartoKB are the upper bound, and Fields
    ''' and keys change only on status 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 10S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 10S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias, otherwise identical to btrGetLessThan.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 11S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(negative, CType(Key_nr, Short))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 11S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. Unlike the comparison reads, the key buffer is not filled
    ''' first; it only receives the key and is read by KBtoVar on status 0.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 12S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 12S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias. As in btrGetFirst, the key buffer is only an output.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 13S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 13S, Me.pvPB, ptr1, i, negative, Me.pbKBL, CType(Key_nr, Short))
        If j = 0 Then
            Me.DBtoStruct(ptr1, i)
            Me.KBtoVar(negative, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' Operation 15 with key number -1 into a 67-byte data buffer. On status 0, values are read at
    ''' fixed offsets: record length (Int16 at 0), page size (Int16 at 2), index count (byte 4),
    ''' file version (byte 5) and record count (Int32 at 6).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(15, Me.pvPB, ptr1, i, negative, Me.pbKBL, -1)
        ' Every assignment is guarded by the status on its own, so a failed call leaves all of
        ' StatInformation unchanged.
        If j = 0 Then Me.pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(ptr1, 0)
        If j = 0 Then Me.pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(ptr1, 2)
        If j = 0 Then Me.pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(ptr1, 4)
        If j = 0 Then Me.pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(ptr1, 5)
        If j = 0 Then Me.pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(ptr1, 6)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function
    ''' <summary>
    ''' Set Directory (operation 17) uses no position block. The directory goes zero-terminated in
    ''' the key buffer.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' One byte more than the encoded directory is allocated so the terminator fits. An empty
        ' Directory gives a one-byte buffer holding only the 0.
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, negative, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(negative, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), CType(0, Byte))
        Dim i As Short = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, negative, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        Return i
    End Function
    ''' <summary>
    ''' BTRCALL version; the directory buffer is built and freed the same way.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, negative, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(negative, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), CType(0, Byte))
        Dim i As Short = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, negative, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        Return i
    End Function
    ''' <summary>
    ''' Operation 18 with the drive number in the key-number argument. The returned path is read
    ''' from the 255-byte key buffer as an ANSI zero-terminated string, and Directory changes only
    ''' on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim i As Short = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, ptr1, Me.pbKBL, Disk_Drive_nr, ClientId)
        If i = 0 Then Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return i
    End Function
    ''' <summary>
    ''' BTRCALL version; Directory stays untouched when the status is non-zero.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim i As Short = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, ptr1, Me.pbKBL, Disk_Drive_nr)
        If i = 0 Then Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return i
    End Function
    ''' <summary>
    ''' Operation 22 with Position as a 4-byte data buffer. The caller supplies a pointer to at
    ''' least 4 bytes, which btrGetDirectRecord and btrUnlock later accept as the record position.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return lybtrcom.Func.BTRCALLID(22, Me.pvPB, Position, 4, Nothing, 0, 0, ClientId)
    End Function 'btrGetPosition

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return lybtrcom.Func.BTRCALL(22, Me.pvPB, Position, 4, Nothing, 0, 0)
    End Function 'btrGetPosition

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function 'btrGetDirectRecord
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function 'btrGetDirectRecord
    ''' <summary>
    ''' Copies the 4-byte position at Position into the start of the 67-byte data buffer, then calls
    ''' operation 23 plus the lock bias. On status 0 the record that replaced those bytes is
    ''' unpacked into Fields. The key buffer is passed but not read back, so key values stay as they
    ''' were.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim BufferLength As Short = 67 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLength)
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt32(DataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim btrstat As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 23S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If btrstat = 0 Then Me.DBtoStruct(DataBuffer, BufferLength)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrGetDirectRecord
    ''' <summary>
    ''' BTRCALL version; Position must still point to the 4 bytes filled by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLength As Short = 67 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt32(DataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim btrstat As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 23S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short))
        If btrstat = 0 Then Me.DBtoStruct(DataBuffer, BufferLength)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrGetDirectRecord
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return Me.btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return Me.btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias. Step reads pass no key buffer (IntPtr.Zero, length 0, key
    ''' 0), so they need no key values and leave them untouched. On status 0 the record lands in
    ''' Fields.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 24S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0, ClientId)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepNext
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 24S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepNext
    ''' <summary>
    ''' Operation 27 with the Unlock value as the key number. A zero Position sends data length 0;
    ''' any other pointer sends length 4, so its four bytes, as filled by btrGetPosition, go with
    ''' the call.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim i As Short
        Dim j As Short
        If Position = System.IntPtr.Zero Then
            i = 0
        Else
            i = 4
        End If
        j = lybtrcom.Func.BTRCALLID(27S, Me.pvPB, Position, i, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)
        Return j
    End Function 'btrUnlock
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim i As Short
        Dim j As Short
        If Position = System.IntPtr.Zero Then
            i = 0
        Else
            i = 4
        End If
        j = lybtrcom.Func.BTRCALL(27S, Me.pvPB, Position, i, IntPtr.Zero, 0, CType(UnlockKey, Short))
        Return j
    End Function 'btrUnlock
    ''' <summary>
    ''' Operation 30 needs only the position block; no data or key buffer is sent.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Return lybtrcom.Func.BTRCALLID(30, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function 'btrClearOwner
    Public Overridable Function btrClearOwner() As Short
        Return lybtrcom.Func.BTRCALL(30, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function 'btrClearOwner
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return Me.btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return Me.btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias, a step read with no key buffer; Fields change only on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 33S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0, ClientId)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepFirst
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 33S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepFirst
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return Me.btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return Me.btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias, otherwise the same as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 34S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0, ClientId)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepLast
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 34S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepLast
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return Me.btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Return Me.btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias, otherwise the same as btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 35S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0, ClientId)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepPrevious
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim i As Short = 67 'size of record
        Dim ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(i, Integer))
        Dim j As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 35S, Me.pvPB, ptr1, i, IntPtr.Zero, 0, 0)
        If j = 0 Then Me.DBtoStruct(ptr1, i)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr1)
        Return j
    End Function 'btrStepPrevious
    ''' <summary>
    ''' Inserts the records of Fields_ext in a single operation 40. VartoDB_ext fills a buffer of 2
    ''' bytes plus 69 per record, two bytes more per record than the 67-byte image. The key is read
    ''' back only on status 0 with a real key number.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' The size must fit a Short. Three records give 209 bytes and 474 give 32708, but 475
        ' would need 32777, so CType throws OverflowException before anything is allocated. A
        ' Nothing Fields_ext throws on Length here as well.
        Dim BufferLength As Short = CType(69 * Me.pvFieldsExtr.Length + 2, Short)
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoDB_ext(DataBuffer)
        Dim btrstat As Short = lybtrcom.Func.BTRCALLID(40S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If Key_nr >= KeyName.PrimaryKey AndAlso btrstat = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
        ' Not guarded by the status, so after a failure AmountInserted holds whatever the first
        ' two bytes of the buffer contain. None of this call's steps sit in Try/Finally.
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrInsertExtended
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim BufferLength As Short = CType(69 * Me.pvFieldsExtr.Length + 2, Short)
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoDB_ext(DataBuffer)
        Dim btrstat As Short = lybtrcom.Func.BTRCALL(40S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short))
        If Key_nr >= KeyName.PrimaryKey AndAlso btrstat = 0 Then Me.KBtoVar(negative, CType(Key_nr, Short))
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrInsertExtended
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function 'btrGetByPercentage
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function 'btrGetByPercentage
    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer and calls operation 44 plus the
    ''' lock bias with Key_nr. On status 0 the record now in the buffer is unpacked into Fields;
    ''' keys are not read back.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim BufferLength As Short = 67S 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt16(DataBuffer, 0, Percentage)
        Dim btrstat As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias, Short) + 44S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If btrstat = 0 Then Me.DBtoStruct(DataBuffer, BufferLength)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrGetByPercentage
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLength As Short = 67S 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim negative As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt16(DataBuffer, 0, Percentage)
        Dim btrstat As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias, Short) + 44S, Me.pvPB, DataBuffer, BufferLength, negative, Me.pbKBL, CType(Key_nr, Short))
        If btrstat = 0 Then Me.DBtoStruct(DataBuffer, BufferLength)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(negative)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrGetByPercentage
    ''' <summary>
    ''' VartoKB puts the key values for Key_nr into the key buffer, and operation 45 returns a
    ''' percentage in a 4-byte data buffer. On status 0 its first Int16 is copied to Percentage;
    ''' otherwise Percentage keeps the value the caller passed in.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim BufferLength As Short = 4S 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim KeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim btrstat As Short = lybtrcom.Func.BTRCALLID(45S, Me.pvPB, DataBuffer, BufferLength, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If btrstat = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrFindPercentage
    ''' <summary>
    ''' BTRCALL version; Percentage is written only on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim BufferLength As Short = 4S 'size of record
        Dim DataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(BufferLength, Integer))
        Dim KeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim btrstat As Short = lybtrcom.Func.BTRCALL(45S, Me.pvPB, DataBuffer, BufferLength, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
        If btrstat = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DataBuffer)
        Return btrstat
    End Function 'btrFindPercentage

End Class
