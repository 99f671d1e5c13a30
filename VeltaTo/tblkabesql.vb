Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class tblkabesql


#Region "Constructor"
    ''' <summary>
    ''' Field initializers run before this body, so pvDataPath and pvTrimStrings already hold their
    ''' defaults here. initi gives the packed-number array its two elements, which StructtoDB
    ''' indexes directly; without it the first insert or update made before any read would hit a
    ''' Nothing array.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Trimming only affects what DBtoStruct hands back after a read. Writes are padded to full
    ''' width whether or not this is set.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' DataPath is treated as a folder. The file name is taken from the default path, which the
    ''' field initializer has already set before this line runs, so passing "d:\data" yields that
    ''' folder joined with the default file name. A full file path passed here gets the default name
    ''' appended below it.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same folder-plus-default-name rule as the single-path constructor, with trimming set as
    ''' well. The two assignments don't depend on each other's order.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region "Structs"
    ''' <summary>
    ''' The field widths 2 + 1 + 30 + 1 + 464 add up to the declared Size of 498, the same length
    ''' every record buffer in the class is allocated with. Pack 1 keeps padding out. Under the
    ''' default Ansi character set each Char element marshals to a single byte, which is what makes
    ''' the widths add up to the byte size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=498)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' A signed three-digit packed decimal. Byte 0 carries the hundreds digit in its high
        ''' nibble and the tens digit in its low nibble. Byte 1 carries the units digit in its high
        ''' nibble and the sign in its low nibble: 13 is read as negative and anything else as
        ''' positive, while writes use 12 or 13.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend _packedNumber As Byte()
        ''' <summary>
        ''' StructtoDB always writes zero into this byte, and DBtoStruct never looks at it.
        ''' </summary>
        Friend z_002_besqlbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend _descriptionChars As Char()
        ''' <summary>
        ''' Handled the same way as the description's indicator byte: zeroed on write and not read
        ''' back.
        ''' </summary>
        Friend z_033_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=464)> Friend _fillerChars As Char()

        ''' <summary>
        ''' ReDim with upper bound 1 creates exactly indexes 0 and 1. The two char arrays stay
        ''' Nothing until StructtoDB assigns them, and it does so before every marshal.
        ''' </summary>
        Friend Sub initi()
            ReDim _packedNumber(1)
        End Sub

    End Structure
#End Region

#Region "Enums"
    ''' <summary>
    ''' These values go to the engine in the key-number argument of the open call, not as a separate
    ''' mode argument.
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

    ''' <summary>
    ''' Each value is added to the base operation code by the read and step methods. For example,
    ''' btrGetEqual with Multiple_No_Wait_Record_Lock sends 400 + 5 = 405, and NoRecordLock leaves
    ''' the code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number. KBtoVar decodes only key 0. With NoCurrencyChange (-1), insert and
    ''' update skip reading back the key buffer, and the read methods call KBtoVar with -1, which
    ''' leaves Keys unchanged.
    ''' </summary>
    Public Enum KeyName
        Primary = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Passed as the key number of operation 27, where it selects which held locks to release.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#End Region

#Region "Classes"
    ''' <summary>
    ''' Managed copy of one record, used as the binding target. Each setter stores the value and
    ''' raises PropertyChanged only when the new value differs from the stored one.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

#Region "Field Names"
        Private fldbesqlnr_priv As Decimal = 0
        Private fldbesqlbez_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty
#End Region

#Region "Properties"

        Public Property Number() As Decimal
            Get
                Return fldbesqlnr_priv
            End Get
            Set(ByVal Value As Decimal)
                ' Decimal equality ignores scale, so assigning 1.00 over a stored 1.0 neither
                ' stores the new value nor raises an event. The old scale therefore stays.
                If fldbesqlnr_priv <> Value Then
                    fldbesqlnr_priv = Value
                    OnPropertyChanged("Number")
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Return fldbesqlbez_priv
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing and "" as equal, so switching between those
                ' two values stores nothing and notifies no one.
                If fldbesqlbez_priv <> Value Then
                    fldbesqlbez_priv = Value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the 464-character tail of the record. StructtoDB pads it to full width on write,
        ''' and DBtoStruct fills it on read.
        ''' </summary>
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If fldfiller_priv <> Value Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

#End Region

#Region "Property Changed Event Handler"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The event argument carries the property name exactly as each setter passes it.
        ''' RaiseEvent does nothing when no handler is attached.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the key value the engine returned on the last successful keyed operation. It is kept
    ''' apart from Fields.Number, and only KBtoVar writes to it.
    ''' </summary>
    Public Class KeysStruct

#Region "KeysStruct Classes"

        ''' <summary>
        ''' One segment of key 0. Unlike FieldsClass, its setter stores unconditionally and raises
        ''' no notification.
        ''' </summary>
        Public Class KeySegment

            Private sgm00_besqlnr_priv As Decimal = 0

            Public Property Number() As Decimal
                Get
                    Return sgm00_besqlnr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_besqlnr_priv = Value
                End Set
            End Property

        End Class

#End Region

#Region "KeysStruct Properties"
        ''' <summary>
        ''' Created along with the instance so that KBtoVar can write through it without a check. If
        ''' the setter below replaces it with Nothing, the next KBtoVar for key 0 throws.
        ''' </summary>
        Private idx00_key0_priv As New KeysStruct.KeySegment

        Public Property idx00_key0() As KeysStruct.KeySegment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As KeysStruct.KeySegment)
                idx00_key0_priv = Value
            End Set
        End Property

#End Region

    End Class
#End Region

#Region "Variables"
    ''' <summary>
    ''' A 128-byte position block. The engine keeps the open file's state in it between calls, so
    ''' one instance stands for one open file. Calls made on the same instance from different
    ''' threads share this buffer.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size used for every key buffer the record operations allocate, and the length passed along
    ''' with them. The open call writes the value 255 itself instead of reading this field.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(463) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Starting path of the data file. The constructors that take a folder keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kabesql.mkd"
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent by btrOpen as the owner name. A value of only whitespace is treated as no owner.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct, which checks it separately for each text field.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The current record. StructtoDB reads it before insert and update, and DBtoStruct overwrites
    ''' its properties after each successful read.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' The batch btrInsertExtended sends. It stays Nothing until Fields_ext is assigned.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Staging copy of the raw record. DBtoStruct replaces it wholesale, and StructtoDB overwrites
    ''' every member before marshalling, so bytes from an earlier read never reach a write.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only btrInsertExtended writes to it.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Only btrGetStat writes to it, and only when the stat call returns 0.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo
#End Region


#Region "Properties"

    ''' <summary>
    ''' These three properties forward to whatever object pvFields holds at the time of the call, so
    ''' they follow any replacement made through Fields.
    ''' </summary>
    Public Property Number() As Decimal
        Get
            Number = pvFields.Number
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Number = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = pvFields.Description
        End Get
        Set(ByVal Value As String)
            pvFields.Description = Value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    Public Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects later reads into the new instance, and handlers attached to
    ''' the old one stop receiving changes. Setting Nothing makes the forwarding properties throw,
    ''' and so does StructtoDB when it reads Number.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns and stores the array reference itself. Changes the caller makes to the elements are
    ''' therefore what btrInsertExtended sends.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

#End Region

#Region "Local Functions"

    ''' <summary>
    ''' Decodes the key the engine left in the key buffer, using the same nibble layout as the
    ''' record's packed number. Only key 0 is handled; any other key number, including -1, leaves
    ''' Keys untouched. For example, key bytes 0x12 and 0x3D give the string "123", and sign nibble
    ''' 13 turns the result into -123.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)

        Dim zi As Integer

        If pKey = 0 Then
            Dim i_1 As Integer
            Dim i_3 As Integer
            Dim sbStrg As New System.Text.StringBuilder(2)

            ' The high nibble of byte 1 is the units digit and goes in first. Every later digit is
            ' inserted at position 0, in front of it.
            i_3 = ((Lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 240) / 16)
            sbStrg.Insert(0, i_3)

            ' The loop runs exactly once, with zi equal to 2, so it reads byte 0. It inserts the
            ' low nibble and then the high nibble, leaving the string in hundreds, tens, units
            ' order.
            For zi = 2 To 2
                i_1 = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - zi)
                i_3 = i_1 And 15
                sbStrg.Insert(0, i_3)
                i_3 = (i_1 And 240) / 16
                sbStrg.Insert(0, i_3)
            Next zi

            ' A string such as "045" parses to 45, so the leading zero from the three-digit layout
            ' disappears here.
            pvKeys.idx00_key0.Number = Decimal.Parse(sbStrg.ToString)
            ' Only a sign nibble of 13 negates. The 12 that StructtoDB writes for positive values,
            ' and any other value, leave the number positive.
            i_3 = Lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 15
            If i_3 = 13 Then
                pvKeys.idx00_key0.Number = -pvKeys.idx00_key0.Number
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called only after a call returns status 0. It marshals the whole buffer into the staging
    ''' struct and then converts each field into pvFields through its property setter, so bound
    ''' views receive PropertyChanged for each value that differs.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim zi As Integer
        Dim i_1 As Integer
        Dim i_3 As Integer
        Dim sbStrg As New System.Text.StringBuilder(2)

        ' Reads 498 bytes starting at the pointer. The result replaces pvFieldsIntern entirely,
        ' including a freshly created two-byte packed array.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' Same digit order as KBtoVar: units from the high nibble of byte 1 first, then tens and
        ' hundreds from byte 0 in front of it. For example, bytes 0x04 and 0x5C give "045", which
        ' parses to 45 with a positive sign.
        i_3 = ((pvFieldsIntern._packedNumber(1) And 240) / 16)
        sbStrg.Insert(0, i_3)

        For zi = 2 To 2
            i_1 = pvFieldsIntern._packedNumber(2 - zi)
            i_3 = i_1 And 15
            sbStrg.Insert(0, i_3)
            i_3 = (i_1 And 240) / 16
            sbStrg.Insert(0, i_3)
        Next zi

        pvFields.Number = Decimal.Parse(sbStrg.ToString)
        i_3 = pvFieldsIntern._packedNumber(1) And 15
        If i_3 = 13 Then
            pvFields.Number = -pvFields.Number
        End If

        ' Trim removes leading and trailing whitespace. Untrimmed values keep the 30-character
        ' width that StructtoDB padded to. Zero characters are not whitespace, so a field filled
        ' with zeros stays full length even when trimming is on.
        If pvTrimStrings Then
            pvFields.Description = New String(pvFieldsIntern._descriptionChars).Trim()
        Else
            pvFields.Description = New String(pvFieldsIntern._descriptionChars)
        End If

        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Encodes pvFields into the 498-byte layout at the pointer. Every caller allocates exactly 498
    ''' bytes, which is what StructureToPtr writes at the end.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim zi As Integer
        Dim i_1 As Integer
        Dim i_4 As Integer
        Dim i_5 As Integer
        Dim i_6 As Integer
        ' The F0 format turns the number into a whole-number string, so any fraction is not
        ' stored.
        Dim strWert As String = pvFields.Number.ToString("F0")

        ' The sign is taken from the first character before the non-digits are stripped. The 12
        ' and 13 chosen here are the values DBtoStruct and KBtoVar look for.
        If strWert(0) = "-" Then
            i_6 = 13
        Else
            i_6 = 12
        End If

        ' Walks from the end so that Remove never shifts a character that has not been visited
        ' yet. This strips the minus sign along with any other non-digit character.
        For zi = strWert.Length - 1 To 0 Step -1
            If Not Lybtrcom.Translate.Cmmn_IsDigit(strWert(zi)) Then
                strWert = strWert.Remove(zi, 1)
            End If
        Next zi

        i_1 = 0
        ' The last digit goes into the high nibble of byte 1, next to the sign nibble. For 123
        ' that is 3 * 16 + 12 = 60, or 0x3C.
        i_4 = Lybtrcom.Translate.Cmmn_ChrToInt(strWert(strWert.Length - 1))
        pvFieldsIntern._packedNumber(1) = CByte(i_6 + i_4 * 16)
        ' Pairs digits from the right into byte 0, the left digit of each pair going into the high
        ' nibble. Because i_1 starts at 0 and drops to -1, the loop runs at most once. For 123 it
        ' stores 2 + 1 * 16 = 0x12.
        zi = strWert.Length - 2
        Do While zi > 0 And i_1 >= 0
            i_5 = Lybtrcom.Translate.Cmmn_ChrToInt(strWert(zi))
            i_4 = Lybtrcom.Translate.Cmmn_ChrToInt(strWert(zi - 1))
            pvFieldsIntern._packedNumber(i_1) = CByte(i_5 + i_4 * 16)

            i_1 = i_1 - 1
            zi = zi - 2
        Loop

        ' When exactly one digit is left over, it goes alone into the low nibble. For 45 this
        ' stores 0x04 in byte 0, giving the pair 0x04, 0x5C.
        If zi >= 0 And i_1 >= 0 Then

            i_4 = Lybtrcom.Translate.Cmmn_ChrToInt(strWert(zi))
            pvFieldsIntern._packedNumber(i_1) = CByte(i_4)
            i_1 = i_1 - 1
        End If

        ' Zeroes any byte that has not been reached. A single digit such as 7 ends up as 0x00,
        ' 0x7C. With three or more digits i_1 is already -1, so this loop does nothing, and digits
        ' to the left of the last three are not written: 1234 is stored as 0x23, 0x4C, which reads
        ' back as 234.
        For i_1 = i_1 To 0 Step -1
            pvFieldsIntern._packedNumber(i_1) = 0
        Next i_1

        pvFieldsIntern.z_002_besqlbez_nullable = 0
        ' PadRight only lengthens the value, so a shorter description reaches the declared width
        ' of 30. The filler is handled the same way at width 464.
        pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(30).ToCharArray
        pvFieldsIntern.z_033_filler_nullable = 0
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(464).ToCharArray

        ' Copies the full 498-byte layout into the caller's buffer.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#Region "Btrieve Functions"

#Region "BTR-Call 0"

    ''' <summary>
    ''' Opens DataPath with op code 0. The owner name goes in the data buffer, the path in the key
    ''' buffer, and the open mode in the key-number slot. An owner of only whitespace counts as
    ''' none; a non-empty owner is sent untrimmed. The owner buffer size counts characters, so each
    ''' owner character must encode to one byte in Encoding.Default for the length to hold.
    ''' </summary>
    Public Overloads Overridable Function btrOpen(ByVal Mode As OpenModes, _
                                                    ByVal ClientId() As Byte) As Short
        ' The buffer is one byte longer than the encoded path plus the appended character. All
        ' encoded bytes are copied, and then the last copied byte is set to zero. For a five-byte
        ' path and a one-byte appended character, i1 is 7, bytes 0 to 5 are copied, and byte 5
        ' becomes zero, so the path is directly followed by a zero.
        Dim pp1 As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim ppp1 As IntPtr
        Dim i1 As Short = Text.Encoding.Default.GetByteCount(pp1) + 1
        ppp1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i1)
        Dim ppp2 As IntPtr
        Dim i2 As Short
        If pvOwnerName.Trim.Length = 0 Then
            i2 = 0
            ppp2 = IntPtr.Zero
        Else
            i2 = pvOwnerName.Length + 1
            ppp2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
            System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, ppp2, i2 - 1)
            Lybtrcom.Translate.Cmmn_WriteByte(ppp2, i2 - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pp1), 0, ppp1, i1 - 1)
        Lybtrcom.Translate.Cmmn_WriteByte(ppp1, i1 - 2, 0)

        ' Operation 0. The owner buffer goes in as the data buffer with length i2, and the path
        ' goes in as the key buffer with the fixed length 255. The engine fills pvPB, which the
        ' later calls on this instance depend on.
        Dim i3 As Short = Lybtrcom.Func.BTRCALLID(0, pvPB, ppp2, i2, ppp1, 255, Mode, ClientId)

        ' i2 is 0 only in the branch that leaves ppp2 as IntPtr.Zero. Any owner that is not blank
        ' has at least one character, which makes i2 at least 2, so this test frees exactly what
        ' was allocated.
        If i2 > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ppp2)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ppp1)
        btrOpen = i3
    End Function
    ''' <summary>
    ''' Builds the same owner and path buffers as the client-id overload and sends them through
    ''' BTRCALL. The path buffer is freed on every return path, and the owner buffer only when one
    ''' was allocated.
    ''' </summary>
    Public Overloads Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pp1 As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim ppp1 As IntPtr
        Dim i1 As Short = Text.Encoding.Default.GetByteCount(pp1) + 1
        ppp1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i1)
        Dim ppp2 As IntPtr
        Dim i2 As Short
        If pvOwnerName.Trim.Length = 0 Then
            i2 = 0
            ppp2 = IntPtr.Zero
        Else
            i2 = pvOwnerName.Length + 1
            ppp2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
            System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, ppp2, i2 - 1)
            Lybtrcom.Translate.Cmmn_WriteByte(ppp2, i2 - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pp1), 0, ppp1, i1 - 1)
        Lybtrcom.Translate.Cmmn_WriteByte(ppp1, i1 - 2, 0)

        Dim i3 As Short = Lybtrcom.Func.BTRCALL(0, pvPB, ppp2, i2, ppp1, 255, Mode)

        If i2 > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ppp2)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ppp1)
        btrOpen = i3
    End Function

    ''' <summary>
    ''' Operation 1, which carries only the position block. After it, Fields and Keys still hold the
    ''' last values read, but pvPB no longer stands for an open file.
    ''' </summary>
    Public Overloads Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = Lybtrcom.Func.BTRCALLID(1, pvPB, 0, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' The same close, sent through BTRCALL without a client id.
    ''' </summary>
    Public Overloads Overridable Function btrClose() As Short
        btrClose = Lybtrcom.Func.BTRCALL(1, pvPB, 0, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "BTR-Call 2"

    ''' <summary>
    ''' Operation 2. It encodes Fields into a 498-byte buffer and passes a 255-byte key buffer for
    ''' the engine to fill with the new record's key. The Try/Finally releases both buffers even
    ''' when StructtoDB throws, for example when Fields is Nothing.
    ''' </summary>
    Public Overloads Overridable Function btrInsert(ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(ptrFields2)
            btrInsert = Lybtrcom.Func.BTRCALLID(2, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

            ' AndAlso makes sure the key buffer is decoded only when a real key number was
            ' requested and the insert succeeded. With Primary and status 0, Keys then shows the
            ' number as stored, rounded and cut to three digits.
            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(ptrKB1, Key_nr)
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
        End Try

    End Function
    ''' <summary>
    ''' The same insert through BTRCALL, with the same buffer handling and the same key read-back
    ''' rule.
    ''' </summary>
    Public Overloads Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(ptrFields2)
            btrInsert = Lybtrcom.Func.BTRCALL(2, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(ptrKB1, Key_nr)
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
        End Try

    End Function

#End Region

#Region "BTR-Call 3"

    ''' <summary>
    ''' Operation 3. It sends the whole current Fields record for the record that pvPB currently
    ''' points at, so a successful read on this instance has to come first. Buffers and key
    ''' read-back are handled exactly as in btrInsert.
    ''' </summary>
    Public Overloads Overridable Function btrUpdate(ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(ptrFields2)
            btrUpdate = Lybtrcom.Func.BTRCALLID(3, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(ptrKB1, Key_nr)
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
        End Try

    End Function
    ''' <summary>
    ''' The same update through BTRCALL, with the same buffer cleanup in Finally.
    ''' </summary>
    Public Overloads Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(ptrFields2)
            btrUpdate = Lybtrcom.Func.BTRCALL(3, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(ptrKB1, Key_nr)
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
        End Try

    End Function

#End Region

#Region "BTR-Call 4"

    ''' <summary>
    ''' Operation 4 carries only the position block, so it removes the current record, the one the
    ''' last successful read on this instance positioned on.
    ''' </summary>
    Public Overloads Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = Lybtrcom.Func.BTRCALLID(4, pvPB, 0, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overloads Overridable Function btrDelete() As Short
        btrDelete = Lybtrcom.Func.BTRCALL(4, pvPB, 0, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "BTR-Call 5"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the operation code sent is plain 5.
    ''' </summary>
    Public Overloads Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The key buffer is passed through VartoKB before the call, and the lock is added to code 5;
    ''' Single_Wait_Record_Lock, for example, sends 105. Only on status 0 are Fields and Keys
    ''' refreshed, so after any other status both still show the previous record and the returned
    ''' code must be checked first.
    ''' </summary>
    Public Overloads Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                                                    ByVal Lock_Bias As RecordLocks, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetEqual = Lybtrcom.Func.BTRCALLID(Lock_Bias + 5, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' Identical to the client-id version except that it goes through BTRCALL.
    ''' </summary>
    Public Overloads Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                                                    ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetEqual = Lybtrcom.Func.BTRCALL(Lock_Bias + 5, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 6"

    ''' <summary>
    ''' Operation 6 plus lock. The key buffer is rebuilt through VartoKB from this instance before
    ''' every call, instead of carrying over the buffer the engine returned last time.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByVal Lock_Bias As RecordLocks, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetNext = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetNext = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The same next-record read through BTRCALL. Fields and Keys are refreshed only on status 0.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetNext = Lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetNext = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 6.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' If KeyBuffer is IntPtr.Zero, 255 bytes are allocated, passed through VartoKB once, and
    ''' handed back through the ByRef parameter. If it is not zero, the buffer goes to the engine
    ''' unchanged, so the key the engine left there last time drives this call. This method never
    ''' frees KeyBuffer, so the caller owns it, and Keys is not updated along this path.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByRef KeyBuffer As IntPtr, _
                                                    ByVal Lock_Bias As RecordLocks, _
                                                    ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        Else
            btrGetNext = Lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' Same ownership rule as the client-id version: a buffer allocated here is returned to the
    ''' caller and never freed by the class.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByRef KeyBuffer As IntPtr, _
                                                    ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        Else
            btrGetNext = Lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' KeyBuffer stays ByRef through the delegation, so a buffer allocated by the inner overload
    ''' reaches the caller.
    ''' </summary>
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByRef KeyBuffer As IntPtr, _
                                                    ByVal ClientId() As Byte) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                                                    ByRef KeyBuffer As IntPtr) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region "BTR-Call 7"

    ''' <summary>
    ''' Operation 7 plus lock, with the same prepare, call and decode-on-success sequence as
    ''' btrGetNext.
    ''' </summary>
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetPrevious = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetPrevious = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version of the previous-record read, with a freshly prepared key buffer.
    ''' </summary>
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetPrevious = Lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetPrevious = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same caller-owned key-buffer rule as the matching btrGetNext overload: it is allocated only
    ''' when Zero is passed, reused as is otherwise, and never freed here.
    ''' </summary>
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByRef KeyBuffer As IntPtr, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        Else
            btrGetPrevious = Lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version. Only the record is decoded; Keys stays as it was.
    ''' </summary>
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByRef KeyBuffer As IntPtr, _
                                                        ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        Else
            btrGetPrevious = Lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, ptrFields2, i2, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(ptrFields2, i2)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' Passes KeyBuffer ByRef so that a newly allocated buffer comes back out.
    ''' </summary>
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByRef KeyBuffer As IntPtr, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
                                                        ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region "BTR-Call 8"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 8.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus lock. The key buffer is passed through VartoKB first, and both the record
    ''' and the returned key are decoded only on status 0.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetGreater = Lybtrcom.Func.BTRCALLID(Lock_Bias + 8, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetGreater = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version of the greater-than read.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetGreater = Lybtrcom.Func.BTRCALL(Lock_Bias + 8, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetGreater = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 9"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 9.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus lock, following the same sequence as btrGetEqual.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetGreaterThanOrEqual = Lybtrcom.Func.BTRCALLID(Lock_Bias + 9, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version, freeing both buffers after decoding.
    ''' </summary>
    Public Overloads Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetGreaterThanOrEqual = Lybtrcom.Func.BTRCALL(Lock_Bias + 9, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 10"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 10.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus lock. The record and key are decoded only on status 0.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetLessThan = Lybtrcom.Func.BTRCALLID(Lock_Bias + 10, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetLessThan = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version of the less-than read.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetLessThan = Lybtrcom.Func.BTRCALL(Lock_Bias + 10, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetLessThan = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 11"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 11.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus lock, with the same prepare, call and decode sequence as the other keyed
    ''' reads.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetLessThanOrEqual = Lybtrcom.Func.BTRCALLID(Lock_Bias + 11, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version of the less-than-or-equal read.
    ''' </summary>
    Public Overloads Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrGetLessThanOrEqual = Lybtrcom.Func.BTRCALL(Lock_Bias + 11, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 12"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 12.
    ''' </summary>
    Public Overloads Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus lock. Unlike the other keyed reads, the key buffer is not passed through
    ''' VartoKB; it goes to the engine as freshly allocated memory, and only what the engine writes
    ''' back into it is decoded.
    ''' </summary>
    Public Overloads Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = Lybtrcom.Func.BTRCALLID(Lock_Bias + 12, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetFirst = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version, which also leaves the key buffer unprepared before the call.
    ''' </summary>
    Public Overloads Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = Lybtrcom.Func.BTRCALL(Lock_Bias + 12, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetFirst = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 13"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 13.
    ''' </summary>
    Public Overloads Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus lock. As with btrGetFirst, the key buffer is only read back after success
    ''' and never prepared beforehand.
    ''' </summary>
    Public Overloads Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetLast = Lybtrcom.Func.BTRCALLID(Lock_Bias + 13, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetLast = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version of the last-record read.
    ''' </summary>
    Public Overloads Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetLast = Lybtrcom.Func.BTRCALL(Lock_Bias + 13, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetLast = 0 Then
            DBtoStruct(ptrFields2, i2)
            KBtoVar(ptrKB1, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 15"

    ''' <summary>
    ''' Operation 15, with key number -1 and no client-id overload. The record buffer receives the
    ''' statistics, which are then read at fixed offsets. Each of the five assignments repeats the
    ''' same status test, so either all of StatInformation's fields change or none do.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetStat = Lybtrcom.Func.BTRCALL(15, pvPB, ptrFields2, i2, ptrKB1, pbKBL, -1)

        If btrGetStat = 0 Then
            ' The layout read here is a 16-bit value at offset 0, a 16-bit value at offset 2,
            ' single bytes at offsets 4 and 5, and a 32-bit value at offset 6, ten bytes in all
            ' out of the 498 allocated.
            pvStatInfo.RecordLength = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Lybtrcom.Translate.Cmmn_ReadByte(ptrFields2, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Lybtrcom.Translate.Cmmn_ReadByte(ptrFields2, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Lybtrcom.Translate.Cmmn_ReadInt32(ptrFields2, 6)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 17"

    ''' <summary>
    ''' Directory is copied into a buffer one byte longer than its encoded bytes, ending in zero. No
    ''' position block is passed.
    ''' </summary>
    Public Overloads Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim ptrDirectory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, ptrDirectory, Text.Encoding.Default.GetByteCount(pvDirectory))
        Lybtrcom.Translate.Cmmn_WriteByte(ptrDirectory, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' The key length is passed as 0, so the zero byte written just above is the only end
        ' marker the directory string carries.
        btrSetDirectory = Lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, ptrDirectory, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDirectory)
    End Function

    ''' <summary>
    ''' Builds the same zero-terminated directory buffer as the client-id overload and sends it
    ''' through BTRCALL.
    ''' </summary>
    Public Overloads Overridable Function btrSetDirectory() As Short
        Dim ptrDirectory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, ptrDirectory, Text.Encoding.Default.GetByteCount(pvDirectory))
        Lybtrcom.Translate.Cmmn_WriteByte(ptrDirectory, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, ptrDirectory, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDirectory)
    End Function

#End Region

#Region "BTR-Call 18"

    ''' <summary>
    ''' Operation 18. The drive number goes in the key-number slot, and the engine writes the
    ''' directory into a 255-byte buffer. PtrToStringAnsi reads up to the first zero byte. Directory
    ''' changes only on status 0, after which btrSetDirectory can send it back.
    ''' </summary>
    Public Overloads Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, _
                                                         ByVal ClientId() As Byte) As Short
        Dim ptrDirectory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, ptrDirectory, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptrDirectory)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDirectory)
    End Function
    ''' <summary>
    ''' The BTRCALL version. A non-zero status leaves Directory as it was.
    ''' </summary>
    Public Overloads Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim ptrDirectory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, ptrDirectory, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptrDirectory)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDirectory)
    End Function

#End Region

#Region "BTR-Call 22"

    ''' <summary>
    ''' Operation 22. Position serves as the data buffer with length 4, so it has to point at four
    ''' writable bytes owned by the caller. Those bytes are what btrGetDirectRecord and btrUnlock
    ''' later take back.
    ''' </summary>
    Public Overloads Overridable Function btrGetPosition(ByRef Position As IntPtr, _
                                                        ByVal ClientId() As Byte) As Short
        btrGetPosition = Lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overloads Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = Lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "BTR-Call 23"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 23.
    ''' </summary>
    Public Overloads Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                            ByVal Position As IntPtr, _
                                                            ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                            ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The first four bytes of the record buffer are loaded from Position and sent with code 23
    ''' plus lock. On success the engine overwrites the buffer with the record, which is decoded
    ''' into Fields. The key buffer is allocated but not read back, so Keys keeps its earlier value.
    ''' </summary>
    Public Overloads Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                            ByVal Position As IntPtr, _
                                                            ByVal Lock_Bias As RecordLocks, _
                                                            ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Reads a 32-bit value at offset 0 of the caller's position buffer, so the caller's memory
        ' has to hold at least four readable bytes.
        Lybtrcom.Translate.Cmmn_WriteInt32(ptrFields2, 0, Lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = Lybtrcom.Func.BTRCALLID(Lock_Bias + 23, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrGetDirectRecord = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version, which seeds the record buffer the same way.
    ''' </summary>
    Public Overloads Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                            ByVal Position As IntPtr, _
                                                            ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Lybtrcom.Translate.Cmmn_WriteInt32(ptrFields2, 0, Lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = Lybtrcom.Func.BTRCALL(Lock_Bias + 23, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrGetDirectRecord = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 24"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 24.
    ''' </summary>
    Public Overloads Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus lock, with no key buffer, key length 0 and key number 0. Only Fields is
    ''' refreshed on success; Keys is never touched by the step operations.
    ''' </summary>
    Public Overloads Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepNext = Lybtrcom.Func.BTRCALLID(Lock_Bias + 24, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0, ClientId)

        If btrStepNext = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function
    ''' <summary>
    ''' The BTRCALL version of the step-next read.
    ''' </summary>
    Public Overloads Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepNext = Lybtrcom.Func.BTRCALL(Lock_Bias + 24, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0)

        If btrStepNext = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 27"

    ''' <summary>
    ''' For an IntPtr, Nothing is the default value, IntPtr.Zero, so both tests check the same
    ''' thing. A position pointer raises the data length to 4. For example, AllMultipleRecordLocks
    ''' with IntPtr.Zero sends length 0 and key -2, while OneRecordFromMultipleRecordLock with a
    ''' pointer sends length 4 and key -1.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                            ByVal Position As IntPtr, _
                                            ByVal ClientId() As Byte) As Short
        Dim i2 As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            i2 = 0
        Else
            i2 = 4
        End If

        btrUnlock = Lybtrcom.Func.BTRCALLID(27, pvPB, Position, i2, IntPtr.Zero, 0, UnlockKey, ClientId)

    End Function
    ''' <summary>
    ''' The BTRCALL version, applying the same length rule.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                            ByVal Position As IntPtr) As Short
        Dim i2 As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            i2 = 0
        Else
            i2 = 4
        End If

        btrUnlock = Lybtrcom.Func.BTRCALL(27, pvPB, Position, i2, IntPtr.Zero, 0, UnlockKey)

    End Function

#End Region

#Region "BTR-Call 30"

    ''' <summary>
    ''' Operation 30, which carries only the position block, with no buffers and a key number of 0.
    ''' </summary>
    Public Overloads Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = Lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

    End Function
    Public Overloads Overridable Function btrClearOwner() As Short
        btrClearOwner = Lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

    End Function

#End Region

#Region "BTR-Call 33"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 33.
    ''' </summary>
    Public Overloads Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus lock, with no key buffer. Fields is refreshed only on status 0.
    ''' </summary>
    Public Overloads Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, _
                                                            ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepFirst = Lybtrcom.Func.BTRCALLID(Lock_Bias + 33, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0, ClientId)

        If btrStepFirst = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function
    ''' <summary>
    ''' The BTRCALL version of the step-first read.
    ''' </summary>
    Public Overloads Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepFirst = Lybtrcom.Func.BTRCALL(Lock_Bias + 33, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0)

        If btrStepFirst = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 34"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 34.
    ''' </summary>
    Public Overloads Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus lock, with the same record-only decoding as the other step reads.
    ''' </summary>
    Public Overloads Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepLast = Lybtrcom.Func.BTRCALLID(Lock_Bias + 34, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0, ClientId)

        If btrStepLast = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function
    ''' <summary>
    ''' The BTRCALL version of the step-last read.
    ''' </summary>
    Public Overloads Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepLast = Lybtrcom.Func.BTRCALL(Lock_Bias + 34, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0)

        If btrStepLast = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 35"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 35.
    ''' </summary>
    Public Overloads Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus lock. Fields changes only on status 0.
    ''' </summary>
    Public Overloads Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, _
                                                            ByVal ClientId() As Byte) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepPrevious = Lybtrcom.Func.BTRCALLID(Lock_Bias + 35, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0, ClientId)

        If btrStepPrevious = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function
    ''' <summary>
    ''' The BTRCALL version of the step-previous read.
    ''' </summary>
    Public Overloads Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        btrStepPrevious = Lybtrcom.Func.BTRCALL(Lock_Bias + 35, pvPB, ptrFields2, i2, IntPtr.Zero, 0, 0)

        If btrStepPrevious = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 40"

    ''' <summary>
    ''' The buffer size is 500 bytes per record, two more than the 498-byte layout, plus 2. Because
    ''' the size is held in a Short, at most 65 records fit: 500 * 65 + 2 = 32502, while 66 would
    ''' need 33002. Fields_ext has to be assigned before the call, since its Length is read here,
    ''' and VartoDB_ext receives the buffer before it is sent.
    ''' </summary>
    Public Overloads Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 500 * pvFieldsExtr.Length + 2
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(ptrFields2)
        btrInsertExtended = Lybtrcom.Func.BTRCALLID(40, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(ptrKB1, Key_nr)
        End If

        ' Read whatever the status, so after a failed call AmountInserted holds whatever the first
        ' two bytes contain at that point.
        pvStatExt.AmountInserted = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

    ''' <summary>
    ''' The BTRCALL version, with the same size limit and the same unconditional read of
    ''' AmountInserted.
    ''' </summary>
    Public Overloads Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 500 * pvFieldsExtr.Length + 2
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(ptrFields2)
        btrInsertExtended = Lybtrcom.Func.BTRCALL(40, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(ptrKB1, Key_nr)
        End If

        pvStatExt.AmountInserted = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)

    End Function

#End Region

#Region "BTR-Call 44"

    ''' <summary>
    ''' Delegates with NoRecordLock, so the code sent is 44.
    ''' </summary>
    Public Overloads Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                    ByVal Percentage As Short, _
                                                    ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overloads Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                    ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Percentage is written as a 16-bit value at offset 0 of the record buffer, then sent with
    ''' code 44 plus lock. Only Fields is decoded on success; the key buffer is never prepared or
    ''' read back.
    ''' </summary>
    Public Overloads Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                    ByVal Percentage As Short, _
                                                    ByVal Lock_Bias As RecordLocks, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Lybtrcom.Translate.Cmmn_WriteInt16(ptrFields2, 0, Percentage)

        btrGetByPercentage = Lybtrcom.Func.BTRCALLID(Lock_Bias + 44, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version, which seeds the percentage the same way.
    ''' </summary>
    Public Overloads Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                    ByVal Percentage As Short, _
                                                    ByVal Lock_Bias As RecordLocks) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 498
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)
        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Lybtrcom.Translate.Cmmn_WriteInt16(ptrFields2, 0, Percentage)

        btrGetByPercentage = Lybtrcom.Func.BTRCALL(Lock_Bias + 44, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then
            DBtoStruct(ptrFields2, i2)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region

#Region "BTR-Call 45"

    ''' <summary>
    ''' Operation 45, sent without a lock bias and with a 4-byte data buffer. The key buffer is
    ''' passed through VartoKB first. The ByRef Percentage is written only on status 0, so after a
    ''' failure the caller's original value remains.
    ''' </summary>
    Public Overloads Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, _
                                                    ByRef Percentage As Short, _
                                                    ByVal ClientId() As Byte) As Short

        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 4
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrFindPercentage = Lybtrcom.Func.BTRCALLID(45, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr, ClientId)

        If btrFindPercentage = 0 Then
            Percentage = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 0)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function
    ''' <summary>
    ''' The BTRCALL version. Its result is read as a 16-bit value from offset 0 of the four-byte
    ''' buffer.
    ''' </summary>
    Public Overloads Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, _
                                                    ByRef Percentage As Short) As Short
        Dim ptrFields2 As IntPtr
        Dim i2 As Short = 4
        ptrFields2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(i2)

        Dim ptrKB1 As IntPtr
        ptrKB1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(ptrKB1, Key_nr)
        btrFindPercentage = Lybtrcom.Func.BTRCALL(45, pvPB, ptrFields2, i2, ptrKB1, pbKBL, Key_nr)

        If btrFindPercentage = 0 Then
            Percentage = Lybtrcom.Translate.Cmmn_ReadInt16(ptrFields2, 0)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKB1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrFields2)
    End Function

#End Region


#End Region


End Class
