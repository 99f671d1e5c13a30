' Maps one fixed-length record file to typed properties and exposes one method per file operation.
' Every operation goes through Lybtrcom.Func.BTRCALL, or through BTRCALLID when a client id is
' given. A caller fills ShortName, the numeric fields and Keys, then calls an operation. Writes
' run StructtoDB, which packs pvFields into a 102-byte buffer; reads pass a buffer that DBtoStruct
' unpacks back into pvFields after a zero result. The three numeric fields are stored as packed
' decimal: two digits per byte, with a sign nibble in the low half of the last byte. The 128-byte
' array pvPB goes to btrOpen and to every later record operation except the directory calls, so
' all calls on one instance share it.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class tblkagarasql

#Region "Definitions"
    ''' <summary>
    ''' Each OpenModes value is passed to the open call in the key-number slot. Normal is 0 and
    ''' every other mode is negative, so Read_Only sends -2 and Exclusive sends -4.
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
    ''' KeyName is sent as the key number. Insert, update and the keyed reads hand the key buffer to
    ''' KBtoVar only for a key number of 0 or above, so NoCurrencyChange (-1) skips that step on
    ''' insert and update.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' A RecordLocks value is added to the operation code rather than passed as its own argument.
    ''' With operation 5, Single_Wait_Record_Lock gives 105 and Multiple_No_Wait_Record_Lock gives
    ''' 405. NoRecordLock adds 0 and leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' btrUnlock sends these values in the key-number slot. Whether a 4-byte data buffer goes with
    ''' them is decided separately, from the Position argument.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#End Region

    ''' <summary>
    ''' Segment values for the first key, reached through the Keys property. The keyed operations
    ''' pass the key number and a key buffer to VartoKB before a call and to KBtoVar after a
    ''' successful one.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' The segment object is created with the struct, so Keys.idx00_key0 is never Nothing on a
        ''' new instance unless a caller assigns Nothing.
        ''' </summary>
        Private idx00_key0_priv As New KeyZeroSegments
        Public Property idx00_key0 As KeyZeroSegments
            Get
                Return idx00_key0_priv
            End Get
            Set(value As KeyZeroSegments)
                idx00_key0_priv = value
            End Set
        End Property
        Public Class KeyZeroSegments
            ''' <summary>
            ''' Starts as an empty string rather than Nothing, so string code reading it needs no
            ''' null test.
            ''' </summary>
            Private ShortName_priv As String = String.Empty
            Public Property ShortName As String
                Get
                    Return ShortName_priv
                End Get
                Set(value As String)
                    ShortName_priv = value
                End Set
            End Property
            ''' <summary>
            ''' Convert.ToDecimal(0) is just a zero Decimal, so the segment starts at 0.
            ''' </summary>
            Private sgm01_garasqlzeilennr_priv As Decimal = Convert.ToDecimal(0)
            Public Property sgm01_garasqlzeilennr As Decimal
                Get
                    Return sgm01_garasqlzeilennr_priv
                End Get
                Set(value As Decimal)
                    sgm01_garasqlzeilennr_priv = value
                End Set
            End Property
        End Class
    End Class

#Region "FieldsClass"
    ''' <summary>
    ''' Pack:=1 removes padding, so the members sit back to back and add up to the 102 bytes every
    ''' single-record call allocates: 8 + 3 + 1 + 2 + 1 + 3 + 1 + 83 = 102. Changing any SizeConst
    ''' changes the offsets of every later member.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, charset:=CharSet.Ansi, Pack:=1, size:=102)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Eight ANSI characters at offsets 0 to 7. StructtoDB assigns this array from ShortName
        ''' padded to eight characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend _shortNameChars() As Char
        ''' <summary>
        ''' Three packed bytes at offsets 8 to 10, holding five digits and a sign nibble in the low
        ''' half of the last byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _lineNumberBytes() As Byte
        ''' <summary>
        ''' A single byte at offset 11, the number in its name. z_014 sits at 14 and z_018 at 18.
        ''' StructtoDB writes 0 into all three on every write.
        ''' </summary>
        Friend z_011_garasqlrabwg_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _discountGroupBytes() As Byte
        Friend z_014_garasqlrab_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _discountBytes() As Byte
        Friend z_018_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> _
        Friend _paddingChars() As Char
        ''' <summary>
        ''' Gives the byte arrays their marshalled sizes; ReDim n creates n + 1 elements, so the
        ''' sizes are 3, 2 and 3. StructtoDB can then write single bytes before any record has been
        ''' read. The char arrays are left alone because StructtoDB assigns them whole.
        ''' </summary>
        Friend Sub initi()
            ReDim _lineNumberBytes(2)
            ReDim _discountGroupBytes(1)
            ReDim _discountBytes(2)
        End Sub
    End Structure
    ''' <summary>
    ''' Managed copy of one record, the form callers read and write. Each setter raises
    ''' PropertyChanged only when the value really changes, and that includes loads done by
    ''' DBtoStruct, so a bound view refreshes only the fields a read altered.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Private ShortName_priv As String = String.Empty
        Public Property ShortName As String
            Get
                Return ShortName_priv
            End Get
            Set(value As String)
                ' <> on strings compares text, so assigning an equal string raises no event.
                If ShortName_priv <> value Then
                    ShortName_priv = value
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property
        Private fldgarasqlzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldgarasqlzeilennr As Decimal
            Get
                Return fldgarasqlzeilennr_priv
            End Get
            Set(value As Decimal)
                ' Decimal comparison ignores trailing zeros, so 12.0 and 12 count as equal here
                ' and raise no event.
                If fldgarasqlzeilennr_priv <> value Then
                    fldgarasqlzeilennr_priv = value
                    OnPropertyChanged("fldgarasqlzeilennr")
                End If
            End Set
        End Property
        Private DiscountGroup_priv As Decimal = Convert.ToDecimal(0)
        Public Property DiscountGroup As Decimal
            Get
                Return DiscountGroup_priv
            End Get
            Set(value As Decimal)
                If DiscountGroup_priv <> value Then
                    DiscountGroup_priv = value
                    OnPropertyChanged("DiscountGroup")
                End If
            End Set
        End Property
        Private fldgarasqlrab_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldgarasqlrab As Decimal
            Get
                Return fldgarasqlrab_priv
            End Get
            Set(value As Decimal)
                If fldgarasqlrab_priv <> value Then
                    fldgarasqlrab_priv = value
                    OnPropertyChanged("fldgarasqlrab")
                End If
            End Set
        End Property
        Private fldfiller_priv As String = String.Empty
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
        ''' Handlers receive the instance as sender, and the property name exactly as passed to
        ''' OnPropertyChanged.
        ''' </summary>
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend lets code in the same assembly raise the event for any property name
        ''' without setting a value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region

#Region "Variables and Types"
    ''' <summary>
    ''' Passed by every record operation and by btrOpen, so it is the state the calls on one
    ''' instance share. Directory calls pass Nothing instead.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Every key buffer here is allocated with this many bytes, and the same number is sent as its
    ''' length.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(82) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' The default file path. The DataPath constructors keep only its file name and join it to the
    ''' given directory, while the DataPath setter replaces it whole.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kagarasql.mkd"
    ''' <summary>
    ''' Written by callers or by a successful btrGetDirectory, and read by btrSetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent with btrOpen. A blank or whitespace-only value means no owner buffer is
    ''' allocated.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims both ends of the two character fields after a read.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' The current record. DBtoStruct writes into it and StructtoDB reads from it, so the Fields
    ''' property and the forwarding properties see the latest read.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Batch for btrInsertExtended. It stays Nothing until Fields_ext is assigned.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshalling image of pvFields. initi must size its byte arrays before StructtoDB can index
    ''' them.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Holds AmountInserted, which btrInsertExtended writes after each call.
    ''' </summary>
    Private pvStatExt As Lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat, only after a zero result.
    ''' </summary>
    Private pvStatInfo As Lybtrcom.Globals.StatInfo
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Every constructor ends with initi. Without it the byte arrays in pvFieldsIntern would be
    ''' Nothing and the first insert or update would fail inside StructtoDB.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal Trim_Strings As Boolean)
        ' Trimming applies to reads only; writes always pad the character fields to their fixed
        ' widths.
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String)
        ' GetFileName keeps only the default file name, so the argument must be a directory. The
        ' combined path then becomes DataPath and is read at each btrOpen.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The record properties forward to pvFields at call time, so they follow whichever FieldsClass
    ''' instance Fields currently holds.
    ''' </summary>
    Public Property ShortName As String
        Get
            Return pvFields.ShortName
        End Get
        Set(value As String)
            pvFields.ShortName = value
        End Set
    End Property
    Public Property fldgarasqlzeilennr As Decimal
        Get
            Return pvFields.fldgarasqlzeilennr
        End Get
        Set(value As Decimal)
            pvFields.fldgarasqlzeilennr = value
        End Set
    End Property
    Public Property DiscountGroup As Decimal
        Get
            Return pvFields.DiscountGroup
        End Get
        Set(value As Decimal)
            pvFields.DiscountGroup = value
        End Set
    End Property
    Public Property fldgarasqlrab As Decimal
        Get
            Return pvFields.fldgarasqlrab
        End Get
        Set(value As Decimal)
            pvFields.fldgarasqlrab = value
        End Set
    End Property
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Setting DataPath replaces the whole path; unlike the constructors, it does not join the
    ''' value with the default file name. btrOpen reads it on every call.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' btrOpen reads this at call time; a blank or whitespace-only value opens without an owner
    ''' buffer.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' btrSetDirectory sends this value, and btrGetDirectory overwrites it after a zero result.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the KeysStruct swaps the object the keyed calls work with; references to the old
    ''' one no longer track this instance.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Changing this affects only later reads; values already in pvFields stay as they were loaded.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a new FieldsClass swaps the record object. PropertyChanged handlers attached to
    ''' the old object no longer see reads, and StructtoDB writes from the new object.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before btrInsertExtended, which sizes its buffer from this array's length and
    ''' fails on Nothing.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Written only by btrInsertExtended, which stores AmountInserted after every call, successful
    ''' or not.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As Lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Refreshed by btrGetStat after a zero result; after a failed call it keeps the values from
    ''' the last success.
    ''' </summary>
    Public ReadOnly Property StatInformation As Lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#End Region

#Region "Convert DB to Struct"
    ''' <summary>
    ''' Copies 102 bytes from pPtr1 into pvFieldsIntern, then decodes each member into pvFields.
    ''' Packed numbers carry two digits per byte, high nibble first. The last byte keeps the final
    ''' digit in its high nibble and the sign in its low nibble, and a sign of 13 means negative.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' Without trimming, the spaces StructtoDB padded in come back as part of ShortName.
        If pvTrimStrings = True Then
            pvFields.ShortName = (New String(pvFieldsIntern._shortNameChars)).Trim()
        Else
            pvFields.ShortName = (New String(pvFieldsIntern._shortNameChars))
        End If

        Dim pvStr As New StringBuilder(3)
        Dim pvVal As Integer

        ' The high nibble of the last byte is the least significant digit. It is inserted first,
        ' and each later digit goes in at position 0, ahead of it.
        pvVal = pvFieldsIntern._lineNumberBytes(2) And &HF0
        ' / is floating-point division in VB, but the masked value is a multiple of 16, so the
        ' Integer result is exact: &H30 / 16 = 3.
        pvVal = pvVal / 16

        pvStr.Insert(0, pvVal)

        ' idx 2 and 3 visit bytes 1 and then 0. For each byte the low nibble is inserted ahead of
        ' the text built so far, then the high nibble ahead of that, so the digits build up from
        ' right to left.
        For idx As Integer = 2 To 3
            Dim pvPack1 As Integer = pvFieldsIntern._lineNumberBytes(3 - idx)

            pvVal = pvPack1 And 15
            pvStr.Insert(0, pvVal)

            pvVal = pvPack1 And &HF0
            pvVal = pvVal / 16
            pvStr.Insert(0, pvVal)
        Next
        ' Trace: bytes 00 12 3C build the text 00123, which parses as 123; leading zeros do not
        ' change the value.
        pvFields.fldgarasqlzeilennr = Decimal.Parse(pvStr.ToString)
        pvVal = pvFieldsIntern._lineNumberBytes(2) And 15
        ' Only a sign nibble of 13 negates: 00 12 3D reads as -123. The 12 that StructtoDB writes,
        ' or any other sign value, leaves the result positive.
        If pvVal = 13 Then pvFields.fldgarasqlzeilennr = Decimal.Negate(pvFields.fldgarasqlzeilennr)


        ' Same scheme over two bytes, giving three digits: 01 2C builds 012, which is 12.
        pvStr = New StringBuilder(2)
        pvVal = pvFieldsIntern._discountGroupBytes(1) And &HF0
        pvVal = pvVal / 16
        pvStr.Insert(0, pvVal)

        ' The loop runs once, for byte 0, adding its two digits ahead of the one from byte 1.
        For idx As Integer = 2 To 2
            Dim pvPack1 As Integer = pvFieldsIntern._discountGroupBytes(2 - idx)

            pvVal = pvPack1 And 15
            pvStr.Insert(0, pvVal)

            pvVal = pvPack1 And &HF0
            pvVal = pvVal / 16
            pvStr.Insert(0, pvVal)
        Next
        pvFields.DiscountGroup = Decimal.Parse(pvStr.ToString)
        pvVal = pvFieldsIntern._discountGroupBytes(1) And 15
        If pvVal = 13 Then pvFields.DiscountGroup = Decimal.Negate(pvFields.DiscountGroup)


        ' Five digits over three bytes, built the same way as the line number.
        pvStr = New StringBuilder(3)
        pvVal = pvFieldsIntern._discountBytes(2) And &HF0
        pvVal = pvVal / 16
        pvStr.Insert(0, pvVal)

        For idx As Integer = 2 To 3
            Dim pvPack1 As Integer = pvFieldsIntern._discountBytes(3 - idx)

            pvVal = pvPack1 And 15
            pvStr.Insert(0, pvVal)

            pvVal = pvPack1 And &HF0
            pvVal = pvVal / 16
            pvStr.Insert(0, pvVal)
        Next
        ' The separator goes in after the third digit, so the last two digits become the fraction:
        ' 01 23 4C builds 01234, then 012.34, which parses as 12.34. The current culture's
        ' separator is used because Decimal.Parse here also reads by the current culture.
        pvFields.fldgarasqlrab = Decimal.Parse(pvStr.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        pvVal = pvFieldsIntern._discountBytes(2) And 15
        ' The sign is applied after parsing, so a negative discount loses no digits; 01 23 4D
        ' reads as -12.34.
        If pvVal = 13 Then pvFields.fldgarasqlrab = Decimal.Negate(pvFields.fldgarasqlrab)

        ' Trim also removes leading spaces, so a filler that begins with blanks comes back shorter
        ' than it was written.
        If pvTrimStrings = True Then
            pvFields.fldfiller = (New String(pvFieldsIntern._paddingChars)).Trim()
        Else
            pvFields.fldfiller = (New String(pvFieldsIntern._paddingChars))
        End If

    End Sub

#End Region

#Region "Convert Struct to DB"
    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern, then marshals it to pPtr2, which must point at no
    ''' fewer than 102 writable bytes. Each number is formatted, its sign noted and its non-digit
    ''' characters removed. The digits are then packed from the last byte backwards, and leading
    ''' bytes that get no digits are set to zero.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight fills a shorter name with spaces to exactly eight characters, the width of the
        ' marshalled array.
        pvFieldsIntern._shortNameChars = pvFields.ShortName.PadRight(8).ToCharArray

        ' "F0" formats with no fractional digits, so a fractional line number is rounded by the
        ' format before packing.
        Dim pvStr As String = pvFields.fldgarasqlzeilennr.ToString("F0")
        Dim pvIdx As Integer
        Dim idx As Integer
        Dim pvVal As Integer

        Dim pvPack2 As Integer
        Dim pvSign As Integer
        ' Sign nibble 13 for a leading minus and 12 otherwise. These are the values DBtoStruct
        ' checks, where only 13 reads back as negative.
        If pvStr(0) = "-" Then
            pvSign = 13
        Else
            pvSign = 12
        End If
        ' The walk goes backwards so Remove never shifts characters that are still to be checked.
        ' Afterwards only characters that Cmmn_IsDigit accepts remain.
        For idx = pvStr.Length - 1 To 0 Step -1
            If Lybtrcom.Translate.Cmmn_IsDigit(pvStr(idx)) = True Then Continue For
            pvStr = pvStr.Remove(idx, 1)
        Next
        pvIdx = 1
        ' The last digit and the sign share byte 2. For 123 that is 12 + 3 * 16 = 60, which is
        ' &H3C.
        pvVal = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern._lineNumberBytes(2) = pvSign + pvVal * 16
        idx = pvStr.Length - 2
        ' Packs two digits per byte while moving left: for "123", byte 1 gets 2 + 1 * 16 = &H12
        ' and idx drops to -1. The pvIdx test stops once byte 0 is written, so digits beyond five
        ' are dropped: 123456 packs as 23 45 6C and reads back as 23456.
        Do While idx > 0 And pvIdx >= 0
            pvPack2 = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvVal = (Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx - 1)))
            pvFieldsIntern._lineNumberBytes(pvIdx) = pvPack2 + pvVal * 16
            pvIdx -= 1
            idx -= 2
        Loop
        ' A single digit left at index 0 gets a byte of its own, with a zero high nibble. "1234"
        ' ends with byte 0 = 1, giving 01 23 4C.
        If idx >= 0 And pvIdx >= 0 Then
            pvFieldsIntern._lineNumberBytes(pvIdx) = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvIdx -= 1
        End If
        ' Bytes that got no digit are zeroed so no value from an earlier write stays behind. For
        ' 123, byte 0 becomes 0, giving 00 12 3C.
        For pvIdx = pvIdx To 0 Step -1
            pvFieldsIntern._lineNumberBytes(pvIdx) = 0
        Next

        ' The byte after the line number is always written as 0.
        pvFieldsIntern.z_011_garasqlrabwg_nullable = 0

        ' The discount group goes through the same rounding, sign and digit stripping as the line
        ' number.
        pvStr = pvFields.DiscountGroup.ToString("F0")
        If pvStr(0) = "-" Then
            pvSign = 13
        Else
            pvSign = 12
        End If
        For idx = pvStr.Length - 1 To 0 Step -1
            If Lybtrcom.Translate.Cmmn_IsDigit(pvStr(idx)) = True Then Continue For
            pvStr = pvStr.Remove(idx, 1)
        Next
        ' The discount group has only 2 bytes. Starting at index 0 means the pair loop runs at most
        ' once: byte 1 takes the last digit and sign, and byte 0 takes up to two digits. For 12
        ' this gives 01 2C, for 123 it gives 12 3C.
        pvIdx = 0
        pvVal = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern._discountGroupBytes(1) = pvSign + pvVal * 16
        idx = pvStr.Length - 2
        ' With pvIdx starting at 0, the third digit from the right and the one before it fill byte
        ' 0; any digit further left is dropped, so 1234 packs as 23 4C and reads back as 234.
        Do While idx > 0 And pvIdx >= 0
            pvPack2 = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvVal = (Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx - 1)))
            pvFieldsIntern._discountGroupBytes(pvIdx) = pvPack2 + pvVal * 16
            pvIdx -= 1
            idx -= 2
        Loop
        If idx >= 0 And pvIdx >= 0 Then
            pvFieldsIntern._discountGroupBytes(pvIdx) = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvIdx -= 1
        End If
        For pvIdx = pvIdx To 0 Step -1
            pvFieldsIntern._discountGroupBytes(pvIdx) = 0
        Next

        ' The byte after the discount group is always written as 0.
        pvFieldsIntern.z_014_garasqlrab_nullable = 0

        ' "F2" always writes two decimal places, and stripping the separator leaves the value in
        ' hundredths. 12.34 becomes "1234", packs as 01 23 4C, and DBtoStruct reads it back as
        ' 12.34. More than two decimals are rounded by the format first.
        pvStr = pvFields.fldgarasqlrab.ToString("F2")
        If pvStr(0) = "-" Then
            pvSign = 13
        Else
            pvSign = 12
        End If
        For idx = pvStr.Length - 1 To 0 Step -1
            If Lybtrcom.Translate.Cmmn_IsDigit(pvStr(idx)) = True Then Continue For
            pvStr = pvStr.Remove(idx, 1)
        Next
        ' Like the line number, five digits fit. 1234.56 becomes "123456" and packs as 23 45 6C,
        ' which DBtoStruct reads back as 234.56.
        pvIdx = 1
        pvVal = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern._discountBytes(2) = pvSign + pvVal * 16
        idx = pvStr.Length - 2
        Do While idx > 0 And pvIdx >= 0
            pvPack2 = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvVal = (Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx - 1)))
            pvFieldsIntern._discountBytes(pvIdx) = pvPack2 + pvVal * 16
            pvIdx -= 1
            idx -= 2
        Loop
        If idx >= 0 And pvIdx >= 0 Then
            pvFieldsIntern._discountBytes(pvIdx) = Lybtrcom.Translate.Cmmn_ChrToInt(pvStr(idx))
            pvIdx -= 1
        End If
        For pvIdx = pvIdx To 0 Step -1
            pvFieldsIntern._discountBytes(pvIdx) = 0
        Next

        ' The byte before the filler is always written as 0.
        pvFieldsIntern.z_018_filler_nullable = 0

        ' Pads the filler with spaces to the 83-character width of the marshalled array.
        pvFieldsIntern._paddingChars = pvFields.fldfiller.PadRight(83).ToCharArray
        ' Copies the packed 102-byte image into the caller's buffer, which the following call
        ' sends as the record.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#Region "Operations"
#Region "btrOpen"
    ''' <summary>
    ''' Opens the file named by DataPath, with Mode in the key-number slot and the client id
    ''' appended. The owner name goes in the data-buffer slot when one is set, and the path goes in
    ''' as a zero-terminated key buffer sized from Encoding.Default's byte count. Both unmanaged
    ''' buffers are freed before returning, whatever the result.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim pvFName As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvFNPtr As IntPtr
        Dim pvFNLen As Short = System.Text.Encoding.Default.GetByteCount(pvFName) + 1
        Dim pvFNPtr2 As IntPtr
        Dim pvFNLen2 As Short
        Dim pvResult As Short

        pvFNPtr = Marshal.AllocHGlobal(pvFNLen)

        ' A blank or whitespace-only owner sends a zero pointer with length 0 and allocates
        ' nothing. Otherwise the name is copied and followed by a zero byte, and the length sent
        ' includes that zero.
        If pvOwnerName.Trim().Length = 0 Then
            pvFNLen2 = 0
            pvFNPtr2 = IntPtr.Zero
        Else
            pvFNLen2 = pvOwnerName.Length + 1
            pvFNPtr2 = Marshal.AllocHGlobal(pvFNLen2)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvFNPtr2, pvFNLen2 - 1)
            Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr2, pvFNLen2 - 1, 0)
        End If

        ' For an 8-character path, 9 characters are copied into a 10-byte buffer,
        ' and byte 8 is then set to 0.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvFName), 0, pvFNPtr, pvFNLen - 1)
        Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr, pvFNLen - 2, 0)

        ' Operation 0 takes the shared pvPB, so every later call on this instance passes the same
        ' array.
        pvResult = Lybtrcom.Func.BTRCALLID(0,
                                           pvPB, pvFNPtr2, pvFNLen2, pvFNPtr, 255, Mode, ClientId)

        ' pvFNLen2 is above zero only when the owner buffer was allocated, so this frees that
        ' buffer and nothing else.
        If pvFNLen2 > 0 Then Marshal.FreeHGlobal(pvFNPtr2)
        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function
#End Region
#Region "btrOpen_without_Schema"
    ''' <summary>
    ''' Same steps as the client-id overload, through BTRCALL, which takes no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim pvFName As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvFNPtr As IntPtr
        Dim pvFNLen As Short = System.Text.Encoding.Default.GetByteCount(pvFName) + 1
        Dim pvFNPtr2 As IntPtr
        Dim pvFNLen2 As Short
        Dim pvResult As Short

        pvFNPtr = Marshal.AllocHGlobal(pvFNLen)

        If pvOwnerName.Trim().Length = 0 Then
            pvFNLen2 = 0
            pvFNPtr2 = IntPtr.Zero
        Else
            pvFNLen2 = pvOwnerName.Length + 1
            pvFNPtr2 = Marshal.AllocHGlobal(pvFNLen2)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvFNPtr2, pvFNLen2 - 1)
            Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr2, pvFNLen2 - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvFName), 0, pvFNPtr, pvFNLen - 1)
        Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr, pvFNLen - 2, 0)

        pvResult = Lybtrcom.Func.BTRCALL(0,
                                           pvPB, pvFNPtr2, pvFNLen2, pvFNPtr, 255, Mode)

        If pvFNLen2 > 0 Then Marshal.FreeHGlobal(pvFNPtr2)
        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function
#End Region
#Region "btrClose"
    ''' <summary>
    ''' Operation 1 with no data or key buffer. Only pvPB, key number 0 and the client id go with
    ''' the call.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(1,
                                           pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)

        Return pvResult

    End Function
#End Region
#Region "btrClose_without_ClientId"
    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(1,
                                           pvPB, Nothing, 0, IntPtr.Zero, 0, 0)

        Return pvResult

    End Function
#End Region
#Region "btrInsert"
    ''' <summary>
    ''' Packs pvFields into a fresh 102-byte buffer with StructtoDB and sends it with operation 2.
    ''' After a zero result and a key number of 0 or above, KBtoVar receives the key buffer the call
    ''' filled. Try/Finally frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Try
            StructtoDB(pvDBPtr)

            pvResult = Lybtrcom.Func.BTRCALLID(2,
                                       pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

            ' AndAlso skips KBtoVar on any failure, and also for NoCurrencyChange (-1), even after
            ' a successful insert.
            If Key_nr >= 0 AndAlso pvResult = 0 Then
                KBtoVar(pvKBPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKBPtr)
            Marshal.FreeHGlobal(pvDBPtr)
        End Try

        Return pvResult

    End Function
#End Region
#Region "btrInsert_without_ClientId"
    ''' <summary>
    ''' Same flow as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Try
            StructtoDB(pvDBPtr)

            pvResult = Lybtrcom.Func.BTRCALL(2,
                                       pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

            If Key_nr >= 0 AndAlso pvResult = 0 Then
                KBtoVar(pvKBPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKBPtr)
            Marshal.FreeHGlobal(pvDBPtr)
        End Try

        Return pvResult

    End Function
#End Region
#Region "btrUpdate"
    ''' <summary>
    ''' Same flow as btrInsert with operation 3. No VartoKB call comes first; the record sent is
    ''' whatever pvFields holds when the call is made.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Try
            StructtoDB(pvDBPtr)

            pvResult = Lybtrcom.Func.BTRCALLID(3,
                                       pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

            If Key_nr >= 0 AndAlso pvResult = 0 Then
                KBtoVar(pvKBPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKBPtr)
            Marshal.FreeHGlobal(pvDBPtr)
        End Try

        Return pvResult

    End Function
#End Region
#Region "btrUpdate_without_ClientId"
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Try
            StructtoDB(pvDBPtr)

            pvResult = Lybtrcom.Func.BTRCALL(3,
                                       pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

            If Key_nr >= 0 AndAlso pvResult = 0 Then
                KBtoVar(pvKBPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKBPtr)
            Marshal.FreeHGlobal(pvDBPtr)
        End Try

        Return pvResult

    End Function
#End Region
#Region "btrDelete"
    ''' <summary>
    ''' Operation 4 with no buffers, so only pvPB ties the call to a record from an earlier
    ''' operation on this instance.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(4,
                                   pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)

        Return pvResult

    End Function
#End Region
#Region "btrDelete_without_ClientId"
    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(4,
                                           pvPB, Nothing, 0, IntPtr.Zero, 0, 0)

        Return pvResult

    End Function
#End Region


#Region "GetEqual"
    ''' <summary>
    ''' The overloads without a lock argument pass NoRecordLock, which adds 0, so the operation code
    ''' stays at 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Fills the key buffer with VartoKB for Key_nr, then calls operation 5 plus Lock_Bias. After a
    ''' zero result it decodes the record into pvFields and hands the returned key buffer to
    ''' KBtoVar. On any other result pvFields and the keys keep their earlier values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        ' With Single_No_Wait_Record_Lock the code sent is 205.
        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 5,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        ' The record is decoded before the key buffer is read, and both happen only after a zero
        ' result.
        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 5,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
#End Region

    ''' <summary>
    ''' Same steps as btrGetEqual with operation 6 plus Lock_Bias. A fresh key buffer is built from
    ''' the current keys on each call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short


        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short


        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 6,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Without a lock argument, NoRecordLock keeps the code at 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Lets the caller keep the key buffer between calls. If KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated, filled by VartoKB and returned through the ByRef argument. Later calls
    ''' that pass it back send the bytes the previous call left there. The caller owns this buffer
    ''' and must release it with Marshal.FreeHGlobal. KBtoVar is never called here, so Keys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short


        ' A zero pointer marks the first call in a sequence; only then are the keys copied into
        ' the buffer.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, Key_nr)

            pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr, ClientId)

            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If

        Else
            ' The existing buffer goes out unchanged, without VartoKB, so changes to Keys between
            ' calls have no effect on this path.
            pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If
        End If

        Marshal.FreeHGlobal(pvDBPtr) 'Don't destroy preserved KeyBuffer

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL; the caller still owns a KeyBuffer allocated
    ''' here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short


        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, Key_nr)

            pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr)

            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If

        Else
            pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr)
            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Passes NoRecordLock and forwards KeyBuffer ByRef, so an allocation made by the inner call
    ''' reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Dim pvResult As Short

        pvResult = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

        Return pvResult

    End Function

    ''' <summary>
    ''' Same steps as btrGetEqual with operation 7 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short


        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short


        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 7,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Without a lock argument the code stays at 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same caller-held key buffer scheme as btrGetNext with a KeyBuffer, using operation 7. The
    ''' caller frees a buffer allocated here, and Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, Key_nr)

            ' Reached only on the first call of a sequence, after VartoKB has filled the new
            ' buffer.
            pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7,
                                               pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL,
                                               Key_nr, ClientId)

            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If

        Else
            ' Later calls reuse the key bytes left in the buffer by the previous call.
            pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7,
                                   pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, Key_nr)

            pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 7,
                                               pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL,
                                               Key_nr)

            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If

        Else
            pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 7,
                                   pvPB, pvDBPtr, pvDBLen, KeyBuffer, pbKBL, Key_nr)
            If pvResult = 0 Then
                DBtoStruct(pvDBPtr, pvDBLen)
            End If
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Forwards KeyBuffer ByRef so a buffer allocated inside reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Dim pvResult As Short

        pvResult = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with operation 8 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 8,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 8,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with operation 9 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 9,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 9,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with operation 10 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 10,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 10,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with operation 11 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 11,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 11,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Operation 12 plus Lock_Bias. VartoKB is not called, so the key buffer goes out as allocated
    ''' and only Key_nr is set by the caller. After a zero result the record is decoded and KBtoVar
    ''' receives what the call wrote into the key buffer.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 12,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 12,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Dim pvResult As Short

        pvResult = btrGetLast(Key_nr, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Like btrGetFirst with operation 13: the key buffer is not prefilled, and after a zero result
    ''' the record and the returned key are both taken over.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 13,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 13,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
            KBtoVar(pvKBPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' Operation 15 with key number -1; this method has no client-id overload. After a zero result
    ''' it reads a header from the returned data buffer into pvStatInfo: an Int16 at offsets 0 and
    ''' 2, a byte at 4 and 5, and an Int32 at 6. After a failure StatInformation keeps its previous
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(15,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, -1)


        ' Each read repeats the same test, so all five fields are updated or none of them are.
        If pvResult = 0 Then
            pvStatInfo.RecordLength = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If
        If pvResult = 0 Then
            pvStatInfo.PageSize = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 2)
        End If
        If pvResult = 0 Then
            pvStatInfo.NrOfIndexes = Lybtrcom.Translate.Cmmn_ReadByte(pvDBPtr, 4)
        End If
        If pvResult = 0 Then
            pvStatInfo.FileVersion = Lybtrcom.Translate.Cmmn_ReadByte(pvDBPtr, 5)
        End If
        If pvResult = 0 Then
            pvStatInfo.RecordCount = Lybtrcom.Translate.Cmmn_ReadInt32(pvDBPtr, 6)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' Sends pvDirectory with operation 17 as a zero-terminated Encoding.Default string in the
    ''' key-buffer slot, with no position block and no data buffer. An empty pvDirectory gives a
    ''' one-byte buffer holding only the zero.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        Dim pvFNPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvFNPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        ' The terminator goes at index byte-count, the one byte allocated beyond the copied text.
        Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(17,
                    Nothing, IntPtr.Zero, 0, pvFNPtr, 0, 0, ClientId)

        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        Dim pvFNPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvFNPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Lybtrcom.Translate.Cmmn_WriteByte(pvFNPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(17,
                    Nothing, IntPtr.Zero, 0, pvFNPtr, 0, 0)

        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot and a 255-byte key buffer to receive
    ''' the result. After a zero result, PtrToStringAnsi reads up to the first zero byte into
    ''' pvDirectory. After a failure Directory is unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short

        Dim pvFNPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(18,
                    Nothing, IntPtr.Zero, 0, pvFNPtr, pbKBL, Disk_Drive_nr, ClientId)

        If pvResult = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pvFNPtr)
        End If

        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim pvFNPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(18,
                    Nothing, IntPtr.Zero, 0, pvFNPtr, pbKBL, Disk_Drive_nr)

        If pvResult = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pvFNPtr)
        End If

        Marshal.FreeHGlobal(pvFNPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' Operation 22 uses the memory at Position as a 4-byte data buffer, so the caller must pass a
    ''' pointer to at least 4 writable bytes. This method does not reassign Position itself.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(22,
                            pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(22,
                            pvPB, Position, 4, IntPtr.Zero, 0, 0)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Dim pvResult As Short

        pvResult = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Copies the 4-byte value at Position to the start of the record buffer before operation 23
    ''' plus Lock_Bias, so Position must point at 4 readable bytes, such as those btrGetPosition
    ''' filled. After a zero result only the record is decoded; KBtoVar is not called, so Keys keeps
    ''' its earlier values.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Lybtrcom.Translate.Cmmn_WriteInt32(pvDBPtr, 0, Lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 23,
                            pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Lybtrcom.Translate.Cmmn_WriteInt32(pvDBPtr, 0, Lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 23,
                            pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrStepNext(RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrStepNext() As Short
        Dim pvResult As Short

        pvResult = btrStepNext(RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Operation 24 plus Lock_Bias with no key buffer and key number 0. After a zero result the
    ''' record is decoded into pvFields; Keys is not touched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 24,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 24,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' A zero Position sends no data buffer; otherwise the 4 bytes at Position go with the call.
    ''' For an IntPtr, Nothing is the same as IntPtr.Zero, so both tests check one condition.
    ''' UnlockKey goes in the key-number slot, so AllMultipleRecordLocks sends -2.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvLen As Short
        Dim pvResult As Short
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then pvLen = 0 Else pvLen = 4
        pvResult = Lybtrcom.Func.BTRCALLID(27,
                            pvPB, Position, pvLen, IntPtr.Zero, 0, UnlockKey, ClientId)

        Return pvResult
    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim pvLen As Short
        Dim pvResult As Short
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then pvLen = 0 Else pvLen = 4
        pvResult = Lybtrcom.Func.BTRCALL(27,
                            pvPB, Position, pvLen, IntPtr.Zero, 0, UnlockKey)
        Return pvResult
    End Function
    ''' <summary>
    ''' Operation 30 with no data or key buffer; only pvPB and the client id go with the call.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(30,
                            pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrClearOwner() As Short
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(30,
                            pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrStepFirst() As Short
        Dim pvResult As Short

        pvResult = btrStepFirst(RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Operation 33 plus Lock_Bias with no key buffer. After a zero result the record is decoded
    ''' into pvFields; Keys is not touched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 33,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 33,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrStepLast(RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrStepLast() As Short
        Dim pvResult As Short

        pvResult = btrStepLast(RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Operation 34 plus Lock_Bias, following the same pattern as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 34,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 34,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrStepPrevious() As Short
        Dim pvResult As Short

        pvResult = btrStepPrevious(RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Operation 35 plus Lock_Bias, following the same pattern as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 35,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvResult As Short

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 35,
                            pvPB, pvDBPtr, pvDBLen, IntPtr.Zero, 0, 0)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Sizes the buffer at 104 bytes per Fields_ext entry plus 2, so 3 entries need 314 bytes. The
    ''' size is converted to Short, so 316 or more entries (104 * 316 + 2 = 32866) throw
    ''' OverflowException, and a Nothing Fields_ext throws before anything is allocated. VartoDB_ext
    ''' fills the buffer and operation 40 sends it.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 104 * pvFieldsExtr.Length + 2
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoDB_ext(pvDBPtr)

        pvResult = Lybtrcom.Func.BTRCALLID(40, pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        ' As with btrInsert, KBtoVar runs only after a zero result with a key number of 0 or
        ' above.
        If Key_nr >= 0 AndAlso pvResult = 0 Then
            KBtoVar(pvKBPtr, Key_nr)
        End If
        ' The Int16 at offset 0 is stored even when the call fails, so AmountInserted then holds
        ' whatever the buffer contains at that point.
        pvStatExt.AmountInserted = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        ' Same sizing rule as the client-id overload: 315 entries is the most the Short length can
        ' describe.
        Dim pvDBLen As Short = 104 * pvFieldsExtr.Length + 2
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoDB_ext(pvDBPtr)

        pvResult = Lybtrcom.Func.BTRCALL(40, pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If Key_nr >= 0 AndAlso pvResult = 0 Then
            KBtoVar(pvKBPtr, Key_nr)
        End If
        pvStatExt.AmountInserted = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult


    End Function

    ''' <summary>
    ''' The no-lock overloads keep the operation code at 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim pvResult As Short

        pvResult = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

        Return pvResult

    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Dim pvResult As Short

        pvResult = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

        Return pvResult

    End Function
    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the record buffer, then calls operation 44 plus
    ''' Lock_Bias. The value is passed as given, with no scaling. After a zero result the returned
    ''' record replaces pvFields; KBtoVar is not called, so Keys is unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Lybtrcom.Translate.Cmmn_WriteInt16(pvDBPtr, 0, Percentage)

        pvResult = Lybtrcom.Func.BTRCALLID(Lock_Bias + 44,
                                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvDBLen As Short = 102
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        Lybtrcom.Translate.Cmmn_WriteInt16(pvDBPtr, 0, Percentage)

        pvResult = Lybtrcom.Func.BTRCALL(Lock_Bias + 44,
                         pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            DBtoStruct(pvDBPtr, pvDBLen)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult

    End Function

    ''' <summary>
    ''' Fills the key buffer from the keys with VartoKB and calls operation 45 with a 4-byte data
    ''' buffer. After a zero result the Int16 at offset 0 is copied into Percentage. After a failure
    ''' Percentage keeps the caller's value. There is no lock variant; the code is always 45.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short

        Dim pvDBLen As Short = 4
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALLID(45,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr, ClientId)

        If pvResult = 0 Then
            Percentage = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult
    End Function
    ''' <summary>
    ''' Same as the client-id overload, through BTRCALL; Percentage changes only after a zero
    ''' result.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim pvDBLen As Short = 4
        Dim pvDBPtr As IntPtr = Marshal.AllocHGlobal(pvDBLen)
        Dim pvKBPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvResult As Short

        VartoKB(pvKBPtr, Key_nr)

        pvResult = Lybtrcom.Func.BTRCALL(45,
                           pvPB, pvDBPtr, pvDBLen, pvKBPtr, pbKBL, Key_nr)

        If pvResult = 0 Then
            Percentage = Lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If

        Marshal.FreeHGlobal(pvKBPtr)
        Marshal.FreeHGlobal(pvDBPtr)

        Return pvResult
    End Function
#End Region
End Class
