' Wraps one file of fixed 47-byte records behind typed properties, moving data between the managed
' FieldsClass and unmanaged buffers around each call to BTRCALL, or to BTRCALLID when a client id
' array is given. Each record method allocates a data block and often a 255-byte key block, fills
' them from Fields (StructtoDB) or Keys (VartoKB), and makes one call whose first argument is an
' operation number plus the chosen lock value. On a zero status it copies the returned record into
' Fields (DBtoStruct) and, in most keyed calls, the returned key into Keys (KBtoVar). The 128-byte
' pvPB array goes with open, close and every record call, so one instance serves one open file at
' a time. Every btr method returns the call's status as it stands, and on a non-zero status Fields
' and Keys keep their earlier values.
Imports System.Runtime.InteropServices
Imports lybtrcom.Translate
Imports lybtrcom.Func
Imports lybtrcom.Globals

Partial Public Class tblkagasqlorte
    ''' <summary>
    ''' Passed as the second argument of open, close and every record call on this instance, so all
    ''' of them hand the callee the same array; the set and get directory calls pass Nothing in its
    ''' place, and a second file needs a second instance.
    ''' </summary>
    Dim pvPB(127) As Byte
    ''' <summary>
    ''' Size in bytes of each key block allocated below and the key length sent with it;
    ''' btrGetDirectory also uses it for its path block, so a returned directory can hold at most
    ''' 254 ANSI bytes before its terminating zero.
    ''' </summary>
    Dim pbKBL As Short = 255
    Dim pvStBld As System.Text.StringBuilder = New System.Text.StringBuilder
    Dim pvPtr As IntPtr
    Dim pvPtr2 As IntPtr
    Dim pvGC As System.Runtime.InteropServices.GCHandle
    Dim pvaBt(29) As Byte
    Dim pva16(0) As UShort
    Dim pva32(0) As UInt32
    Dim pva64(0) As ULong
    Dim pvaSng(0) As Single
    Dim pvaDbl(0) As Double
    ''' <summary>
    ''' Only the file name part of this default survives the DataPath constructors, which join it to
    ''' the caller's directory; the other constructors keep it whole until DataPath is set.
    ''' </summary>
    Dim pvDataPath As String = "k:\testkasseuser\psql\kagasqlorte.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by btrGetDirectory, but only when that call returns
    ''' status 0.
    ''' </summary>
    Dim pvDirectory As String = String.Empty
    ''' <summary>
    ''' When empty or only whitespace, btrOpen sends no owner block at all, just a null pointer with
    ''' length 0.
    ''' </summary>
    Dim pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Source of the key value before keyed reads (VartoKB) and target of the key returned after
    ''' successful keyed calls (KBtoVar); the KeyBuffer overloads and the step calls leave it alone.
    ''' </summary>
    Dim pvKeys As KeysStruct = New KeysStruct
    ''' <summary>
    ''' Read by DBtoStruct on every fetch only; writes ignore it and always pad the text fields to
    ''' their full widths.
    ''' </summary>
    Dim pvTrimStrings As Boolean = False
    Dim pvFields As FieldsClass = New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is assigned; btrInsertExtended reads its Length, so it must
    ''' be set before that call.
    ''' </summary>
    Dim pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Staging copy of the raw record: DBtoStruct overwrites it whole on each fetch and StructtoDB
    ''' refills all seven of its fields before each write, so no value from an earlier call carries
    ''' into a later record.
    ''' </summary>
    Dim pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only its AmountInserted member is written in this class, by btrInsertExtended.
    ''' </summary>
    Dim pvStatExt As StatExtended
    ''' <summary>
    ''' Filled by btrGetStat; its members change only when that call returns status 0.
    ''' </summary>
    Dim pvStatInfo As StatInfo
    ''' <summary>
    ''' btrOpen passes the chosen value, converted to Short, in the slot the record calls use for
    ''' the key number.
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
    ''' Added to the base operation number of each read, e.g. Single_No_Wait_Record_Lock 200 with
    ''' btrGetEqual's base of 5 gives 205; NoRecordLock, 0, leaves the base unchanged and is what
    ''' every overload without a lock argument passes.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' btrUnlock sends the chosen value as the key number, e.g. AllMultipleRecordLocks sends -2.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' UK_ortid is key 0, the only key VartoKB and KBtoVar translate. NoCurrencyChange, -1, makes
    ''' btrInsert, btrUpdate and btrInsertExtended skip copying the key back, and with it VartoKB
    ''' writes nothing into the key block.
    ''' </summary>
    Public Enum KeyName As Integer
        UK_ortid = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Pack 1 removes padding so the managed layout matches the record byte for byte: 4 + 1 + 4 + 1
    ''' + 6 + 1 + 30 = 47. The char arrays marshal at one byte per character under the default ANSI
    ''' character set of StructLayout, which is why the array lengths equal the byte widths.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=47)>
    Friend Structure FieldsClass_priv 'size 47 Bytes
        Friend OrtId As Int32 'Offset:0, Size:4
        ''' <summary>
        ''' One byte stands before each text field; StructtoDB always writes 0 into these and
        ''' DBtoStruct never reads them into Fields.
        ''' </summary>
        Friend z_004_staat_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
        Friend Staat() As Char 'Offset:5, Size:4
        Friend z_009_plz_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
        Friend Plz() As Char 'Offset:10, Size:6
        Friend z_016_ortsname_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
        Friend OrtsName() As Char 'Offset:17, Size:30
        Friend Sub initi()
        End Sub
    End Structure
    ''' <summary>
    ''' Managed view of one record. Each setter compares with the stored value first, so
    ''' PropertyChanged fires only on a real change; fetching the same record twice raises events
    ''' the first time at most.
    ''' </summary>
    Public Class FieldsClass
        Implements Global.System.ComponentModel.INotifyPropertyChanged
        Private fldortid_priv As Int32 = 0
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Private fldstaat_priv As String = String.Empty
        Private fldplz_priv As String = String.Empty
        Private fldortsname_priv As String = String.Empty
        'offset = 0, Size = 4
        Property fldortid() As Int32
            Get
                fldortid = fldortid_priv
            End Get
            Set(ByVal value As Int32)
                ' An Int32 comparison, so setting the same number again, e.g. 0 over the initial
                ' 0, raises no event.
                If fldortid_priv <> value Then
                    fldortid_priv = value
                    OnPropertyChanged("fldortid")
                End If
            End Set
        End Property
        'offset = 5, Size = 4
        Property fldstaat() As String
            Get
                fldstaat = fldstaat_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so assigning
                ' Nothing over an empty value raises no event and keeps the empty string.
                ' Assigning Nothing over a non-empty value does store Nothing, and StructtoDB then
                ' calls PadRight on it, so the text fields must hold strings before any insert or
                ' update.
                If fldstaat_priv <> value Then
                    fldstaat_priv = value
                    OnPropertyChanged("fldstaat")
                End If
            End Set
        End Property
        'offset = 10, Size = 6
        Property fldplz() As String
            Get
                fldplz = fldplz_priv
            End Get
            Set(ByVal value As String)
                ' Same rule as fldstaat; the width limit of 6 is not checked here, only padded at
                ' write time.
                If fldplz_priv <> value Then
                    fldplz_priv = value
                    OnPropertyChanged("fldplz")
                End If
            End Set
        End Property
        'offset = 17, Size = 30
        Property fldortsname() As String
            Get
                fldortsname = fldortsname_priv
            End Get
            Set(ByVal value As String)
                ' Same rule as fldstaat; values longer than 30 characters are accepted here and
                ' only padded, not cut, by StructtoDB.
                If fldortsname_priv <> value Then
                    fldortsname_priv = value
                    OnPropertyChanged("fldortsname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Protected Friend, so code in the class, in derived classes or elsewhere in the assembly
        ''' can raise the event with any name; the setters always pass their own property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
    ''' <summary>
    ''' Holds one value per key segment; only key 0 with its single Int32 segment exists. Unlike
    ''' FieldsClass, its setters raise no events.
    ''' </summary>
    Public Class KeysStruct
        Public Class OrtIdIndex
            Private sgm00_ortid_priv As Int32 = 0
            Property sgm00_ortid() As Int32
                Get
                    sgm00_ortid = sgm00_ortid_priv
                End Get
                Set(value As Int32)
                    sgm00_ortid_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created eagerly so the index object exists from the start; VartoKB and KBtoVar
        ''' dereference it with no null check, so assigning Nothing here would make keyed calls
        ''' throw.
        ''' </summary>
        Private idx00_UK_ortid_priv As OrtIdIndex = New OrtIdIndex
        Property idx00_UK_ortid() As OrtIdIndex
            Get
                idx00_UK_ortid = idx00_UK_ortid_priv
            End Get
            Set(value As OrtIdIndex)
                idx00_UK_ortid_priv = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Keeps the default data path and leaves trimming off, so text fields come back at their full
    ''' widths, e.g. fldortsname always 30 characters.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' With Trim_Strings true each fetch applies String.Trim, e.g. a Plz written as '1234' and
    ''' padded to six characters comes back as '1234' rather than with its two trailing pad
    ''' characters.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps only the file name of the default path and joins it to DataPath with Path.Combine,
    ''' e.g. a directory 'D:\data' gives 'D:\data\kagasqlorte.mkd'; an empty DataPath leaves just
    ''' the file name, a relative path.
    ''' </summary>
    Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the two constructors above; neither setting reads the other, so their order does
    ''' not matter.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings

        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Writes the key value from Keys into the front of the key block before a keyed call: for key
    ''' 0 the Int32 ortid fills offsets 0 to 3. Any other key number, including -1, writes nothing
    ''' and leaves the block as allocated, which AllocHGlobal does not zero.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Int16)
        Select Case pKey
            Case 0
                Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_UK_ortid.sgm00_ortid)
        End Select
    End Sub
    ''' <summary>
    ''' Reverse of VartoKB, called only after status 0: reads the 4 bytes at offset 0 back into
    ''' Keys, so Keys shows the key of the record just returned; other key numbers leave Keys
    ''' untouched.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        Select Case pKey
            Case 0
                pvKeys.idx00_UK_ortid.sgm00_ortid = Cmmn_ReadInt32(pPtr4, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Copies the first 47 bytes at pPtr1 into the staging structure, then turns each fixed char
    ''' array into a string. Without trimming each string keeps its full width, e.g. fldstaat is
    ''' always 4 characters long.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        ' Each assignment goes through a FieldsClass setter, so only fields that differ from the
        ' previous record raise PropertyChanged.
        pvFields.fldortid = pvFieldsIntern.OrtId
        ' New String keeps every character of the array; String.Trim removes whitespace at both
        ' ends but not zero characters, so a field holding zeros keeps them even with trimming on.
        pvFields.fldstaat = If(pvTrimStrings, New String(pvFieldsIntern.Staat).Trim, New String(pvFieldsIntern.Staat))
        pvFields.fldplz = If(pvTrimStrings, New String(pvFieldsIntern.Plz).Trim, New String(pvFieldsIntern.Plz))
        pvFields.fldortsname = If(pvTrimStrings, New String(pvFieldsIntern.OrtsName).Trim, New String(pvFieldsIntern.OrtsName))

    End Sub
    ''' <summary>
    ''' Builds the 47-byte record from Fields: each string is padded on the right with spaces to its
    ''' width before becoming a char array, e.g. fldplz '1234' becomes '1234  ', six characters.
    ''' PadRight never shortens, so it guarantees only the minimum width.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.OrtId = pvFields.fldortid
        pvFieldsIntern.z_004_staat_nullable = 0
        pvFieldsIntern.Staat = pvFields.fldstaat.PadRight(4).ToCharArray
        pvFieldsIntern.z_009_plz_nullable = 0
        pvFieldsIntern.Plz = pvFields.fldplz.PadRight(6).ToCharArray
        pvFieldsIntern.z_016_ortsname_nullable = 0
        pvFieldsIntern.OrtsName = pvFields.fldortsname.PadRight(30).ToCharArray

        ' Every caller passes a block of exactly 47 bytes freshly taken from AllocHGlobal,
        ' matching the structure size.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' These four properties forward to whatever object Fields currently holds, so replacing Fields
    ''' changes what they read and write.
    ''' </summary>
    Property fldortid() As Int32
        Get
            fldortid = pvFields.fldortid
        End Get
        Set(ByVal value As Int32)
            pvFields.fldortid = value
        End Set
    End Property
    Property fldstaat() As String
        Get
            fldstaat = pvFields.fldstaat
        End Get
        Set(ByVal value As String)
            pvFields.fldstaat = value
        End Set
    End Property
    Property fldplz() As String
        Get
            fldplz = pvFields.fldplz
        End Get
        Set(ByVal value As String)
            pvFields.fldplz = value
        End Set
    End Property
    Property fldortsname() As String
        Get
            fldortsname = pvFields.fldortsname
        End Get
        Set(ByVal value As String)
            pvFields.fldortsname = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen at call time, so a change has no effect until the next open.
    ''' </summary>
    Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' btrOpen checks the trimmed name for emptiness but sends the untrimmed name, so surrounding
    ''' spaces are kept.
    ''' </summary>
    Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property

    Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Hands out the live object, so changing a segment value through it sets the key used by the
    ''' next keyed read.
    ''' </summary>
    Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Hands out the live object; setting a new one leaves PropertyChanged handlers on the old
    ''' object, since they were attached to that instance.
    ''' </summary>
    Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Entries are counted by btrInsertExtended to size its buffer; set this before that call.
    ''' </summary>
    Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the count read after the last btrInsertExtended, stored whatever status that call
    ''' returned.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Values stay from the last successful btrGetStat; a failing call leaves every member as it
    ''' was.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Builds two zero-terminated ANSI blocks in unmanaged memory, the data path and, if set, the
    ''' owner name, then opens with Mode in the key-number slot. Both blocks are freed once the call
    ''' returns, whatever its status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' One character is appended and then overwritten by the zero below: lLen0 is one more than
        ' the byte count, that byte count is copied and the zero lands at lLen0 - 2. With a
        ' 10-byte path and a one-byte extra character, 11 bytes are copied to offsets 0 to 10,
        ' lLen0 is 12 and offset 10 becomes the zero.
        Dim lDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lPtr0 As IntPtr
        Dim lLen0 As Short = CType(System.Text.Encoding.Default.GetByteCount(lDataPath) + 1, Short)
        lPtr0 = Marshal.AllocHGlobal(lLen0)
        Dim lPtr01 As IntPtr
        Dim lLen01 As Short
        ' A blank or whitespace-only owner sends a null pointer and length 0; otherwise a block of
        ' name length + 1 is filled, e.g. a 6-character owner gets 7 bytes with the zero at offset
        ' 6.
        If pvOwnerName.Trim.Length = 0 Then
            lLen01 = 0
            lPtr01 = Nothing
        Else
            lLen01 = CType(pvOwnerName.Length + 1, Short)
            lPtr01 = Marshal.AllocHGlobal(lLen01)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lPtr01, lLen01 - 1)
            Cmmn_WriteByte(lPtr01, lLen01 - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(lDataPath), 0, lPtr0, lLen0 - 1)
        Cmmn_WriteByte(lPtr0, lLen0 - 2, 0)
        ' The owner block travels in the data-buffer position with its own length, and the path in
        ' the key-buffer position with a fixed length of 255 rather than lLen0.
        btrOpen = BTRCALLID(0, pvPB, lPtr01, lLen01, lPtr0, 255, CType(Mode, Short), ClientId)
        ' Only the owner block that was allocated is freed; when lLen01 is 0 no block exists.
        If lLen01 > 0 Then
            Marshal.FreeHGlobal(lPtr01)
        End If
        Marshal.FreeHGlobal(lPtr0)
    End Function

    ''' <summary>
    ''' Same steps as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim lDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lPtr0 As IntPtr
        Dim lLen0 As Short = CType(System.Text.Encoding.Default.GetByteCount(lDataPath) + 1, Short)
        lPtr0 = Marshal.AllocHGlobal(lLen0)
        Dim lPtr01 As IntPtr
        Dim lLen01 As Short
        If pvOwnerName.Trim.Length = 0 Then
            lLen01 = 0
            lPtr01 = Nothing
        Else
            lLen01 = CType(pvOwnerName.Length + 1, Short)
            lPtr01 = Marshal.AllocHGlobal(lLen01)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lPtr01, lLen01 - 1)
            Cmmn_WriteByte(lPtr01, lLen01 - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(lDataPath), 0, lPtr0, lLen0 - 1)
        Cmmn_WriteByte(lPtr0, lLen0 - 2, 0)
        btrOpen = BTRCALL(0, pvPB, lPtr01, lLen01, lPtr0, 255, CType(Mode, Short))
        If lLen01 > 0 Then
            Marshal.FreeHGlobal(lPtr01)
        End If
        Marshal.FreeHGlobal(lPtr0)
    End Function

    ''' <summary>
    ''' Sends no data or key block, only pvPB, with lengths 0 and key number 0.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, CType(0, Short), ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, CType(0, Short))
    End Function

    ''' <summary>
    ''' Serializes Fields into a 47-byte block and sends an unfilled 255-byte key block that only
    ''' carries the key back; on status 0 with a key number of 0 or more the returned key goes into
    ''' Keys. Try/Finally frees both blocks even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lPtr1)
            btrInsert = BTRCALLID(2, pvPB, lPtr1, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short), ClientId)
            ' A failure or NoCurrencyChange (-1) leaves Keys as it was; only a successful call
            ' with a real key number copies the key back.
            If CType(Key_nr, Short) >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(lPtr11, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lPtr11)
            Marshal.FreeHGlobal(lPtr1)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim lDataLen As Short = 47
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lPtr1)
            btrInsert = BTRCALL(2, pvPB, lPtr1, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Short) >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(lPtr11, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lPtr11)
            Marshal.FreeHGlobal(lPtr1)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as btrInsert with operation 3: the whole 47-byte record is written from Fields,
    ''' so every field must hold its intended value, and on success the returned key goes into Keys.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lPtr1)
            btrUpdate = BTRCALLID(3, pvPB, lPtr1, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short), ClientId)
            If CType(Key_nr, Short) >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(lPtr11, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lPtr11)
            Marshal.FreeHGlobal(lPtr1)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim lDataLen As Short = 47
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lPtr1)
            btrUpdate = BTRCALL(3, pvPB, lPtr1, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Short) >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(lPtr11, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lPtr11)
            Marshal.FreeHGlobal(lPtr1)
        End Try
    End Function

    ''' <summary>
    ''' Sends only pvPB with key number 0; no record data or key is passed, so the record affected
    ''' is not chosen by anything in this call.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, CType(0, Short), ClientId)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, CType(0, Short))
    End Function

    ''' <summary>
    ''' Reads without a lock by passing NoRecordLock, which leaves the operation number at its base
    ''' of 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fills the key block from Keys and asks for operation lock + 5, e.g.
    ''' Multiple_Wait_Record_Lock gives 305; on status 0 the 47-byte result goes into Fields and the
    ''' key block back into Keys. On any other status Fields and Keys keep their values, and both
    ''' blocks are freed after the call.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        ' The sum is done in Short; the largest combination in this class is 400 + 44 = 444, far
        ' inside its range.
        btrGetEqual = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(5, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetEqual = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(5, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Rebuilds the key block from Keys on every call and asks for lock + 6, so nothing of an
    ''' earlier call's key block is kept; on success Fields and Keys take the returned record and
    ''' key.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetNext = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetNext = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetNext = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key block across calls. With IntPtr.Zero a new 255-byte block is
    ''' allocated, seeded from Keys and handed back through KeyBuffer; it is not freed here, so the
    ''' caller owns it and must release it with Marshal.FreeHGlobal. A non-zero KeyBuffer is sent as
    ''' it stands, without VartoKB. Keys is never updated by this overload; only Fields changes on
    ''' success.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lRet As Short
        ' Any value other than IntPtr.Zero is taken to point at a block of at least pbKBL bytes.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lRet = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        Else
            lRet = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        End If
        ' Only the data block is freed; KeyBuffer stays with the caller.
        Marshal.FreeHGlobal(lPtr2)
        btrGetNext = lRet
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lRet As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lRet = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        Else
            lRet = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(6, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lPtr2)
        btrGetNext = lRet
    End Function

    ''' <summary>
    ''' Passes NoRecordLock; the caller still owns and must free any block allocated into KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of btrGetNext with base 7: NoRecordLock gives 7 and Single_Wait_Record_Lock gives
    ''' 107; the key block is rebuilt from Keys and read back on success.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetPrevious = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetPrevious = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetPrevious = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same ownership as the KeyBuffer overloads of btrGetNext: a zero pointer is replaced by a
    ''' fresh block the caller must free, a non-zero one is sent unchanged, and Keys is left alone.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lRet As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lRet = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        Else
            lRet = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lPtr2)
        btrGetPrevious = lRet
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lRet As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lRet = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        Else
            lRet = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(7, Short)), Short), pvPB, lPtr2, lDataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If lRet = 0 Then
                DBtoStruct(lPtr2, lDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lPtr2)
        btrGetPrevious = lRet
    End Function

    ''' <summary>
    ''' Passes NoRecordLock; any block allocated into KeyBuffer still belongs to the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read with base 8, e.g. Single_No_Wait_Record_Lock gives 208; Keys supplies the key
    ''' value before the call and receives the returned key after a successful one.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetGreater = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(8, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetGreater = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(8, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetGreater = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read with base 9, e.g. Multiple_No_Wait_Record_Lock gives 409; Fields and Keys change
    ''' only on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(9, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(9, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read with base 10, e.g. Single_Wait_Record_Lock gives 110; the key block is seeded
    ''' from Keys and copied back on success.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetLessThan = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(10, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetLessThan = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(10, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetLessThan = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read with base 11, e.g. Multiple_Wait_Record_Lock gives 311; on failure Fields and
    ''' Keys keep their earlier values.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetLessThanOrEqual = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(11, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrGetLessThanOrEqual = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(11, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Unlike the comparison reads, VartoKB is not called: the key block is sent unfilled and only
    ''' read back, so the current Keys value plays no part; base 12, and on success Fields and, for
    ''' key 0, Keys take the returned record and key.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(12, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(12, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetFirst = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same pattern as btrGetFirst with base 13: no key value is sent, and on success the returned
    ''' record and key fill Fields and Keys.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(13, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(13, Short)), Short), pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrGetLast = 0 Then
            DBtoStruct(lPtr2, lDataLen)
            KBtoVar(lPtr21, Key_nr)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Uses the 47-byte block as a statistics buffer with key number -1 and no client id overload;
    ''' on status 0 it reads ten bytes at fixed offsets: Int16 record length at 0, Int16 page size
    ''' at 2, index count byte at 4, version byte at 5 and Int32 record count at 6.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        btrGetStat = BTRCALL(15, pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(-1, Short))
        ' Each read sits behind the same status test, so either all five members change or none
        ' do.
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lPtr2, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lPtr2, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lPtr2, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lPtr2, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lPtr2, 6)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Sends Directory as a zero-terminated ANSI string in the key-buffer slot, with no pvPB and a
    ''' key length of 0. The block is byte count + 1, e.g. 8 bytes of text get 9 with the zero at
    ''' offset 8; an empty Directory sends a single zero byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALLID(17, Nothing, Nothing, 0, lPtr2, 0, CType(0, Short), ClientId)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, Nothing, 0, lPtr2, 0, CType(0, Short))

        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes a 255-byte block for the callee to fill, with Disk_Drive_nr as the key number and no
    ''' pvPB; on status 0 Directory becomes the ANSI text up to the first zero byte, otherwise it
    ''' keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = pbKBL
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrGetDirectory = BTRCALLID(18, Nothing, Nothing, 0, lPtr2, lDataLen, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lPtr2)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Short
        Dim lDataLen As Short = pbKBL
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrGetDirectory = BTRCALL(18, Nothing, Nothing, 0, lPtr2, lDataLen, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lPtr2)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Position is not allocated here: it must point at 4 writable bytes the caller owns, sent as
    ''' the data block with length 4; the pointer itself is never reassigned despite ByRef.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, Nothing, 0, CType(0, Short), ClientId)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, Nothing, 0, CType(0, Short))
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4 bytes at Position into the front of the record block and sends that block as
    ''' data with lock + 23; on success the same block, now holding a record, is read into Fields.
    ''' The key block goes out unfilled and Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        ' Read and written as an Int32, so exactly 4 bytes are taken; Position must point at
        ' readable memory of at least that size.
        Cmmn_WriteInt32(lPtr2, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(23, Short)), Short), pvPB, lPtr2, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr11)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lPtr2, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(23, Short)), Short), pvPB, lPtr2, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short))
        If btrGetDirectRecord = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr11)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Sends no key block (Nothing with length 0) and key number 0, so Keys plays no part; lock +
    ''' 24, and on success only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepNext = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(24, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short), ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepNext = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(24, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short))
        If btrStepNext = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' A zero Position sends a data length of 0, any other pointer a length of 4 with Position as
    ''' the data block; UnlockKey goes as the key number, e.g. OneRecordFromMultipleRecordLock sends
    ''' -1.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim lDBL As Short
        ' For IntPtr, Nothing is its default value, IntPtr.Zero, so both tests check the same
        ' thing.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lDBL = 0
        Else
            lDBL = 4
        End If
        btrUnlock = BTRCALLID(27, pvPB, Position, lDBL, Nothing, 0, CType(UnlockKey, Short), ClientId)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim lDBL As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lDBL = 0
        Else
            lDBL = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, lDBL, Nothing, 0, CType(UnlockKey, Short))
    End Function

    ''' <summary>
    ''' Sends only pvPB, with no buffers and key number 0.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = BTRCALLID(30, pvPB, Nothing, 0, Nothing, 0, CType(0, Short), ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(30, pvPB, Nothing, 0, Nothing, 0, CType(0, Short))
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step read with base 33 and no key block, e.g. Single_Wait_Record_Lock gives 133; on success
    ''' Fields takes the record and Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepFirst = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(33, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short), ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepFirst = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(33, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short))
        If btrStepFirst = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step read with base 34, e.g. Multiple_No_Wait_Record_Lock gives 434; no key value is sent or
    ''' returned.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepLast = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(34, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short), ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepLast = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(34, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short))
        If btrStepLast = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step read with base 35, e.g. Single_No_Wait_Record_Lock gives 235; only Fields changes, and
    ''' only on status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepPrevious = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(35, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short), ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        btrStepPrevious = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(35, Short)), Short), pvPB, lPtr2, lDataLen, Nothing, 0, CType(0, Short))
        If btrStepPrevious = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Sizes one block for every entry of Fields_ext at 49 bytes each plus 2, e.g. three entries
    ''' give 149 bytes, and passes it to VartoDB_ext before operation 40. The Int16 at offset 0 is
    ''' then stored as AmountInserted on every status, while Keys changes only on success with a key
    ''' number of 0 or more.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Fields_ext must be assigned first, since Length on Nothing throws; the total must also
        ' fit a Short, so 668 entries, giving 32734 bytes, is the most.
        Dim lDataLen As Short = 49 * pvFieldsExtr.Length + 2
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lPtr2)
        btrInsertExtended = BTRCALLID(40, pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If CType(Key_nr, Short) >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(lPtr21, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr2, 0)
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim lDataLen As Short = 49 * pvFieldsExtr.Length + 2
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lPtr2)
        btrInsertExtended = BTRCALL(40, pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If CType(Key_nr, Short) >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(lPtr21, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr2, 0)
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, giving operation 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the record block and sends that block as data
    ''' with lock + 44; on success the same block, now holding a record, is read into Fields. The
    ''' key block goes out unfilled and Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lPtr2, 0, Percentage)
        btrGetByPercentage = BTRCALLID(CType(((CType(Lock_Bias, Short)) + CType(44, Short)), Short), pvPB, lPtr2, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short), ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr11)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDataLen As Short = 47
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr11 As IntPtr
        lPtr11 = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lPtr2, 0, Percentage)
        btrGetByPercentage = BTRCALL(CType(((CType(Lock_Bias, Short)) + CType(44, Short)), Short), pvPB, lPtr2, lDataLen, lPtr11, pbKBL, CType(Key_nr, Short))
        If btrGetByPercentage = 0 Then
            DBtoStruct(lPtr2, lDataLen)
        End If
        Marshal.FreeHGlobal(lPtr11)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Seeds the key block from Keys, uses a 4-byte data block and, on status 0, returns the Int16
    ''' at offset 0 through Percentage. On failure Percentage keeps the caller's value, and Fields
    ''' and Keys are untouched either way.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Short
        Dim lDataLen As Short = 4
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrFindPercentage = BTRCALLID(45, pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short), ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(lPtr2, 0)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Short
        Dim lDataLen As Short = 4
        Dim lPtr2 As IntPtr
        lPtr2 = Marshal.AllocHGlobal(lDataLen)
        Dim lPtr21 As IntPtr
        lPtr21 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr21, Key_nr)
        btrFindPercentage = BTRCALL(45, pvPB, lPtr2, lDataLen, lPtr21, pbKBL, CType(Key_nr, Short))
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(lPtr2, 0)
        End If
        Marshal.FreeHGlobal(lPtr21)
        Marshal.FreeHGlobal(lPtr2)
    End Function

End Class
