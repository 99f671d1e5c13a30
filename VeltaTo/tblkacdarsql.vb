' Maps one 48-byte record and its first key between .NET properties and the unmanaged buffers of a
' record engine reached through Func.BTRCALL and Func.BTRCALLID. Writes start in the FieldsClass
' held by Fields: StructtoDB packs its numbers as packed decimal into FieldsClass_priv and
' marshals that image to unmanaged memory. Reads run the other way through DBtoStruct into the
' same Fields object, and KBtoVar decodes a returned key buffer into Keys. Every operation sends
' the shared 128-byte pvPB buffer, so btrOpen must run on this instance before the others. Each
' public method returns the engine's status, where 0 means success.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LyBtrCom
Imports LyBtrCom.Globals

Partial Public Class tblkacdarsql

    ''' <summary>
    ''' Sent as the engine's key number. Only 0 is decoded by KBtoVar. The insert and update methods
    ''' skip decoding the returned key for any negative value, such as NoCurrencyChange, so Keys
    ''' keeps its old contents in that case.
    ''' </summary>
    Public Enum KeyName As Integer
        key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Holds the decoded segments of key 0. KBtoVar overwrites them after a successful keyed call.
    ''' Assigning a new object through Keys changes which object later KBtoVar calls fill.
    ''' </summary>
    Public Class KeysStruct

        ''' <summary>
        ''' Created up front, so Keys is never Nothing unless a caller assigns Nothing.
        ''' </summary>
        Private idx00_key0_priv As KeyZeroSegments = New KeyZeroSegments()

        Public Property idx00_key0 As KeyZeroSegments
            Get
                Return idx00_key0_priv
            End Get
            Set
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Two numeric segments taken from the key buffer. sgm00 comes from bytes 0 to 9, which
        ''' hold 19 digits and a sign. sgm01 comes from bytes 10 to 12, which hold 5 digits and a
        ''' sign. This is the same layout as the first 13 bytes of the record image.
        ''' </summary>
        Public Class KeyZeroSegments

            Private sgm00_cdarnr_priv As Decimal = System.Convert.ToDecimal(0)
            Private sgm01_cdarzeilennr_priv As Decimal = System.Convert.ToDecimal(0)

            Public Property sgm00_cdarnr As Decimal
                Get
                    Return sgm00_cdarnr_priv
                End Get
                Set
                    sgm00_cdarnr_priv = value
                End Set
            End Property

            Public Property sgm01_cdarzeilennr As Decimal
                Get
                    Return sgm01_cdarzeilennr_priv
                End Get
                Set
                    sgm01_cdarzeilennr_priv = value
                End Set
            End Property
        End Class

    End Class

    ''' <summary>
    ''' btrOpen sends the chosen value where other calls send the key number. Normal is 0 and the
    ''' other modes are negative.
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
    ''' Added to the base operation code of each read and step method, so a lock request changes the
    ''' code itself. For example, btrGetEqual with Multiple_Wait_Record_Lock sends 300 + 5 = 305.
    ''' NoRecordLock leaves the base code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' btrUnlock sends this value as the key number of operation 27. Whether a 4-byte position goes
    ''' with it depends only on the Position argument.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Byte image of one record as the engine stores it. Pack:=1 removes padding, so the members
    ''' lie back to back: 10 + 3 + 1 + 4 + 1 + 3 + 1 + 25 = 48 bytes, matching Size and the pvDBL of
    ''' every record call. The three single bytes sit at offsets 13, 18 and 22, and the filler
    ''' starts at 23. Any change to a member's size must keep this total and the offsets that
    ''' StructtoDB and DBtoStruct rely on.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=48)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Packed decimal with two digits per byte. The last byte holds the lowest digit in its
        ''' high nibble and the sign in its low nibble: 12 means positive and 13 negative. Twenty
        ''' nibbles less one for the sign leave room for 19 digits.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend _cdarNrBytes As Byte()
        ''' <summary>
        ''' Same packed decimal scheme in three bytes: five digits plus the sign nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _cdarLineNrBytes As Byte()
        ''' <summary>
        ''' StructtoDB sets this byte to 0 on every write, and DBtoStruct does not read it.
        ''' </summary>
        Friend z_013_cdarkz_nullable As Byte
        ''' <summary>
        ''' Four characters, one byte each under the structure's default ANSI character set.
        ''' StructtoDB pads the flag with spaces to this width.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _flagChars As Char()
        ''' <summary>
        ''' StructtoDB sets this byte to 0, just like the one before the flag.
        ''' </summary>
        Friend z_018_cdarmenge_nullable As Byte
        ''' <summary>
        ''' Quantity in three packed decimal bytes, so a stored value keeps at most five digits and
        ''' a sign.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _quantityBytes As Byte()
        ''' <summary>
        ''' StructtoDB sets this byte to 0 before the 25 filler characters.
        ''' </summary>
        Friend z_022_filler_nullable As Byte
        ''' <summary>
        ''' Twenty-five one-byte characters that close the 48-byte record. StructtoDB space-pads the
        ''' filler text to this width.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> _
        Friend _fillerChars As Char()

        ''' <summary>
        ''' Gives the three byte arrays their marshaled lengths of 10, 3 and 3 bytes, so StructtoDB
        ''' can write into them by index. On a fresh structure the arrays are Nothing and the first
        ''' indexed write would throw, which is why every constructor calls this. StructtoDB creates
        ''' the char arrays itself, and PtrToStructure in DBtoStruct replaces all arrays with newly
        ''' read ones.
        ''' </summary>
        Friend Sub initi()
            ReDim _cdarNrBytes(9)
            ReDim _cdarLineNrBytes(2)
            ReDim _quantityBytes(2)
        End Sub
    End Structure

    ''' <summary>
    ''' Managed copy of one record. The outer class's properties, StructtoDB (the source of writes)
    ''' and DBtoStruct (the target of reads) all share it. Each setter raises PropertyChanged only
    ''' when the value actually changes, so reading the same record twice raises no events the
    ''' second time.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldcdarnr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdarzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdarkz_priv As String = String.Empty
        Private fldcdarmenge_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' On write only the whole part survives, as 19 digits at most, because StructtoDB formats
        ''' the value with F0 before packing it.
        ''' </summary>
        Public Property CdarNumber As Decimal
            Get
                Return fldcdarnr_priv
            End Get
            Set
                ' A Decimal compare treats 1.0 and 1.00 as equal, so a value that differs only in
                ' scale is not stored and raises no event.
                If fldcdarnr_priv <> value Then
                    fldcdarnr_priv = value
                    OnPropertyChanged("CdarNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Packed into three bytes, so after a write and read only the lowest five digits and the
        ''' sign of the whole part survive.
        ''' </summary>
        Public Property CdarLineNumber As Decimal
            Get
                Return fldcdarzeilennr_priv
            End Get
            Set
                If fldcdarzeilennr_priv <> value Then
                    fldcdarzeilennr_priv = value
                    OnPropertyChanged("CdarLineNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written as exactly four characters, and a read returns all four, trailing spaces
        ''' included, unless TrimStrings is set.
        ''' </summary>
        Public Property CdarFlag As String
            Get
                Return fldcdarkz_priv
            End Get
            Set
                ' VB string comparison treats Nothing and String.Empty as equal. Assigning Nothing
                ' while the value is empty therefore keeps the empty string and raises nothing. A
                ' non-empty value replaced by Nothing is stored as Nothing, and StructtoDB needs a
                ' non-Nothing flag to pad.
                If fldcdarkz_priv <> value Then
                    fldcdarkz_priv = value
                    OnPropertyChanged("CdarFlag")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Quantity field, kept like CdarLineNumber: the F0 format rounds it to a whole number, and
        ''' five digits plus a sign fit in its three bytes.
        ''' </summary>
        Public Property fldcdarmenge As Decimal
            Get
                Return fldcdarmenge_priv
            End Get
            Set
                If fldcdarmenge_priv <> value Then
                    fldcdarmenge_priv = value
                    OnPropertyChanged("fldcdarmenge")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written padded to 25 characters. Like CdarFlag, it must not be Nothing when StructtoDB
        ''' runs.
        ''' </summary>
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so code in this assembly can raise the event for a property name
        ''' without assigning a new value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Buffer sent to the engine by every file operation on this instance. The file opened by
    ''' btrOpen is addressed through this same buffer, so the later calls must run on the same
    ''' instance and it must not be cleared while the file is open.
    ''' </summary>
    Dim pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length. Every key buffer is allocated with these 255 bytes and the same length
    ''' goes to the engine. btrOpen also sends 255 for its path buffer, and btrGetDirectory reads
    ''' the directory from a buffer of this size.
    ''' </summary>
    Dim pbKBL As System.Int16 = 255
    Dim pvPtr As IntPtr
    Dim pvStBld As StringBuilder = New StringBuilder()
    Dim pvPtr2 As IntPtr
    Dim pvGC As GCHandle
    Dim pvaBt(24) As Byte
    Dim pva16(0) As UInt16
    Dim pva32(0) As UInt32
    Dim pva64(0) As UInt64
    Dim pvaSng(0) As Single
    Dim pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path. The DataPath constructors keep only its file name and place it in the
    ''' directory they are given, while the DataPath property replaces the whole path.
    ''' </summary>
    Dim pvDataPath As String = "k:\testkassedemo\psql\kacdarsql.mkd"
    ''' <summary>
    ''' btrSetDirectory sends this value, and a successful btrGetDirectory overwrites it.
    ''' </summary>
    Dim pvDirectory As String = String.Empty
    ''' <summary>
    ''' btrOpen sends this only when it contains non-blank characters.
    ''' </summary>
    Dim pvOwnerName As String = String.Empty
    Dim pvKeys As KeysStruct = New tblkacdarsql.KeysStruct()
    ''' <summary>
    ''' Read only by DBtoStruct. When True, the flag and filler lose their padding spaces as they
    ''' are read.
    ''' </summary>
    Dim pvTrimStrings As Boolean = False
    Dim pvFields As FieldsClass = New tblkacdarsql.FieldsClass()
    ''' <summary>
    ''' Records for btrInsertExtended. It stays Nothing until Fields_ext is assigned, and
    ''' btrInsertExtended reads its Length first thing.
    ''' </summary>
    Dim pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Reused by StructtoDB and DBtoStruct, so after a read it holds the raw image of the last
    ''' record read.
    ''' </summary>
    Dim pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only btrInsertExtended writes this value, and only its AmountInserted member.
    ''' </summary>
    Dim pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Only btrGetStat writes this value, and only after a successful call.
    ''' </summary>
    Dim pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Uses the default path, keeps padding on read strings and prepares the byte arrays for
    ''' StructtoDB.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the default constructor, except that Trim_Strings decides whether DBtoStruct trims
    ''' the flag and filler.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Path.Combine joins the given directory with the default file name. For example, a DataPath
    ''' of d:\data yields d:\data followed by a backslash and that file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the two previous constructors: directory-relative path and trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Each record property on this class delegates to the current Fields object. After Fields is
    ''' replaced, these properties read and write the new object.
    ''' </summary>
    Public Property CdarNumber As Decimal
        Get
            Return pvFields.CdarNumber
        End Get
        Set
            pvFields.CdarNumber = value
        End Set
    End Property

    Public Property CdarLineNumber As Decimal
        Get
            Return pvFields.CdarLineNumber
        End Get
        Set
            pvFields.CdarLineNumber = value
        End Set
    End Property

    Public Property CdarFlag As String
        Get
            Return pvFields.CdarFlag
        End Get
        Set
            pvFields.CdarFlag = value
        End Set
    End Property

    Public Property fldcdarmenge As Decimal
        Get
            Return pvFields.fldcdarmenge
        End Get
        Set
            pvFields.fldcdarmenge = value
        End Set
    End Property

    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Only btrOpen reads this path, so a change takes effect at the next open. Setting a full path
    ''' here bypasses the file-name logic of the constructors.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' A value that is empty or whitespace makes btrOpen send no owner at all.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before btrSetDirectory. It is also where btrGetDirectory stores its result.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' KBtoVar writes into the object held here, so callers holding an older reference stop seeing
    ''' updates after a reassignment.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Affects only later reads. Values already in Fields keep their padding.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects later writes and reads to the new one. Handlers attached to
    ''' the old object no longer see record changes.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before btrInsertExtended, whose buffer size follows this array's Length.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Set after every btrInsertExtended call, whether the call succeeded or not.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Filled field by field by btrGetStat. After a failed call it still shows the previous
    ''' successful result.
    ''' </summary>
    Public ReadOnly Property StatInformation As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Decodes the first 13 bytes of a returned key buffer into Keys for key 0. Bytes 10 to 12
    ''' become sgm01 and bytes 0 to 9 become sgm00. Digits are gathered right to left and each is
    ''' inserted at the front of the string. The sign byte contributes only its high nibble; every
    ''' earlier byte then contributes its low nibble and then its high nibble. Any key number other
    ''' than 0 leaves Keys unchanged.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        Dim pvInt1 As Int32
        Dim pvInt3 As Int32
        Dim pvStBld As StringBuilder
        Select Case pKey
            Case CType(CType(0, Int16), Int16)
                pvStBld = New StringBuilder(3)
                ' The / operator in VB divides as floating point, but the masked value is a
                ' multiple of 16, so the quotient is exact and the conversion does not round.
                ' Example: 0x3D gives (61 And 240) / 16 = 48 / 16 = 3.
                pvInt3 = CType(((Translate.Cmmn_ReadByte(pPtr4, 12) And 240) / 16), Int32)
                pvStBld.Insert(0, pvInt3)
                ' Visits bytes 11 and then 10, adding four more digits for five in all.
                For pvInt1 = 2 To 3 Step 1
                    pvInt3 = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 13 - pvInt1)
                    pvStBld.Insert(0, pvInt3 And 15)
                    pvInt3 = CType(((pvInt3 And 240) / 16), Int32)
                    pvStBld.Insert(0, pvInt3)
                Next
                ' Leading zeros do not disturb Decimal.Parse: "00123" parses as 123.
                pvKeys.idx00_key0.sgm01_cdarzeilennr = Decimal.Parse(pvStBld.ToString())
                pvInt3 = Translate.Cmmn_ReadByte(pPtr4, 12) And 15
                ' Only a sign nibble of 13 negates the value. Any other low nibble, including 12,
                ' leaves it positive.
                If pvInt3 = 13 Then
                    pvKeys.idx00_key0.sgm01_cdarzeilennr = Decimal.Negate(pvKeys.idx00_key0.sgm01_cdarzeilennr)
                End If
                pvStBld = New StringBuilder(10)
                pvInt3 = CType(((Translate.Cmmn_ReadByte(pPtr4, 9) And 240) / 16), Int32)
                pvStBld.Insert(0, pvInt3)
                ' Visits bytes 8 down to 0, adding 18 digits to the one from byte 9 for 19 in all.
                For pvInt1 = 2 To 10 Step 1
                    pvInt3 = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 10 - pvInt1)
                    pvStBld.Insert(0, pvInt3 And 15)
                    pvInt3 = CType(((pvInt3 And 240) / 16), Int32)
                    pvStBld.Insert(0, pvInt3)
                Next
                pvKeys.idx00_key0.sgm00_cdarnr = Decimal.Parse(pvStBld.ToString())
                pvInt3 = Translate.Cmmn_ReadByte(pPtr4, 9) And 15
                If pvInt3 = 13 Then
                    pvKeys.idx00_key0.sgm00_cdarnr = Decimal.Negate(pvKeys.idx00_key0.sgm00_cdarnr)
                End If
            ' Other key numbers fall through here and Keys is left as it was.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Marshals the 48-byte data buffer into pvFieldsIntern, then decodes each field into pvFields
    ''' through its setters. Only fields whose value differs raise PropertyChanged. The pDBL
    ''' parameter is not read, because the structure layout alone fixes how many bytes are copied.
    ''' Each numeric field is decoded like the key in KBtoVar: the sign byte first, then earlier
    ''' bytes toward index 0.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim pvInt1 As Int32
        Dim pvInt3 As Int32
        Dim pvStBld As StringBuilder
        pvStBld = New StringBuilder(10)
        ' Byte 9 carries the lowest digit in its high nibble and the sign in its low nibble.
        pvInt3 = CType(((pvFieldsIntern._cdarNrBytes(9) And 240) / 16), Int32)
        pvStBld.Insert(0, pvInt3)
        ' Bytes 8 to 0 each add their low and then their high digit at the front, which builds a
        ' 19-digit string.
        For pvInt1 = 2 To 10 Step 1
            pvInt3 = pvFieldsIntern._cdarNrBytes(10 - pvInt1)
            pvStBld.Insert(0, pvInt3 And 15)
            pvInt3 = CType(((pvInt3 And 240) / 16), Int32)
            pvStBld.Insert(0, pvInt3)
        Next
        pvFields.CdarNumber = Decimal.Parse(pvStBld.ToString())
        pvInt3 = pvFieldsIntern._cdarNrBytes(9) And 15
        If pvInt3 = 13 Then
            pvFields.CdarNumber = Decimal.Negate(pvFields.CdarNumber)
        End If
        ' Example for the three-byte fields: the bytes 0x00 0x12 0x3D give "3", then "23", "123"
        ' and "00123". That parses as 123, and the sign nibble 13 turns it into -123.
        pvStBld = New StringBuilder(3)
        pvInt3 = CType(((pvFieldsIntern._cdarLineNrBytes(2) And 240) / 16), Int32)
        pvStBld.Insert(0, pvInt3)
        For pvInt1 = 2 To 3 Step 1
            pvInt3 = pvFieldsIntern._cdarLineNrBytes(3 - pvInt1)
            pvStBld.Insert(0, pvInt3 And 15)
            pvInt3 = CType(((pvInt3 And 240) / 16), Int32)
            pvStBld.Insert(0, pvInt3)
        Next
        pvFields.CdarLineNumber = Decimal.Parse(pvStBld.ToString())
        pvInt3 = pvFieldsIntern._cdarLineNrBytes(2) And 15
        If pvInt3 = 13 Then
            pvFields.CdarLineNumber = Decimal.Negate(pvFields.CdarLineNumber)
        End If
        ' Without trimming the flag keeps all four characters, padding spaces included, exactly as
        ' stored.
        If pvTrimStrings Then
            pvFields.CdarFlag = New String(pvFieldsIntern._flagChars).Trim()
        Else
            pvFields.CdarFlag = New String(pvFieldsIntern._flagChars)
        End If
        ' The quantity uses the same three-byte decoding as the line number.
        pvStBld = New StringBuilder(3)
        pvInt3 = CType(((pvFieldsIntern._quantityBytes(2) And 240) / 16), Int32)
        pvStBld.Insert(0, pvInt3)
        For pvInt1 = 2 To 3 Step 1
            pvInt3 = pvFieldsIntern._quantityBytes(3 - pvInt1)
            pvStBld.Insert(0, pvInt3 And 15)
            pvInt3 = CType(((pvInt3 And 240) / 16), Int32)
            pvStBld.Insert(0, pvInt3)
        Next
        pvFields.fldcdarmenge = Decimal.Parse(pvStBld.ToString())
        pvInt3 = pvFieldsIntern._quantityBytes(2) And 15
        If pvInt3 = 13 Then
            pvFields.fldcdarmenge = Decimal.Negate(pvFields.fldcdarmenge)
        End If
        ' The filler keeps its trailing spaces unless TrimStrings is set.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If
    End Sub

    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and marshals the image to pPtr2, which must point to at
    ''' least 48 bytes. Each number goes through the same steps: format it with F0, choose the sign
    ''' nibble from a leading minus, and remove characters that Translate.Cmmn_IsDigit rejects. The
    ''' last digit then goes with the sign into the last byte, earlier bytes take digit pairs from
    ''' the right, and the rest are zeroed.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim pvChrs As String
        Dim pvProgr As Int32
        Dim pvInt1 As Int32
        Dim pvInt2 As Int32
        Dim pvInt3 As Int32
        ' F0 rounds away any fractional part, so 12.6 is written as 13.
        pvChrs = pvFields.CdarNumber.ToString("F0")
        ' Only a leading minus selects the negative nibble 13. Everything else, including zero, is
        ' written with 12.
        If CType(pvChrs(0), String) = "-" Then
            pvInt3 = 13
        Else
            pvInt3 = 12
        End If
        ' Walks backwards so each Remove cannot shift the indexes still to be visited.
        For pvInt1 = pvChrs.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvChrs(pvInt1))) Then
                pvChrs = pvChrs.Remove(pvInt1, 1)
            End If
        Next
        ' Index of the next byte to fill, the one just before sign byte 9.
        pvProgr = 8
        pvInt1 = Translate.Cmmn_ChrToInt(pvChrs(pvChrs.Length - 1))
        ' Example: a last digit of 7 on a positive number gives 12 + 7 * 16 = 124, which is 0x7C.
        pvFieldsIntern._cdarNrBytes(9) = CType((pvInt3 + (pvInt1 * 16)), Byte)
        ' Index of the next unused digit, counted from the right.
        pvInt1 = pvChrs.Length - 2
        ' The remaining digits are taken in pairs from the right. The lower-order digit fills the
        ' low nibble and the higher-order one the high nibble. The loop needs two digits left
        ' (pvInt1 > 0) and stops once byte 0 is filled (pvProgr >= 0).
        Do While ((pvInt1 > 0) And (pvProgr >= 0))
            pvInt2 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvInt3 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvFieldsIntern._cdarNrBytes(pvProgr) = CType((pvInt2 + (pvInt3 * 16)), Byte)
            pvProgr -= 1
        Loop
        ' An odd number of remaining digits leaves one over, which goes alone into a low nibble
        ' with a zero high nibble. For "1234", byte 9 takes 4, byte 8 takes 0x23 and the leftover
        ' 1 goes into byte 7 as 0x01.
        If (pvInt1 >= 0) And (pvProgr >= 0) Then
            pvFieldsIntern._cdarNrBytes(pvProgr) = CType(Translate.Cmmn_ChrToInt(pvChrs(pvInt1)), Byte)
            pvProgr -= 1
        End If
        ' Zeroes the leading bytes so that digits from an earlier, longer value do not stay in the
        ' reused array.
        Do While (pvProgr >= 0)
            pvFieldsIntern._cdarNrBytes(pvProgr) = 0
            pvProgr -= 1
        Loop
        ' The line number follows the same steps with three bytes, so filling starts at byte 1 in
        ' front of sign byte 2.
        pvChrs = pvFields.CdarLineNumber.ToString("F0")
        If CType(pvChrs(0), String) = "-" Then
            pvInt3 = 13
        Else
            pvInt3 = 12
        End If
        For pvInt1 = pvChrs.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvChrs(pvInt1))) Then
                pvChrs = pvChrs.Remove(pvInt1, 1)
            End If
        Next
        ' Example for -123: the sign nibble is 13, byte 2 = 13 + 3 * 16 = 61 (0x3D), byte 1 = 0x12
        ' and byte 0 = 0. These are the bytes DBtoStruct turns back into -123.
        pvProgr = 1
        pvInt1 = Translate.Cmmn_ChrToInt(pvChrs(pvChrs.Length - 1))
        pvFieldsIntern._cdarLineNrBytes(2) = CType((pvInt3 + (pvInt1 * 16)), Byte)
        pvInt1 = pvChrs.Length - 2
        ' A value with more than five digits fills bytes 1 and 0 and then stops, so its highest
        ' digits are not written. For example, 123456 is stored as 23456.
        Do While ((pvInt1 > 0) And (pvProgr >= 0))
            pvInt2 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvInt3 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvFieldsIntern._cdarLineNrBytes(pvProgr) = CType((pvInt2 + (pvInt3 * 16)), Byte)
            pvProgr -= 1
        Loop
        If (pvInt1 >= 0) And (pvProgr >= 0) Then
            pvFieldsIntern._cdarLineNrBytes(pvProgr) = CType(Translate.Cmmn_ChrToInt(pvChrs(pvInt1)), Byte)
            pvProgr -= 1
        End If
        Do While (pvProgr >= 0)
            pvFieldsIntern._cdarLineNrBytes(pvProgr) = 0
            pvProgr -= 1
        Loop
        pvFieldsIntern.z_013_cdarkz_nullable = CType(0, Byte)
        ' PadRight adds spaces up to the four bytes the field holds. It needs a flag that is not
        ' Nothing.
        pvFieldsIntern._flagChars = CType(pvFields.CdarFlag.PadRight(4).ToCharArray, Char())
        pvFieldsIntern.z_018_cdarmenge_nullable = CType(0, Byte)
        ' The quantity is packed exactly like the line number: three bytes, at most five digits.
        pvChrs = pvFields.fldcdarmenge.ToString("F0")
        If CType(pvChrs(0), String) = "-" Then
            pvInt3 = 13
        Else
            pvInt3 = 12
        End If
        For pvInt1 = pvChrs.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvChrs(pvInt1))) Then
                pvChrs = pvChrs.Remove(pvInt1, 1)
            End If
        Next
        pvProgr = 1
        pvInt1 = Translate.Cmmn_ChrToInt(pvChrs(pvChrs.Length - 1))
        pvFieldsIntern._quantityBytes(2) = CType((pvInt3 + (pvInt1 * 16)), Byte)
        pvInt1 = pvChrs.Length - 2
        Do While ((pvInt1 > 0) And (pvProgr >= 0))
            pvInt2 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvInt3 = Translate.Cmmn_ChrToInt(pvChrs(pvInt1))
            pvInt1 -= 1
            pvFieldsIntern._quantityBytes(pvProgr) = CType((pvInt2 + (pvInt3 * 16)), Byte)
            pvProgr -= 1
        Loop
        If (pvInt1 >= 0) And (pvProgr >= 0) Then
            pvFieldsIntern._quantityBytes(pvProgr) = CType(Translate.Cmmn_ChrToInt(pvChrs(pvInt1)), Byte)
            pvProgr -= 1
        End If
        Do While (pvProgr >= 0)
            pvFieldsIntern._quantityBytes(pvProgr) = 0
            pvProgr -= 1
        Loop
        ' The single byte before the filler is always 0 on write.
        pvFieldsIntern.z_022_filler_nullable = CType(0, Byte)
        ' The filler is padded with spaces to its 25 bytes and must not be Nothing.
        pvFieldsIntern._fillerChars = CType(pvFields.fldfiller.PadRight(25).ToCharArray, Char())
        ' The caller then hands pPtr2 to the engine as the 48-byte data buffer.
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Builds zero-terminated ANSI copies of the path and, when set, of the owner name in unmanaged
    ''' memory. It then calls operation 0 with the open mode in the key-number slot and frees both
    ''' buffers before returning the status. This overload, like every overload here that takes
    ''' ClientId, calls Func.BTRCALLID. The matching overload without ClientId uses Func.BTRCALL
    ''' with otherwise the same arguments.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim pvPtr As IntPtr
        Dim pvOwnerLength As Int16
        ' The zero written further down lands on this appended character, the last encoded byte of
        ' pvPathStr. The engine therefore sees pvDataPath followed directly by a null.
        Dim pvPathStr As String = (pvDataPath & Translate.Cmmn_GetChar(32))
        Dim pvPtr2 As IntPtr
        ' Byte count under the system default encoding, plus one. Example: a 10-byte path plus the
        ' appended character makes 11 bytes. That gives 12 allocated bytes, 11 copied, and byte 10
        ' set to zero.
        Dim pvPathLength As Int16 = CType((System.Text.Encoding.Default.GetByteCount(pvPathStr) + 1), Int16)
        pvPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvPathLength, Int32))
        ' An owner made only of whitespace counts as none: the call then sends a zero pointer with
        ' length 0.
        If (pvOwnerName.Trim.Length = 0) Then
            pvOwnerLength = 0
            pvPtr = IntPtr.Zero
        Else
            ' One byte more than the owner's character count. The owner's bytes are copied in
            ' front of that final byte, which is then set to zero.
            pvOwnerLength = CType((pvOwnerName.Length + 1), Int16)
            pvPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvOwnerLength, Int32))
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr, (pvOwnerLength - 1))
            Call Translate.Cmmn_WriteByte(pvPtr, (pvOwnerLength - 1), CType(0, Byte))
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPathStr), 0, pvPtr2, (pvPathLength - 1))
        Call Translate.Cmmn_WriteByte(pvPtr2, (pvPathLength - 2), CType(0, Byte))
        ' The path goes in the key-buffer slot, declared as 255 bytes rather than its allocated
        ' size.
        Dim pvReturn As System.Int16 = Func.BTRCALLID(CType(0, Int16), pvPB, pvPtr, pvOwnerLength, pvPtr2, CType(255, Int16), CType(Mode, Int16), ClientId)
        ' The owner buffer exists only when its length is positive, so that is the only case in
        ' which it is freed.
        If (pvOwnerLength > 0) Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturn
    End Function

    ''' <summary>
    ''' Same path and owner handling as the ClientId overload, with the call made through
    ''' Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pvPtr As IntPtr
        Dim pvOwnerLength As Int16
        Dim pvPathStr As String = (pvDataPath & Translate.Cmmn_GetChar(32))
        Dim pvPtr2 As IntPtr
        Dim pvPathLength As Int16 = CType((System.Text.Encoding.Default.GetByteCount(pvPathStr) + 1), Int16)
        pvPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvPathLength, Int32))
        If (pvOwnerName.Trim.Length = 0) Then
            pvOwnerLength = 0
            pvPtr = IntPtr.Zero
        Else
            pvOwnerLength = CType((pvOwnerName.Length + 1), Int16)
            pvPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvOwnerLength, Int32))
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr, (pvOwnerLength - 1))
            Call Translate.Cmmn_WriteByte(pvPtr, (pvOwnerLength - 1), CType(0, Byte))
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPathStr), 0, pvPtr2, (pvPathLength - 1))
        Call Translate.Cmmn_WriteByte(pvPtr2, (pvPathLength - 2), CType(0, Byte))
        Dim pvReturn As System.Int16 = Func.BTRCALL(CType(0, Int16), pvPB, pvPtr, pvOwnerLength, pvPtr2, CType(255, Int16), CType(Mode, Int16))
        If (pvOwnerLength > 0) Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturn
    End Function

    ''' <summary>
    ''' Operation 1 with no data or key buffer. The engine identifies the file through pvPB alone.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Return Func.BTRCALLID(CType(1, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
    End Function

    ''' <summary>
    ''' Closes the file whose state is held in pvPB, using the call without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Return Func.BTRCALL(CType(1, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16))
    End Function

    ''' <summary>
    ''' Encodes Fields into a 48-byte data buffer and sends operation 2 with a 255-byte key buffer.
    ''' When Key_nr is 0 and the call succeeds, the key of the new record is read back into Keys.
    ''' The Finally block frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            Call StructtoDB(pvPtr2)
            Dim pvReturnCode As Short = Func.BTRCALLID(CType(2, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
            ' A negative key number such as NoCurrencyChange skips decoding the key, so Keys keeps
            ' its previous contents.
            If (Key_nr >= 0) Then
                If (pvReturnCode = 0) Then
                    KBtoVar(pvPtr4, CType(Key_nr, Int16))
                End If
            End If
            Return pvReturnCode
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        End Try
    End Function

    ''' <summary>
    ''' Insert through Func.BTRCALL, with the same buffers, key handling and cleanup as the ClientId
    ''' overload.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            Call StructtoDB(pvPtr2)
            Dim pvReturnCode As Short = Func.BTRCALL(CType(2, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
            If (Key_nr >= 0) Then
                If (pvReturnCode = 0) Then
                    KBtoVar(pvPtr4, CType(Key_nr, Int16))
                End If
            End If
            Return pvReturnCode
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        End Try
    End Function

    ''' <summary>
    ''' Operation 3 sends the data buffer and key number only. The engine decides which record is
    ''' updated; this method does not choose it. Keys is refreshed on success for key 0, and both
    ''' buffers are freed in the Finally block.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            Call StructtoDB(pvPtr2)
            Dim pvReturnCode As Short = Func.BTRCALLID(CType(3, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
            If (Key_nr >= 0) Then
                If (pvReturnCode = 0) Then
                    KBtoVar(pvPtr4, CType(Key_nr, Int16))
                End If
            End If
            Return pvReturnCode
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        End Try
    End Function

    ''' <summary>
    ''' Update through Func.BTRCALL, behaving like the ClientId overload.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            Call StructtoDB(pvPtr2)
            Dim pvReturnCode As Short = Func.BTRCALL(CType(3, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
            If (Key_nr >= 0) Then
                If (pvReturnCode = 0) Then
                    KBtoVar(pvPtr4, CType(Key_nr, Int16))
                End If
            End If
            Return pvReturnCode
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 sends no data or key buffer. Fields and Keys keep the values of the record that
    ''' was deleted.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Return Func.BTRCALLID(CType(4, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
    End Function

    ''' <summary>
    ''' Delete through Func.BTRCALL, with empty buffers as above.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Return Func.BTRCALL(CType(4, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16))
    End Function

    ''' <summary>
    ''' Shorthand that reads without a record lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' VartoKB prepares the key buffer for Key_nr, and the call sends operation 5 plus the lock
    ''' bias. On status 0 the record goes into Fields and the engine's key buffer into Keys. On any
    ''' other status both keep their previous values. The buffers are freed only by the lines after
    ''' the call, so an exception inside the decoding leaves them allocated.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 5), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 5), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias, with a key buffer newly built by VartoKB on each call. On
    ''' success Fields receives the record and Keys the key the engine returns.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand that steps to the next key without a lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, the method
    ''' allocates 255 bytes, fills them with VartoKB and hands the pointer back through the ByRef
    ''' parameter; later calls pass it to the engine unchanged. The caller owns that buffer and must
    ''' release it with Marshal.FreeHGlobal, since the method never frees it. Keys is not refreshed
    ''' here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
            Call VartoKB(KeyBuffer, CType(Key_nr, Int16))
            pvReturnCode = _
                 Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        Else
            ' An existing buffer is sent as it stands, carrying whatever the engine last wrote
            ' into it.
            pvReturnCode = _
                 Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer rules as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
            Call VartoKB(KeyBuffer, CType(Key_nr, Int16))
            pvReturnCode = _
                 Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        Else
            pvReturnCode = _
                 Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 6), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand with a caller-owned key buffer and no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand with a caller-owned key buffer, no client id and no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias. The key buffer is built by VartoKB, and on success both
    ''' Fields and Keys are refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand that reads the previous key without a lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The backward counterpart of the caller-owned-buffer btrGetNext. A zero KeyBuffer is
    ''' allocated and filled here and then belongs to the caller, who must free it. Only Fields is
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
            Call VartoKB(KeyBuffer, CType(Key_nr, Int16))
            pvReturnCode = _
                 Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        Else
            pvReturnCode = _
                 Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL. The caller still owns and frees
    ''' KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
            Call VartoKB(KeyBuffer, CType(Key_nr, Int16))
            pvReturnCode = _
                 Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        Else
            pvReturnCode = _
                 Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 7), Int16), pvPB, pvPtr2, pvDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If (pvReturnCode = 0) Then
                Call DBtoStruct(pvPtr2, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand with a caller-owned key buffer and no lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand with a caller-owned key buffer, no client id and no lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Shorthand for the greater-than search without a lock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias, searched from the key buffer VartoKB prepares. On success
    ''' Fields and Keys take the record found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 8), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 8), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the greater-or-equal search without a lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias. It follows the same sequence as btrGetEqual: VartoKB, the
    ''' call, and on status 0 DBtoStruct and KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 9), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 9), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the less-than search without a lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias. Fields and Keys change only when the status is 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 10), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 10), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the less-or-equal search without a lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias. For example, Single_Wait_Record_Lock sends 100 + 11 = 111.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 11), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 11), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the first record by key without a lock.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias, with no VartoKB call. The key buffer goes out
    ''' uninitialized, and only the engine's reply in it is decoded into Keys.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 12), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 12), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the last record by key without a lock.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst, it does not prepare the key buffer before
    ''' the call.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 13), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 13), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
            Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. The 48-byte data buffer receives the statistics block, and
    ''' only the values listed below are taken from it. This method has no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType(15, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(-1, Int16))
        ' Each value is read only on status 0. The offsets used are: record length at 0 (2 bytes),
        ' page size at 2 (2 bytes), index count at 4 (1 byte), file version at 5 (1 byte) and
        ' record count at 6 (4 bytes).
        If (pvReturnCode = 0) Then
            pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(pvPtr2, 0)
        End If
        If (pvReturnCode = 0) Then
            pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(pvPtr2, 2)
        End If
        If (pvReturnCode = 0) Then
            pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(pvPtr2, 4)
        End If
        If (pvReturnCode = 0) Then
            pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(pvPtr2, 5)
        End If
        If (pvReturnCode = 0) Then
            pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(pvPtr2, 6)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Copies Directory as ANSI bytes with a zero terminator into a buffer one byte larger than its
    ''' encoded length. It sends that buffer as the key buffer with no position block and frees it
    ''' afterwards. Example: a 7-byte directory gets 8 bytes, 7 of them copied, and byte 7 set to
    ''' zero.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim pvDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal((System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call Translate.Cmmn_WriteByte(pvDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))
        Dim pvReturnCode As Short
        Dim pvF As Short = CType(17, Int16)
        Dim pvPbuff As IntPtr = IntPtr.Zero
        Dim pvPBlen As Short = 0
        pvReturnCode = Func.BTRCALLID(pvF, Nothing, pvPbuff, pvPBlen, pvDir, CType(0, Int16), CType(0, Int16), ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDir)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pvDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal((System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call Translate.Cmmn_WriteByte(pvDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))
        Dim pvReturnCode As Short
        Dim pvF As Short = CType(17, Int16)
        Dim pvPbuff As IntPtr = IntPtr.Zero
        Dim pvPBlen As Short = 0
        pvReturnCode = Func.BTRCALL(pvF, Nothing, pvPbuff, pvPBlen, pvDir, CType(0, Int16), CType(0, Int16))
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDir)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot and a 255-byte key buffer for the
    ''' answer. Directory is replaced only on status 0, using the ANSI text up to the first zero
    ''' byte.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Short
        Dim pvDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short
        Dim pvF As Short = CType(18, Int16)
        Dim pvPbuff As IntPtr = IntPtr.Zero
        Dim pvPBlen As Short = 0
        pvReturnCode = Func.BTRCALLID(pvF, Nothing, pvPbuff, pvPBlen, pvDir, pbKBL, Disk_Drive_nr, ClientId)
        If (pvReturnCode = 0) Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvDir)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDir)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Short
        Dim pvDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Dim pvReturnCode As Short
        Dim pvF As Short = CType(18, Int16)
        Dim pvPbuff As IntPtr = IntPtr.Zero
        Dim pvPBlen As Short = 0
        pvReturnCode = Func.BTRCALL(pvF, Nothing, pvPbuff, pvPBlen, pvDir, pbKBL, Disk_Drive_nr)
        If (pvReturnCode = 0) Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvDir)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDir)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Operation 22 with Position as a 4-byte data buffer, which the caller allocates and frees.
    ''' The value found there is what btrGetDirectRecord and btrUnlock take as their Position
    ''' argument.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return Func.BTRCALLID(CType(22, Int16), pvPB, Position, CType(4, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return Func.BTRCALL(CType(22, Int16), pvPB, Position, CType(4, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16))
    End Function

    ''' <summary>
    ''' Shorthand that reads by position without a lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the four bytes at Position into the start of the data buffer and sends operation 23
    ''' plus the lock bias. On success the same buffer is decoded into Fields. Position must point
    ''' to at least four readable bytes. Keys is not refreshed, even though a key buffer is
    ''' allocated and sent.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call Translate.Cmmn_WriteInt32(pvPtr2, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 23), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call Translate.Cmmn_WriteInt32(pvPtr2, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 23), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand that steps without a lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias, with a zero key pointer, key length 0 and key number 0.
    ''' Step operations therefore never touch Keys; on success only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 24), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 24), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Sends UnlockKey in the key-number slot and a position length of 4 whenever a non-zero
    ''' Position is given, or 0 otherwise. Example: btrUnlock(OneRecordFromMultipleRecordLock, pos)
    ''' sends -1 with a 4-byte position.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvPosLen As Int16
        If ((Position = CType(Nothing, IntPtr)) OrElse (Position = IntPtr.Zero)) Then
            pvPosLen = 0
        Else
            pvPosLen = 4
        End If
        Return Func.BTRCALLID(CType(27, Int16), pvPB, Position, pvPosLen, IntPtr.Zero, CType(0, Int16), CType(UnlockKey, Int16), ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim pvPosLen As Int16
        If ((Position = CType(Nothing, IntPtr)) OrElse (Position = IntPtr.Zero)) Then
            pvPosLen = 0
        Else
            pvPosLen = 4
        End If
        Return Func.BTRCALL(CType(27, Int16), pvPB, Position, pvPosLen, IntPtr.Zero, CType(0, Int16), CType(UnlockKey, Int16))
    End Function

    ''' <summary>
    ''' Operation 30 with no buffers. Only pvPB identifies the file.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Return Func.BTRCALLID(CType(30, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Return Func.BTRCALL(CType(30, Int16), pvPB, IntPtr.Zero, CType(0, Int16), IntPtr.Zero, CType(0, Int16), CType(0, Int16))
    End Function

    ''' <summary>
    ''' Shorthand for the first step without a lock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias. Like every step operation here, it sends no key buffer and
    ''' refreshes only Fields.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 33), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 33), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the last step without a lock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias. For example, Single_No_Wait_Record_Lock sends 200 + 34 =
    ''' 234.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 34), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 34), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand for the previous step without a lock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias. Fields changes only on status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 35), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 35), Int16), pvPB, pvPtr2, pvDBL, IntPtr.Zero, CType(0, Int16), CType(0, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Allocates 2 bytes plus 50 per element of Fields_ext, lets VartoDB_ext fill the buffer, and
    ''' sends operation 40. The size must fit in Int16: 655 records need 50 * 655 + 2 = 32752 bytes,
    ''' while 656 would need 32802, and that conversion throws OverflowException. A Fields_ext of
    ''' Nothing fails at Length before any memory is allocated.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = CType(((50 * pvFieldsExtr.Length) + 2), Int16)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoDB_ext(pvPtr2)
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType(40, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        ' Keys is refreshed only for key 0 and only on success.
        If (Key_nr >= CType(0, KeyName)) Then
            If (pvReturnCode = 0) Then
                Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
            End If
        End If
        ' The first two bytes are read whatever the status, so ExtendedStatInfo.AmountInserted is
        ' also set after a failed call.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtr2, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pvDBL As Int16 = CType(((50 * pvFieldsExtr.Length) + 2), Int16)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoDB_ext(pvPtr2)
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType(40, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (Key_nr >= CType(0, KeyName)) Then
            If (pvReturnCode = 0) Then
                Call KBtoVar(pvPtr4, CType(Key_nr, Int16))
            End If
        End If
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtr2, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Shorthand that reads by percentage without a lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Shorthand without client id and without lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at the start of the data buffer and sends operation 44 plus
    ''' the lock bias. On success the same buffer is decoded into Fields. VartoKB is not called and
    ''' Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call Translate.Cmmn_WriteInt16(pvPtr2, 0, Percentage)
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType((CType(Lock_Bias, Int16) + 44), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvDBL As Int16 = 48
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call Translate.Cmmn_WriteInt16(pvPtr2, 0, Percentage)
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType((CType(Lock_Bias, Int16) + 44), Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Call DBtoStruct(pvPtr2, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Sends operation 45 with a 4-byte data buffer and a key buffer prepared by VartoKB. On status
    ''' 0, Percentage takes the Int16 in the first two bytes of the reply. Otherwise it keeps the
    ''' caller's value, and Fields and Keys are never changed.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Short
        Dim pvDBL As Int16 = 4
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALLID(CType(45, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16), ClientId)
        If (pvReturnCode = 0) Then
            Percentage = Translate.Cmmn_ReadInt16(pvPtr2, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Short
        Dim pvDBL As Int16 = 4
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pvDBL, Int32))
        Dim pvPtr4 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Call VartoKB(pvPtr4, CType(Key_nr, Int16))
        Dim pvReturnCode As Short = _
             Func.BTRCALL(CType(45, Int16), pvPB, pvPtr2, pvDBL, pvPtr4, pbKBL, CType(Key_nr, Int16))
        If (pvReturnCode = 0) Then
            Percentage = Translate.Cmmn_ReadInt16(pvPtr2, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr4)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        Return pvReturnCode
    End Function

End Class
