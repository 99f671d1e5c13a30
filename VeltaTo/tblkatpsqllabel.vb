' Wraps one file of fixed 77-byte label records behind the record-manager entry points
' lybtrcom.Func.BTRCALL and BTRCALLID, one overload pair per operation, the BTRCALLID variant also
' taking a client id. On a write, the public fld* properties feed pvFields, StructtoDB marshals it
' through the FieldsClass_priv layout into unmanaged memory, and a read comes back through
' DBtoStruct. Key 0's value lives in pvKeys: VartoKB copies it into the key buffer before keyed
' reads, and KBtoVar copies the returned key back after success. The 128-byte pvPB array goes to
' every call except the directory ones, so btrOpen must run on the same instance before the record
' operations. Each method returns the Short status, and instance state changes only where that
' status is 0.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text

Partial Public Class tblkatpsqllabel

#Region "constructor"
    ''' <summary>
    ''' Keeps the built-in data path and leaves TrimStrings off, so strings are read with their
    ''' padding.
    ''' </summary>
    Public Sub New()
        MyBase.New
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the built-in data path and sets only the trimming flag. That flag decides whether
    ''' DBtoStruct strips spaces from the description and tag on every read.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps only the file name of the built-in path and puts it in the given folder. For example,
    ''' New("d:\data") yields d:\data\katpsqllabel.mkd. The DataPath property, by contrast, replaces
    ''' the whole path, file name included.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        MyBase.New
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder replacement of the DataPath constructor with the trimming flag of the
    ''' Boolean constructor. The two assignments are independent, so their order does not matter.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region "variables"
    ''' <summary>
    ''' Position block handed to the record manager on each file operation. The same array instance
    ''' travels from btrOpen through btrClose, so one instance of this class stands for one open
    ''' file, and two open files need two instances.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length used for every key buffer allocation and passed as that buffer's length. Key 0 uses
    ''' only its first 4 bytes.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(20) As Byte
    Private pva16() As UInt16 = New UInt16() {0}
    Private pva32() As UInt32 = New UInt32() {0}
    Private pva64() As UInt64 = New UInt64() {0}
    Private pvaSng() As Single = New Single() {0}
    Private pvaDbl() As Double = New Double() {0}
    ''' <summary>
    ''' Built-in file location. The DataPath constructors keep only its file name, and btrOpen reads
    ''' whatever value is current when it runs.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katpsqllabel.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by btrGetDirectory only when that call succeeds.
    ''' </summary>
    Private pvDirectory As String = System.String.Empty
    ''' <summary>
    ''' Owner name that btrOpen sends. An empty or whitespace-only value means no owner buffer is
    ''' built at all.
    ''' </summary>
    Private pvOwnerName As String = System.String.Empty
    ''' <summary>
    ''' Holds the key 0 value. It is written into the key buffer before keyed reads and refreshed
    ''' from it after successful keyed reads, inserts and updates.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the description and tag strings it reads. Writes never trim, so
    ''' whatever pvFields holds is stored.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
#End Region

#Region "Properties"
    ''' <summary>
    ''' Current record as callers see it. Each successful read overwrites it, and each insert or
    ''' update serializes it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. The array length sizes that call's buffer, so it must be
    ''' assigned before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshalling mirror of the current record. StructtoDB refreshes it from pvFields before each
    ''' write, and DBtoStruct overwrites it from unmanaged memory on each read.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Updated only by btrInsertExtended.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Updated only by a btrGetStat call that returns status 0.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo
#End Region

    ''' <summary>
    ''' The fld* properties forward to pvFields. They therefore act on whatever FieldsClass object
    ''' the Fields property currently holds, and a change raises that object's PropertyChanged
    ''' event.
    ''' </summary>
    Public Property fldid() As Integer
        Get
            Return pvFields.fldid
        End Get
        Set(ByVal value As Integer)
            pvFields.fldid = value
        End Set
    End Property

    Public Property fldbezeichnung() As String
        Get
            Return pvFields.fldbezeichnung
        End Get
        Set(ByVal value As String)
            pvFields.fldbezeichnung = value
        End Set
    End Property

    Public Property fldbuttonx() As Integer
        Get
            Return pvFields.fldbuttonx
        End Get
        Set(ByVal value As Integer)
            pvFields.fldbuttonx = value
        End Set
    End Property

    Public Property fldbuttony() As Integer
        Get
            Return pvFields.fldbuttony
        End Get
        Set(ByVal value As Integer)
            pvFields.fldbuttony = value
        End Set
    End Property

    Public Property fldsizew() As Integer
        Get
            Return pvFields.fldsizew
        End Get
        Set(ByVal value As Integer)
            pvFields.fldsizew = value
        End Set
    End Property

    Public Property fldsizeh() As Integer
        Get
            Return pvFields.fldsizeh
        End Get
        Set(ByVal value As Integer)
            pvFields.fldsizeh = value
        End Set
    End Property

    ''' <summary>
    ''' Long, so this value occupies 8 bytes in the stored record.
    ''' </summary>
    Public Property fldlabelfarbe() As Long
        Get
            Return pvFields.fldlabelfarbe
        End Get
        Set(ByVal value As Long)
            pvFields.fldlabelfarbe = value
        End Set
    End Property

    ''' <summary>
    ''' Single byte in the stored record. This class applies no rule about which byte values are
    ''' allowed.
    ''' </summary>
    Public Property fldlabelkursiv() As Byte
        Get
            Return pvFields.fldlabelkursiv
        End Get
        Set(ByVal value As Byte)
            pvFields.fldlabelkursiv = value
        End Set
    End Property

    Public Property fldlabelfett() As Byte
        Get
            Return pvFields.fldlabelfett
        End Get
        Set(ByVal value As Byte)
            pvFields.fldlabelfett = value
        End Set
    End Property

    Public Property fldlabeltag() As String
        Get
            Return pvFields.fldlabeltag
        End Get
        Set(ByVal value As String)
            pvFields.fldlabeltag = value
        End Set
    End Property

    ''' <summary>
    ''' Integer copied straight to and from the Room field of the record layout.
    ''' </summary>
    Public Property fldraum() As Integer
        Get
            Return pvFields.fldraum
        End Get
        Set(ByVal value As Integer)
            pvFields.fldraum = value
        End Set
    End Property

    ''' <summary>
    ''' One byte, stored as the final byte of the 77-byte record.
    ''' </summary>
    Public Property fldgedreht() As Byte
        Get
            Return pvFields.fldgedreht
        End Get
        Set(ByVal value As Byte)
            pvFields.fldgedreht = value
        End Set
    End Property


    ''' <summary>
    ''' Replaces the whole path, unlike the DataPath constructors. Only btrOpen reads it, so a
    ''' change after opening does not affect the file already open.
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
    ''' Read by btrOpen only. An empty or whitespace-only value sends a zero pointer with length 0.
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
    ''' Set this before btrSetDirectory. btrGetDirectory replaces it with the answer when it
    ''' succeeds.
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
    ''' Returns the live KeysStruct object. Setting Keys.idx00_Key0.SegmentId directly therefore
    ''' changes the key that the next keyed read sends.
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
    ''' Checked on each read by DBtoStruct. Changing it does not alter values already held in
    ''' pvFields.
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
    ''' Replacing this object redirects the fld* forwarding properties. Handlers attached to the old
    ''' object no longer see later reads.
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
    ''' Must hold at least the records to insert before btrInsertExtended runs, because that call
    ''' reads the array length.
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
    ''' Written after every btrInsertExtended call, whatever status that call returned.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Keeps the values from the last successful btrGetStat. A failing call leaves the earlier
    ''' values in place.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property



#Region "procedures"

    ''' <summary>
    ''' For key 0, writes pvKeys' segment value as a 4-byte integer at offset 0 of the key buffer.
    ''' For any other key number it writes nothing, so it adds no value of its own to the buffer.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Short)
        If pKey = 0 Then
            lybtrcom.Translate.Cmmn_WriteInt32(pPtr, 0, Me.pvKeys.idx00_Key0.SegmentId)
        End If
    End Sub

    ''' <summary>
    ''' Reverse of VartoKB: reads the first 4 bytes of the key buffer into key 0's SegmentId. After
    ''' a successful keyed read, pvKeys then holds the key of the record found. Other key numbers
    ''' are ignored.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        If pKey = 0 Then
            Me.pvKeys.idx00_Key0.SegmentId = lybtrcom.Translate.Cmmn_ReadInt32(pPtr4, 0)
        End If
    End Sub

    ''' <summary>
    ''' Marshals the raw record at pPtr1 into FieldsClass_priv with PtrToStructure, then copies it
    ''' field by field into pvFields. FieldsClass setters raise events only on change, so reading
    ''' the same record twice raises no events the second time.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Me.pvFields.fldid = Me.pvFieldsIntern.Id
        ' Only the two string fields are trimmed. With TrimStrings on, a stored "Bar   " arrives
        ' as "Bar", while numeric fields are copied unchanged.
        Me.pvFields.fldbezeichnung = If(Me.pvTrimStrings, Me.pvFieldsIntern.Description.Trim, Me.pvFieldsIntern.Description)
        Me.pvFields.fldbuttonx = Me.pvFieldsIntern.ButtonX
        Me.pvFields.fldbuttony = Me.pvFieldsIntern.ButtonY
        Me.pvFields.fldsizew = Me.pvFieldsIntern.SizeW
        Me.pvFields.fldsizeh = Me.pvFieldsIntern.SizeH
        Me.pvFields.fldlabelfarbe = Me.pvFieldsIntern.LabelColor
        Me.pvFields.fldlabelkursiv = Me.pvFieldsIntern.LabelItalic
        Me.pvFields.fldlabelfett = Me.pvFieldsIntern.LabelBold
        Me.pvFields.fldlabeltag = If(Me.pvTrimStrings, Me.pvFieldsIntern.LabelTag.Trim, Me.pvFieldsIntern.LabelTag)
        Me.pvFields.fldraum = Me.pvFieldsIntern.Room
        Me.pvFields.fldgedreht = Me.pvFieldsIntern.Rotated
    End Sub

    ''' <summary>
    ''' Copies pvFields into pvFieldsIntern, then marshals it into pPtr2, which must hold at least
    ''' 77 bytes. The StructLayout attribute fixes the byte order and offsets, and a string longer
    ''' than its 21-byte slot cannot be stored whole.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Me.pvFieldsIntern.Id = Me.pvFields.fldid
        Me.pvFieldsIntern.Description = Me.pvFields.fldbezeichnung
        Me.pvFieldsIntern.ButtonX = Me.pvFields.fldbuttonx
        Me.pvFieldsIntern.ButtonY = Me.pvFields.fldbuttony
        Me.pvFieldsIntern.SizeW = Me.pvFields.fldsizew
        Me.pvFieldsIntern.SizeH = Me.pvFields.fldsizeh
        Me.pvFieldsIntern.LabelColor = Me.pvFields.fldlabelfarbe
        Me.pvFieldsIntern.LabelItalic = Me.pvFields.fldlabelkursiv
        Me.pvFieldsIntern.LabelBold = Me.pvFields.fldlabelfett
        Me.pvFieldsIntern.LabelTag = Me.pvFields.fldlabeltag
        Me.pvFieldsIntern.Room = Me.pvFields.fldraum
        Me.pvFieldsIntern.Rotated = Me.pvFields.fldgedreht
        ' The True argument makes the marshaller release any previous contents of the target
        ' structure before writing the new bytes.
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Builds a zero-terminated ANSI file name and an optional owner name in unmanaged memory, then
    ''' calls operation 0 with Mode in the key-number slot. Both buffers are freed before returning.
    ''' Later calls on this instance reuse the same pvPB.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' The byte count of this string sizes the buffer. For example, a 30-byte path makes a
        ' 31-byte string and a 32-byte allocation, and the terminator lands at index 30.
        Dim Filename As String = pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvOwnerPtr As IntPtr
        Dim pvOwnerPtrLen As Short
        ' The extra byte past the copied string is left unwritten, because the terminator goes
        ' inside the copied range.
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Filename) + 1)
        ' Whitespace-only owners count as absent. They send a zero pointer and length 0, and the
        ' matching free is skipped later because the length stays 0.
        If Me.pvOwnerName.Trim.Length = 0 Then
            pvOwnerPtrLen = 0
            pvOwnerPtr = IntPtr.Zero
        Else
            ' The owner buffer is the character count plus one. A 6-character owner gets 7 bytes:
            ' 6 copied and a zero written at index 6.
            pvOwnerPtrLen = Me.pvOwnerName.Length + 1
            pvOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvOwnerPtrLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pvOwnerPtr, pvOwnerPtrLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(pvOwnerPtr, pvOwnerPtrLen - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Filename), 0, pvPtr, System.Text.Encoding.Default.GetByteCount(Filename))
        ' The last copied byte is the appended character, not part of the path.
        lybtrcom.Translate.Cmmn_WriteByte(pvPtr, System.Text.Encoding.Default.GetByteCount(Filename) - 1, 0)
        ' The file-name buffer goes in the key-buffer slot with length 255, and Mode goes in the
        ' key-number slot. The status is returned unchanged.
        btrOpen = lybtrcom.Func.BTRCALLID(0, Me.pvPB, pvOwnerPtr, pvOwnerPtrLen, pvPtr, 255, Mode, ClientId)
        ' Frees the owner buffer under the same condition that allocated it, since length 0 means
        ' no owner buffer exists.
        If pvOwnerPtrLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvOwnerPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but the call goes through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim Filename As String = pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvOwnerPtr As IntPtr
        Dim pvOwnerPtrLen As Short
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Filename) + 1)
        If Me.pvOwnerName.Trim.Length = 0 Then
            pvOwnerPtrLen = 0
            pvOwnerPtr = System.IntPtr.Zero
        Else
            pvOwnerPtrLen = Me.pvOwnerName.Length + 1
            pvOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvOwnerPtrLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pvOwnerPtr, pvOwnerPtrLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(pvOwnerPtr, pvOwnerPtrLen - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Filename), 0, pvPtr, System.Text.Encoding.Default.GetByteCount(Filename))
        lybtrcom.Translate.Cmmn_WriteByte(pvPtr, System.Text.Encoding.Default.GetByteCount(Filename) - 1, 0)
        btrOpen = lybtrcom.Func.BTRCALL(0, Me.pvPB, pvOwnerPtr, pvOwnerPtrLen, pvPtr, 255, Mode)
        If pvOwnerPtrLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvOwnerPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 1 with no data or key buffer. Only the position block and the client id are sent.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = lybtrcom.Func.BTRCALLID(1, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(1, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Serializes pvFields into a fresh 77-byte buffer and calls operation 2. The key buffer is not
    ''' seeded. On status 0 with a real key number, key 0 is read back into pvKeys; NoCurrencyChange
    ''' (-1) fails the Key_nr &gt;= Key0 test, so pvKeys stays unchanged.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The Finally block frees both unmanaged buffers even if marshalling or the call throws.
        Try
            Me.StructtoDB(pvPtr)
            btrInsert = lybtrcom.Func.BTRCALLID(2, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
            If (Key_nr >= KeyName.Key0) AndAlso (btrInsert = 0) Then
                Me.KBtoVar(pvPtr2, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End Try
    End Function

    ''' <summary>
    ''' Identical flow through BTRCALL, without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Me.StructtoDB(pvPtr)
            btrInsert = lybtrcom.Func.BTRCALL(2, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
            If (Key_nr >= KeyName.Key0) AndAlso (btrInsert = 0) Then
                Me.KBtoVar(pvPtr2, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as btrInsert but with operation 3. pvFields is written out and, on status 0, key 0
    ''' is read back.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Me.StructtoDB(pvPtr)
            btrUpdate = lybtrcom.Func.BTRCALLID(3, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
            If (Key_nr >= KeyName.Key0) AndAlso (btrUpdate = 0) Then
                Me.KBtoVar(pvPtr2, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End Try
    End Function

    ''' <summary>
    ''' Update without a client id, with the same buffer handling and Finally cleanup.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Me.StructtoDB(pvPtr)
            btrUpdate = lybtrcom.Func.BTRCALL(3, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
            If (Key_nr >= KeyName.Key0) AndAlso (btrUpdate = 0) Then
                Me.KBtoVar(pvPtr2, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 carries only the position block. Which record it acts on therefore depends on
    ''' earlier calls made on this instance.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = lybtrcom.Func.BTRCALLID(4, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(4, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overload that reads without a lock by passing NoRecordLock (0) as the bias.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Sends key 0's value from pvKeys and calls operation 5 plus the lock bias; for example,
    ''' Single_No_Wait_Record_Lock gives 5 + 200 = 205. On status 0 the record goes into pvFields
    ''' and the returned key into pvKeys. Any other status leaves both unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetEqual = lybtrcom.Func.BTRCALLID(5 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetEqual = lybtrcom.Func.BTRCALL(5 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias, seeded from pvKeys. After each success pvKeys holds the key
    ''' just returned, which the next call sends again.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetNext = lybtrcom.Func.BTRCALLID(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetNext = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            Me.KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same step without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetNext = lybtrcom.Func.BTRCALL(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetNext = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            Me.KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep the whole 255-byte key buffer between calls. Passing IntPtr.Zero makes
    ''' this method allocate the buffer, seed it from pvKeys, and return it through KeyBuffer. The
    ''' caller then owns it and must release it with Marshal.FreeHGlobal, because only the data
    ''' buffer is freed here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            btrGetNext = lybtrcom.Func.BTRCALLID(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        Else
            ' A non-zero buffer is sent exactly as the previous call left it. In neither branch is
            ' pvKeys updated from the result.
            btrGetNext = lybtrcom.Func.BTRCALLID(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same ownership rules for KeyBuffer, without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            btrGetNext = lybtrcom.Func.BTRCALL(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        Else
            btrGetNext = lybtrcom.Func.BTRCALL(6 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock and passes KeyBuffer by reference, so a buffer
    ''' allocated inside reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias, seeded from pvKeys. On success both pvFields and pvKeys are
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetPrevious = lybtrcom.Func.BTRCALLID(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetPrevious = lybtrcom.Func.BTRCALL(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same KeyBuffer ownership as the btrGetNext overload: a zero pointer is replaced by a new
    ''' buffer that the caller must free, and pvKeys is never refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = lybtrcom.Func.BTRCALLID(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        Else
            btrGetPrevious = lybtrcom.Func.BTRCALLID(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Caller-held key buffer variant without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = lybtrcom.Func.BTRCALL(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        Else
            btrGetPrevious = lybtrcom.Func.BTRCALL(7 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                Me.DBtoStruct(pvPtr, DB_Lng)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Defaults the lock bias while keeping the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias. pvKeys supplies the key value to compare and, after success,
    ''' receives the key found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetGreater = lybtrcom.Func.BTRCALLID(8 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetGreater = lybtrcom.Func.BTRCALL(8 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias, seeded from pvKeys and refreshing pvFields and pvKeys on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetGreaterThanOrEqual = lybtrcom.Func.BTRCALLID(9 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetGreaterThanOrEqual = lybtrcom.Func.BTRCALL(9 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias, using the same seed and read-back pattern as the other
    ''' keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetLessThan = lybtrcom.Func.BTRCALLID(10 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetLessThan = lybtrcom.Func.BTRCALL(10 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias, seeded from pvKeys. On success the record and key are
    ''' copied back.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetLessThanOrEqual = lybtrcom.Func.BTRCALLID(11 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrGetLessThanOrEqual = lybtrcom.Func.BTRCALL(11 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. The key buffer is not seeded, because no key value is
    ''' compared, but on success the returned key still lands in pvKeys.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = lybtrcom.Func.BTRCALLID(12 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = lybtrcom.Func.BTRCALL(12 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias, with an unseeded key buffer. On success the key found is
    ''' copied into pvKeys.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = lybtrcom.Func.BTRCALLID(13 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same read without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = lybtrcom.Func.BTRCALL(13 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
            KBtoVar(pvPtr2, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Calls operation 15 with key number -1 and reads a fixed header from the data buffer: Int16
    ''' values at offsets 0 and 2, single bytes at 4 and 5, and an Int32 at 6, so 10 of the 77 bytes
    ''' are used. Every check tests the same status, so all five fields change or none do.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetStat = lybtrcom.Func.BTRCALL(15, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, -1)
        If btrGetStat = 0 Then
            Me.pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 0)
        End If
        If btrGetStat = 0 Then
            Me.pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 2)
        End If
        If btrGetStat = 0 Then
            Me.pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pvPtr, 4)
        End If
        If btrGetStat = 0 Then
            Me.pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pvPtr, 5)
        End If
        If btrGetStat = 0 Then
            Me.pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pvPtr, 6)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 17 needs no position block, so Nothing is passed. Here the terminator goes right
    ''' after the last byte, because no character is appended as in btrOpen.
    ''' An empty Directory sends a lone zero byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim pvDirPathPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pvDirPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pvDirPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = lybtrcom.Func.BTRCALLID(17, Nothing, System.IntPtr.Zero, 0, pvDirPathPtr, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDirPathPtr)
    End Function

    ''' <summary>
    ''' Same directory request without a client id. It also passes Nothing as the position block.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pvDirPathPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pvDirPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pvDirPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = lybtrcom.Func.BTRCALL(17, Nothing, System.IntPtr.Zero, 0, pvDirPathPtr, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDirPathPtr)
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot and no position block. The answer is
    ''' read from the 255-byte buffer as ANSI up to the first zero byte. On failure Directory keeps
    ''' its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = lybtrcom.Func.BTRCALLID(18, Nothing, System.IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same request without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = lybtrcom.Func.BTRCALL(18, Nothing, System.IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 22 writes 4 bytes to the memory at Position. The caller must pass a pointer to at
    ''' least 4 allocated bytes, which can then feed btrGetDirectRecord or btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, Me.pvPB, Position, 4, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same position request without a client id.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = lybtrcom.Func.BTRCALL(22, Me.pvPB, Position, 4, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4-byte position from Position into offset 0 of the data buffer, where this call
    ''' sends it, then calls operation 23 plus the lock bias. On success the same buffer holds the
    ''' record for DBtoStruct. pvKeys is not refreshed, although a key buffer is passed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pvPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = lybtrcom.Func.BTRCALLID(23 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same fetch without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pvPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = lybtrcom.Func.BTRCALL(23 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias with no key buffer: a zero pointer, length 0 and key 0. No
    ''' key is sent or returned, so pvKeys stays as it was while pvFields takes the record.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepNext = lybtrcom.Func.BTRCALLID(24 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same step without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepNext = lybtrcom.Func.BTRCALL(24 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 27 with UnlockKey in the key-number slot. A zero Position sends length 0; any
    ''' other pointer sends 4 bytes from it, such as a position filled by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvPosLen As Short
        If (Position = System.IntPtr.Zero) Then
            pvPosLen = 0
        Else
            pvPosLen = 4
        End If
        btrUnlock = lybtrcom.Func.BTRCALLID(27, Me.pvPB, Position, pvPosLen, System.IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function

    ''' <summary>
    ''' Same unlock without a client id.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim pvPosLen As Short
        If (Position = System.IntPtr.Zero) Then
            pvPosLen = 0
        Else
            pvPosLen = 4
        End If
        btrUnlock = lybtrcom.Func.BTRCALL(27, Me.pvPB, Position, pvPosLen, System.IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = lybtrcom.Func.BTRCALLID(30, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(30, Me.pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias with no key buffer. Only pvFields is refreshed on success.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepFirst = lybtrcom.Func.BTRCALLID(33 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same step without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepFirst = lybtrcom.Func.BTRCALL(33 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias with no key buffer. pvKeys is untouched.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepLast = lybtrcom.Func.BTRCALLID(34 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same step without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepLast = lybtrcom.Func.BTRCALL(34 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, following the same keyless pattern as the other step calls.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepPrevious = lybtrcom.Func.BTRCALLID(35 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same step without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        btrStepPrevious = lybtrcom.Func.BTRCALL(35 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, System.IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function


    ''' <summary>
    ''' Sizes the data buffer at 79 bytes per Fields_ext element plus 2; for example, 3 records need
    ''' 79 * 3 + 2 = 239 bytes. Fields_ext must not be Nothing. From 415 elements up, the Short
    ''' result overflows (79 * 415 + 2 = 32787).
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pvDB_Lng As Short = 79 * pvFieldsExtr.Length + 2
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The buffer is handed to VartoDB_ext before operation 40 sends it.
        Me.VartoDB_ext(pvPtr)
        btrInsertExtended = lybtrcom.Func.BTRCALLID(40, Me.pvPB, pvPtr, pvDB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If (Key_nr >= KeyName.Key0) AndAlso (btrInsertExtended = 0) Then
            Me.KBtoVar(pvPtr2, Key_nr)
        End If
        ' Read whatever status came back, so after a failing call this count reflects whatever
        ' bytes are at offset 0.
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same extended insert without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pvDB_Lng As Short = 79 * pvFieldsExtr.Length + 2
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoDB_ext(pvPtr)
        btrInsertExtended = lybtrcom.Func.BTRCALL(40, Me.pvPB, pvPtr, pvDB_Lng, pvPtr2, pbKBL, Key_nr)
        If (Key_nr >= KeyName.Key0) AndAlso (btrInsertExtended = 0) Then
            Me.KBtoVar(pvPtr2, Key_nr)
        End If
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Defaults the lock bias to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as a 2-byte integer at offset 0 of the data buffer, then calls operation
    ''' 44 plus the lock bias. On success the buffer is overwritten by the record for DBtoStruct.
    ''' pvKeys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pvPtr, 0, Percentage)
        btrGetByPercentage = lybtrcom.Func.BTRCALLID(44 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same fetch without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim DB_Lng As Short = 77
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pvPtr, 0, Percentage)
        btrGetByPercentage = lybtrcom.Func.BTRCALL(44 + Lock_Bias, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then
            Me.DBtoStruct(pvPtr, DB_Lng)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Seeds the key buffer from pvKeys and calls operation 45 with only a 4-byte data buffer. On
    ''' status 0 the first two bytes become Percentage; otherwise the caller's value is left as it
    ''' was. pvFields is never changed here.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim DB_Lng As Short = 4
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrFindPercentage = lybtrcom.Func.BTRCALLID(45, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same lookup without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim DB_Lng As Short = 4
        Dim pvPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DB_Lng)
        Dim pvPtr2 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Me.VartoKB(pvPtr2, Key_nr)
        btrFindPercentage = lybtrcom.Func.BTRCALL(45, Me.pvPB, pvPtr, DB_Lng, pvPtr2, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

#End Region

#Region "types"

    ''' <summary>
    ''' A class rather than a structure, so the Keys property hands out a reference. Only key 0,
    ''' with a single 4-byte integer segment, is modelled, matching what VartoKB and KBtoVar read
    ''' and write.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_Key0_priv As New KeyZeroSegment

        Public Property idx00_Key0() As KeyZeroSegment
            Get
                Return idx00_Key0_priv
            End Get
            Set(ByVal value As KeyZeroSegment)
                idx00_Key0_priv = value
            End Set
        End Property

        Public Class KeyZeroSegment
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
    ''' Packed with no padding, the fields add up to the fixed size: 4 + 21 + 4 * 4 + 8 + 1 + 1 + 21
    ''' + 4 + 1 = 77. Any change to a field's type or order moves every later offset in stored
    ''' records.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=77)>
    Friend Structure FieldsClass_priv
        Friend Id As Integer
        ''' <summary>
        ''' Stored inline as a fixed 21-byte ANSI slot rather than as a pointer, so the text travels
        ''' inside the record bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)>
        Friend Description As String
        Friend ButtonX As Integer
        Friend ButtonY As Integer
        Friend SizeW As Integer
        Friend SizeH As Integer
        ''' <summary>
        ''' Long is 8 bytes here, matching fldlabelfarbe and filling offsets 41 to 48.
        ''' </summary>
        Friend LabelColor As Long
        Friend LabelItalic As Byte
        Friend LabelBold As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)>
        Friend LabelTag As String
        Friend Room As Integer
        Friend Rotated As Byte

        Friend Sub initi()
        End Sub
    End Structure

    ''' <summary>
    ''' Caller-facing copy of a record with change notification. Each setter assigns the value and
    ''' raises PropertyChanged only when it differs from the current one, so bindings see events
    ''' only for real changes.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldid_priv As Integer = 0
        Private fldbezeichnung_priv As String = String.Empty
        Private fldbuttonx_priv As Integer = 0
        Private fldbuttony_priv As Integer = 0
        Private fldsizew_priv As Integer = 0
        Private fldsizeh_priv As Integer = 0
        Private fldlabelfarbe_priv As Long = 0
        Private fldlabelkursiv_priv As Byte = 0
        Private fldlabelfett_priv As Byte = 0
        Private fldlabeltag_priv As String = String.Empty
        Private fldraum_priv As Integer = 0
        Private fldgedreht_priv As Byte = 0

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property fldid() As Integer
            Get
                Return fldid_priv
            End Get
            Set(ByVal value As Integer)
                If fldid_priv <> value Then
                    fldid_priv = value
                    OnPropertyChanged("fldid")
                End If
            End Set
        End Property

        Public Property fldbezeichnung() As String
            Get
                Return fldbezeichnung_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to an empty string. Setting Nothing
                ' on an empty field is therefore ignored, and the field stays String.Empty.
                If fldbezeichnung_priv <> value Then
                    fldbezeichnung_priv = value
                    OnPropertyChanged("fldbezeichnung")
                End If
            End Set
        End Property

        Public Property fldbuttonx() As Integer
            Get
                Return fldbuttonx_priv
            End Get
            Set(ByVal value As Integer)
                If fldbuttonx_priv <> value Then
                    fldbuttonx_priv = value
                    OnPropertyChanged("fldbuttonx")
                End If
            End Set
        End Property

        Public Property fldbuttony() As Integer
            Get
                Return fldbuttony_priv
            End Get
            Set(ByVal value As Integer)
                If fldbuttony_priv <> value Then
                    fldbuttony_priv = value
                    OnPropertyChanged("fldbuttony")
                End If
            End Set
        End Property

        Public Property fldsizew() As Integer
            Get
                Return fldsizew_priv
            End Get
            Set(ByVal value As Integer)
                If fldsizew_priv <> value Then
                    fldsizew_priv = value
                    OnPropertyChanged("fldsizew")
                End If
            End Set
        End Property

        Public Property fldsizeh() As Integer
            Get
                Return fldsizeh_priv
            End Get
            Set(ByVal value As Integer)
                If fldsizeh_priv <> value Then
                    fldsizeh_priv = value
                    OnPropertyChanged("fldsizeh")
                End If
            End Set
        End Property

        Public Property fldlabelfarbe() As Long
            Get
                Return fldlabelfarbe_priv
            End Get
            Set(ByVal value As Long)
                If fldlabelfarbe_priv <> value Then
                    fldlabelfarbe_priv = value
                    OnPropertyChanged("fldlabelfarbe")
                End If
            End Set
        End Property

        Public Property fldlabelkursiv() As Byte
            Get
                Return fldlabelkursiv_priv
            End Get
            Set(ByVal value As Byte)
                If fldlabelkursiv_priv <> value Then
                    fldlabelkursiv_priv = value
                    OnPropertyChanged("fldlabelkursiv")
                End If
            End Set
        End Property

        Public Property fldlabelfett() As Byte
            Get
                Return fldlabelfett_priv
            End Get
            Set(ByVal value As Byte)
                If fldlabelfett_priv <> value Then
                    fldlabelfett_priv = value
                    OnPropertyChanged("fldlabelfett")
                End If
            End Set
        End Property

        Public Property fldlabeltag() As String
            Get
                Return fldlabeltag_priv
            End Get
            Set(ByVal value As String)
                ' Same Nothing-versus-empty rule as fldbezeichnung, so this field also never
                ' becomes Nothing through its setter.
                If fldlabeltag_priv <> value Then
                    fldlabeltag_priv = value
                    OnPropertyChanged("fldlabeltag")
                End If
            End Set
        End Property

        Public Property fldraum() As Integer
            Get
                Return fldraum_priv
            End Get
            Set(ByVal value As Integer)
                If fldraum_priv <> value Then
                    fldraum_priv = value
                    OnPropertyChanged("fldraum")
                End If
            End Set
        End Property

        Public Property fldgedreht() As Byte
            Get
                Return fldgedreht_priv
            End Get
            Set(ByVal value As Byte)
                If fldgedreht_priv <> value Then
                    fldgedreht_priv = value
                    OnPropertyChanged("fldgedreht")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises the event with the property name passed by each setter.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Sent as the key number. NoCurrencyChange (-1) fails the Key_nr &gt;= Key0 tests in the
    ''' insert and update methods, and VartoKB and KBtoVar ignore it.
    ''' </summary>
    Public Enum KeyName As Integer
        Key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' btrOpen passes the chosen value unchanged in the key-number slot of operation 0.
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
    ''' Added to the operation code rather than passed separately; for example, btrStepFirst with
    ''' Multiple_Wait_Record_Lock sends 33 + 300 = 333. Each bias is a multiple of 100 and the
    ''' highest code used here is 45, so every sum stays distinct.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' btrUnlock passes the chosen value in the key-number slot of operation 27.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region


End Class 'tblkatpsqllabel
