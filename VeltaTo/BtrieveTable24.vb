' Wraps one Btrieve data file whose 50-byte records hold an integer id, two 21-byte text fields
' and an integer room value, and exposes each Btrieve operation as a method that returns the
' engine's status code, where 0 means success. Every record operation passes the same 128-byte
' position block, so btrOpen must succeed on an instance before any record call, and all later
' calls on that instance act on the file and cursor that open set up. On writes, record data flows
' from pvFields through StructtoDB into a native buffer, and on successful reads it flows back
' through DBtoStruct. VartoKB and KBtoVar carry the key-0 value between pvKeys and the native key
' buffer. Overloads taking a ClientId go through BTRCALLID and the others through BTRCALL, and
' lock-taking reads add the RecordLocks value to the base operation code.
Option Explicit On
Option Strict On
Partial Public Class BtrieveTable24

    ''' <summary>
    ''' Btrieve position block for the opened file. The engine fills it on open and reads and
    ''' updates it on every later call, so it must not be altered between calls, and one instance
    ''' cannot hold two open files at once.
    ''' </summary>
    Private pvPB(127) As Byte 'Positionblock
    ''' <summary>
    ''' Length given to the engine for every key buffer, and the size every key buffer here is
    ''' allocated with, so the engine can write back a key of up to 255 bytes.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr, pvPtr2 As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(20) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Full path of the data file. The path constructors keep only its file name and place it under
    ''' the directory they are given, and btrOpen sends the whole string as the file to open.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katpsqltizu.mkd"     'MKDE Datendatei
    ''' <summary>
    ''' Directory sent by btrSetDirectory and replaced by a successful btrGetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen; an empty or whitespace-only value means the file is opened
    ''' without one.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key-0 value that the search methods send and that successful reads and writes refresh from
    ''' the engine's reply.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims both text fields as records are read; StructtoDB writes them as
    ''' given either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Public view of the current record. Both the property wrappers and DBtoStruct write into
    ''' whichever object is stored here, so replacing it through Fields changes what later reads
    ''' update and what later writes send.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records sent by btrInsertExtended; their count sets that call's buffer size, so the array
    ''' must be assigned before that call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Native-layout copy of one record, used as the staging value for marshalling in DBtoStruct
    ''' and StructtoDB.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Updated by btrInsertExtended with the count read from the start of its buffer.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by a successful btrGetStat and left as it was when that call fails.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Uses the built-in data path and leaves strings untrimmed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the built-in data path and stores Trim_Strings for DBtoStruct.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the built-in file name but places it in DataPath; Path.Combine adds a separator only
    ''' when DataPath does not already end with one.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the two choices above: the file name under DataPath and the given trimming setting.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Each of these wrappers forwards straight to pvFields, so setting one raises
    ''' FieldsClass.PropertyChanged only when the new value differs from the stored one.
    ''' </summary>
    Public Property fldid() As Integer
        Get
            Return pvFields.fldid
        End Get
        Set(ByVal value As Integer)
            pvFields.fldid = value
        End Set
    End Property
    Public Property fldtischnummer() As String
        Get
            Return pvFields.fldtischnummer
        End Get
        Set(ByVal value As String)
            pvFields.fldtischnummer = value
        End Set
    End Property
    Public Property fldzusammengelegt() As String
        Get
            Return pvFields.fldzusammengelegt
        End Get
        Set(ByVal value As String)
            pvFields.fldzusammengelegt = value
        End Set
    End Property
    Public Property fldraum() As Integer
        Get
            Return pvFields.fldraum
        End Get
        Set(ByVal value As Integer)
            pvFields.fldraum = value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrOpen each time it runs, so a change here takes effect on the next open and not on
    ''' a file that is already open.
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
    ''' Used only by btrOpen; clearing it or setting it to whitespace makes the next open pass no
    ''' owner at all.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Input to btrSetDirectory and output of btrGetDirectory; setting it sends nothing to the
    ''' engine by itself.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' KeysStruct is a class, so the getter hands out the live object, and changes to its SegmentId
    ''' affect the next key-based call.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect on the next read only; values already in Fields are not trimmed again.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a new FieldsClass redirects later reads into that object, and handlers attached to
    ''' the old object stop seeing updates.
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
    ''' Returns the stored array itself, so edits to its elements are what the next
    ''' btrInsertExtended sends.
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
    ''' Holds only what the last btrInsertExtended stored; no other method updates it.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Reflects the last successful btrGetStat; before any such call it holds the type's default
    ''' values.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Seeds the key buffer before a search. For key 0 it writes SegmentId as a 4-byte integer at
    ''' offset 0; any other key number, such as -1, leaves the freshly allocated buffer untouched.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Short)
        'Insert the key values of the record into pointer.
        If pKey = 0 Then
            lybtrcom.Translate.Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_Key0.SegmentId)
        End If
    End Sub

    ''' <summary>
    ''' Copies the engine's returned key back into pvKeys by reading the same 4 bytes at offset 0.
    ''' Only key 0 is handled, and the next key-based call sends whatever this stored.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        'Insert the key values into key_variable.
        If pKey = 0 Then
            pvKeys.idx00_Key0.SegmentId = lybtrcom.Translate.Cmmn_ReadInt32(pPtr4, 0)
        End If
    End Sub

    ''' <summary>
    ''' Unpacks a 50-byte record into pvFields. PtrToStructure follows the layout of
    ''' FieldsClass_priv: id at bytes 0-3, table number at 4-24, merged flag at 25-45 and room at
    ''' 46-49. Each pvFields setter raises PropertyChanged only for fields whose value differs from
    ''' the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        'Insert the values of the database record into the variable.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        pvFields.fldid = pvFieldsIntern.FieldId
        ' Trimming applies only on the way in, removing whitespace at both ends of each
        ' fixed-width text field; the record in the file keeps whatever it stored.
        If pvTrimStrings Then
            pvFields.fldtischnummer = pvFieldsIntern.TableNumber.Trim
            pvFields.fldzusammengelegt = pvFieldsIntern.MergedFlag.Trim
        Else
            pvFields.fldtischnummer = pvFieldsIntern.TableNumber
            pvFields.fldzusammengelegt = pvFieldsIntern.MergedFlag
        End If
        pvFields.fldraum = pvFieldsIntern.RoomNumber
    End Sub

    ''' <summary>
    ''' Packs pvFields into the 50-byte layout at pPtr2, which must point to at least 50 writable
    ''' bytes. Text that does not fit its 21-byte field is cut short by the marshaller.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        'Insert the variables values into the database.
        pvFieldsIntern.FieldId = pvFields.fldid
        pvFieldsIntern.TableNumber = pvFields.fldtischnummer
        pvFieldsIntern.MergedFlag = pvFields.fldzusammengelegt
        pvFieldsIntern.RoomNumber = pvFields.fldraum
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Opens the file with operation 0 in the given mode through BTRCALLID, leaving the file's
    ''' state in pvPB. The return value is the Btrieve status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' The appended space is later overwritten by the terminator. For a 5-byte path the string
        ' is 6 bytes, lenFileSpec is 7, six bytes are copied and the null lands at index 5, where
        ' the space was.
        Dim mFileSpec As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(&H20)
        Dim FileSpec_AdrsHandle As System.IntPtr = System.IntPtr.Zero
        ' Counts bytes in the ANSI code page rather than characters, so the buffer matches what
        ' GetBytes produces.
        Dim lenFileSpec As Short = CShort(System.Text.ASCIIEncoding.Default.GetByteCount(mFileSpec) + 1)
        Dim OwnerName_AdrsHandle As System.IntPtr
        Dim mOwnerName As Short
        FileSpec_AdrsHandle = System.Runtime.InteropServices.Marshal.AllocHGlobal(lenFileSpec)
        ' A whitespace-only owner counts as no owner, so a length of 0 and a null pointer are
        ' sent.
        If (pvOwnerName.Trim.Length = 0) Then
            mOwnerName = 0
            OwnerName_AdrsHandle = System.IntPtr.Zero
        Else
            ' Sized from the character count plus one byte for the null. For "abc" the buffer is 4
            ' bytes, three are copied, and the null goes at index 3.
            mOwnerName = CShort(pvOwnerName.Length + 1)
            OwnerName_AdrsHandle = System.Runtime.InteropServices.Marshal.AllocHGlobal(mOwnerName)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(pvOwnerName), 0, OwnerName_AdrsHandle, mOwnerName - 1)
            lybtrcom.Translate.Cmmn_WriteByte(OwnerName_AdrsHandle, mOwnerName - 1, &H0)
        End If

        ' ASCIIEncoding.Default resolves to Encoding.Default, the system ANSI code page, not
        ' ASCII.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(mFileSpec), 0, FileSpec_AdrsHandle, lenFileSpec - 1)
        lybtrcom.Translate.Cmmn_WriteByte(FileSpec_AdrsHandle, lenFileSpec - 2, &H0)
        ' The open mode travels in the key-number slot; once the call returns, the position block
        ' is the only state kept.
        Dim ReturnCode As Short = lybtrcom.Func.BTRCALLID(0, pvPB, OwnerName_AdrsHandle, mOwnerName, FileSpec_AdrsHandle, 255, CShort(Mode), ClientId)
        ' The owner buffer exists only when a name was given, so it is freed only in that case.
        ' Both buffers are released whatever status came back.
        If mOwnerName > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(OwnerName_AdrsHandle)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(FileSpec_AdrsHandle)
        btrOpen = ReturnCode
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim mFileSpec As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(&H20)
        Dim FileSpec_AdrsHandle As System.IntPtr = System.IntPtr.Zero
        Dim lenFileSpec As Short = CShort(System.Text.ASCIIEncoding.Default.GetByteCount(mFileSpec) + 1)
        Dim OwnerName_AdrsHandle As System.IntPtr
        Dim mOwnerName As Short
        FileSpec_AdrsHandle = System.Runtime.InteropServices.Marshal.AllocHGlobal(lenFileSpec)
        If (pvOwnerName.Trim.Length = 0) Then
            mOwnerName = 0
            OwnerName_AdrsHandle = System.IntPtr.Zero
        Else
            mOwnerName = CShort(pvOwnerName.Length + 1)
            OwnerName_AdrsHandle = System.Runtime.InteropServices.Marshal.AllocHGlobal(mOwnerName)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(pvOwnerName), 0, OwnerName_AdrsHandle, mOwnerName - 1)
            lybtrcom.Translate.Cmmn_WriteByte(OwnerName_AdrsHandle, mOwnerName - 1, &H0)
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(mFileSpec), 0, FileSpec_AdrsHandle, lenFileSpec - 1)
        lybtrcom.Translate.Cmmn_WriteByte(FileSpec_AdrsHandle, lenFileSpec - 2, &H0)
        Dim ReturnCode As Short = lybtrcom.Func.BTRCALL(0, pvPB, OwnerName_AdrsHandle, mOwnerName, FileSpec_AdrsHandle, 255, CShort(Mode))
        If mOwnerName > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(OwnerName_AdrsHandle)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(FileSpec_AdrsHandle)
        btrOpen = ReturnCode
    End Function

    ''' <summary>
    ''' Operation 1 releases the file tied to pvPB, so record calls need a new btrOpen afterwards.
    ''' Calls made with different client IDs act as separate Btrieve clients.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same close through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Writes pvFields as a new record with operation 2. The engine returns the new record's key
    ''' for Key_nr in the key buffer. That key is copied to pvKeys only on success and only when
    ''' Key_nr is 0 or higher, so NoCurrencyChange (-1) leaves pvKeys untouched.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Every fixed-size record call uses 50 bytes to match the declared Size of
        ' FieldsClass_priv, so changing one without the other misreads records.
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        StructtoDB(DBL_AdrsHandle)
        ' The key buffer is not filled beforehand because an insert only writes the key into it.
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(2, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrInsert = mReturnCode
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        StructtoDB(DBL_AdrsHandle)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(2, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrInsert = mReturnCode
    End Function

    ''' <summary>
    ''' Replaces the record made current by the last get or step on pvPB with pvFields, using
    ''' operation 3. Key readback follows the same rule as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        StructtoDB(DBL_AdrsHandle)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(3, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrUpdate = mReturnCode
    End Function

    ''' <summary>
    ''' Same update through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        StructtoDB(DBL_AdrsHandle)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(3, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrUpdate = mReturnCode
    End Function

    ''' <summary>
    ''' Deletes the current record of pvPB with operation 4. No data or key buffer is needed, and
    ''' Fields and Keys keep their values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Overloads without a lock pass NoRecordLock, whose value of 0 leaves the operation code
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Searches key Key_nr for the value held in pvKeys. The operation code is 5 plus the lock
    ''' bias; for example, Single_Wait_Record_Lock gives 5 + 100 = 105.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Seeding must come before the call because the engine reads the search value from the key
        ' buffer.
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 5), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        ' Record first, then key, and both only on status 0, so a failed search leaves the
        ' previous record and key in place.
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetEqual = mReturnCode
    End Function

    ''' <summary>
    ''' Same search through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 5), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetEqual = mReturnCode
    End Function

    ''' <summary>
    ''' Moves to the record after the current one in Key_nr order, using operation 6 plus the lock
    ''' bias. Seeding and refresh work as in btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetNext = mReturnCode
    End Function

    ''' <summary>
    ''' Same step forward through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetNext = mReturnCode
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for the form that seeds and refreshes pvKeys.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Form in which the caller keeps the key buffer across calls. When KeyBuffer is zero, a
    ''' 255-byte buffer is allocated, seeded from pvKeys and handed back through the ByRef
    ''' parameter; later calls pass it back so the engine's own key carries from call to call. The
    ''' method never frees it, so the caller owns it and must release it with FreeHGlobal. pvKeys is
    ''' not refreshed here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short
        ' IntPtr.Equals compares the address value, so only a null pointer triggers allocation.
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            mReturnCode = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        Else
            ' An existing buffer is sent as it is and must hold at least pbKBL bytes, since that
            ' is the length the engine is told.
            mReturnCode = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetNext = mReturnCode
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer form through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            mReturnCode = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        Else
            mReturnCode = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 6), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetNext = mReturnCode
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for the caller-owned key buffer form.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias reads the record before the current one in Key_nr order;
    ''' seeding and refresh work as in btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetPrevious = mReturnCode
    End Function

    ''' <summary>
    ''' Same step back through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetPrevious = mReturnCode
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer form of btrGetPrevious. Allocation, ownership and the absence of a
    ''' pvKeys refresh are the same as in the matching btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            mReturnCode = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        Else
            mReturnCode = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetPrevious = mReturnCode
    End Function

    ''' <summary>
    ''' Same caller-owned form through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            mReturnCode = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        Else
            mReturnCode = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 7), pvPB, DBL_AdrsHandle, mDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If mReturnCode = 0 Then
                DBtoStruct(DBL_AdrsHandle, mDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetPrevious = mReturnCode
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias finds the first record whose Key_nr value is strictly above
    ''' the value in pvKeys. On success, Fields and Keys take that record.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 8), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetGreater = mReturnCode
    End Function

    ''' <summary>
    ''' Same search through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 8), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetGreater = mReturnCode
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias works like btrGetGreater, except that an exact match also
    ''' qualifies.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 9), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetGreaterThanOrEqual = mReturnCode
    End Function

    ''' <summary>
    ''' Same search through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 9), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetGreaterThanOrEqual = mReturnCode
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias finds the nearest record whose key is strictly below the
    ''' value in pvKeys.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 10), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLessThan = mReturnCode
    End Function

    ''' <summary>
    ''' Same search through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 10), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLessThan = mReturnCode
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias works like btrGetLessThan, except that an exact match also
    ''' qualifies.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 11), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLessThanOrEqual = mReturnCode
    End Function

    ''' <summary>
    ''' Same search through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 11), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLessThanOrEqual = mReturnCode
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias reads the lowest record in Key_nr order. No search value is
    ''' needed, so VartoKB is skipped, but the returned key still lands in pvKeys.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 12), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetFirst = mReturnCode
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 12), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetFirst = mReturnCode
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias reads the highest record in Key_nr order. Like btrGetFirst,
    ''' it only reads the key back.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 13), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLast = mReturnCode
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 13), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetLast = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1 asks for file statistics in the data buffer. On success,
    ''' five values are read from fixed offsets: record length (Int16 at 0), page size (Int16 at 2),
    ''' index count (byte at 4), file version (byte at 5) and record count (Int32 at 6). On failure,
    ''' pvStatInfo keeps its old values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(15, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, -1)
        If mReturnCode = 0 Then
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 0)
        End If
        If mReturnCode = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 2)
        End If
        If mReturnCode = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(DBL_AdrsHandle, 4)
        End If
        If mReturnCode = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(DBL_AdrsHandle, 5)
        End If
        If mReturnCode = 0 Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(DBL_AdrsHandle, 6)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetStat = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 17 takes no position block, so it works before any open. pvDirectory is sent as a
    ''' null-terminated ANSI string in the key buffer.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' The buffer is the directory's byte count plus one byte for the null, so an empty directory
        ' sends a single null byte.
        Dim mKBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(pvDirectory), 0, mKBL_AdrsHandle, System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(mKBL_AdrsHandle, System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory), &H0)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(17, Nothing, Nothing, 0, mKBL_AdrsHandle, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mKBL_AdrsHandle)
        btrSetDirectory = mReturnCode
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim mKBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.ASCIIEncoding.Default.GetBytes(pvDirectory), 0, mKBL_AdrsHandle, System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(mKBL_AdrsHandle, System.Text.ASCIIEncoding.Default.GetByteCount(pvDirectory), &H0)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(17, Nothing, Nothing, 0, mKBL_AdrsHandle, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mKBL_AdrsHandle)
        btrSetDirectory = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 18 asks for the current directory of the drive numbered Disk_Drive_nr, which is
    ''' sent in the key-number slot. The reply is read as a null-terminated ANSI string into
    ''' pvDirectory, which keeps its old value on failure.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim mKBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(18, Nothing, Nothing, 0, mKBL_AdrsHandle, pbKBL, Disk_Drive_nr, ClientId)
        If mReturnCode = 0 Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(mKBL_AdrsHandle)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mKBL_AdrsHandle)
        btrGetDirectory = mReturnCode
    End Function

    ''' <summary>
    ''' Same request through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim mKBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(18, Nothing, Nothing, 0, mKBL_AdrsHandle, pbKBL, Disk_Drive_nr)
        If mReturnCode = 0 Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(mKBL_AdrsHandle)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mKBL_AdrsHandle)
        btrGetDirectory = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 22 writes the current record's 4-byte position into the memory at Position. The
    ''' caller must supply at least 4 bytes there and free them later. Fields and Keys are not
    ''' changed.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As System.IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As System.IntPtr) As Short
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for reading a record by position.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record at a position taken from btrGetPosition. The 4 bytes at Position are copied
    ''' to the start of the data buffer, and operation 23 plus the lock bias overwrites that same
    ''' buffer with the record, which DBtoStruct unpacks on success. pvKeys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Position must point to at least 4 readable bytes; only that first Int32 is used.
        lybtrcom.Translate.Cmmn_WriteInt32(DBL_AdrsHandle, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        ' Key_nr chooses the index that becomes current from this record. The key buffer receives
        ' its key.
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 23), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(CInt(Key_nr)), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetDirectRecord = mReturnCode
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(DBL_AdrsHandle, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 23), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(CInt(Key_nr)))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetDirectRecord = mReturnCode
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias reads the next record in physical order without using an
    ''' index. No key buffer is sent, and pvKeys stays as it was.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        ' Nothing with a length of 0 means no key buffer.
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 24), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0, ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepNext = mReturnCode
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 24), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepNext = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 27 releases locks, with UnlockKey in the key-number slot. A non-zero Position is
    ''' sent as a 4-byte data buffer naming the record, while a zero pointer sends a length of 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Short
        Dim mLen As Short
        ' For IntPtr, Nothing is the zero value, so both tests match the same case.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            mLen = 0
        Else
            mLen = 4
        End If
        ' No lock bias is added here; UnlockKey alone decides which lock is released.
        btrUnlock = lybtrcom.Func.BTRCALLID(27, pvPB, Position, mLen, Nothing, 0, CShort(CInt(UnlockKey)), ClientId)
    End Function

    ''' <summary>
    ''' Same unlock through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short
        Dim mLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            mLen = 0
        Else
            mLen = 4
        End If
        btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, mLen, Nothing, 0, CShort(CInt(UnlockKey)))
    End Function

    ''' <summary>
    ''' Operation 30 removes the owner name from the file open on pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias reads the physically first record. Like the other step
    ''' calls, it leaves pvKeys alone.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 33), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0, ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepFirst = mReturnCode
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 33), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepFirst = mReturnCode
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias reads the physically last record.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 34), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0, ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepLast = mReturnCode
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 34), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepLast = mReturnCode
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias reads the record physically before the current one.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 35), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0, ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepPrevious = mReturnCode
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 35), pvPB, DBL_AdrsHandle, mDBL, Nothing, 0, 0)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrStepPrevious = mReturnCode
    End Function

    ''' <summary>
    ''' Sends every entry of pvFieldsExtr in one call with operation 40. The key for Key_nr is
    ''' copied to pvKeys only on success with a non-negative key.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' 52 bytes per entry plus 2, so 3 entries need 158 bytes. From 631 entries the size passes
        ' 32767 and CShort throws OverflowException, and a Nothing array throws when Length is
        ' read.
        Dim mDBL As Short = CShort(52 * (pvFieldsExtr.Length) + 2)
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The buffer is handed to VartoDB_ext before the engine sees it.
        VartoDB_ext(DBL_AdrsHandle)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(40, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        ' Read whatever the return code is, so the status decides whether this count means
        ' anything.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrInsertExtended = mReturnCode
    End Function

    ''' <summary>
    ''' Same extended insert through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim mDBL As Short = CShort(52 * (pvFieldsExtr.Length) + 2)
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(DBL_AdrsHandle)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(40, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If (CInt(Key_nr) >= 0) AndAlso mReturnCode = 0 Then
            KBtoVar(KBL_AdrsHandle, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrInsertExtended = mReturnCode
    End Function

    ''' <summary>
    ''' Lock-free shortcuts for btrGetByPercentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus the lock bias positions by a fraction of the file. The engine then
    ''' overwrites the data buffer with the record found, which DBtoStruct unpacks on success. No
    ''' key is seeded or read back, so pvKeys keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Written before the call because the engine reads the percentage from the start of the
        ' data buffer.
        lybtrcom.Translate.Cmmn_WriteInt16(DBL_AdrsHandle, 0, Percentage)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(CShort(CInt(Lock_Bias) + 44), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetByPercentage = mReturnCode
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim mDBL As Short = 50
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(DBL_AdrsHandle, 0, Percentage)
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(CShort(CInt(Lock_Bias) + 44), pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            DBtoStruct(DBL_AdrsHandle, mDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrGetByPercentage = mReturnCode
    End Function

    ''' <summary>
    ''' Operation 45 reports where the record matching pvKeys lies as a fraction of the file. The
    ''' answer is an Int16 at offset 0 of a 4-byte data buffer and is written to Percentage only on
    ''' success, so Percentage is unchanged on failure.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim mDBL As Short = 4
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALLID(45, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr), ClientId)
        If mReturnCode = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrFindPercentage = mReturnCode
    End Function

    ''' <summary>
    ''' Same query through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim mDBL As Short = 4
        Dim DBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mDBL)
        Dim KBL_AdrsHandle As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBL_AdrsHandle, CShort(Key_nr))
        Dim mReturnCode As Short = lybtrcom.Func.BTRCALL(45, pvPB, DBL_AdrsHandle, mDBL, KBL_AdrsHandle, pbKBL, CShort(Key_nr))
        If mReturnCode = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DBL_AdrsHandle, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(KBL_AdrsHandle)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(DBL_AdrsHandle)
        btrFindPercentage = mReturnCode
    End Function

    ''' <summary>
    ''' A class, so everything that reads the Keys property shares one instance. It holds the single
    ''' segment of key 0 that VartoKB sends and KBtoVar fills.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_Key0_priv As New Key0Segment

        Public Property idx00_Key0() As Key0Segment
            Get
                Return idx00_Key0_priv
            End Get
            Set(ByVal value As Key0Segment)
                idx00_Key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' The only segment of key 0: a 4-byte integer stored at offset 0 of the key buffer.
        ''' </summary>
        Public Class Key0Segment
            Private sgm00_id_priv As Integer = 0

            Public Property SegmentId() As Integer
                Get
                    Return sgm00_id_priv
                End Get
                Set(ByVal value As Integer)
                    sgm00_id_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Native layout of one record. Pack 1 removes padding and Size 50 fixes the total at 4 + 21 +
    ''' 21 + 4 bytes. Field order is the byte order in the file, so reordering the fields changes
    ''' which bytes each one reads.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=50)> _
    Friend Structure FieldsClass_priv
        Friend FieldId As Integer 'id
        ''' <summary>
        ''' Marshalled as an inline 21-byte text field in the ANSI code page, which is Visual
        ''' Basic's default character set for StructLayout.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=21)> _
        Friend TableNumber As String 'tischnummer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=21)> _
        Friend MergedFlag As String 'zusammengelegt
        Friend RoomNumber As Integer 'raum

        Friend Sub initi()
        End Sub
    End Structure

    ''' <summary>
    ''' Bindable record whose setters store a value and raise PropertyChanged only when it differs.
    ''' Because Visual Basic's = treats Nothing and an empty string as equal, assigning Nothing to
    ''' an empty text field neither stores it nor raises the event.
    ''' </summary>
    Public Class FieldsClass : Implements System.ComponentModel.INotifyPropertyChanged
        Private fldid_priv As Integer = 0
        Private fldtischnummer_priv As String = String.Empty
        Private fldzusammengelegt_priv As String = String.Empty
        Private fldraum_priv As Integer = 0

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so code in the same assembly and in subclasses can raise the event.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

        Public Property fldid() As Integer
            Get
                Return fldid_priv
            End Get
            Set(ByVal value As Integer)
                If Not fldid_priv = value Then
                    fldid_priv = value
                    OnPropertyChanged("fldid")
                End If
            End Set
        End Property
        Public Property fldtischnummer() As String
            Get
                Return fldtischnummer_priv
            End Get
            Set(ByVal value As String)
                If Not fldtischnummer_priv = value Then
                    fldtischnummer_priv = value
                    OnPropertyChanged("fldtischnummer")
                End If
            End Set
        End Property
        Public Property fldzusammengelegt() As String
            Get
                Return fldzusammengelegt_priv
            End Get
            Set(ByVal value As String)
                If Not fldzusammengelegt_priv = value Then
                    fldzusammengelegt_priv = value
                    OnPropertyChanged("fldzusammengelegt")
                End If
            End Set
        End Property
        Public Property fldraum() As Integer
            Get
                Return fldraum_priv
            End Get
            Set(ByVal value As Integer)
                If Not fldraum_priv = value Then
                    fldraum_priv = value
                    OnPropertyChanged("fldraum")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Values go straight into the key-number slot. Key0 is 0, and NoCurrencyChange is -1, which
    ''' the insert and update methods treat as a reason to skip reading the key back.
    ''' </summary>
    Public Enum KeyName
        Key0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Sent as the key number of btrOpen; 0 is a normal open and the negative values select
    ''' Btrieve's other open modes.
    ''' </summary>
    Public Enum OpenModes
        Normal
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Added to the base operation code of reads; for example, btrGetNext with
    ''' Multiple_No_Wait_Record_Lock sends 6 + 400 = 406.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Key number for btrUnlock. The -1 case needs a position so the engine knows which record of a
    ''' multiple lock to release.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

End Class
