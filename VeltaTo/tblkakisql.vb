' Wraps a file of fixed 70-byte records, handled by an external engine reached through
' lybtrcom.Func.BTRCALL and BTRCALLID, and exposes one record at a time as the four strings of
' Fields. Every file-scoped call passes the same 128-byte position block, so btrOpen must succeed
' before any read, write, step or stat call, and btrClose ends that use. Writes go from Fields
' through StructtoDB into FieldsClass_priv and an unmanaged buffer, then to the engine. Successful
' reads come back the other way through DBtoStruct, which overwrites Fields. Each operation has a
' ClientId overload that calls BTRCALLID with that array; the other overload runs the same steps
' through BTRCALL.
Imports System.Runtime.InteropServices


Partial Public Class tblkakisql

#Region " Methods "
    ''' <summary>
    ''' btrOpen sends these values to the engine as the key-number argument, converted to Short
    ''' without any check.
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
    ''' Key numbers for the keyed calls. Insert and update pass the key buffer to KBtoVar only when
    ''' the number is zero or more, so NoCurrencyChange (-1) skips that step.
    ''' </summary>
    Public Enum KeyName
        Primary = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Each value is added to the base operation code of a read or step call, so a lock request
    ''' needs no separate argument. For example, btrGetEqual with Single_No_Wait_Record_Lock sends
    ''' 200 + 5 = 205, while NoRecordLock leaves the base code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' btrUnlock passes these values as its key number. Separately, it sends a data length of 4
    ''' whenever its Position pointer is non-zero and 0 otherwise, whichever value is chosen here.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region

#Region " Properties "
    ''' <summary>
    ''' Reads and writes whatever object Fields currently holds, so replacing Fields redirects this
    ''' property, Description, fldkiart and fldfiller to the new object.
    ''' </summary>
    Public Property ShortName As String
        Get
            Return pvFields.ShortName
        End Get
        Set(value As String)
            pvFields.ShortName = value
        End Set
    End Property

    ''' <summary>
    ''' StructtoDB writes this to the 30-character field at offset 5 of the record image.
    ''' </summary>
    Public Property Description As String
        Get
            Return pvFields.Description
        End Get
        Set(value As String)
            pvFields.Description = value
        End Set
    End Property

    ''' <summary>
    ''' StructtoDB writes this to the 2-character field at offset 36 of the record image.
    ''' </summary>
    Public Property fldkiart As String
        Get
            Return pvFields.fldkiart
        End Get
        Set(value As String)
            pvFields.fldkiart = value
        End Set
    End Property

    ''' <summary>
    ''' StructtoDB writes this to the 31-character field at offset 39. PadRight only pads, so longer
    ''' text is not cut to that width.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Full path of the file that btrOpen opens. btrOpen appends a blank and turns it into the
    ''' terminating zero byte, so the value needs no terminator of its own.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return (pvDataPath)
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property


    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or all-whitespace value makes btrOpen pass a zero
    ''' pointer with length 0 instead of a buffer.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return (pvOwnerName)
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property


    ''' <summary>
    ''' Input to btrSetDirectory. A successful btrGetDirectory overwrites it with the string the
    ''' engine returned.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return (pvDirectory)
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property


    ''' <summary>
    ''' Key-value holder that VartoKB and KBtoVar are called with by key number. The instance is
    ''' created with the object and is replaced only through this setter.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return (pvKeys)
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, DBtoStruct trims every string it reads, so the blanks added by StructtoDB's
    ''' PadRight do not come back. When False, ShortName "AB" is stored as "AB  " and read back as
    ''' "AB  ".
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return (pvTrimStrings)
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property


    ''' <summary>
    ''' Holds the current record's values. StructtoDB reads it before every insert or update, and
    ''' DBtoStruct rewrites it after every successful single-record read.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return (pvFields)
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Records for btrInsertExtended. Set this before calling it, because the data length is
    ''' computed from the array's Length.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return (pvFieldsExtr)
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' btrInsertExtended fills this with the 16-bit value found at offset 0 of its data buffer
    ''' after the call.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return (pvStatExt)
        End Get
    End Property

    ''' <summary>
    ''' btrGetStat updates this only when the call returns 0; otherwise the earlier values remain.
    ''' </summary>
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return (pvStatInfo)
        End Get
    End Property

#End Region

#Region " Constructors/Destructor "
    ''' <summary>
    ''' Position block of 128 bytes. The same array goes unchanged into every file-scoped call from
    ''' btrOpen onward, so all calls on one instance share it and no two instances do.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length sent with every keyed call and used as the size of every key buffer
    ''' allocated here.
    ''' </summary>
    Private pbKBL As Short = 255  'Ly_KeyBufferLength Length = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    ''' <summary>
    ''' Leaves DataPath at its initial value and TrimStrings False.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Sets only the trimming choice; DataPath keeps its initial value.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps only the file-name part of the initial DataPath and joins it to the given directory
    ''' with Path.Combine. For example, a directory "C:\work" yields "C:\work" followed by a
    ''' separator and that file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region " Private Db/Struct "
    ''' <summary>
    ''' Turns the bytes at pPtr1 into pvFieldsIntern and then into the four strings of Fields. pDBL
    ''' is not read, so the buffer must hold at least the structure's 70 bytes. Each char array
    ''' becomes a string of its full width (4, 30, 2 and 31 characters) and is trimmed only when
    ''' TrimStrings is set. The three separator bytes are read into pvFieldsIntern but are not
    ''' exposed.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' Setting through the Fields properties raises PropertyChanged only for values that differ
        ' from the current ones, so bound views see only real changes.
        If pvTrimStrings Then pvFields.ShortName = (New String(pvFieldsIntern._shortNameChars)).Trim Else pvFields.ShortName = New String(pvFieldsIntern._shortNameChars)
        If pvTrimStrings Then pvFields.Description = (New String(pvFieldsIntern._descriptionChars)).Trim Else pvFields.Description = New String(pvFieldsIntern._descriptionChars)
        If pvTrimStrings Then pvFields.fldkiart = (New String(pvFieldsIntern._kindChars)).Trim Else pvFields.fldkiart = New String(pvFieldsIntern._kindChars)
        If pvTrimStrings Then pvFields.fldfiller = (New String(pvFieldsIntern._fillerChars)).Trim Else pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)

    End Sub
#End Region

#Region " Private StructtoDB "
    ''' <summary>
    ''' Copies the four Fields strings into pvFieldsIntern, each padded with blanks to its declared
    ''' width, sets the three separator bytes to 0, and writes the 70-byte image to pPtr2. btrInsert
    ''' and btrUpdate call this right before the engine call, so whatever Fields holds at that
    ''' moment is what gets stored.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        '--------- _shortNameChars
        pvFieldsIntern._shortNameChars = pvFields.ShortName.PadRight(4).ToCharArray
        ' ------- Z_004_kibez_nullable: Always '0'
        pvFieldsIntern.z_004_kibez_nullable = 0
        '--------- _descriptionChars
        pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(30).ToCharArray
        ' ------- Z_035_kiart_nullable: Always '0'
        pvFieldsIntern.z_035_kiart_nullable = 0
        '--------- _kindChars
        pvFieldsIntern._kindChars = pvFields.fldkiart.PadRight(2).ToCharArray
        ' ------- Z_038_filler_nullable: Always '0'
        pvFieldsIntern.z_038_filler_nullable = 0
        '--------- _fillerChars
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(31).ToCharArray

        ' The target buffer must hold at least 70 bytes, the size declared for FieldsClass_priv;
        ' every caller here allocates exactly 70.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region

#Region " btrOpen "
    ''' <summary>
    ''' Opens the file named by DataPath, with Owner as the owner name, and returns the engine
    ''' status, 0 on success. Mode travels in the key number argument.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' The appended blank reserves the slot that later becomes the terminating zero. For
        ' example, a 12-byte path gives 13 bytes of LocalData and PathLength 14: 13 bytes are
        ' copied, then offset 12, the blank, is set to 0.
        Dim LocalData As String = pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)  ' ad blank
        Dim BufferPath As IntPtr
        Dim PathLength As Short
        ' GetByteCount uses the default code page, so characters count by their encoded size, not
        ' by character count.
        PathLength = CType(System.Text.Encoding.Default.GetByteCount(LocalData) + 1, Short)
        BufferPath = Marshal.AllocHGlobal(PathLength)
        Dim BufferOwner As IntPtr
        Dim OwnerLength As Short
        If pvOwnerName.Trim.Length = 0 Then
            OwnerLength = 0
            BufferOwner = IntPtr.Zero
        Else
            ' The owner length is the character count plus one for the terminator. Exactly that
            ' count minus one is copied from the encoded name, and the terminator goes right after
            ' it.
            OwnerLength = CType(pvOwnerName.Length + 1, Short)
            BufferOwner = Marshal.AllocHGlobal(OwnerLength)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, BufferOwner, OwnerLength - 1)
            lybtrcom.Translate.Cmmn_WriteByte(BufferOwner, OwnerLength - 1, 0)         ' abnullen
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(LocalData), 0, BufferPath, PathLength - 1)
        ' This must follow the copy. Done earlier, the copy would put the blank back and the path
        ' would go out unterminated.
        lybtrcom.Translate.Cmmn_WriteByte(BufferPath, PathLength - 2, 0)               ' replace 'blank' with 'null character'
        ' The path goes in the key-buffer slot with length 255, the owner in the data-buffer slot,
        ' and the open mode in the key number. The returned status is passed straight to the
        ' caller.
        Dim retval As Short = lybtrcom.Func.BTRCALLID(0, pvPB, BufferOwner, OwnerLength, BufferPath, CType(255, Short), CType(Mode, Short), ClientId)   ' open
        ' The owner buffer is freed only when one was allocated. The zero pointer used for a blank
        ' owner never reaches FreeHGlobal.
        If OwnerLength > 0 Then Marshal.FreeHGlobal(BufferOwner)
        Marshal.FreeHGlobal(BufferPath)
        Return retval
    End Function
    ''' <summary>
    ''' Builds the same path and owner buffers as the ClientId overload, then calls BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim LocalData As String = pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)  ' ad blank
        Dim BufferPath As IntPtr
        Dim PathLength As Short
        PathLength = CType(System.Text.Encoding.Default.GetByteCount(LocalData) + 1, Short)
        BufferPath = Marshal.AllocHGlobal(PathLength)
        Dim BufferOwner As IntPtr
        Dim OwnerLength As Short
        If pvOwnerName.Trim.Length = 0 Then
            OwnerLength = 0
            BufferOwner = IntPtr.Zero
        Else
            OwnerLength = CType(pvOwnerName.Length + 1, Short)
            BufferOwner = Marshal.AllocHGlobal(OwnerLength)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, BufferOwner, OwnerLength - 1)
            lybtrcom.Translate.Cmmn_WriteByte(BufferOwner, OwnerLength - 1, 0)         ' abnullen
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(LocalData), 0, BufferPath, PathLength - 1)
        lybtrcom.Translate.Cmmn_WriteByte(BufferPath, PathLength - 2, 0)               ' replace 'blank' with 'null character'
        Dim retval As Short = lybtrcom.Func.BTRCALL(0, pvPB, BufferOwner, OwnerLength, BufferPath, CType(255, Short), CType(Mode, Short))   ' open
        If OwnerLength > 0 Then Marshal.FreeHGlobal(BufferOwner)
        Marshal.FreeHGlobal(BufferPath)
        Return retval
    End Function

#End Region

#Region " btrClose "
    ''' <summary>
    ''' Operation 1 with no data or key buffers; only the position block goes to the engine.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Dim retval As Short = lybtrcom.Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
        Return retval
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, made through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim retval As Short = lybtrcom.Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
        Return retval
    End Function

#End Region

#Region " btrInsert "
    ''' <summary>
    ''' Operation 2 with the 70-byte image built from Fields. Try/Finally frees both unmanaged
    ''' buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        ' The key buffer is not filled before the call; it only receives what the engine writes
        ' back.
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Try
            StructtoDB(DataBuffer)
            Dim Retval As Short = lybtrcom.Func.BTRCALLID(2, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            ' KBtoVar gets the key buffer only on status 0 with a key number of 0 or more. With
            ' NoCurrencyChange, or after a failed insert, Keys is left as it was.
            If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
            Return Retval
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(DataBuffer)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Try
            StructtoDB(DataBuffer)
            Dim Retval As Short = lybtrcom.Func.BTRCALL(2, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
            Return Retval
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(DataBuffer)
        End Try
    End Function


#End Region

#Region " btrUpdate "
    ''' <summary>
    ''' Operation 3 sends the current Fields as a 70-byte image. It uses the same Try/Finally and
    ''' the same KBtoVar rule as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Try
            StructtoDB(DataBuffer)
            Dim Retval As Short = lybtrcom.Func.BTRCALLID(3, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
            Return Retval
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(DataBuffer)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Try
            StructtoDB(DataBuffer)
            Dim Retval As Short = lybtrcom.Func.BTRCALL(3, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
            Return Retval
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(DataBuffer)
        End Try
    End Function


#End Region

#Region " btrDelete "
    ''' <summary>
    ''' Operation 4 with only the position block. No record data is sent, so only the position left
    ''' by earlier calls on this instance identifies the target.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Dim retval As Short = lybtrcom.Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
        Return retval
    End Function
    Public Overridable Function btrDelete() As Short
        Dim retval As Short = lybtrcom.Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
        Return retval
    End Function

#End Region

#Region " btrGetEqual "
    ''' <summary>
    ''' Shortcut for btrGetEqual with no lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' VartoKB fills the key buffer from Keys, then the call sends operation 5 plus the lock value.
    ''' On status 0 the record replaces Fields and the returned key goes to KBtoVar. On any other
    ''' status Fields and Keys stay untouched.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        ' Example: Multiple_Wait_Record_Lock gives 300 + 5 = 305, which fits in the Short
        ' conversion for every RecordLocks value.
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 5, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 5, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


#End Region

#Region " btrGetNext "
    ''' <summary>
    ''' Operation 6 plus the lock value. VartoKB rebuilds the key buffer from Keys on every call, so
    ''' nothing carries over between calls except what KBtoVar wrote back into Keys after a success.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is zero, a 255-byte buffer
    ''' is allocated, filled by VartoKB, and handed back through the ByRef argument. Later calls
    ''' pass it back and the engine's own key in it is reused unchanged. The buffer is never freed
    ''' here: the caller owns it and must release it with Marshal.FreeHGlobal. KBtoVar is not
    ''' called, so Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short

        ' A zero pointer means "allocate". Any other value is taken to be a buffer of at least 255
        ' bytes from an earlier call.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            Retval = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        Else
            Retval = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        End If

        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL. The caller still owns and frees the returned
    ''' key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            Retval = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        Else
            Retval = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        End If

        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    ''' <summary>
    ''' Shortcut with no lock; the key-buffer ownership rules of the full overload apply.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region " btrGetPrevious "
    ''' <summary>
    ''' Operation 7 plus the lock value, with the same buffer handling as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same key-buffer ownership as btrGetNext's ByRef overload: allocated here only when zero,
    ''' returned to the caller, and never freed here.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            Retval = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        Else
            Retval = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        End If

        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL, with the same caller-owned key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            Retval = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        Else
            Retval = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If Retval = 0 Then
                DBtoStruct(DataBuffer, DataLen)
            End If
        End If

        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region " btrGetGreater "
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock value. VartoKB supplies the key value sent with the call.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 8, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 8, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


#End Region

#Region " btrGetGreaterThanOrEqual "
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock value. Buffer handling and the success path are the same as in
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 9, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 9, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


#End Region

#Region " btrGetLessThan "
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock value, with the key filled by VartoKB first.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 10, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 10, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


#End Region

#Region " btrGetLessThanOrEqual "
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock value, with the key filled by VartoKB first.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 11, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 11, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function


#End Region

#Region " btrGetFirst "
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock value. Unlike the comparison reads, VartoKB is not called, so the
    ''' key buffer goes out unfilled and only its returned contents reach KBtoVar on success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 12, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 12, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrGetLast "
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock value, with the key buffer left unfilled as in btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 13, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 13, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
            KBtoVar(KeyBuffer, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrGetStat "
    ''' <summary>
    ''' Operation 15 with key number -1. On success only the first 10 of the 70 bytes are read:
    ''' record length Int16 at 0, page size Int16 at 2, index count byte at 4, file version byte at
    ''' 5, and record count Int32 at 6.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim dataBuf As IntPtr
        Dim DataLen As Short = 70
        dataBuf = Marshal.AllocHGlobal(DataLen)

        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(15, pvPB, dataBuf, DataLen, KeyBuffer, pbKBL, -1)
        ' Every read is guarded by the same status test, so a failed call changes none of
        ' StatInformation.
        If Retval = 0 Then pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(dataBuf, 0)
        If Retval = 0 Then pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(dataBuf, 2)
        If Retval = 0 Then pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(dataBuf, 4)
        If Retval = 0 Then pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(dataBuf, 5)
        If Retval = 0 Then pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(dataBuf, 6)

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(dataBuf)
        Return Retval
    End Function

#End Region

#Region " btrSetDirectory "
    ''' <summary>
    ''' Sets the current directory from Directory (operation 17). No position block is used, so no
    ''' file has to be open.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim BufferDirectory As IntPtr
        ' One extra byte is allocated for the terminating zero, which is written right after the
        ' encoded directory.
        BufferDirectory = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, BufferDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(BufferDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' The key length argument is 0 even though the key buffer holds the directory string.
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, BufferDirectory, 0, 0, ClientId)
        Marshal.FreeHGlobal(BufferDirectory)
        Return Retval
    End Function
    Public Overridable Function btrSetDirectory() As Short
        Dim BufferDirectory As IntPtr
        BufferDirectory = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, BufferDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(BufferDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, BufferDirectory, 0, 0)
        Marshal.FreeHGlobal(BufferDirectory)
        Return Retval
    End Function

#End Region

#Region " btrGetDirectory "
    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot. On success the key buffer is read
    ''' as a zero-terminated ANSI string into Directory. On failure Directory keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, KeyBuffer, pbKBL, Disk_Drive_nr, ClientId)
        If Retval = 0 Then pvDirectory = Marshal.PtrToStringAnsi(KeyBuffer)
        Marshal.FreeHGlobal(KeyBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, KeyBuffer, pbKBL, Disk_Drive_nr)
        If Retval = 0 Then pvDirectory = Marshal.PtrToStringAnsi(KeyBuffer)
        Marshal.FreeHGlobal(KeyBuffer)
        Return Retval
    End Function

#End Region

#Region " btrGetPosition "
    ''' <summary>
    ''' Operation 22 writes a 4-byte value into the memory Position points to, so the caller must
    ''' pass a pointer to at least 4 bytes it owns. The pointer itself is not changed despite ByRef.
    ''' btrGetDirectRecord and btrUnlock take that same pointer.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim DiskIOLength As Short = 4
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(22, pvPB, Position, DiskIOLength, IntPtr.Zero, 0, 0, ClientId)
        Return Retval
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim DiskIOLength As Short = 4
        Dim Retval As Short = lybtrcom.Func.BTRCALL(22, pvPB, Position, DiskIOLength, IntPtr.Zero, 0, 0)
        Return Retval
    End Function

#End Region

#Region " btrGetDirectRecord "
    ''' <summary>
    ''' Shortcut for btrGetDirectRecord with no lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Copies the 4-byte value at Position into the start of the data buffer, then sends operation
    ''' 23 plus the lock value. The reply overwrites the same buffer and, on success, replaces
    ''' Fields. KBtoVar is not called, so Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt32(DataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 23, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt32(DataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 23, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrStepNext "
    ''' <summary>
    ''' Shortcut for btrStepNext with no lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock value, with no key buffer and key number 0, so Keys plays no part
    ''' in this call or its result.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 24, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 24, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrUnlock "
    ''' <summary>
    ''' Operation 27 with the Unlock value as the key number and Position in the data-buffer slot.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim RecordLength As Short
        ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests match the same value. A
        ' non-zero pointer sends length 4, the size btrGetPosition writes.
        If Position = Nothing OrElse Position = IntPtr.Zero Then RecordLength = 0 Else RecordLength = 4
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(27, pvPB, Position, RecordLength, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)
        Return Retval
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim RecordLength As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then RecordLength = 0 Else RecordLength = 4
        Dim Retval As Short = lybtrcom.Func.BTRCALL(27, pvPB, Position, RecordLength, IntPtr.Zero, 0, CType(UnlockKey, Short))
        Return Retval
    End Function


#End Region

#Region " btrClearOwner "
    ''' <summary>
    ''' Operation 30 with only the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
        Return Retval
    End Function
    Public Overridable Function btrClearOwner() As Short
        Dim Retval As Short = lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
        Return Retval
    End Function


#End Region

#Region " btrStepFirst "
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock value, without a key buffer. On success the record replaces
    ''' Fields.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 33, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 33, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrStepLast "
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock value, with the same handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 34, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 34, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrStepPrevious "
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock value, with the same handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 35, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 35, Short), pvPB, DataBuffer, DataLen, IntPtr.Zero, 0, 0)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrInsertExtended "
    ''' <summary>
    ''' Operation 40 on a buffer of 72 bytes per record plus 2, filled by VartoDB_ext from
    ''' Fields_ext. Example: 3 records give 72 * 3 + 2 = 218 bytes. The Short conversion throws
    ''' OverflowException above 455 records, since 456 gives 32834.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = CType((72 * pvFieldsExtr.Length) + 2, Short)
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoDB_ext(DataBuffer)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(40, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
        ' This is read after every call whatever the status, so after a failure it holds whatever
        ' the buffer has at offset 0.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = CType((72 * pvFieldsExtr.Length) + 2, Short)
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoDB_ext(DataBuffer)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(40, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Key_nr >= 0 AndAlso Retval = 0 Then KBtoVar(KeyBuffer, CType(Key_nr, Short))
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrGetByPercentage "
    ''' <summary>
    ''' Shortcut for btrGetByPercentage with no lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Writes the Int16 percentage at offset 0 of the data buffer, then sends operation 44 plus the
    ''' lock value. The reply overwrites the buffer with a record, which replaces Fields on success.
    ''' Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt16(DataBuffer, 0, Percentage)
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 44, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 70
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        lybtrcom.Translate.Cmmn_WriteInt16(DataBuffer, 0, Percentage)
        Dim Retval As Short = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 44, Short), pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            DBtoStruct(DataBuffer, DataLen)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " btrFindPercentage "
    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer and a key buffer filled by VartoKB. On success the
    ''' Int16 at offset 0 goes to Percentage; otherwise Percentage keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 4
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALLID(45, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
        If Retval = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim DataBuffer As IntPtr
        Dim DataLen As Short = 4
        DataBuffer = Marshal.AllocHGlobal(DataLen)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        VartoKB(KeyBuffer, CType(Key_nr, Short))
        Dim Retval As Short = lybtrcom.Func.BTRCALL(45, pvPB, DataBuffer, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Short))
        If Retval = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DataBuffer, 0)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(DataBuffer)
        Return Retval
    End Function

#End Region

#Region " Fields "
    Private pvaBt(30) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Initial file path. The DataPath constructors keep only its file-name part and join it to the
    ''' directory they are given.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kakisql.mkd"
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' An empty owner makes btrOpen send a zero pointer instead of an owner buffer.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Created with the instance, so Keys holds an object unless a caller assigns Nothing through
    ''' the setter.
    ''' </summary>
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Created with the instance so its properties start as empty strings, which StructtoDB pads to
    ''' full width.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is assigned, which btrInsertExtended needs for its length
    ''' computation.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Unmanaged image of the current record, used as scratch by both StructtoDB and DBtoStruct.
    ''' Concurrent calls on one instance would overwrite each other's image.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

#End Region

#Region " Classes "
    ''' <summary>
    ''' Holds the key values for key 0. Its segment's ShortName starts empty.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeyZeroSegment
        Public Property idx00_key0() As KeyZeroSegment
            Get
                Return (idx00_key0_priv)
            End Get
            Set(ByVal Value As KeyZeroSegment)
                idx00_key0_priv = Value
            End Set
        End Property
        Public Class KeyZeroSegment
            Private shortName_priv As String = String.Empty
            Public Property ShortName() As String
                Get
                    Return (shortName_priv)
                End Get
                Set(ByVal Value As String)
                    shortName_priv = Value
                End Set
            End Property
        End Class
    End Class


    ''' <summary>
    ''' Values bound to the current record. Each setter raises PropertyChanged only when the new
    ''' value differs. VB string comparison treats Nothing and an empty string as equal, so setting
    ''' Nothing on an empty property neither stores Nothing nor raises the event.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private shortName_priv As String = String.Empty
        Private description_priv As String = String.Empty
        Private fldkiart_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty

        Public Property ShortName() As String
            Get
                Return shortName_priv
            End Get
            Set(ByVal Value As String)
                If Not shortName_priv = Value Then
                    shortName_priv = Value

                    Me.OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Return description_priv
            End Get
            Set(ByVal Value As String)
                If Not description_priv = Value Then
                    description_priv = Value

                    Me.OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Public Property fldkiart() As String
            Get
                Return fldkiart_priv
            End Get
            Set(ByVal Value As String)
                If Not fldkiart_priv = Value Then
                    fldkiart_priv = Value

                    Me.OnPropertyChanged("fldkiart")
                End If
            End Set
        End Property

        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If Not fldfiller_priv = Value Then
                    fldfiller_priv = Value

                    Me.OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets code in the same assembly raise a change notification without
        ''' assigning a value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

#End Region

#Region " Structs "
    ''' <summary>
    ''' Sequential with Pack 1, so no padding: 4 + 1 + 30 + 1 + 2 + 1 + 31 = 70 bytes. That matches
    ''' the declared Size and the 70-byte data length of every single-record call. Under
    ''' StructLayout's default ANSI character set each Char is marshaled as one byte, which is what
    ''' makes the offsets in the field comments hold.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=70)> _
    Friend Structure FieldsClass_priv

        ''' <summary>
        ''' The SizeConst widths here must match the PadRight widths in StructtoDB. Changing one
        ''' without the other makes the array length differ from the declared layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _shortNameChars() As Char                   ' offset 0, 4 chars -> ShortName
        ' -------- 4 bytes
        Friend z_004_kibez_nullable As Byte                ' offset 4
        ' -------- 1 bytes
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend _descriptionChars() As Char                 ' offset 5, 30 chars -> Description
        ' -------- 30 bytes
        Friend z_035_kiart_nullable As Byte                ' offset 35
        ' -------- 1 bytes
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _kindChars() As Char                        ' offset 36, 2 chars -> fldkiart
        ' -------- 2 bytes
        Friend z_038_filler_nullable As Byte               ' offset 38
        ' -------- 1 bytes
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=31)> _
        Friend _fillerChars() As Char                      ' offset 39, 31 chars -> fldfiller
        ' -------- 31 bytes
        Friend Sub initi()
        End Sub
    End Structure

#End Region

End Class
