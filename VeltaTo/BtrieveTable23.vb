' Wraps one Btrieve file of 100-byte records behind typed properties and one method per engine
' operation. Each record holds an id, a description, a button position and size, a tag, a room
' number and a size mode. A read copies the engine's data buffer into the FieldsClass_priv layout
' through DBtoStruct, then into the notifying FieldsClass object held in Fields; a write runs the
' reverse path through StructtoDB. Key 0 moves from Keys into the key buffer through VartoKB
' before a keyed read, and back through KBtoVar after a successful one. The record operations all
' share the instance's position block, so btrOpen must succeed first and btrClose ends that use.
' Each btr method returns the engine status unchanged, and Fields and Keys change only when that
' status is 0.
Option Strict On
Option Explicit On
Partial Public Class BtrieveTable23
#Region "comp"
    ''' <summary>
    ''' The Btrieve file handle (pos block) for each user has to be unique.
    ''' It is always the first parameter in your function calls.
    ''' </summary>
    ''' <remarks></remarks>
    Dim pvPB(127) As Byte
    ''' <summary>
    ''' Size in bytes of every key buffer these methods allocate, and the length they report for it
    ''' to the engine. btrGetDirectory also uses it for the buffer the directory text comes back in.
    ''' Allocation and reported length both come from this one field, so they stay in step if it
    ''' changes, but VartoKB and KBtoVar only ever touch the first 4 bytes.
    ''' </summary>
    Dim pbKBL As Short = 255
    Dim pvPtr As IntPtr
    Dim pvStBld As New System.Text.StringBuilder
    Dim pvPtr2 As IntPtr
    Dim pvGC As System.Runtime.InteropServices.GCHandle
    Dim pvaBt(50) As Byte
    Dim pva16(0) As UInt16
    Dim pva32(0) As UInt32
    Dim pva64(0) As UInt64
    Dim pvaSng(0) As Single
    Dim pvaDbl(0) As Double
#End Region
#Region "types"
    ''' <summary>
    ''' Passed unchanged as the key-number argument of the open operation, so Read_Only sends -2 and
    ''' Normal sends 0.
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
    ''' Passed as the key-number argument of every keyed call. Key0 makes VartoKB and KBtoVar move
    ''' Keys.idx00_Key0.SegmentId. NoCurrencyChange (-1) makes both of them do nothing, and
    ''' btrInsert, btrUpdate and btrInsertExtended skip reading the key back for any negative value.
    ''' </summary>
    Public Enum KeyName
        Key0 = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Each value is added to the base operation code in the read and step methods, so the lock
    ''' request travels inside the operation number. For example, btrGetNext with
    ''' Multiple_No_Wait_Record_Lock sends 400 + 6 = 406, while NoRecordLock adds 0 and leaves the
    ''' code as it is.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Sent by btrUnlock in the key-number slot of operation 27, cast to Short.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Mirrors the key buffer for key 0 only. VartoKB writes SegmentId as a 4-byte integer at
    ''' offset 0 before keyed reads, and KBtoVar reads it back after successful ones. The Keys
    ''' property can replace the whole object, and the next call then seeds its key from the
    ''' replacement.
    ''' </summary>
    Public Class KeysStruct
        Public Class KeySegment
            Public Property SegmentId() As Integer = 0
        End Class
        Public Property idx00_Key0() As KeySegment = New KeySegment
    End Class
    ''' <summary>
    ''' With Pack 1 the fields sit back to back: Id at offset 0, Description 4 to 54, ButtonX at 55,
    ''' ButtonY at 59, ButtonWidth at 63, ButtonHeight at 67, ButtonTag 71 to 91, RoomNumber at 92
    ''' and SizeMode 96 to 99. That fills exactly the 100 bytes Size states, and every single-record
    ''' method allocates the same 100 as lDB. Adding or widening a field means changing Size and
    ''' each of those lDB values together.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi, Pack:=1, Size:=100)>
    Friend Structure FieldsClass_priv
        Friend Id As Integer
        ''' <summary>
        ''' ANSI text in a fixed 51-byte slot. On reading, the marshaller stops at the first null
        ''' byte, so bytes after a null never reach the string, but trailing spaces before it do
        ''' unless TrimStrings is on.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=51)>
        Friend Description As String
        Friend ButtonX As Integer
        Friend ButtonY As Integer
        Friend ButtonWidth As Integer
        Friend ButtonHeight As Integer
        ''' <summary>
        ''' Same fixed-slot ANSI rule as Description, with 21 bytes, so the usable tag is shorter
        ''' than the description.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=21)>
        Friend ButtonTag As String
        Friend RoomNumber As Integer
        Friend SizeMode As Integer
        Friend Sub initi()
        End Sub
    End Structure
    ''' <summary>
    ''' Holds the current record in managed form and raises PropertyChanged for a property only when
    ''' its setter receives a different value. A control bound to Fields therefore gets one
    ''' notification per changed column after each read, and none for columns that kept their value.
    ''' Setting fldid to 7 twice raises one event, not two.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
#Region "variables"
        Private fldid_priv As Integer = 0
        Private fldbezeichnung_priv As String = String.Empty
        Private fldbuttonx_priv As Integer = 0
        Private fldbuttony_priv As Integer = 0
        Private fldbuttonw_priv As Integer = 0
        Private fldbuttonh_priv As Integer = 0
        Private fldbuttontag_priv As String = String.Empty
        Private fldraum_priv As Integer = 0
        Private fldsizemode_priv As Integer = 0
#End Region
#Region "properties"
        Public Property fldid() As Integer
            Get
                Return fldid_priv
            End Get
            Set(value As Integer)
                If fldid_priv <> value Then
                    fldid_priv = value
                    Call OnPropertyChanged("fldid")
                End If
            End Set
        End Property
        Public Property fldbezeichnung() As String
            Get
                Return fldbezeichnung_priv
            End Get
            Set(value As String)
                ' VB's <> on strings treats Nothing and an empty string as equal. Assigning
                ' Nothing when the value is "" therefore neither stores Nothing nor raises an
                ' event, so the getter keeps returning "".
                If fldbezeichnung_priv <> value Then
                    fldbezeichnung_priv = value
                    Call OnPropertyChanged("fldbezeichnung")
                End If
            End Set
        End Property
        Public Property fldbuttonx() As Integer
            Get
                Return fldbuttonx_priv
            End Get
            Set(value As Integer)
                If fldbuttonx_priv <> value Then
                    fldbuttonx_priv = value
                    Call OnPropertyChanged("fldbuttonx")
                End If
            End Set
        End Property
        Public Property fldbuttony() As Integer
            Get
                Return fldbuttony_priv
            End Get
            Set(value As Integer)
                If fldbuttony_priv <> value Then
                    fldbuttony_priv = value
                    Call OnPropertyChanged("fldbuttony")
                End If
            End Set
        End Property
        Public Property fldbuttonw() As Integer
            Get
                Return fldbuttonw_priv
            End Get
            Set(value As Integer)
                If fldbuttonw_priv <> value Then
                    fldbuttonw_priv = value
                    Call OnPropertyChanged("fldbuttonw")
                End If
            End Set
        End Property
        Public Property fldbuttonh() As Integer
            Get
                Return fldbuttonh_priv
            End Get
            Set(value As Integer)
                If fldbuttonh_priv <> value Then
                    fldbuttonh_priv = value
                    Call OnPropertyChanged("fldbuttonh")
                End If
            End Set
        End Property
        Public Property fldbuttontag() As String
            Get
                Return fldbuttontag_priv
            End Get
            Set(value As String)
                If fldbuttontag_priv <> value Then
                    fldbuttontag_priv = value
                    Call OnPropertyChanged("fldbuttontag")
                End If
            End Set
        End Property
        Public Property fldraum() As Integer
            Get
                Return fldraum_priv
            End Get
            Set(value As Integer)
                If fldraum_priv <> value Then
                    fldraum_priv = value
                    Call OnPropertyChanged("fldraum")
                End If
            End Set
        End Property
        Public Property fldsizemode() As Integer
            Get
                Return fldsizemode_priv
            End Get
            Set(value As Integer)
                If fldsizemode_priv <> value Then
                    fldsizemode_priv = value
                    Call OnPropertyChanged("fldsizemode")
                End If
            End Set
        End Property
#End Region
#Region "events"
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so code in the same assembly can raise a notification for any name it
        ''' passes. Listeners match on the string, so it has to spell the property name exactly for
        ''' a bound control to refresh that column.
        ''' </summary>
        Protected Friend Overloads Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
#End Region
    End Class
#End Region
#Region "variables"
    ''' <summary>
    ''' Default full path of the data file. The DataPath constructors keep only its file name and
    ''' replace the directory part.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katpsqlbitm.mkd"
    ''' <summary>
    ''' Read by btrSetDirectory, which sends it to the engine, and written by btrGetDirectory on
    ''' success; the Directory property exposes the same value.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' A value that is empty or only whitespace makes btrOpen send no owner at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Consulted only by DBtoStruct when reading, so writes store the strings exactly as they were
    ''' set.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its length sizes that call's buffer, so it has to be set
    ''' through Fields_ext before that call; Nothing there makes the length lookup throw
    ''' NullReferenceException.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Filled by btrInsertExtended after each call.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat after a successful call.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo
#End Region
#Region "subs()"
    Public Sub New()
        Call pvFieldsIntern.initi()
    End Sub
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Path.Combine adds a separator where needed, so DataPath "d:\data" becomes "d:\data\"
    ''' followed by the default file name. An empty DataPath leaves the bare file name, which the
    ''' engine then resolves as a relative path.
    ''' </summary>
    Public Sub New(DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Call pvFieldsIntern.initi()
    End Sub
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub
#End Region
#Region "property"
    ''' <summary>
    ''' The record properties forward to the current Fields object. Replacing Fields through its
    ''' setter changes what they read and what the next insert or update sends.
    ''' </summary>
    Public Property fldid() As Integer
        Get
            Return pvFields.fldid
        End Get
        Set(value As Integer)
            pvFields.fldid = value
        End Set
    End Property
    Public Property fldbezeichnung() As String
        Get
            Return pvFields.fldbezeichnung
        End Get
        Set(value As String)
            pvFields.fldbezeichnung = value
        End Set
    End Property
    Public Property fldbuttonx() As Integer
        Get
            Return pvFields.fldbuttonx
        End Get
        Set(value As Integer)
            pvFields.fldbuttonx = value
        End Set
    End Property
    Public Property fldbuttony() As Integer
        Get
            Return pvFields.fldbuttony
        End Get
        Set(value As Integer)
            pvFields.fldbuttony = value
        End Set
    End Property
    Public Property fldbuttonw() As Integer
        Get
            Return pvFields.fldbuttonw
        End Get
        Set(value As Integer)
            pvFields.fldbuttonw = value
        End Set
    End Property
    Public Property fldbuttonh() As Integer
        Get
            Return pvFields.fldbuttonh
        End Get
        Set(value As Integer)
            pvFields.fldbuttonh = value
        End Set
    End Property
    Public Property fldbuttontag() As String
        Get
            Return pvFields.fldbuttontag
        End Get
        Set(value As String)
            pvFields.fldbuttontag = value
        End Set
    End Property
    Public Property fldraum() As Integer
        Get
            Return pvFields.fldraum
        End Get
        Set(value As Integer)
            pvFields.fldraum = value
        End Set
    End Property
    Public Property fldsizemode() As Integer
        Get
            Return pvFields.fldsizemode
        End Get
        Set(value As Integer)
            pvFields.fldsizemode = value
        End Set
    End Property
    ''' <summary>
    ''' Read only by btrOpen, so changing it while a file is open affects only the next open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read only by btrOpen; the owner name is not kept anywhere else after the open.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Takes effect on the next read, because only DBtoStruct looks at it; records already read
    ''' keep their current form.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing this object moves change notifications to the new instance. Listeners still
    ''' attached to the old one stop seeing later reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' btrInsertExtended sizes its buffer from this array's length at call time, so the array must
    ''' be assigned before that call.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Reflects the buffer after the most recent btrInsertExtended, which fills it whatever the
    ''' status of that call.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds the values from the last successful btrGetStat. After a failed call, the earlier
    ''' values stay in place.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#End Region
#Region "procs()"
    ''' <summary>
    ''' Only key 0 has a mapping. For any other key number, including NoCurrencyChange, nothing is
    ''' written and the buffer keeps its freshly allocated contents. ByRef does not matter here,
    ''' because the pointer itself is never reassigned.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, pKey As Short)
        If pKey = 0 Then
            Call lybtrcom.Translate.Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_Key0.SegmentId)
        End If
    End Sub
    ''' <summary>
    ''' Reads the first 4 bytes as an Int32 into SegmentId, and only for key 0. Callers invoke it
    ''' only after status 0, so a failed call never overwrites Keys.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, pKey As Short)
        If pKey = 0 Then
            pvKeys.idx00_Key0.SegmentId = lybtrcom.Translate.Cmmn_ReadInt32(pPtr4, 0)
        End If
    End Sub
    ''' <summary>
    ''' Marshals the buffer into pvFieldsIntern using the 100-byte layout, then copies each column
    ''' into pvFields through its setters. Those setters raise change notifications for every value
    ''' that differs from the previous record. The buffer must therefore hold at least 100 bytes.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Short)
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        pvFields.fldid = pvFieldsIntern.Id
        ' Trim removes whitespace at both ends, so " Lobby  " becomes "Lobby". It applies only to
        ' the two text columns and only when TrimStrings is on.
        pvFields.fldbezeichnung = If(pvTrimStrings, pvFieldsIntern.Description.Trim, pvFieldsIntern.Description)
        pvFields.fldbuttonx = pvFieldsIntern.ButtonX
        pvFields.fldbuttony = pvFieldsIntern.ButtonY
        pvFields.fldbuttonw = pvFieldsIntern.ButtonWidth
        pvFields.fldbuttonh = pvFieldsIntern.ButtonHeight
        pvFields.fldbuttontag = If(pvTrimStrings, pvFieldsIntern.ButtonTag.Trim, pvFieldsIntern.ButtonTag)
        pvFields.fldraum = pvFieldsIntern.RoomNumber
        pvFields.fldsizemode = pvFieldsIntern.SizeMode
    End Sub
    ''' <summary>
    ''' Copies every column of pvFields into pvFieldsIntern, so nothing from the last record read
    ''' survives into the write. It then marshals the structure into the caller's buffer, which must
    ''' hold at least 100 bytes. Text longer than its slot is cut to fit.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.Id = pvFields.fldid
        pvFieldsIntern.Description = pvFields.fldbezeichnung
        pvFieldsIntern.ButtonX = pvFields.fldbuttonx
        pvFieldsIntern.ButtonY = pvFields.fldbuttony
        pvFieldsIntern.ButtonWidth = pvFields.fldbuttonw
        pvFieldsIntern.ButtonHeight = pvFields.fldbuttonh
        pvFieldsIntern.ButtonTag = pvFields.fldbuttontag
        pvFieldsIntern.RoomNumber = pvFields.fldraum
        pvFieldsIntern.SizeMode = pvFields.fldsizemode
        Call System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region
#Region "Btrieve functions()"
    ''' <summary>
    ''' Builds unmanaged ANSI copies of the path and, when set, the owner name, opens the file on
    ''' this instance's position block, then frees both copies. The ClientId array is passed on
    ''' unchanged to BTRCALLID, which ties the open to that client.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId() As Byte) As Short
        Dim pbOwnerName As IntPtr
        Dim lenOwnerName As Short
        Dim st As Short
        ' The character appended here reserves the byte that the null terminator overwrites
        ' further down, so the path itself keeps all of its bytes.
        Dim xDT As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pDataPath As IntPtr
        ' A path over 32,766 bytes makes the Short conversion throw before any memory is
        ' allocated.
        Dim lenDT As Short = CType(System.Text.Encoding.Default.GetByteCount(xDT) + 1, Short)
        pDataPath = Runtime.InteropServices.Marshal.AllocHGlobal(lenDT)
        ' A name of only whitespace counts as none. The engine then gets a zero pointer and length
        ' 0, and nothing is allocated, which is why the free below is guarded by the length.
        If pvOwnerName.Trim.Length = 0 Then
            lenOwnerName = 0
            pbOwnerName = IntPtr.Zero
        Else
            ' The length is the character count plus one for the terminator. The copy fills the
            ' first Length bytes and the null goes at offset Length, so "abc" gives 4 bytes with
            ' the null at offset 3.
            lenOwnerName = CType(pvOwnerName.Length + 1, Short)
            pbOwnerName = System.Runtime.InteropServices.Marshal.AllocHGlobal(lenOwnerName)
            Call Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pbOwnerName, lenOwnerName - 1)
            Call lybtrcom.Translate.Cmmn_WriteByte(pbOwnerName, CType(lenOwnerName - 1, Integer), 0)
        End If
        Call System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(xDT), 0, pDataPath, lenDT - 1)
        ' Trace for an 8-byte path: the appended character makes 9 bytes, so lenDT is 10. The copy
        ' fills offsets 0 to 8, and the null then lands on offset 8, replacing the appended
        ' character and ending the string exactly after the path.
        Call lybtrcom.Translate.Cmmn_WriteByte(pDataPath, CType(lenDT - 2, Integer), 0)
        ' Operation 0 opens the file. The owner name goes in the data-buffer slot, the path in the
        ' key-buffer slot, and the open mode in the key-number slot. The status is returned with
        ' no retry, and on success the position block now identifies the open file.
        st = lybtrcom.Func.BTRCALLID(0, pvPB, pbOwnerName, lenOwnerName, pDataPath, 255, CType(Mode, Short), ClientId)
        If lenOwnerName > 0 Then
            Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pbOwnerName)
        End If
        ' The path buffer is always allocated, so it is freed without a guard, unlike the owner
        ' buffer.
        Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pDataPath)
        btrOpen = st
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, but the open goes through BTRCALL, which takes no
    ''' client id.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes) As Short
        Dim pbOwnerName As IntPtr
        Dim lenOwnerName As Short
        Dim st As Short
        Dim xDT As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pDataPath As IntPtr
        Dim lenDT As Short = CType(System.Text.Encoding.Default.GetByteCount(xDT) + 1, Short)
        pDataPath = Runtime.InteropServices.Marshal.AllocHGlobal(lenDT)
        If pvOwnerName.Trim.Length = 0 Then
            lenOwnerName = 0
            pbOwnerName = IntPtr.Zero
        Else
            lenOwnerName = CType(pvOwnerName.Length + 1, Short)
            pbOwnerName = System.Runtime.InteropServices.Marshal.AllocHGlobal(lenOwnerName)
            Call Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pbOwnerName, lenOwnerName - 1)
            Call lybtrcom.Translate.Cmmn_WriteByte(pbOwnerName, CType(lenOwnerName - 1, Integer), 0)
        End If
        Call System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(xDT), 0, pDataPath, lenDT - 1)
        Call lybtrcom.Translate.Cmmn_WriteByte(pDataPath, CType(lenDT - 2, Integer), 0)
        st = lybtrcom.Func.BTRCALL(0, pvPB, pbOwnerName, lenOwnerName, pDataPath, 255, CType(Mode, Short))
        If lenOwnerName > 0 Then
            Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pbOwnerName)
        End If
        Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pDataPath)
        btrOpen = st
    End Function
    ''' <summary>
    ''' Operation 1 passes only the position block. After it, record calls on this instance need a
    ''' new btrOpen first. Fields and Keys keep their last values.
    ''' </summary>
    Public Overridable Function btrClose(ClientId() As Byte) As Short
        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Marshals the current fields into a 100-byte buffer and inserts it as a new record with
    ''' operation 2. On success with a non-negative key number, the key the engine returns for the
    ''' new record is copied into Keys. Try/Finally frees both buffers even if StructtoDB throws.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(pDB)
            st = lybtrcom.Func.BTRCALLID(2, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
            If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
                Call KBtoVar(pKB, CType(Key_nr, Short))
            End If
        Finally
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        End Try
        btrInsert = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(pDB)
            st = lybtrcom.Func.BTRCALL(2, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
                Call KBtoVar(pKB, CType(Key_nr, Short))
            End If
        Finally
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        End Try
        btrInsert = st
    End Function
    ''' <summary>
    ''' Operation 3 rewrites whichever record the last successful read on this position block made
    ''' current. A read therefore has to come before it, and Fields must hold every column, because
    ''' the whole 100-byte record is sent. With NoCurrencyChange, Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId() As Byte) As Short
        'Updates the current record with the content of the fields.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(pDB)
            st = lybtrcom.Func.BTRCALLID(3, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
            If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
                Call KBtoVar(pKB, CType(Key_nr, Short))
            End If
        Finally
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        End Try
        btrUpdate = st
    End Function
    Public Overridable Function btrUpdate(Key_nr As KeyName) As Short
        'Updates the current record with the content of the fields.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(pDB)
            st = lybtrcom.Func.BTRCALL(3, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
                Call KBtoVar(pKB, CType(Key_nr, Short))
            End If
        Finally
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
            Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        End Try
        btrUpdate = st
    End Function
    ''' <summary>
    ''' Operation 4 removes the current record, and no buffers are passed. Fields keeps the removed
    ''' record's values until the next successful read.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId() As Byte) As Short
        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' The forms without a lock bias delegate with NoRecordLock, which adds 0, so the engine gets
    ''' the plain get-equal code 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The value in Keys.idx00_Key0.SegmentId goes into the key buffer, then operation 5 plus the
    ''' lock bias is issued. On success, both the record and the returned key are copied back. For
    ''' example, SegmentId 42 with Single_Wait_Record_Lock sends key 42 and operation 105, and on
    ''' status 0 Fields holds the record whose key is 42.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        ' The largest sum here, 400 + 45 in btrFindPercentage's family, stays far inside Short, so
        ' the cast back never overflows.
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 5, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        ' On any nonzero status, Fields and Keys keep their previous values, so callers have to
        ' check the result before reading them.
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetEqual = st
    End Function
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 5, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetEqual = st
    End Function
    ''' <summary>
    ''' Operation 6 moves from the current record along key Key_nr. The key buffer is a fresh one
    ''' seeded from Keys, so Keys must still hold the current record's key. Because KBtoVar updates
    ''' Keys after each success, repeated calls walk forward one record at a time.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetNext = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetNext = st
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' On a first call with IntPtr.Zero, a pbKBL-byte buffer is allocated, seeded from Keys and
    ''' handed back through the ByRef argument. Later calls pass it straight to the engine, which
    ''' keeps the position key there between calls. Keys is never updated. This method does not free
    ''' that buffer: the caller owns it and must release it with Marshal.FreeHGlobal when the scan
    ''' ends.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CType(Key_nr, Short))
            st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        Else
            ' An existing buffer goes to the engine untouched, so its contents, not Keys, decide
            ' where the step starts.
            st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetNext = st
    End Function
    ''' <summary>
    ''' Same buffer ownership and seeding rules as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CType(Key_nr, Short))
            st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        Else
            st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 6, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetNext = st
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Mirror of btrGetNext in the other direction: operation 7 plus the lock bias, with the key
    ''' seeded from Keys and copied back on success. For example, Single_No_Wait_Record_Lock sends
    ''' 207.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetPrevious = st
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetPrevious = st
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same ownership rule as the buffer form of btrGetNext. The buffer is only passed through, so
    ''' one left from a forward scan can be handed in here to step back from the same record.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CType(Key_nr, Short))
            st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        Else
            st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetPrevious = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CType(Key_nr, Short))
            st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        Else
            st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 7, Short), pvPB, pDB, lDB, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If st = 0 Then
                Call DBtoStruct(pDB, lDB)
            End If
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetPrevious = st
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 reads the first record whose key is strictly greater than SegmentId. With keys
    ''' 10, 11 and 15 and SegmentId 10, it reads 11 and Keys becomes 11.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 8, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetGreater = st
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 8, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetGreater = st
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 also accepts an equal key. With keys 10, 11 and 15, SegmentId 10 reads 10, and
    ''' SegmentId 12 reads 15.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 9, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetGreaterThanOrEqual = st
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 9, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetGreaterThanOrEqual = st
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 reads the nearest record with a strictly smaller key. With keys 10, 11 and 15,
    ''' SegmentId 11 reads 10, and Keys becomes 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 10, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLessThan = st
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 10, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLessThan = st
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 also accepts an equal key. With keys 10, 11 and 15, SegmentId 12 reads 11 and
    ''' SegmentId 11 reads 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 11, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLessThanOrEqual = st
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 11, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLessThanOrEqual = st
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. No key is seeded beforehand, because the engine picks the
    ''' lowest key itself, and on success Keys receives that key.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 12, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetFirst = st
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 12, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetFirst = st
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst it sends no starting key, and on success
    ''' Keys receives the highest key in the file.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 13, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLast = st
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 13, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetLast = st
    End Function
    ''' <summary>
    ''' Operation 15 with key number -1. On success it reads record length (2 bytes at offset 0),
    ''' page size (2 bytes at 2), index count (1 byte at 4), file version (1 byte at 5) and record
    ''' count (4 bytes at 6) into StatInformation. The key buffer is allocated for the call but
    ''' never read.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        'Get Statistical information
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALL(15, pvPB, pDB, lDB, pKB, pbKBL, -1)
        ' Each assignment repeats the status test, which has the same effect as one guarded block:
        ' after a failure, none of the five values change.
        If st = 0 Then pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 0)
        If st = 0 Then pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 2)
        If st = 0 Then pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pDB, 4)
        If st = 0 Then pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pDB, 5)
        If st = 0 Then pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pDB, 6)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetStat = st
    End Function
    ''' <summary>
    ''' Operation 17 takes no position block (Nothing). It reads the null-terminated directory from
    ''' the key-buffer slot, with length 0 reported. Directory must be set first; an empty Directory
    ''' sends a single null byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId() As Byte) As Short
        'Set Btrieve Data Directory.
        Dim st As Short
        ' The encoded text plus one byte hold the text followed by a null. For example, "c:\data"
        ' takes 8 bytes with the null at offset 7.
        Dim pDB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' GetByteCount runs three times on the same text and gives the same count each time, so
        ' the copy length and the terminator offset always agree.
        Call Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call lybtrcom.Translate.Cmmn_WriteByte(pDB, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        st = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, pDB, 0, 0, ClientId)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrSetDirectory = st
    End Function
    Public Overridable Function btrSetDirectory() As Short
        'Set Btrieve Data Directory.
        Dim st As Short
        Dim pDB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Call Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call lybtrcom.Translate.Cmmn_WriteByte(pDB, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        st = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, pDB, 0, 0)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrSetDirectory = st
    End Function
    ''' <summary>
    ''' Operation 18 carries the drive number in the key-number slot. The engine writes a
    ''' null-terminated path into the pbKBL-byte buffer, and PtrToStringAnsi reads it up to the
    ''' first null into Directory. On failure, Directory keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId() As Byte) As Short
        'Gets the Btrieve data directory for the drive selected by Disk_Drive_nr:
        '   0 = A:
        '   1 = B:
        '   2 = C:
        Dim st As Short
        Dim pDB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, pDB, pbKBL, Disk_Drive_nr, ClientId)
        If st = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetDirectory = st
    End Function
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
        'Gets the Btrieve data directory for the drive selected by Disk_Drive_nr:
        '   0 = A:
        '   1 = B:
        '   2 = C:
        Dim st As Short
        Dim pDB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        st = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, pDB, pbKBL, Disk_Drive_nr)
        If st = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetDirectory = st
    End Function
    ''' <summary>
    ''' Operation 22 writes the 4-byte position of the current record into memory at Position. The
    ''' caller must allocate at least 4 bytes there and free them later; the pointer itself is not
    ''' changed despite ByRef. The same memory can then be passed to btrGetDirectRecord or
    ''' btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Short
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 23 plus the lock bias, so Single_No_Wait_Record_Lock sends 223. Position is read,
    ''' never written, and Key_nr is passed as the key number.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        'Retrieves a record by its physical position, as returned by btrGetPosition.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The position goes in the first 4 bytes of the data buffer, which the engine then
        ' overwrites with the record. The key buffer receives the key, but Keys is not updated.
        lybtrcom.Translate.Cmmn_WriteInt32(pDB, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 23, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetDirectRecord = st
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short
        'Retrieves a record by its physical position, as returned by btrGetPosition.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pDB, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 23, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetDirectRecord = st
    End Function
    Public Overridable Function btrStepNext(ClientId() As Byte) As Short
        'Retrieves the next record in the file without using an index.
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        'Retrieves the next record in the file without using an index.
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias, with no key buffer (zero pointer, length 0, key 0). Keys is
    ''' untouched, and only Fields change on success.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        'Retrieves the next record in the file without using an index.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 24, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0, ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepNext = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short
        'Retrieves the next record in the file without using an index.
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 24, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepNext = st
    End Function
    ''' <summary>
    ''' A zero Position sends data length 0. Any other pointer sends length 4, and the engine reads
    ''' the position from that memory. UnlockKey travels in the key-number slot.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId() As Byte) As Short
        'When calling btrUnlock following values for UnlockKey determine unlock behaviour:
        '   0  =  UnlockSingle
        '  -1  =  UnlockMultiple
        '  -2  =  UnlockAllMultiple
        'if you want to unlock a multiple record, then Position is required, otherwise it can be 0 (= Nothing).
        Dim st As Short
        Dim l As Short
        ' For an IntPtr, Nothing is the same value as IntPtr.Zero, so both tests match exactly one
        ' case: the zero pointer.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            l = 0
        Else
            l = 4
        End If
        st = lybtrcom.Func.BTRCALLID(27, pvPB, Position, l, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)
        btrUnlock = st
    End Function
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short
        'When calling btrUnlock following values for UnlockKey determine unlock behaviour:
        '   0  =  UnlockSingle
        '  -1  =  UnlockMultiple
        '  -2  =  UnlockAllMultiple
        'if you want to unlock a multiple record, then Position is required, otherwise it can be 0 (= Nothing).
        Dim st As Short
        Dim l As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            l = 0
        Else
            l = 4
        End If
        st = lybtrcom.Func.BTRCALL(27, pvPB, Position, l, IntPtr.Zero, 0, CType(UnlockKey, Short))
        btrUnlock = st
    End Function
    ''' <summary>
    ''' Operation 30 passes only the position block, so the file has to be open. The Owner property
    ''' is not changed by it.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId() As Byte) As Short
        btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias. No key buffer is involved, so Keys keeps its value while
    ''' Fields receives the physically first record.
    ''' </summary>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 33, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0, ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepFirst = st
    End Function
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 33, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepFirst = st
    End Function
    Public Overridable Function btrStepLast(ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias, with the same rules as btrStepFirst but reading the
    ''' physically last record.
    ''' </summary>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 34, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0, ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepLast = st
    End Function
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 34, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepLast = st
    End Function
    Public Overridable Function btrStepPrevious(ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias, stepping back one record in physical order from the current
    ''' one. Keys is left untouched.
    ''' </summary>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 35, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0, ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepPrevious = st
    End Function
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 35, Short), pvPB, pDB, lDB, IntPtr.Zero, 0, 0)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrStepPrevious = st
    End Function
    ''' <summary>
    ''' The buffer size matches a 2-byte count followed, for each record, by a 2-byte length and the
    ''' 100-byte record. Three records give 102 × 3 + 2 = 308 bytes. 321 records give 32744, the
    ''' most that fits; 322 give 32846, which makes the Short conversion throw before anything is
    ''' allocated.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = CType((102 * pvFieldsExtr.Length) + 2, Short)
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(pDB)
        ' Operation 40 sends every prepared record in one call. On success with a non-negative key
        ' number, Keys receives the key the engine returns.
        st = lybtrcom.Func.BTRCALLID(40, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        ' Read whatever the status of the call, from the first 2 bytes of the buffer as they stand
        ' afterwards.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 0)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrInsertExtended = st
    End Function
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = CType((102 * pvFieldsExtr.Length) + 2, Short)
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(pDB)
        st = lybtrcom.Func.BTRCALL(40, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If CType(Key_nr, Short) >= 0 AndAlso st = 0 Then
            Call KBtoVar(pKB, CType(Key_nr, Short))
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 0)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrInsertExtended = st
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The percentage goes in the first 2 bytes of the data buffer, in hundredths of a percent, so
    ''' 5000 asks for the record halfway through. The key buffer receives the key, but Keys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The percentage in the first 2 bytes is replaced by the engine with the record, which
        ' DBtoStruct then reads.
        lybtrcom.Translate.Cmmn_WriteInt16(pDB, 0, Percentage)
        ' Operation 44 plus the lock bias, so Single_Wait_Record_Lock sends 144.
        st = lybtrcom.Func.BTRCALLID(CType(CType(Lock_Bias, Short) + 44, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetByPercentage = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 100
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pDB, 0, Percentage)
        st = lybtrcom.Func.BTRCALL(CType(CType(Lock_Bias, Short) + 44, Short), pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Call DBtoStruct(pDB, lDB)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrGetByPercentage = st
    End Function
    ''' <summary>
    ''' Operation 45 takes the key seeded from Keys and returns that record's position in the first
    ''' 2 bytes of a 4-byte data buffer, on the same scale btrGetByPercentage accepts. Percentage is
    ''' set only on success, so after a failure it keeps the value the caller passed in.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId() As Byte) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 4
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALLID(45, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short), ClientId)
        If st = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 0)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrFindPercentage = st
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim st As Short
        Dim pDB As IntPtr
        Dim lDB As Short = 4
        pDB = Runtime.InteropServices.Marshal.AllocHGlobal(lDB)
        Dim pKB As IntPtr
        pKB = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKB, CType(Key_nr, Short))
        st = lybtrcom.Func.BTRCALL(45, pvPB, pDB, lDB, pKB, pbKBL, CType(Key_nr, Short))
        If st = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDB, 0)
        End If
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
        Call Runtime.InteropServices.Marshal.FreeHGlobal(pDB)
        btrFindPercentage = st
    End Function
#End Region
End Class
