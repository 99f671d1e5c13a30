' Wraps one file of fixed 60-byte records, each holding a three-digit signed packed group number,
' a 30-character description and a 26-character filler, and exposes the record manager's
' operations as methods that return its status code, which the methods treat as success when zero.
' Every file operation goes through lybtrcom.Func.BTRCALL or, in the overloads taking ClientId,
' BTRCALLID, passing the shared position block pvPB, so btrOpen must succeed on an instance before
' its other operations and btrClose ends that use. Writes run Fields through StructtoDB into
' unmanaged memory. Reads run the returned bytes through DBtoStruct back into Fields and, for most
' keyed reads, the returned key through KBtoVar into Keys. Calls that need buffers allocate them
' with AllocHGlobal and free them before returning, except the key buffer handed back by the ByRef
' KeyBuffer overloads.
Imports System.Runtime.InteropServices

Partial Public Class CategoryTable

    ''' <summary>
    ''' The same 128-byte array is handed to every file operation of this instance, so whatever
    ''' btrOpen leaves in it reaches later calls; one instance therefore serves one open file, from
    ''' btrOpen to btrClose.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length given for every key buffer, each allocated fresh with AllocHGlobal at this size;
    ''' btrGetDirectory also reads its answer from a buffer of this size.
    ''' </summary>
    Private pbKBL As Short = 255s
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    ''' <summary>
    ''' A lock is not a separate argument: the chosen value is added to the operation code.
    ''' btrGetEqual (code 5) with Single_Wait_Record_Lock (&amp;H64 = 100) sends 105, btrGetNext (6)
    ''' with Multiple_No_Wait_Record_Lock (&amp;H190 = 400) sends 406, and NoRecordLock leaves the
    ''' code as it is.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = &H64
        Single_No_Wait_Record_Lock = &HC8
        Multiple_Wait_Record_Lock = &H12C
        Multiple_No_Wait_Record_Lock = &H190
    End Enum
    ''' <summary>
    ''' btrOpen passes the chosen value unchanged in the key-number position of the call; the class
    ''' neither checks nor combines these values itself.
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
    ''' Sent as the key number of keyed calls. Insert, update and extended insert decode the
    ''' returned key only when this is 0 or more, so NoCurrencyChange (-1) skips KBtoVar; KBtoVar
    ''' itself only decodes key 0.
    ''' </summary>
    Public Enum KeyName As Integer
        Primary = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Sent as the key number of btrUnlock; that method chooses the data length from Position
    ''' alone, not from which of these values is passed.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    Private pvaBt(29) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Full path that btrOpen opens. The DataPath constructors keep only its file name and place it
    ''' under the given folder; the DataPath property instead replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katgsql.mkd"
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent by btrOpen as a zero-terminated owner name; an empty or whitespace-only value means no
    ''' owner buffer is sent at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Decoded key values from keyed calls. Only key 0 exists here, written by KBtoVar after a
    ''' successful call; other key numbers leave it untouched.
    ''' </summary>
    Public Class KeysStruct
        Public Class KeyZeroStruct
            Private sgm00_tgnr_priv As Decimal = Convert.ToDecimal(0)
            Property GroupNumber As Decimal
                Get
                    Return sgm00_tgnr_priv
                End Get
                Set(value As Decimal)
                    sgm00_tgnr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created up front so idx00_key0 is not Nothing when KBtoVar writes GroupNumber through it
        ''' without a check.
        ''' </summary>
        Private idx00_key0_priv As New KeyZeroStruct
        Property idx00_key0 As KeyZeroStruct
            Get
                Return idx00_key0_priv
            End Get
            Set(value As KeyZeroStruct)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' False by default, so DBtoStruct returns the text fields at their full fixed width, trailing
    ''' spaces included.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record in managed form: StructtoDB reads it before inserts and updates, DBtoStruct
    ''' overwrites it after successful reads, and the GroupNumber, GroupDescription and fldfiller
    ''' properties forward to it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; stays Nothing until Fields_ext is set, and its Length sizes
    ''' that call's buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte image of one record. With Pack 1 and the default ANSI character set each Char takes one
    ''' byte, so the fields add up to 2 + 1 + 30 + 1 + 26 = 60, the data length every single-record
    ''' call passes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=60)> Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Group number packed as nibbles: two digits in byte 0, the last digit in the high nibble
        ''' of byte 1 and the sign in its low nibble. StructtoDB writes 0xC or 0xD as the sign; the
        ''' readers treat only 0xD as negative.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend _rawGroupNumber() As Byte ' tgnr 
        ''' <summary>
        ''' StructtoDB sets this and z_033_filler_nullable to zero on every write; DBtoStruct reads
        ''' them along with the structure but uses neither.
        ''' </summary>
        Friend z_002_tgbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend _descriptionChars() As Char ' tgbez 
        Friend z_033_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=26)> Friend _fillerChars() As Char ' filler 
        ''' <summary>
        ''' Gives _rawGroupNumber its two elements. A structure's array field starts as Nothing, and
        ''' StructtoDB indexes into it before any read has replaced the structure, so every
        ''' constructor calls this.
        ''' </summary>
        Friend Sub initi()
            ReDim _rawGroupNumber(1)
        End Sub
    End Structure
    ''' <summary>
    ''' Record values with change notification. Each setter stores the value and raises
    ''' PropertyChanged only when the new value differs, so DBtoStruct loading a record raises
    ''' events just for the fields that changed from the record before.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Private fldtgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldtgbez_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Property fldtgnr As Decimal
            Get
                Return fldtgnr_priv
            End Get
            Set(value As Decimal)
                If fldtgnr_priv <> value Then
                    fldtgnr_priv = value
                    OnPropertyChanged("fldtgnr")
                End If
            End Set
        End Property
        Property fldtgbez As String
            Get
                Return fldtgbez_priv
            End Get
            Set(value As String)
                ' VB's <> on strings treats Nothing as equal to an empty string, so assigning
                ' Nothing over an empty value raises nothing and the empty string stays.
                If fldtgbez_priv <> value Then
                    fldtgbez_priv = value
                    OnPropertyChanged("fldtgbez")
                End If
            End Set
        End Property
        Property fldfiller As String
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
        ''' Protected Friend lets derived classes and other code in the same assembly raise the
        ''' event for any property name without going through a setter.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
    ''' <summary>
    ''' Staging copy shared by StructtoDB and DBtoStruct: a read replaces it whole, and a write
    ''' overwrites every field before it is marshaled out.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Set only by btrInsertExtended and exposed through ExtendedStatInfo.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Set only by btrGetStat and exposed through StatInformation.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo
    ''' <summary>
    ''' Keeps the built-in DataPath and TrimStrings False. Like every constructor, it calls initi
    ''' before any write can use the group-number bytes.
    ''' </summary>
    Public Sub New()

        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Only changes trimming; the built-in path stays.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)

        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the built-in file name and swaps its folder: DataPath D:\db with file name F gives
    ''' D:\db\F. An empty DataPath leaves just the file name, which is a relative path.
    ''' </summary>
    Public Sub New(DataPath As String)


        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))

        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the folder change of the DataPath constructor with the trimming choice.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)

        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Forwards to Fields, so PropertyChanged fires on that FieldsClass instance rather than on
    ''' this class, and only when the value differs.
    ''' </summary>
    Property GroupNumber As Decimal
        Get
            Return pvFields.fldtgnr
        End Get
        Set(value As Decimal)
            pvFields.fldtgnr = value
        End Set
    End Property
    Property GroupDescription As String
        Get
            Return pvFields.fldtgbez
        End Get
        Set(value As String)
            pvFields.fldtgbez = value
        End Set
    End Property
    Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen each time it is called, so changing it only affects later opens. Unlike the
    ''' constructors, it takes a full file path.
    ''' </summary>
    Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen at each call only; changing it does not affect a file already open.
    ''' </summary>
    Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by btrGetDirectory when its call returns 0.
    ''' </summary>
    Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' KBtoVar writes into whatever object this holds, so setting one whose idx00_key0 is Nothing
    ''' makes the next key decode throw.
    ''' </summary>
    Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Read by DBtoStruct on each read, so a change applies from the next record loaded.
    ''' </summary>
    Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the instance changes which object StructtoDB reads and DBtoStruct fills; handlers
    ''' attached to the old instance stop seeing updates.
    ''' </summary>
    Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' The array is stored and returned as the same reference, so changes the caller makes to its
    ''' elements reach btrInsertExtended.
    ''' </summary>
    Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the value last set by btrInsertExtended, or the default before any such call.
    ''' </summary>
    ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds what the last successful btrGetStat read.
    ''' </summary>
    ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Decodes the first two bytes of the key buffer into Keys, using the same packed layout as the
    ''' record's group number. Digits come from the high nibble of byte 1, then the low and high
    ''' nibbles of byte 0, each inserted at the front: bytes 0x12 0x3D give "3", "23", "123", parsed
    ''' as 123 and negated to -123 because the low nibble of byte 1 is 0xD. Any key number other
    ''' than 0 leaves Keys unchanged.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, pKey As Short)
        Dim pByte As Integer
        Dim pVal As Integer
        If pKey = 0s Then
            Dim pStBld As New System.Text.StringBuilder(2)
            Dim x4ByteInd As Integer
            ' The / operator yields a Double here. The masked byte is a multiple of 16, so the
            ' quotient is a whole digit and converts to Integer exactly.
            pVal = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF0) / &H10
            pStBld.Insert(0, pVal)
            ' Runs once (2 To 2), reading only offset 2 - 2 = 0. Byte 0 holds the leading digit
            ' pair, which is inserted in front of the digit already taken from byte 1.
            For x4ByteInd = 2 To 2
                pByte = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - x4ByteInd)
                pVal = pByte And &HF
                pStBld.Insert(0, pVal)
                pVal = (pByte And &HF0) / &H10
                pStBld.Insert(0, pVal)
            Next
            ' The string holds only digits, with no sign or separators, so culture settings do not
            ' affect Parse; the sign is applied afterwards.
            pvKeys.idx00_key0.GroupNumber = Decimal.Parse(pStBld.ToString)
            pVal = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF
            ' Only 0xD negates; 0xC or any other sign nibble leaves the value positive.
            If pVal = &HD Then pvKeys.idx00_key0.GroupNumber = Decimal.Negate(pvKeys.idx00_key0.GroupNumber)
        End If
    End Sub
    ''' <summary>
    ''' Turns the 60 bytes of a successful read into Fields. PtrToStructure copies them into
    ''' pvFieldsIntern, the group number is decoded as in KBtoVar, and the two text fields become
    ''' strings at their full fixed width unless TrimStrings is set. Each assignment to Fields goes
    ''' through the FieldsClass setters, so events fire only for changed values.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Short)
        Dim x4ByteInd As Integer
        Dim pByte As Integer
        ' Replaces pvFieldsIntern entirely, including the array from initi, with arrays sized by
        ' the SizeConst values 2, 30 and 26.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim pStBld As New System.Text.StringBuilder(2)
        Dim pVal As Integer
        ' Same decoding as KBtoVar, but from the marshaled array rather than from unmanaged
        ' memory: 0x04 0x5D gives "5", then "45", then "045", which is parsed as 45 and negated to
        ' -45.
        pVal = (pvFieldsIntern._rawGroupNumber(1) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        For x4ByteInd = 2 To 2
            pByte = pvFieldsIntern._rawGroupNumber(2 - x4ByteInd)
            pVal = pByte And &HF
            pStBld.Insert(0, pVal)
            pVal = (pByte And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        pvFields.fldtgnr = Decimal.Parse(pStBld.ToString)
        pVal = pvFieldsIntern._rawGroupNumber(1) And &HF
        If pVal = &HD Then pvFields.fldtgnr = Decimal.Negate(pvFields.fldtgnr)

        ' Trim drops white space at both ends, so leading spaces stored in the file are lost along
        ' with the padding.
        If pvTrimStrings Then
            pvFields.fldtgbez = New String(pvFieldsIntern._descriptionChars).Trim()
        Else
            ' Untrimmed, the result is always 30 characters long, padding included.
            pvFields.fldtgbez = New String(pvFieldsIntern._descriptionChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If
    End Sub
    ''' <summary>
    ''' Encodes Fields into the 60-byte buffer at pPtr2. The group number is packed into nibbles,
    ''' both text fields are padded with spaces, and StructureToPtr then copies pvFieldsIntern out.
    ''' The F0 format rounds a fraction to a whole number first, so 12.6 is stored as 13.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim x4ByteInd As Integer
        Dim x4StrInd As Integer
        Dim pDecStr As String
        ' -45 becomes "-45", leaving the sign as the first character for the test below.
        pDecStr = pvFields.fldtgnr.ToString("F0")
        Dim pValTeil As Integer
        Dim pValRest As Integer
        Dim pValVz As Integer
        ' The sign is read before the '-' is removed: 0xD for a leading '-', and 0xC otherwise,
        ' zero included.
        If pDecStr(0) = "-" Then
            pValVz = &HD
        Else
            pValVz = &HC
        End If
        ' Walking from the end lets Remove drop a character without shifting the ones still to be
        ' checked.
        For x4StrInd = pDecStr.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(pDecStr(x4StrInd)) Then
                pDecStr = pDecStr.Remove(x4StrInd, 1)
            End If
        Next
        x4ByteInd = 0
        ' The last digit shares byte 1 with the sign, digit high and sign low: for 7, 7 * 16 + 0xC
        ' = 0x7C.
        pValTeil = lybtrcom.Translate.Cmmn_ChrToInt(pDecStr(pDecStr.Length - 1))
        pvFieldsIntern._rawGroupNumber(1) = CByte(pValVz + pValTeil * &H10)
        x4StrInd = pDecStr.Length - 2
        ' Each pass packs two digits into one byte, moving left from byte 0. x4ByteInd starts at
        ' 0, so only one pair fits before it drops below 0. For 1234, byte 1 gets 0x4C, the pair 2
        ' and 3 gives 0x23, and the leading 1 is not stored, which leaves room for three digits.
        While x4StrInd > 0 And x4ByteInd >= 0
            pValRest = lybtrcom.Translate.Cmmn_ChrToInt(pDecStr(x4StrInd))
            pValTeil = lybtrcom.Translate.Cmmn_ChrToInt(pDecStr(x4StrInd - 1))
            pvFieldsIntern._rawGroupNumber(x4ByteInd) = CByte(pValRest + pValTeil * &H10)
            x4ByteInd -= 1
            x4StrInd -= 2
        End While
        ' With exactly two digits, the digit before the last fills byte 0 on its own. So 45 is
        ' stored as 0x04 0x5C and -45 as 0x04 0x5D; 123 gets a pair in byte 0, 0x12 0x3C.
        If x4StrInd >= 0 And x4ByteInd >= 0 Then
            pvFieldsIntern._rawGroupNumber(x4ByteInd) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(pDecStr(x4StrInd)))
            x4ByteInd -= 1
        End If
        'nullify leading bytes for nullable FixedLengthDigits
        For x4ByteInd = x4ByteInd To 0 Step -1
            ' Runs only when no digit reached byte 0. A single digit leaves x4ByteInd at 0, so 7
            ' is stored as 0x00 0x7C and 0 as 0x00 0x0C.
            pvFieldsIntern._rawGroupNumber(x4ByteInd) = 0
        Next
        pvFieldsIntern.z_002_tgbez_nullable = 0
        ' PadRight adds spaces up to the 30 characters of the layout; text of 30 characters or
        ' more keeps its own length.
        pvFieldsIntern._descriptionChars = pvFields.fldtgbez.PadRight(30).ToCharArray()
        pvFieldsIntern.z_033_filler_nullable = 0
        ' Same padding for the 26-character filler.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(26).ToCharArray()
        ' Marshals the staging copy into the 60-byte buffer, with the characters written as ANSI
        ' bytes of the system code page.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Opens the file at DataPath using this instance's position block. The owner name, if any,
    ''' goes in the data-buffer position, the zero-terminated file name in the key-buffer position,
    ''' and Mode as the key number. Both unmanaged buffers are freed after the call, and the status
    ''' is returned unchanged.
    ''' </summary>
    Overridable Function btrOpen(Mode As OpenModes, ClientId() As Byte) As Short
        ' The appended character gives the byte count room for the zero terminator written below.
        Dim pFilnam As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32I)
        Dim pDatPtr As IntPtr
        ' For a 10-byte path, pFilnam has 11 bytes and pFilnamLen is 12. Then 11 bytes are copied,
        ' and offset 10 gets the zero.
        Dim pFilnamLen As Short = CType(System.Text.Encoding.Default.GetByteCount(pFilnam) + 1I, Short)
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFilnamLen)
        Dim pOwnNamLen As Short
        Dim pOwnNamPtr As IntPtr
        Dim nBtrv32 As Short
        ' A blank owner sends a zero pointer with length 0. Otherwise Length + 1 bytes carry the
        ' name and a zero terminator: a 6-character name uses 7 bytes, with the zero at offset 6.
        If pvOwnerName.Trim.Length = 0I Then
            pOwnNamLen = 0I
            pOwnNamPtr = System.IntPtr.Zero
        Else
            pOwnNamLen = CType(pvOwnerName.Length + 1I, Short)
            pOwnNamPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnNamLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnNamPtr, pOwnNamLen - 1I)
            lybtrcom.Translate.Cmmn_WriteByte(pOwnNamPtr, pOwnNamLen - 1I, &H0I)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFilnam), 0, pDatPtr, pFilnamLen - 1I)
        lybtrcom.Translate.Cmmn_WriteByte(pDatPtr, pFilnamLen - 2I, &H0I)
        ' BTRCALLID receives ClientId as well as the same arguments BTRCALL gets in the overload
        ' below.
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H0I, pvPB, pOwnNamPtr, pOwnNamLen, pDatPtr, 255s, Mode, ClientId)

        ' Only an owner buffer that was actually allocated is freed; pOwnNamLen above zero marks
        ' that case.
        If pOwnNamLen > 0I Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwnNamPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        btrOpen = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL without a client id.
    ''' </summary>
    Overridable Function btrOpen(Mode As OpenModes) As Short
        Dim pFilnam As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32I)
        Dim pDatPtr As IntPtr
        Dim pFilnamLen As Short = CType(System.Text.Encoding.Default.GetByteCount(pFilnam) + 1I, Short)
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFilnamLen)
        Dim pOwnNamLen As Short
        Dim pOwnNamPtr As IntPtr
        Dim nBtrv32 As Short
        If pvOwnerName.Trim.Length = 0I Then
            pOwnNamLen = 0I
            pOwnNamPtr = System.IntPtr.Zero
        Else
            pOwnNamLen = CType(pvOwnerName.Length + 1I, Short)
            pOwnNamPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnNamLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnNamPtr, pOwnNamLen - 1I)
            lybtrcom.Translate.Cmmn_WriteByte(pOwnNamPtr, pOwnNamLen - 1I, &H0I)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFilnam), 0, pDatPtr, pFilnamLen - 1I)
        lybtrcom.Translate.Cmmn_WriteByte(pDatPtr, pFilnamLen - 2I, &H0I)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H0I, pvPB, pOwnNamPtr, pOwnNamLen, pDatPtr, 255s, Mode)

        If pOwnNamLen > 0I Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwnNamPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        btrOpen = nBtrv32
    End Function
    ''' <summary>
    ''' Sends only the operation code and position block, with zero pointers and lengths.
    ''' </summary>
    Overridable Function btrClose(ClientId() As Byte) As Short
        btrClose = lybtrcom.Func.BTRCALLID(&H1I, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I, ClientId)

    End Function
    ''' <summary>
    ''' Client-less form of the close above.
    ''' </summary>
    Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(&H1I, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I)

    End Function
    ''' <summary>
    ''' Writes Fields as a new record. StructtoDB fills the data buffer first. On status 0 with a
    ''' key number of 0 or more, the key returned in the key buffer is decoded into Keys.
    ''' </summary>
    Overridable Function btrInsert(Key_nr As KeyName, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        ' Allocated even for a negative key number, since the call is always given a key buffer.
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Try/Finally frees both buffers even if encoding or the call throws.
        Try
            StructtoDB(pDatPtr)
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H2I, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

            ' A negative key number or any non-zero status skips decoding, leaving Keys as it was.
            If Key_nr >= 0I Then
                If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        End Try
        btrInsert = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrInsert(Key_nr As KeyName) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pDatPtr)
            nBtrv32 = lybtrcom.Func.BTRCALL(&H2I, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

            If Key_nr >= 0I Then
                If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        End Try
        btrInsert = nBtrv32
    End Function
    ''' <summary>
    ''' Rewrites a record with the current Fields. The steps match btrInsert; only the operation
    ''' code differs (&amp;H3 against &amp;H2).
    ''' </summary>
    Overridable Function btrUpdate(Key_nr As KeyName, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pDatPtr)
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H3I, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

            If Key_nr >= 0I Then
                If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        End Try
        btrUpdate = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrUpdate(Key_nr As KeyName) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pDatPtr)
            nBtrv32 = lybtrcom.Func.BTRCALL(&H3I, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

            If Key_nr >= 0I Then
                If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)
        End Try
        btrUpdate = nBtrv32
    End Function
    ''' <summary>
    ''' Passes no buffers and key number 0; the position block alone identifies the record to the
    ''' call.
    ''' </summary>
    Overridable Function btrDelete(ClientId() As Byte) As Short
        btrDelete = lybtrcom.Func.BTRCALLID(&H4I, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I, ClientId)

    End Function
    ''' <summary>
    ''' Client-less form of the delete above.
    ''' </summary>
    Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(&H4I, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I)

    End Function
    ''' <summary>
    ''' Defaults to NoRecordLock.
    ''' </summary>
    Overridable Function btrGetEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetEqual = Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    ''' Client-less form with no lock.
    ''' </summary>
    Overridable Function btrGetEqual(Key_nr As KeyName) As Short
        btrGetEqual = Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Looks up a record by key. VartoKB is given the fresh key buffer and key number, and the call
    ''' sends code 5 plus Lock_Bias. Only on status 0 are Fields and then Keys refreshed; any other
    ''' status leaves both as they were and is returned for the caller to inspect.
    ''' </summary>
    Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H5I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetEqual = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H5I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetEqual = nBtrv32
    End Function
    ''' <summary>
    ''' Same shape as btrGetEqual, with code 6 plus Lock_Bias; VartoKB fills a newly allocated key
    ''' buffer on every call.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetNext = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetNext = nBtrv32
    End Function
    ''' <summary>
    ''' Defaults to NoRecordLock.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetNext = Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetNext(Key_nr As KeyName) As Short
        btrGetNext = Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets a caller keep one key buffer across calls. When KeyBuffer is zero, a buffer of pbKBL
    ''' bytes is allocated, passed to VartoKB and handed back through ByRef. Later calls pass that
    ''' pointer on untouched, so the key the previous call left in it is sent again. Keys is not
    ''' updated in either branch.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim nBtrv32 As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            ' This buffer reaches the caller through KeyBuffer and is never freed here; releasing
            ' it with FreeHGlobal is left to the caller.
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr, ClientId)

            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        Else
            ' A reused buffer is passed on as the previous call left it, without calling VartoKB
            ' again.
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr, ClientId)

            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        End If
        ' Only the data buffer is freed; KeyBuffer stays alive for the next call.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetNext = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim nBtrv32 As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            nBtrv32 = lybtrcom.Func.BTRCALL(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr)

            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        Else
            nBtrv32 = lybtrcom.Func.BTRCALL(&H6I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr)

            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetNext = nBtrv32
    End Function
    ''' <summary>
    ''' Defaults to NoRecordLock. KeyBuffer stays ByRef, so a newly allocated buffer still reaches
    ''' the caller.
    ''' </summary>
    Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetNext = Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Same shape as btrGetEqual, with code 7 plus Lock_Bias.
    ''' </summary>
    Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetPrevious = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetPrevious = nBtrv32
    End Function
    Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetPrevious = Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
        btrGetPrevious = Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same key-buffer reuse as the matching btrGetNext overload, with code 7. Both allocate pbKBL
    ''' bytes, so the buffer size matches either way.
    ''' </summary>
    Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim nBtrv32 As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        Else
            nBtrv32 = lybtrcom.Func.BTRCALLID(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetPrevious = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim nBtrv32 As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            nBtrv32 = lybtrcom.Func.BTRCALL(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr)
            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        Else
            nBtrv32 = lybtrcom.Func.BTRCALL(&H7I + Lock_Bias, pvPB, pDatPtr, pDatLen, KeyBuffer, pbKBL, Key_nr)
            If nBtrv32 = 0s Then DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetPrevious = nBtrv32
    End Function
    ''' <summary>
    ''' Defaults to NoRecordLock and keeps KeyBuffer ByRef.
    ''' </summary>
    Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetPrevious = Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
    Overridable Function btrGetGreater(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreater = Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetGreater(Key_nr As KeyName) As Short
        btrGetGreater = Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual, with code 8 plus Lock_Bias.
    ''' </summary>
    Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H8I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetGreater = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H8I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetGreater = nBtrv32
    End Function
    Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual, with code 9 plus Lock_Bias.
    ''' </summary>
    Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H9I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetGreaterThanOrEqual = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H9I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetGreaterThanOrEqual = nBtrv32
    End Function
    Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThan = Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
        btrGetLessThan = Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual, with code &amp;HA (10) plus Lock_Bias.
    ''' </summary>
    Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&HAI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLessThan = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&HAI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLessThan = nBtrv32
    End Function
    Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThanOrEqual = Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual, with code &amp;HB (11) plus Lock_Bias.
    ''' </summary>
    Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&HBI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLessThanOrEqual = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&HBI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLessThanOrEqual = nBtrv32
    End Function
    Overridable Function btrGetFirst(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetFirst = Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetFirst(Key_nr As KeyName) As Short
        btrGetFirst = Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Code &amp;HC (12) plus Lock_Bias. Unlike the other keyed reads, VartoKB is not called: the
    ''' key buffer goes out unfilled and is decoded into Keys only after a successful call.
    ''' </summary>
    Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&HCI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetFirst = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        nBtrv32 = lybtrcom.Func.BTRCALL(&HCI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetFirst = nBtrv32
    End Function
    Overridable Function btrGetLast(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLast = Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetLast(Key_nr As KeyName) As Short
        btrGetLast = Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Code &amp;HD (13) plus Lock_Bias, with the same unfilled key buffer as btrGetFirst.
    ''' </summary>
    Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&HDI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLast = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        nBtrv32 = lybtrcom.Func.BTRCALL(&HDI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

            KBtoVar(pKeyPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetLast = nBtrv32
    End Function
    ''' <summary>
    ''' Reads file statistics into StatInformation using code &amp;HF (15), a 60-byte data buffer, a
    ''' key buffer of pbKBL bytes and key number -1; there is no lock or ClientId overload. On
    ''' status 0 the values come from fixed offsets, listed below. On failure, StatInformation keeps
    ''' its earlier values.
    ''' </summary>
    Overridable Function btrGetStat() As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        nBtrv32 = lybtrcom.Func.BTRCALL(&HFI, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, -1I)

        If nBtrv32 = 0s Then
            ' Offsets in the returned buffer: record length Int16 at 0, page size Int16 at 2,
            ' index count byte at 4, file version byte at 5, record count Int32 at 6.
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtr, 0I)
        End If
        If nBtrv32 = 0s Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtr, 2I)
        End If
        If nBtrv32 = 0s Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pDatPtr, 4I)
        End If
        If nBtrv32 = 0s Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pDatPtr, 5I)
        End If
        If nBtrv32 = 0s Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pDatPtr, 6I)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetStat = nBtrv32
    End Function
    ''' <summary>
    ''' Sends Directory as a zero-terminated string in the key-buffer position with length 0 and no
    ''' position block. A 7-byte directory takes 8 bytes, with the zero at offset 7; an empty
    ''' Directory sends a single zero byte.
    ''' </summary>
    Overridable Function btrSetDirectory(ClientId() As Byte) As Short
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0I)
        Dim nBtrv32 As Short = lybtrcom.Func.BTRCALLID(&H11, Nothing, System.IntPtr.Zero, 0s, pDir, 0s, 0s, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrSetDirectory = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrSetDirectory() As Short
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0I)
        Dim nBtrv32 As Short = lybtrcom.Func.BTRCALL(&H11, Nothing, System.IntPtr.Zero, 0s, pDir, 0s, 0s)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrSetDirectory = nBtrv32
    End Function
    ''' <summary>
    ''' Disk_Drive_nr goes in as the key number. On status 0, the zero-terminated ANSI text in the
    ''' key buffer of pbKBL bytes becomes Directory; otherwise Directory is unchanged.
    ''' </summary>
    Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId() As Byte) As Short
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short = lybtrcom.Func.BTRCALLID(&H12, Nothing, System.IntPtr.Zero, 0s, pDir, pbKBL, Disk_Drive_nr, ClientId)
        If nBtrv32 = 0s Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pDir)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrGetDirectory = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short = lybtrcom.Func.BTRCALL(&H12, Nothing, System.IntPtr.Zero, 0s, pDir, pbKBL, Disk_Drive_nr)
        If nBtrv32 = 0s Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pDir)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrGetDirectory = nBtrv32
    End Function
    ''' <summary>
    ''' The caller's Position pointer is the 4-byte data buffer the position is written into, so it
    ''' must point to at least 4 bytes of unmanaged memory. The pointer value itself is not
    ''' reassigned, despite ByRef.
    ''' </summary>
    Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Short
        btrGetPosition = lybtrcom.Func.BTRCALLID(&H16I, pvPB, Position, 4s, System.IntPtr.Zero, 0s, &H0I, ClientId)

    End Function
    ''' <summary>
    ''' Client-less form of the position read above.
    ''' </summary>
    Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = lybtrcom.Func.BTRCALL(&H16I, pvPB, Position, 4s, System.IntPtr.Zero, 0s, &H0I)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock; Position is only read, so it is passed by value.
    ''' </summary>
    Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId() As Byte) As Short
        btrGetDirectRecord = Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
        btrGetDirectRecord = Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Direct reads the 4-byte position from the start of the data buffer, and the record then
    ''' overwrites it. The key buffer receives the key, but Keys is not updated.
    ''' </summary>
    Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short
        ' Copies the 4 bytes at Position, for example a buffer filled by btrGetPosition, to offset
        ' 0 of the data buffer.
        lybtrcom.Translate.Cmmn_WriteInt32(pDatPtr, 0I, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0I))

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H17I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetDirectRecord = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short
        lybtrcom.Translate.Cmmn_WriteInt32(pDatPtr, 0I, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0I))

        nBtrv32 = lybtrcom.Func.BTRCALL(&H17I + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetDirectRecord = nBtrv32
    End Function
    Overridable Function btrStepNext(ClientId() As Byte) As Short
        btrStepNext = Me.btrStepNext(RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrStepNext() As Short
        btrStepNext = Me.btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Moves without any key: key pointer zero, length 0 and key number 0, with code &amp;H18 (24)
    ''' plus Lock_Bias. Only Fields is refreshed on status 0.
    ''' </summary>
    Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H18I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepNext = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALL(&H18I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepNext = nBtrv32
    End Function
    ''' <summary>
    ''' Position = Nothing and Position = IntPtr.Zero are the same test for IntPtr, whose Nothing is
    ''' its zero default; either case sends length 0.
    ''' </summary>
    Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId() As Byte) As Short

        Dim pDatLen As Short
        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            pDatLen = 0s
        Else
            ' A non-zero Position is sent with length 4, whatever UnlockKey is.
            pDatLen = 4s
        End If
        btrUnlock = lybtrcom.Func.BTRCALLID(&H1B, pvPB, Position, pDatLen, System.IntPtr.Zero, 0s, UnlockKey, ClientId)

    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short

        Dim pDatLen As Short
        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            pDatLen = 0s
        Else
            pDatLen = 4s
        End If
        btrUnlock = lybtrcom.Func.BTRCALL(&H1B, pvPB, Position, pDatLen, System.IntPtr.Zero, 0s, UnlockKey)

    End Function
    ''' <summary>
    ''' Code &amp;H1E (30) with no buffers, only the position block.
    ''' </summary>
    Overridable Function btrClearOwner(ClientId() As Byte) As Short
        btrClearOwner = lybtrcom.Func.BTRCALLID(&H1E, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I, ClientId)

    End Function
    Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(&H1E, pvPB, System.IntPtr.Zero, 0s, System.IntPtr.Zero, 0s, &H0I)

    End Function
    Overridable Function btrStepFirst(ClientId() As Byte) As Short
        btrStepFirst = Me.btrStepFirst(RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrStepFirst() As Short
        btrStepFirst = Me.btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same keyless steps as btrStepNext, with code &amp;H21 (33) plus Lock_Bias.
    ''' </summary>
    Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H21I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepFirst = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALL(&H21I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepFirst = nBtrv32
    End Function
    Overridable Function btrStepLast(ClientId() As Byte) As Short
        btrStepLast = Me.btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrStepLast() As Short
        btrStepLast = Me.btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same keyless steps as btrStepNext, with code &amp;H22 (34) plus Lock_Bias.
    ''' </summary>
    Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H22I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepLast = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALL(&H22I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepLast = nBtrv32
    End Function
    Overridable Function btrStepPrevious(ClientId() As Byte) As Short
        btrStepPrevious = Me.btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrStepPrevious() As Short
        btrStepPrevious = Me.btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same keyless steps as btrStepNext, with code &amp;H23 (35) plus Lock_Bias.
    ''' </summary>
    Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H23I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepPrevious = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        nBtrv32 = lybtrcom.Func.BTRCALL(&H23I + Lock_Bias, pvPB, pDatPtr, pDatLen, System.IntPtr.Zero, 0s, 0s)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrStepPrevious = nBtrv32
    End Function
    ''' <summary>
    ''' Inserts all of Fields_ext in one call. The buffer holds 62 bytes per record plus 2, so 3
    ''' records need 188 bytes. Fields_ext must hold an array beforehand. More than 528 records
    ''' overflow the Short length (62 * 529 + 2 = 32800), which CType rejects with an
    ''' OverflowException.
    ''' </summary>
    Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim pDatLen As Short = CType(62 * pvFieldsExtr.Length + 2, Short)
        Dim pDatPtrBase As IntPtr
        pDatPtrBase = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoDB_ext is given the buffer base before the call.
        VartoDB_ext(pDatPtrBase)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H28I, pvPB, pDatPtrBase, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        ' Keys is updated only for key numbers 0 or above and status 0, as in btrInsert.
        If Key_nr >= 0I Then
            If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
        End If
        ' Read from the first 2 bytes after every call, success or not, and without a Try, so an
        ' exception above leaves both buffers allocated.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtrBase, 0s)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtrBase)

        btrInsertExtended = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
        Dim pDatLen As Short = CType(62 * pvFieldsExtr.Length + 2, Short)
        Dim pDatPtrBase As IntPtr
        pDatPtrBase = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)

        Dim pKeyPtr As IntPtr
        Dim nBtrv32 As Short
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pDatPtrBase)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H28I, pvPB, pDatPtrBase, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If Key_nr >= 0I Then
            If nBtrv32 = 0s Then KBtoVar(pKeyPtr, Key_nr)
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtrBase, 0s)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtrBase)

        btrInsertExtended = nBtrv32
    End Function
    Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId() As Byte) As Short
        btrGetByPercentage = Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

    End Function
    Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
        btrGetByPercentage = Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Percentage goes in the first 2 bytes of the data buffer, with code &amp;H2C (44) plus
    ''' Lock_Bias. The record read then overwrites those bytes, and only Fields is refreshed on
    ''' status 0.
    ''' </summary>
    Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId() As Byte) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short
        lybtrcom.Translate.Cmmn_WriteInt16(pDatPtr, 0I, Percentage)

        nBtrv32 = lybtrcom.Func.BTRCALLID(&H2CI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetByPercentage = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short

        Dim pDatLen As Short = 60s
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim nBtrv32 As Short
        lybtrcom.Translate.Cmmn_WriteInt16(pDatPtr, 0I, Percentage)

        nBtrv32 = lybtrcom.Func.BTRCALL(&H2CI + Lock_Bias, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            DBtoStruct(pDatPtr, pDatLen)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrGetByPercentage = nBtrv32
    End Function
    ''' <summary>
    ''' Reverse of btrGetByPercentage. VartoKB prepares the key buffer, and the call, with code
    ''' &amp;H2D (45) and no lock bias, uses a 4-byte data buffer. On status 0 the buffer's first 2
    ''' bytes are read into Percentage; on failure Percentage keeps the caller's value.
    ''' </summary>
    Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId() As Byte) As Short

        Dim pDatLen As Short = 4s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALLID(&H2DI, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr, ClientId)

        If nBtrv32 = 0s Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtr, 0I)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrFindPercentage = nBtrv32
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim pDatLen As Short = 4s
        Dim nBtrv32 As Short
        Dim pDatPtr As IntPtr
        pDatPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDatLen)
        Dim pKeyPtr As IntPtr
        pKeyPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(pKeyPtr, Key_nr)
        nBtrv32 = lybtrcom.Func.BTRCALL(&H2DI, pvPB, pDatPtr, pDatLen, pKeyPtr, pbKBL, Key_nr)

        If nBtrv32 = 0s Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDatPtr, 0I)

        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatPtr)

        btrFindPercentage = nBtrv32
    End Function

End Class
