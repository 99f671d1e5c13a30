' Maps a fixed 1129-byte filter-table record to and from a FieldsClass object that raises change
' notices, and wraps each operation of the record engine behind Func.BTRCALL and Func.BTRCALLID as
' a method that returns the engine's status. Almost every operation comes as a pair: the overload
' with a ClientId calls BTRCALLID, and the overload without one calls BTRCALL. Writes run from
' Fields through StructtoDB into an unmanaged buffer and on to the engine. Successful reads run
' from the engine into a buffer and through DBtoStruct into Fields. All record calls on an
' instance share the single pvPB array, and every unmanaged buffer is allocated and freed within
' one method call.
Imports lybtrcom
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Partial Public Class tblkawgsqlfilter
    ''' <summary>
    ''' A 128-byte array passed as the second argument to every engine call except SetDirectory and
    ''' GetDirectory. The same array is reused each time, so whatever btrOpen leaves in it is what
    ''' later calls on this instance hand back, and separate instances never share it.
    ''' </summary>
    Dim pvPB(127) As Byte
    ''' <summary>
    ''' Size of every key buffer allocated here and of the GetDirectory result buffer. It is also
    ''' passed as the key-length argument wherever a key buffer goes with the call.
    ''' </summary>
    Dim pbKBL As Int16 = 255
    Dim pvStBld As New System.Text.StringBuilder

    Dim pvPtr As IntPtr
    Dim pvPtr2 As IntPtr

    Dim pvGC As System.Runtime.InteropServices.GCHandle
    Dim pvaBt(500) As Byte
    Dim pva16(0) As UInt16
    Dim pva32(0) As UInt32
    Dim pva64(0) As UInt64

    Dim pvaSng(0) As Single
    Dim pvaDbl(0) As Double

    ''' <summary>
    ''' Default full path of the data file. The DataPath constructors keep only its file name and
    ''' place it under a new folder, while the DataPath property replaces the whole string.
    ''' </summary>
    Dim pvDataPath As String = "k:\testkasseanton\psql\kawgsqlfilter.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by a successful btrGetDirectory.
    ''' </summary>
    Dim pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen; empty or whitespace-only means no owner buffer is built at all.
    ''' </summary>
    Dim pvOwnerName As String = String.Empty

    Dim pvKeys As New KeysStruct

    ''' <summary>
    ''' When True, DBtoStruct trims every text column it reads; StructtoDB never trims on the way
    ''' out.
    ''' </summary>
    Dim pvTrimStrings As Boolean = False

    ''' <summary>
    ''' The current record as callers see it. Reads mutate this one object in place, so a reference
    ''' taken from Fields stays current until Fields itself is replaced.
    ''' </summary>
    Dim pvFields As New FieldsClass

    ''' <summary>
    ''' Records sent by btrInsertExtended; its length sets that method's buffer size, so it has to
    ''' be assigned before the call.
    ''' </summary>
    Dim pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Only AmountInserted is written in this class, by btrInsertExtended.
    ''' </summary>
    Dim pvStatExt As Globals.StatExtended
    Dim pvStatInfo As Globals.StatInfo

    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Example: DataPath "d:\data" gives "d:\data\kawgsqlfilter.mkd", because only the file name of
    ''' the default path survives.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same path rule as the single-argument DataPath constructor, plus the trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Raw record layout exchanged with the engine. Pack:=1 removes padding, so the fields sit at
    ''' byte offsets 0 (FilterId), 4 (FilterName), 30 (ColumnName), 71 (ColumnSort), 122
    ''' (ColumnOperator), 623 (ColumnLogicalOperator), 627 (ColumnValue) and 1128 (Flags). These
    ''' widths sum as 4+26+41+51+501+4+501+1 = 1129, matching Size. Changing any SizeConst shifts
    ''' every later offset and breaks the 1129 hard-coded in the record methods.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=1129)> _
    Friend Structure FieldsClass_priv
        Friend FilterId As Int32
        ''' <summary>
        ''' Text columns marshal as fixed in-line character arrays under the structure's default
        ''' ANSI character set, one byte per character, so each SizeConst is also that column's byte
        ''' width in the record.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=26)> _
        Friend FilterName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=41)> _
        Friend ColumnName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=51)> _
        Friend ColumnSort As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=501)> _
        Friend ColumnOperator As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=4)> _
        Friend ColumnLogicalOperator As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=501)> _
        Friend ColumnValue As String
        ''' <summary>
        ''' Bit 0 carries fldcolhidden and bit 1 carries fldstandard; other bits are ignored on read
        ''' and written as zero.
        ''' </summary>
        Friend Flags As System.Byte
        Friend Sub initi()
        End Sub
    End Structure
    ''' <summary>
    ''' Scratch copy of the raw record, overwritten by every successful read and before every write.
    ''' </summary>
    Dim pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' The column properties forward to whichever FieldsClass object Fields holds now, so setting
    ''' them raises that object's PropertyChanged event.
    ''' </summary>
    Public Property fldfilterid() As Int32
        Get
            fldfilterid = Fields.fldfilterid
        End Get
        Set(ByVal Value As Int32)
            Fields.fldfilterid = Value
        End Set
    End Property

    Public Property fldfiltername() As String
        Get
            fldfiltername = Fields.fldfiltername
        End Get
        Set(ByVal Value As String)
            Fields.fldfiltername = Value
        End Set
    End Property

    Public Property fldcolname() As String
        Get
            fldcolname = Fields.fldcolname
        End Get
        Set(ByVal Value As String)
            Fields.fldcolname = Value
        End Set
    End Property

    Public Property fldcolsort() As String
        Get
            fldcolsort = Fields.fldcolsort
        End Get
        Set(ByVal Value As String)
            Fields.fldcolsort = Value
        End Set
    End Property

    Public Property fldcoloperator() As String
        Get
            fldcoloperator = Fields.fldcoloperator
        End Get
        Set(ByVal Value As String)
            Fields.fldcoloperator = Value
        End Set
    End Property

    Public Property fldcollogicaloperator() As String
        Get
            fldcollogicaloperator = Fields.fldcollogicaloperator
        End Get
        Set(ByVal Value As String)
            Fields.fldcollogicaloperator = Value
        End Set
    End Property

    Public Property fldcolvalue() As String
        Get
            fldcolvalue = Fields.fldcolvalue
        End Get
        Set(ByVal Value As String)
            Fields.fldcolvalue = Value
        End Set
    End Property

    Public Property fldcolhidden() As Boolean
        Get
            fldcolhidden = Fields.fldcolhidden
        End Get
        Set(ByVal Value As Boolean)
            Fields.fldcolhidden = Value
        End Set
    End Property

    Public Property fldstandard() As Boolean
        Get
            fldstandard = Fields.fldstandard
        End Get
        Set(ByVal Value As Boolean)
            Fields.fldstandard = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing DataPath changes the whole path, unlike the constructors, which change only the
    ''' folder; the new value is used at the next btrOpen.
    ''' </summary>
    Public Property DataPath As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal pPath As String)
            pvDataPath = pPath
        End Set
    End Property

    Public Property Owner As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal pOwner As String)
            pvOwnerName = pOwner
        End Set
    End Property

    Public Property Directory As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal pDirectory As String)
            pvDirectory = pDirectory
        End Set
    End Property

    ''' <summary>
    ''' Stores and returns the KeysStruct object as is; no engine call reads it.
    ''' </summary>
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
    ''' Swapping Fields changes the object that writes read from and reads fill; handlers attached
    ''' to the old object stop seeing record changes.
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
    ''' Hands out the array itself, so element edits made through it go into the next
    ''' btrInsertExtended.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property


    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property


    ''' <summary>
    ''' Unmarshals the 1129-byte buffer into pvFieldsIntern, then copies each column into pvFields
    ''' through its setters. As a result, PropertyChanged fires only for columns whose value differs
    ''' from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        pvFieldsIntern = CType( _
            System.Runtime.InteropServices.Marshal.PtrToStructure( _
                pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv _
            )

        pvFields.fldfilterid = pvFieldsIntern.FilterId
        ' With TrimStrings on, leading and trailing whitespace is removed; otherwise each string
        ' comes back exactly as the marshaler returns it.
        pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.FilterName.Trim, pvFieldsIntern.FilterName)
        pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.ColumnName.Trim, pvFieldsIntern.ColumnName)
        pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.ColumnSort.Trim, pvFieldsIntern.ColumnSort)
        pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.ColumnOperator.Trim, pvFieldsIntern.ColumnOperator)
        pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.ColumnLogicalOperator.Trim, pvFieldsIntern.ColumnLogicalOperator)
        pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.ColumnValue.Trim, pvFieldsIntern.ColumnValue)
        ' Example: Flags 3 gives hidden True and standard True; Flags 2 gives hidden False and
        ' standard True; Flags 0 clears both.
        pvFields.fldcolhidden = CBool(pvFieldsIntern.Flags And 1)
        pvFields.fldstandard = CBool(pvFieldsIntern.Flags And 2)
    End Sub

    ''' <summary>
    ''' Marshals pvFields into a caller-allocated buffer of at least 1129 bytes; the caller owns
    ''' that buffer and frees it.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.FilterId = pvFields.fldfilterid
        pvFieldsIntern.FilterName = pvFields.fldfiltername
        pvFieldsIntern.ColumnName = pvFields.fldcolname
        pvFieldsIntern.ColumnSort = pvFields.fldcolsort
        pvFieldsIntern.ColumnOperator = pvFields.fldcoloperator
        pvFieldsIntern.ColumnLogicalOperator = pvFields.fldcollogicaloperator
        pvFieldsIntern.ColumnValue = pvFields.fldcolvalue
        ' Starting from zero stops flag bits of an earlier record from carrying over.
        pvFieldsIntern.Flags = 0
        ' CByte(True) is 255 and CByte(False) is 0, and And binds tighter than Or. Example: with
        ' hidden True and standard False, the first line gives 255 And 1 = 1 and the second gives
        ' (0 And 2) Or 1 = 1.
        pvFieldsIntern.Flags = CByte(pvFields.fldcolhidden) And 1 Or pvFieldsIntern.Flags
        pvFieldsIntern.Flags = CByte(pvFields.fldstandard) And 2 Or pvFieldsIntern.Flags

        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub


    ''' <summary>
    ''' Opens the file at DataPath for a given client, with Mode passed in the key-number slot and
    ''' the owner name as the data buffer. Both unmanaged strings are freed after the engine call
    ''' returns, and its status is returned unchanged.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' The character from Cmmn_GetChar(32) is appended here, and the terminator written further
        ' down lands on it.
        Dim pFilePath As String = pvDataPath & Cmmn_GetChar(32)
        ' Byte count in the default ANSI code page, plus one. Example: a 20-byte path plus the
        ' extra character is 21 bytes, so pFilePathLen is 22.
        Dim pFilePathLen As Int16 = CInt(System.Text.Encoding.Default.GetByteCount(pFilePath) + 1)
        Dim pFilePath_ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFilePathLen)
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short

        ' A whitespace-only owner counts as none: the engine receives a zero pointer and length 0,
        ' and nothing is allocated or freed.
        If Not (pvOwnerName.Trim.Length = 0) Then
            ' The length is counted in characters and the copy takes that many bytes, leaving the
            ' last allocated byte for the zero terminator written next.
            pOwnerLen = CShort(pvOwnerName.Length + 1)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerLen)
            System.Runtime.InteropServices.Marshal.Copy( _
                System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                0, pOwner, pOwnerLen - 1 _
                )
            Cmmn_WriteByte(pOwner, pOwnerLen - 1, 0)
        Else
            pOwnerLen = 0
            pOwner = IntPtr.Zero
        End If

        ' In the example, all 21 bytes go to offsets 0 through 20; offset 21 is allocated but not
        ' written.
        System.Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pFilePath), _
            0, pFilePath_ptr, pFilePathLen - 1 _
            )
        ' The zero at pFilePathLen-2 (offset 20 in the example) replaces the extra character, so
        ' the engine reads the path bytes followed directly by a terminator.
        Cmmn_WriteByte(pFilePath_ptr, pFilePathLen - 2, 0)
        ' pbKBL goes in the key-length slot and CShort(Mode) in the key-number slot; an OpenModes
        ' value outside Short range would throw here.
        btrOpen = Func.BTRCALLID( _
            BTRFunctions.tOpen, _
            pvPB, _
            pOwner, _
            pOwnerLen, _
            pFilePath_ptr, _
            pbKBL, _
            CShort(Mode), _
            ClientId _
            )
        ' Frees only what was allocated above, matching the zero pointer used for a blank owner.
        If pOwnerLen > 0 Then _
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFilePath_ptr)
    End Function


    ''' <summary>
    ''' Same buffer construction and cleanup as the ClientId overload, but through BTRCALL, which
    ''' takes no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pFilePath As String = pvDataPath & Cmmn_GetChar(32)
        Dim pFilePathLen As Int16 = CInt(System.Text.Encoding.Default.GetByteCount(pFilePath) + 1)
        Dim pFilePath_ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFilePathLen)
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short

        If Not (pvOwnerName.Trim.Length = 0) Then
            pOwnerLen = CShort(pvOwnerName.Length + 1)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerLen)
            System.Runtime.InteropServices.Marshal.Copy( _
                System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                0, pOwner, pOwnerLen - 1 _
                )
            Cmmn_WriteByte(pOwner, pOwnerLen - 1, 0)
        Else
            pOwnerLen = 0
            pOwner = IntPtr.Zero
        End If

        System.Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pFilePath), _
            0, pFilePath_ptr, pFilePathLen - 1 _
            )
        Cmmn_WriteByte(pFilePath_ptr, pFilePathLen - 2, 0)

        btrOpen = Func.BTRCALL( _
            BTRFunctions.tOpen, _
            pvPB, _
            pOwner, _
            pOwnerLen, _
            pFilePath_ptr, _
            pbKBL, _
            CShort(Mode) _
            )
        If pOwnerLen > 0 Then _
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFilePath_ptr)
    End Function


    ''' <summary>
    ''' Close passes no data or key buffer; pvPB is the only per-file argument.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = Func.BTRCALLID(BTRFunctions.tClose, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        btrClose = Func.BTRCALL(BTRFunctions.tClose, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Writes the current Fields as a new record. The 255-byte key buffer starts uninitialised and
    ''' is freed without being read.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Try/Finally frees both buffers even if StructtoDB or the engine call throws.
        Try
            StructtoDB(pData)

            btrInsert = Func.BTRCALLID(BTRFunctions.tInsert, pvPB, pData, pDataLen, pKey, pbKBL, CShort(Key_nr), ClientId)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
        End Try
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pData)

            btrInsert = Func.BTRCALL(BTRFunctions.tInsert, pvPB, pData, pDataLen, pKey, pbKBL, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
        End Try
    End Function


    ''' <summary>
    ''' Same buffers and cleanup as btrInsert but with tUpdate. All 1129 bytes are sent, so Fields
    ''' must hold every column of the record, not just the changed ones.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pData)
            btrUpdate = Func.BTRCALLID(BTRFunctions.tUpdate, pvPB, pData, pDataLen, pKey, pbKBL, CShort(Key_nr), ClientId)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
        End Try
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pData)
            btrUpdate = Func.BTRCALL(BTRFunctions.tUpdate, pvPB, pData, pDataLen, pKey, pbKBL, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
        End Try
    End Function


    ''' <summary>
    ''' Delete passes no record or key buffer, only pvPB and the client id.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = Func.BTRCALLID(BTRFunctions.tDelete, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = Func.BTRCALL(BTRFunctions.tDelete, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function


    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string, with Nothing in the slot where other
    ''' calls pass pvPB.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim DirPath As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' An empty directory sends only the terminator, and a Directory of Nothing throws.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, DirPath, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        ' Example: a 7-byte directory gets an 8-byte buffer, with bytes 0 to 6 copied and the zero
        ' written at offset 7.
        Cmmn_WriteByte(DirPath, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' Zero data length to go with the zero data pointer.
        Dim dum As Int16 = 0
        btrSetDirectory = BTRCALLID(BTRFunctions.tSetDirectory, Nothing, IntPtr.Zero, dum, DirPath, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DirPath)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim DirPath As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, DirPath, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(DirPath, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim dum As Int16 = 0
        btrSetDirectory = BTRCALL(BTRFunctions.tSetDirectory, Nothing, IntPtr.Zero, dum, DirPath, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DirPath)
    End Function


    ''' <summary>
    ''' Reads the directory for Disk_Drive_nr into a 255-byte buffer. pvDirectory changes only on
    ''' B_No_Error, so a failed call leaves the Directory property as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim Directory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim dum As Int16 = 0
        btrGetDirectory = BTRCALLID(BTRFunctions.tGetDirectory, Nothing, IntPtr.Zero, dum, Directory, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = B_No_Error Then
            ' The string ends at the first zero byte in the buffer.
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(Directory)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Directory)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim Directory As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim dum As Int16 = 0
        btrGetDirectory = BTRCALL(BTRFunctions.tGetDirectory, Nothing, IntPtr.Zero, dum, Directory, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = B_No_Error Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(Directory)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Directory)
    End Function


    ''' <summary>
    ''' Position must point at caller-owned memory of at least 4 bytes, since it is passed as the
    ''' data buffer with length 4. The same pointer can later go to btrGetDirectRecord.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim lenPosition As Int16 = 4
        btrGetPosition = Func.BTRCALLID(BTRFunctions.tGetPosition, pvPB, Position, lenPosition, IntPtr.Zero, 0, 0, ClientId)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim lenPosition As Int16 = 4
        btrGetPosition = Func.BTRCALL(BTRFunctions.tGetPosition, pvPB, Position, lenPosition, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Unlocked read: forwards with NoRecordLock, which adds nothing to the operation code.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord( _
            Key_nr, _
            Position, _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord( _
            Key_nr, _
            Position, _
            RecordLocks.NoRecordLock _
            )
    End Function


    ''' <summary>
    ''' Reads the record at a position obtained from btrGetPosition. The lock bias is added to the
    ''' operation code; on success the returned record replaces Fields, and on any other status
    ''' Fields keeps its previous values. Example: Single_Wait_Record_Lock adds 100 to tGetDirect.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short


        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The record buffer doubles as input: its first 4 bytes carry the position to the engine,
        ' and the record comes back over them.
        Cmmn_WriteInt32(pData, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tGetDirect, _
                pvPB, _
                pData, _
                pDataLen, _
                pKey, pbKBL, CInt(Key_nr), _
                ClientId _
                ) _
            )

        ' Fields is overwritten only after a successful read.
        If btrGetDirectRecord = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short


        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(pData, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tGetDirect, _
                pvPB, _
                pData, _
                pDataLen, _
                pKey, pbKBL, CInt(Key_nr) _
                ) _
            )

        If btrGetDirectRecord = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext( _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function


    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext( _
            RecordLocks.NoRecordLock _
            )
    End Function


    ''' <summary>
    ''' Steps without a key buffer, so no key number is involved. On success the record fills
    ''' Fields; on any other status Fields keeps the previous record.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short


        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepNext = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tStepNext, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, 0, 0, _
                ClientId _
                ) _
            )

        If btrStepNext = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short


        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepNext = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tStepNext, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, 0, 0 _
                ) _
            )

        If btrStepNext = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Position goes in as the data buffer with length 4 when given, or length 0 when it is zero.
    ''' UnlockKey travels in the key-number slot as 0, -1 or -2.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As [Unlock], ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim _lenPosition As Int16
        ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests check the same value.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            _lenPosition = 0
        Else
            _lenPosition = 4
        End If
        btrUnlock = BTRCALLID( _
            BTRFunctions.tUnlock, _
            pvPB, _
            Position, _
            _lenPosition, _
            IntPtr.Zero, _
            0, _
            CInt(UnlockKey), _
            ClientId _
            )
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As [Unlock], ByVal Position As IntPtr) As Short
        Dim _lenPosition As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            _lenPosition = 0
        Else
            _lenPosition = 4
        End If
        btrUnlock = BTRCALL( _
            BTRFunctions.tUnlock, _
            pvPB, _
            Position, _
            _lenPosition, _
            IntPtr.Zero, _
            0, _
            CInt(UnlockKey) _
            )
    End Function


    ''' <summary>
    ''' Sends only pvPB and the client id; there is no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = Func.BTRCALLID(BTRFunctions.tClearOwner, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function


    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = Func.BTRCALL(BTRFunctions.tClearOwner, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function


    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst( _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst( _
            RecordLocks.NoRecordLock _
            )
    End Function

    ''' <summary>
    ''' Same pattern as btrStepNext with tStepFirst. Example: Multiple_No_Wait_Record_Lock adds 400
    ''' to the operation code.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepFirst = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tStepFirst, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, 0, 0, _
                ClientId _
                ) _
            )

        If btrStepFirst = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepFirst = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tStepFirst, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, 0, 0 _
                ) _
            )

        If btrStepFirst = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast( _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast( _
            RecordLocks.NoRecordLock _
            )
    End Function

    ''' <summary>
    ''' Same pattern as btrStepFirst, but with tStepLast.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepLast = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tStepLast, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, _
                0, 0, _
                ClientId _
                ) _
            )

        If btrStepLast = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepLast = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tStepLast, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, _
                0, 0 _
                ) _
            )

        If btrStepLast = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious( _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious( _
            RecordLocks.NoRecordLock _
            )
    End Function

    ''' <summary>
    ''' Same pattern as btrStepNext, but with tStepPrevious; Fields changes only on B_No_Error.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short


        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        btrStepPrevious = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tStepPrevious, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, _
                0, 0, _
                ClientId _
                ) _
            )

        If btrStepPrevious = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As [RecordLocks]) As Short

        Dim pDataLen As Int16 = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)

        btrStepPrevious = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tStepPrevious, _
                pvPB, _
                pData, _
                pDataLen, _
                IntPtr.Zero, _
                0, 0 _
                ) _
            )

        If btrStepPrevious = B_No_Error Then _
            DBtoStruct(pData, pDataLen)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Sends all of Fields_ext in one call. If Fields_ext is Nothing the length line throws, and an
    ''' empty array gives a 2-byte buffer.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' The buffer is 1131 bytes per record plus 2; example: 3 records give 3395 bytes. At 29
        ' records, 1131*29+2 = 32801 exceeds Short and the conversion throws, so one call takes at
        ' most 28 records.
        Dim PDataLen As Int16 = CType(1131 * pvFieldsExtr.Length + 2, Short)
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(PDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoDB_ext fills pData before the engine reads it.
        VartoDB_ext(pData)

        btrInsertExtended = Func.BTRCALLID(BTRFunctions.tInsertExtended, pvPB, pData, PDataLen, pKey, pbKBL, CShort(Key_nr), ClientId)

        ' The first two bytes are read back regardless of the returned status.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim PDataLen As Int16 = CType(1131 * pvFieldsExtr.Length + 2, Short)
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(PDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pData)

        btrInsertExtended = Func.BTRCALL(BTRFunctions.tInsertExtended, pvPB, pData, PDataLen, pKey, pbKBL, CShort(Key_nr))

        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As [Int16], ByVal ClientId() As Byte) As Short
        btrGetByPercentage = Me.btrGetByPercentage( _
            Key_nr, _
            Percentage, _
            RecordLocks.NoRecordLock, _
            ClientId _
            )
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As [Int16]) As Short
        btrGetByPercentage = Me.btrGetByPercentage( _
            Key_nr, _
            Percentage, _
            RecordLocks.NoRecordLock _
            )
    End Function

    ''' <summary>
    ''' Percentage is written as a 16-bit value at offset 0 of the record buffer as input. On
    ''' success the returned record replaces Fields; otherwise Fields is unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As [Int16], ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(pData, 0, Percentage)

        btrGetByPercentage = CInt( _
            BTRCALLID( _
                CInt(Lock_Bias) + BTRFunctions.tGetByPercentage, _
                pvPB, _
                pData, _
                pDataLen, _
                pKey, pbKBL, CInt(Key_nr), _
                ClientId _
                ) _
            )

        If btrGetByPercentage = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As [Int16], ByVal Lock_Bias As RecordLocks) As Short
        Dim pDataLen As Short = 1129
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(pData, 0, Percentage)

        btrGetByPercentage = CInt( _
            BTRCALL( _
                CInt(Lock_Bias) + BTRFunctions.tGetByPercentage, _
                pvPB, _
                pData, _
                pDataLen, _
                pKey, pbKBL, CInt(Key_nr) _
                ) _
            )

        If btrGetByPercentage = B_No_Error Then
            DBtoStruct(pData, pDataLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Gets a percentage under Key_nr through a 4-byte data buffer whose first two bytes are copied
    ''' to Percentage only on success, so a failed call leaves the caller's variable as it was.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As [Int16], ByVal ClientId() As Byte) As Short
        Dim pDataLen As Short = 4
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrFindPercentage = Func.BTRCALLID( _
            BTRFunctions.tFindPercentage, _
            pvPB, _
            pData, _
            pDataLen, _
            pKey, _
            pbKBL, _
            CShort(Key_nr), _
            ClientId _
            )

        If btrFindPercentage = B_No_Error Then _
            Percentage = Cmmn_ReadInt16(pData, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As [Int16]) As Short
        Dim pDataLen As Short = 4
        Dim pData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataLen)
        Dim pKey As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrFindPercentage = Func.BTRCALL( _
            BTRFunctions.tFindPercentage, _
            pvPB, _
            pData, _
            pDataLen, _
            pKey, _
            pbKBL, _
            CShort(Key_nr) _
            )

        If btrFindPercentage = B_No_Error Then _
            Percentage = Cmmn_ReadInt16(pData, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pData)
    End Function

    ''' <summary>
    ''' Has no members; the Keys property only stores and returns it.
    ''' </summary>
    Public Class KeysStruct
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Public form of one record. Each setter raises PropertyChanged only when the value really
    ''' changes, so after a read, bindings refresh once per changed column.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Dim fldfilterid_priv As Int32 = 0
        Dim fldfiltername_priv As String = String.Empty
        Dim fldcolname_priv As String = String.Empty
        Dim fldcolsort_priv As String = String.Empty
        Dim fldcoloperator_priv As String = String.Empty
        Dim fldcollogicaloperator_priv As String = String.Empty
        Dim fldcolvalue_priv As String = String.Empty
        Dim fldcolhidden_priv As Boolean = False
        Dim fldstandard_priv As Boolean = False

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public Property fldfilterid() As Int32
            Get
                fldfilterid = fldfilterid_priv
            End Get
            Set(ByVal Value As Int32)
                ' Numeric and Boolean setters compare by value, so setting the same value again is
                ' silent.
                If Not (fldfilterid_priv = Value) Then
                    fldfilterid_priv = Value
                    OnPropertyChanged("fldfilterid")
                End If
            End Set
        End Property

        Public Property fldfiltername() As String
            Get
                fldfiltername = fldfiltername_priv
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so assigning
                ' Nothing over "" neither stores Nothing nor raises the event.
                If fldfiltername_priv <> Value Then
                    fldfiltername_priv = Value
                    OnPropertyChanged("fldfiltername")
                End If
            End Set
        End Property

        Public Property fldcolname() As String
            Get
                fldcolname = fldcolname_priv
            End Get
            Set(ByVal Value As String)
                If fldcolname_priv <> Value Then
                    fldcolname_priv = Value
                    OnPropertyChanged("fldcolname")
                End If
            End Set
        End Property

        Public Property fldcolsort() As String
            Get
                fldcolsort = fldcolsort_priv
            End Get
            Set(ByVal Value As String)
                If fldcolsort_priv <> Value Then
                    fldcolsort_priv = Value
                    OnPropertyChanged("fldcolsort")
                End If
            End Set
        End Property

        Public Property fldcoloperator() As String
            Get
                fldcoloperator = fldcoloperator_priv
            End Get
            Set(ByVal Value As String)
                If fldcoloperator_priv <> Value Then
                    fldcoloperator_priv = Value
                    OnPropertyChanged("fldcoloperator")
                End If
            End Set
        End Property

        Public Property fldcollogicaloperator() As String
            Get
                fldcollogicaloperator = fldcollogicaloperator_priv
            End Get
            Set(ByVal Value As String)
                If fldcollogicaloperator_priv <> Value Then
                    fldcollogicaloperator_priv = Value
                    OnPropertyChanged("fldcollogicaloperator")
                End If
            End Set
        End Property

        Public Property fldcolvalue() As String
            Get
                fldcolvalue = fldcolvalue_priv
            End Get
            Set(ByVal Value As String)
                If fldcolvalue_priv <> Value Then
                    fldcolvalue_priv = Value
                    OnPropertyChanged("fldcolvalue")
                End If
            End Set
        End Property

        Public Property fldcolhidden() As Boolean
            Get
                fldcolhidden = fldcolhidden_priv
            End Get
            Set(ByVal Value As Boolean)
                If Not (fldcolhidden_priv = Value) Then
                    fldcolhidden_priv = Value
                    OnPropertyChanged("fldcolhidden")
                End If
            End Set
        End Property

        Public Property fldstandard() As Boolean
            Get
                fldstandard = fldstandard_priv
            End Get
            Set(ByVal Value As Boolean)
                If Not (fldstandard_priv = Value) Then
                    fldstandard_priv = Value
                    OnPropertyChanged("fldstandard")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event carries the property name exactly as spelled in each setter, so renaming a
        ''' property needs its string changed too.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Only -1 is named; other key numbers are cast to KeyName and forwarded through CShort or
    ''' CInt.
    ''' </summary>
    Public Enum KeyName As Integer
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Passed to btrOpen through CShort in the key-number slot, so every value must fit in a Short.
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
    ''' The read methods add each value to the operation code; NoRecordLock adds nothing, so an
    ''' unlocked read sends the bare code.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent in btrUnlock's key-number slot. When no position is given, the data length is 0.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

End Class
