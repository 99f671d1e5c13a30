' Wraps one fixed-length record file of filter rows behind lybtrcom.Func.BTRCALL and BTRCALLID,
' building unmanaged data and key buffers for each call and freeing them afterwards. Reads land in
' a 1129-byte buffer that DBtoStruct marshals through FieldsClass_priv and then copies, optionally
' trimmed, into the bindable FieldsClass held in pvFields. Writes run the other way through
' StructtoDB. The outer fld* properties pass straight through to that same pvFields object, so a
' successful read raises PropertyChanged for bound controls. Record calls share the array pvPB, so
' btrOpen has to succeed on an instance before its record, step or close calls are made.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Partial Public Class tblkalisqlfilter
  ''' <summary>
  ''' The same 128-byte array is handed to BTRCALL by btrOpen and by every later record, step,
  ''' unlock and close call of this instance, which ties those calls to the file that open was
  ''' given.
  ''' </summary>
  Private pvPB(127) As Byte
  ''' <summary>
  ''' Byte length used for every key buffer and for the directory buffer of btrGetDirectory; it is
  ''' also the key length sent with the path on open.
  ''' </summary>
  Private pbKBL As Short = 255
  Private pvPtr As IntPtr
  Private pvStBld As New Text.StringBuilder
  Private pvPtr2 As IntPtr
  Private pvGC As GCHandle
  Private pvaBt(500) As Byte
  Private pva16(0) As UShort
  Private pva32(0) As UInteger
  Private pva64(0) As ULong
  Private pvaSng(0) As Single
  Private pvaDbl(0) As Double
  ''' <summary>
  ''' Default file location; the folder-taking constructors keep only its file name and put it under
  ''' the folder they are given.
  ''' </summary>
  Private pvDataPath As String = "k:\testkasse\psql\kalisqlfilter.mkd"
  Private pvDirectory As String = String.Empty
  Private pvOwnerName As String = String.Empty
  Private pvKeys As New KeysStruct
  ''' <summary>
  ''' Nothing converts to False for a Boolean, so strings are returned untrimmed unless a
  ''' constructor or TrimStrings turns trimming on.
  ''' </summary>
  Private pvTrimStrings As Boolean = Nothing
  ''' <summary>
  ''' Target of every successful read and source of every insert and update; the fld* properties of
  ''' the outer class read and write this object.
  ''' </summary>
  Private pvFields As New FieldsClass
  ''' <summary>
  ''' Array of rows for btrInsertExtended; its length sets that call's buffer size, and it stays
  ''' Nothing until Fields_ext is assigned.
  ''' </summary>
  Private pvFieldsExtr() As FieldsClass
  ''' <summary>
  ''' Managed image of the 1129-byte record, overwritten by each DBtoStruct and StructtoDB call.
  ''' </summary>
  Private pvFieldsIntern As FieldsClass_priv
  ''' <summary>
  ''' Only AmountInserted is written here, by btrInsertExtended after its call returns.
  ''' </summary>
  Private pvStatExt As lybtrcom.Globals.StatExtended
  Private pvStatInfo As lybtrcom.Globals.StatInfo
  ''' <summary>
  ''' Possible open modes for database connection
  ''' </summary>
  Public Enum OpenModes
    ''' <summary>
    ''' Each value is passed unchanged as the key-number argument of the open call.
    ''' </summary>
    Normal = 0
    Accelerated = -1
    Read_Only = -2
    Verify = -3
    Exclusive = -4
    Single_Engine_File_Sharing = -32
    Multi_Engine_File_Sharing = -64
  End Enum
  ''' <summary>
  ''' Record locks
  ''' </summary>
  Public Enum RecordLocks
    ''' <summary>
    ''' These values are added to a read's base operation code, so Single_Wait_Record_Lock with
    ''' btrStepNext's base 24 sends 124.
    ''' </summary>
    NoRecordLock = 0
    Single_Wait_Record_Lock = 100
    Single_No_Wait_Record_Lock = 200
    Multiple_Wait_Record_Lock = 300
    Multiple_No_Wait_Record_Lock = 400
  End Enum
  Public Enum Unlock
    ''' <summary>
    ''' Passed as the key-number argument of btrUnlock.
    ''' </summary>
    SingleRecordLock = 0
    OneRecordFromMultipleRecordLock = -1
    AllMultipleRecordLocks = -2
  End Enum
  ''' <summary>
  ''' Has no members; Keys only stores and returns an instance.
  ''' </summary>
  Public Class KeysStruct
  End Class
  Public Enum KeyName
    ''' <summary>
    ''' Sent as the key-number argument on insert, update, direct and percentage calls.
    ''' </summary>
    NoCurrencyChange = -1
  End Enum
  ''' <summary>
  ''' Each fld* property reads or writes the current pvFields object, so after Fields is replaced
  ''' these properties follow the new object.
  ''' </summary>
  Public Property fldfilterid() As Integer
    Get
      Return pvFields.fldfilterid
    End Get
    Set(ByVal value As Integer)
      pvFields.fldfilterid = value
    End Set
  End Property
  Public Property fldfiltername() As String
    Get
      Return pvFields.fldfiltername
    End Get
    Set(ByVal value As String)
      pvFields.fldfiltername = value
    End Set
  End Property
  Public Property fldcolname() As String
    Get
      Return pvFields.fldcolname
    End Get
    Set(ByVal value As String)
      pvFields.fldcolname = value
    End Set
  End Property
  Public Property fldcolsort() As String
    Get
      Return pvFields.fldcolsort
    End Get
    Set(ByVal value As String)
      pvFields.fldcolsort = value
    End Set
  End Property
  Public Property fldcoloperator() As String
    Get
      Return pvFields.fldcoloperator
    End Get
    Set(ByVal value As String)
      pvFields.fldcoloperator = value
    End Set
  End Property
  Public Property fldcollogicaloperator() As String
    Get
      Return pvFields.fldcollogicaloperator
    End Get
    Set(ByVal value As String)
      pvFields.fldcollogicaloperator = value
    End Set
  End Property
  Public Property fldcolvalue() As String
    Get
      Return pvFields.fldcolvalue
    End Get
    Set(ByVal value As String)
      pvFields.fldcolvalue = value
    End Set
  End Property
  Public Property fldcolhidden() As Boolean
    Get
      Return pvFields.fldcolhidden
    End Get
    Set(ByVal value As Boolean)
      pvFields.fldcolhidden = value
    End Set
  End Property
  Public Property fldstandard() As Boolean
    Get
      Return pvFields.fldstandard
    End Get
    Set(ByVal value As Boolean)
      pvFields.fldstandard = value
    End Set
  End Property
  ''' <summary>
  ''' btrOpen reads this when it is called, so set it before opening.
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
  ''' Sent with the open call only when it holds something other than blanks.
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
  ''' Filled by a successful btrGetDirectory and sent by btrSetDirectory.
  ''' </summary>
  Public Property Directory() As String
    Get
      Return pvDirectory
    End Get
    Set(ByVal value As String)
      pvDirectory = value
    End Set
  End Property
  Public Property Keys() As KeysStruct
    Get
      Return pvKeys
    End Get
    Set(ByVal value As KeysStruct)
      pvKeys = value
    End Set
  End Property
  ''' <summary>
  ''' Affects only DBtoStruct; StructtoDB writes strings exactly as they stand in Fields.
  ''' </summary>
  Public Property TrimStrings As Boolean
    Get
      Return pvTrimStrings
    End Get
    Set(ByVal value As Boolean)
      pvTrimStrings = value
    End Set
  End Property
  ''' <summary>
  ''' Contains for every table column a field which contains columnselected parameters for use with bounded controls with databinding
  ''' </summary>
  Public Property Fields() As FieldsClass
    Get
      Return pvFields
    End Get
    Set(ByVal value As FieldsClass)
      ' Replacing the object means later reads raise PropertyChanged on the new object; handlers
      ' on the old one hear nothing more.
      pvFields = value
    End Set
  End Property
  ''' <summary>
  ''' Contains fieldsstructure in array for execution of actions to more then one record
  ''' </summary>
  Public Property Fields_ext() As FieldsClass()
    Get
      Return pvFieldsExtr
    End Get
    Set(ByVal value As FieldsClass())
      ' btrInsertExtended sizes its buffer as 1131 bytes per element plus 2, so at most 28
      ' elements keep that size within a Short.
      pvFieldsExtr = value
    End Set
  End Property
  Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
    Get
      ' Holds the count that btrInsertExtended last read back from its buffer.
      Return pvStatExt
    End Get
  End Property
  Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
    Get
      Return pvStatInfo
    End Get
  End Property
  ''' <summary>
  ''' Uses the default path and leaves trimming off.
  ''' </summary>
  Public Sub New()
    pvFieldsIntern.initi()
  End Sub
  Public Sub New(ByVal Trim_Strings As Boolean)
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub
  Public Sub New(ByVal DataPath As String)
    ' Path.Combine joins the given folder with the default file name, so an empty argument leaves
    ' just the file name as a relative path.
    pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
    pvFieldsIntern.initi()
  End Sub
  Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
    pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Turns a record buffer returned by a successful read into the bindable fields; callers invoke
  ''' it only when the status is 0, so a failed read leaves Fields as it was.
  ''' </summary>
  Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
    ' The marshaler copies the fixed-width ANSI fields into strings, each ending at its first zero
    ' byte or at its declared width.
    pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
    pvFields.fldfilterid = pvFieldsIntern.FilterId
    ' Trimming applies only when pvTrimStrings is True, which strips the blank padding that
    ' fixed-width columns often carry.
    pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.FilterName.Trim, pvFieldsIntern.FilterName)
    pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.ColumnName.Trim, pvFieldsIntern.ColumnName)
    pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.ColumnSort.Trim, pvFieldsIntern.ColumnSort)
    pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.ColumnOperator.Trim, pvFieldsIntern.ColumnOperator)
    pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.LogicalOperator.Trim, pvFieldsIntern.LogicalOperator)
    pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.ColumnValue.Trim, pvFieldsIntern.ColumnValue)
    ' Bit 0 of Flags is the hidden flag and bit 1 the standard flag, so a stored value of 3 sets
    ' both properties True and 2 sets only fldstandard.
    pvFields.fldcolhidden = (pvFieldsIntern.Flags And 1) <> 0
    pvFields.fldstandard = (pvFieldsIntern.Flags And 2) <> 0
  End Sub
  ''' <summary>
  ''' Builds the record image for insert and update from pvFields and marshals it into the caller's
  ''' buffer, which has to be at least 1129 bytes.
  ''' </summary>
  Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
    pvFieldsIntern.FilterId = pvFields.fldfilterid
    pvFieldsIntern.FilterName = pvFields.fldfiltername
    pvFieldsIntern.ColumnName = pvFields.fldcolname
    pvFieldsIntern.ColumnSort = pvFields.fldcolsort
    pvFieldsIntern.ColumnOperator = pvFields.fldcoloperator
    pvFieldsIntern.LogicalOperator = pvFields.fldcollogicaloperator
    pvFieldsIntern.ColumnValue = pvFields.fldcolvalue
    ' Flags is cleared first so bits from the previously read record cannot carry over into the
    ' write.
    pvFieldsIntern.Flags = CType(0, Byte)
    ' A VB True converts to -1; negated it is 1, and And 255 And 1 keeps 1, so a hidden column
    ' sets bit 0.
    pvFieldsIntern.Flags = CType(((-CType(pvFields.fldcolhidden, Integer)) And 255 And 1) Or pvFieldsIntern.Flags, Byte)
    ' Here True converts to -1 without negation; -1 And 255 gives 255, and And 2 leaves 2, so bit
    ' 1 is set; False gives 0 in both lines.
    pvFieldsIntern.Flags = CType((CType(pvFields.fldstandard, Integer) And 255 And 2) Or pvFieldsIntern.Flags, Byte)
    ' The fixed-width string fields are written as ANSI bytes; a string longer than its column is
    ' cut to fit.
    Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
  End Sub
  ''' <summary>
  ''' Opens pvDataPath with the given mode and client id, passing the owner name as the data buffer
  ''' when one is set; the status from BTRCALLID is returned unchanged.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
    Dim lScptr As IntPtr
    Dim lPathPtr As IntPtr
    ' A space is appended so the byte count below covers one extra slot, which is later
    ' overwritten with the zero terminator.
    Dim lFilePath As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
    ' For a 20-byte path the string with the space is 21 bytes and the length is 22; 21 bytes are
    ' copied to offsets 0 to 20 and the zero goes at offset 20.
    Dim lFilePathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(lFilePath) + 1) 'pvDataPath MUST be null terminated
    Dim lScPtrLen As Short
    ' Allocate memory for the full path + NULL \0
    lPathPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lFilePathLen)
    ' A blank or whitespace-only owner name sends no data buffer at all instead of an empty
    ' string.
    If Not pvOwnerName.Trim.Length = 0 Then
      ' For an owner name of three characters the length is 4: three bytes are copied and the zero
      ' lands at offset 3.
      lScPtrLen = CShort(Me.pvOwnerName.Length + 1)
      lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lScPtrLen)
      ' Copy the owner name to the lScptr memory
      Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                                                                                                     0, _
                                                                                          lScptr, _
        lScPtrLen - 1) ' omit null termination
      lybtrcom.Translate.Cmmn_WriteByte(lScptr, lScPtrLen - 1, 0)
    Else
      ' A zero length also tells the cleanup below that there is no owner buffer to free.
      lScPtrLen = 0
      lScptr = IntPtr.Zero
    End If
    ' Copy full path to the lPathPtr memory
    Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilePath), _
                                                                                                   0, _
                                                                                        lPathPtr, _
      lFilePathLen - 1)
    ' Insert NULL terminator for embedded C-string support in Visual basic
    lybtrcom.Translate.Cmmn_WriteByte(lPathPtr, lFilePathLen - 2, 0)
    ' Operation code 0 with the path in the key buffer and the mode as key number; the declared
    ' key length is the fixed 255, not the path length.
    btrOpen = lybtrcom.Func.BTRCALLID(0, pvPB, lScptr, lScPtrLen, _
            lPathPtr, _
      255, _
      CType(Mode, Short), ClientId)
    ' The owner buffer exists only when its length is above zero, matching the branch that
    ' allocated it.
    If lScPtrLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    Runtime.InteropServices.Marshal.FreeHGlobal(lPathPtr)
  End Function
  ''' <summary>
  ''' Same steps as the ClientId overload, but the call goes through BTRCALL with no client id.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
    Dim lScptr As IntPtr
    Dim lPathPtr As IntPtr
    Dim lFilePath As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
    Dim lFilePathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(lFilePath) + 1) 'pvDataPath MUST be null terminated
    Dim lScPtrLen As Short
    ' Allocate memory for the full path + NULL \0
    lPathPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lFilePathLen)
    If Not pvOwnerName.Trim.Length = 0 Then
      lScPtrLen = CShort(Me.pvOwnerName.Length + 1)
      lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lScPtrLen)
      ' Copy the owner name to the lScptr memory
      Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                                                                                                     0, _
                                                                                          lScptr, _
        lScPtrLen - 1) ' omit null termination
      lybtrcom.Translate.Cmmn_WriteByte(lScptr, lScPtrLen - 1, 0)
    Else
      lScPtrLen = 0
      lScptr = IntPtr.Zero
    End If
    ' Copy full path to the lPathPtr memory
    Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilePath), _
                                                                                                   0, _
                                                                                        lPathPtr, _
      lFilePathLen - 1)
    ' Insert NULL terminator for embedded C-string support in Visual basic
    lybtrcom.Translate.Cmmn_WriteByte(lPathPtr, lFilePathLen - 2, 0)
    btrOpen = lybtrcom.Func.BTRCALL(0, pvPB, lScptr, lScPtrLen, _
            lPathPtr, _
      255, _
      CType(Mode, Short))
    If lScPtrLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    Runtime.InteropServices.Marshal.FreeHGlobal(lPathPtr)
  End Function
  ''' <summary>
  ''' Sends operation code 1 with only pvPB and the client id; no data or key buffer is involved.
  ''' </summary>
  Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
    btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, _
    IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  ''' <summary>
  ''' Client-less form of the close call through BTRCALL.
  ''' </summary>
  Public Overridable Function btrClose() As Short
    btrClose = lybtrcom.Func.BTRCALL(1, pvPB, _
    IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Writes the current Fields as a new record with operation code 2; the returned status is passed
  ''' through unchanged.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    ' 1129 equals the declared size of FieldsClass_priv: 4 + 26 + 41 + 51 + 501 + 4 + 501 + 1
    ' bytes.
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    ' The key buffer is handed to the call with length pbKBL, but nothing is read back from it
    ' here.
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Try
      ' The record image must be in the buffer before the call reads it.
      Call StructtoDB(lScptr)
      btrInsert = lybtrcom.Func.BTRCALLID(2, pvPB, lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)
    Finally
      ' The Finally block frees both buffers even if marshalling or the call throws.
      Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
      Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    End Try
  End Function
  ''' <summary>
  ''' Client-less twin of the insert through BTRCALL.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Try
      Call StructtoDB(lScptr)
      btrInsert = lybtrcom.Func.BTRCALL(2, pvPB, lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short))
    Finally
      Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
      Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    End Try
  End Function
  ''' <summary>
  ''' Writes the current Fields back with operation code 3, using the same buffer layout as
  ''' btrInsert.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Try
      Call StructtoDB(lScptr)
      btrUpdate = lybtrcom.Func.BTRCALLID(3, pvPB, lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)
    Finally
      Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
      Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    End Try
  End Function
  ''' <summary>
  ''' Client-less twin of the update through BTRCALL.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Try
      Call StructtoDB(lScptr)
      btrUpdate = lybtrcom.Func.BTRCALL(3, pvPB, lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short))
    Finally
      Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
      Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
    End Try
  End Function
  ''' <summary>
  ''' Operation code 4 carries no record or key; it acts through pvPB alone.
  ''' </summary>
  Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
    btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, _
    IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  ''' <summary>
  ''' Client-less twin of the delete through BTRCALL.
  ''' </summary>
  Public Overridable Function btrDelete() As Short
    btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, _
    IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Sends pvDirectory as a zero-terminated ANSI string in the key buffer with operation code 17;
  ''' no position block is passed.
  ''' </summary>
  Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
    ' Allocate memory for the data buffer
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
    ' Copy the full path string to the lScptr memory
    Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), _
      0, _
      lScptr, _
      System.Text.Encoding.Default.GetByteCount(pvDirectory))
    ' Insert NULL terminator for C-string support in Visual basic
    lybtrcom.Translate.Cmmn_WriteByte(lScptr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    ' Perform BTRCALL to set the current directory
    btrSetDirectory = lybtrcom.Func.BTRCALLID(17, Nothing, _
      IntPtr.Zero, 0, lScptr, 0, 0, ClientId)
    ' The buffer is freed right after the call, so the callee has to have finished with it by
    ' then.
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin of the directory set through BTRCALL.
  ''' </summary>
  Public Overridable Function btrSetDirectory() As Short
    ' Allocate memory for the data buffer
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
    ' Copy the full path string to the lScptr memory
    Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), _
      0, _
      lScptr, _
      System.Text.Encoding.Default.GetByteCount(pvDirectory))
    ' Insert NULL terminator for C-string support in Visual basic
    lybtrcom.Translate.Cmmn_WriteByte(lScptr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    ' Perform BTRCALL to set the current directory
    btrSetDirectory = lybtrcom.Func.BTRCALL(17, Nothing, _
      IntPtr.Zero, 0, lScptr, 0, 0)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Operation code 18 with Disk_Drive_nr as key number; the answer comes back in a 255-byte key
  ''' buffer.
  ''' </summary>
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
    ' Allocate memory for the data buffer. Use maximum path length
    Dim lSptr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' Perform the BTRCALL to obtain the current directory
    btrGetDirectory = CShort(lybtrcom.Func.BTRCALLID(18, Nothing, _
      IntPtr.Zero, 0, lSptr, pbKBL, Disk_Drive_nr, ClientId))
    ' Only a status of 0 updates pvDirectory, reading the ANSI string up to its first zero byte;
    ' otherwise Directory keeps its previous value.
    If btrGetDirectory = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(lSptr)
    Runtime.InteropServices.Marshal.FreeHGlobal(lSptr)
  End Function
  ''' <summary>
  ''' Client-less twin of the directory query through BTRCALL.
  ''' </summary>
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
    ' Allocate memory for the data buffer. Use maximum path length
    Dim lSptr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' Perform the BTRCALL to obtain the current directory
    btrGetDirectory = CShort(lybtrcom.Func.BTRCALL(18, Nothing, _
      IntPtr.Zero, 0, lSptr, pbKBL, Disk_Drive_nr))
    If btrGetDirectory = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(lSptr)
    Runtime.InteropServices.Marshal.FreeHGlobal(lSptr)
  End Function
  ''' <summary>
  ''' Position must point to at least 4 bytes of unmanaged memory that the call fills; the pointer
  ''' itself is never reassigned even though it is ByRef.
  ''' </summary>
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
    btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, _
      Position, 4, IntPtr.Zero, 0, 0, ClientId)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL; the same 4-byte rule for Position applies.
  ''' </summary>
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
    btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, _
      Position, 4, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Reads without a lock by forwarding NoRecordLock to the full overload.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Fetches the record at a stored position: the 4-byte value Position points to is placed at the
  ''' start of the data buffer before the call, and a status of 0 copies the returned record into
  ''' Fields.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' The position value has to be in the data buffer, not passed as a pointer, because the call
    ' reads it from there.
    lybtrcom.Translate.Cmmn_WriteInt32(lScptr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
    ' The lock value shifts the base code 23, so NoRecordLock sends 23 and
    ' Single_No_Wait_Record_Lock sends 223.
    btrGetDirectRecord = CShort(lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 23), pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId))
    ' On any non-zero status the buffer is discarded and Fields keeps the previous record.
    If btrGetDirectRecord = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL with the same buffer handling.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    lybtrcom.Translate.Cmmn_WriteInt32(lScptr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
    btrGetDirectRecord = CShort(lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 23), pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short)))
    If btrGetDirectRecord = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Steps forward without a lock through the full overload.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
    btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepNext() As Short
    btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Physical step with base code 24; no key buffer is sent, and a status of 0 copies the record
  ''' into Fields.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    ' For Multiple_Wait_Record_Lock the code sent is 300 + 24 = 324.
    btrStepNext = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 24), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0, ClientId)
    If btrStepNext = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepNext = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 24), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0)
    If btrStepNext = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Releases locks with operation code 27; UnlockKey goes in as the key number and Position, when
  ''' given, as a 4-byte data buffer.
  ''' </summary>
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
    ' Check whether a position block was specified
    Dim lPos As Short
    ' Nothing for an IntPtr is IntPtr.Zero, so both tests catch the same case: no position buffer
    ' is sent.
    If Position = Nothing OrElse Position = IntPtr.Zero Then
      lPos = 0
    Else
      ' With a pointer given, exactly 4 bytes are declared, the size btrGetPosition fills.
      lPos = 4
    End If
    btrUnlock = lybtrcom.Func.BTRCALLID(27, pvPB, Position, _
      lPos, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)
  End Function
  ''' <summary>
  ''' Client-less twin of the unlock through BTRCALL.
  ''' </summary>
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
    ' Check whether a position block was specified
    Dim lPos As Short
    If Position = Nothing OrElse Position = IntPtr.Zero Then
      lPos = 0
    Else
      lPos = 4
    End If
    btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, _
      lPos, IntPtr.Zero, 0, CType(UnlockKey, Short))
  End Function
  ''' <summary>
  ''' Operation code 30 with only pvPB and no buffers.
  ''' </summary>
  Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
    btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, _
      IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrClearOwner() As Short
    btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, _
      IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Steps to the first record without a lock.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepFirst() As Short
    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Base code 33 plus the lock value; on status 0 the first record is copied into Fields.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepFirst = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 33), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0, ClientId)
    If btrStepFirst = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepFirst = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 33), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0)
    If btrStepFirst = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Steps to the last record without a lock.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
    btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepLast() As Short
    btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Base code 34 plus the lock value, otherwise identical to the step-first path.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepLast = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 34), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0, ClientId)
    If btrStepLast = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepLast = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 34), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0)
    If btrStepLast = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Steps backward without a lock.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepPrevious() As Short
    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Base code 35 plus the lock value; a status of 0 replaces Fields with the previous record.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepPrevious = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 35), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0, ClientId)
    If btrStepPrevious = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    btrStepPrevious = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 35), pvPB, _
    lScptr, lRecLen, IntPtr.Zero, 0, 0)
    If btrStepPrevious = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Inserts several rows in one call with operation code 40 using a buffer sized from
  ''' pvFieldsExtr, then reads a 16-bit count back from its first two bytes.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
    ' Three rows give 3 × 1131 + 2 = 3395 bytes; 29 rows would give 32801, which makes CShort
    ' throw an OverflowException before anything is allocated.
    Dim lRecLen As Short = CShort(1131 * (pvFieldsExtr.Length) + 2)
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' Nothing is freed if this or the call throws, since there is no Finally here.
    Call VartoDB_ext(lScptr)
    btrInsertExtended = lybtrcom.Func.BTRCALLID(40, pvPB, lScptr, lRecLen, _
    lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)
    'to read ahead, else there will a conflict with btrstatinfo in tableclass it is created here
    pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(lScptr, 0)
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL with the same sizing limit of 28 rows.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
    Dim lRecLen As Short = CShort(1131 * (pvFieldsExtr.Length) + 2)
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Call VartoDB_ext(lScptr)
    btrInsertExtended = lybtrcom.Func.BTRCALL(40, pvPB, lScptr, lRecLen, _
    lKeyBuf, pbKBL, CType(Key_nr, Short))
    'to read ahead, else there will a conflict with btrstatinfo in tableclass it is created here
    pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(lScptr, 0)
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Reads without a lock through the full overload.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Places Percentage as a 16-bit value at the start of the data buffer, sends base code 44 plus
  ''' the lock value, and copies the record into Fields on status 0.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' The value has to be in the buffer before the call, which reads it from there and then
    ' overwrites the buffer with the record.
    lybtrcom.Translate.Cmmn_WriteInt16(lScptr, 0, Percentage)
    btrGetByPercentage = CShort(lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 44), pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId))
    If btrGetByPercentage = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
    Dim lRecLen As Short = 1129
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    lybtrcom.Translate.Cmmn_WriteInt16(lScptr, 0, Percentage)
    btrGetByPercentage = CShort(lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 44), pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short)))
    If btrGetByPercentage = 0 Then
      Call DBtoStruct(lScptr, lRecLen)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Asks with operation code 45 where the current record stands; on status 0 the 16-bit value at
  ''' offset 0 of a 4-byte buffer is returned through Percentage.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
    Dim lRecLen As Short = 4
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    btrFindPercentage = lybtrcom.Func.BTRCALLID(45, pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)
    ' On a non-zero status Percentage keeps whatever the caller passed in.
    If btrFindPercentage = 0 Then
      Percentage = lybtrcom.Translate.Cmmn_ReadInt16(lScptr, 0)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Client-less twin through BTRCALL.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
    Dim lRecLen As Short = 4
    Dim lScptr = Runtime.InteropServices.Marshal.AllocHGlobal(lRecLen)
    Dim lKeyBuf = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    btrFindPercentage = lybtrcom.Func.BTRCALL(45, pvPB, _
    lScptr, lRecLen, lKeyBuf, pbKBL, CType(Key_nr, Short))
    If btrFindPercentage = 0 Then
      Percentage = lybtrcom.Translate.Cmmn_ReadInt16(lScptr, 0)
    End If
    Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBuf)
    Runtime.InteropServices.Marshal.FreeHGlobal(lScptr)
  End Function
  ''' <summary>
  ''' Pack 1 removes padding, so the fields add up exactly to the 1129 bytes that every
  ''' single-record call declares.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=1129)> _
  Friend Structure FieldsClass_priv
    Friend FilterId As Integer
    ''' <summary>
    ''' Each ByValTStr width is the fixed column size in the record, and the next field's offset
    ''' depends on it.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=26)> _
    Friend FilterName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=41)> _
    Friend ColumnName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=51)> _
    Friend ColumnSort As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> _
    Friend ColumnOperator As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4)> _
    Friend LogicalOperator As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> _
    Friend ColumnValue As String
    ''' <summary>
    ''' Single byte whose bit 0 and bit 1 carry the hidden and standard flags.
    ''' </summary>
    Friend Flags As Byte
    Friend Sub initi()
    End Sub
  End Structure
  ''' <summary>
  ''' Bindable copy of one record; the setters raise PropertyChanged only when a value actually
  ''' changes, so rereading the same record stays quiet.
  ''' </summary>
  Public Class FieldsClass
    Implements ComponentModel.INotifyPropertyChanged
    Dim fldfilterid_priv As Integer = 0
    Dim fldfiltername_priv As String = String.Empty
    Dim fldcolname_priv As String = String.Empty
    Dim fldcolsort_priv As String = String.Empty
    Dim fldcoloperator_priv As String = String.Empty
    Dim fldcollogicaloperator_priv As String = String.Empty
    Dim fldcolvalue_priv As String = String.Empty
    Dim fldcolhidden_priv As Boolean = False
    Dim fldstandard_priv As Boolean = False
    Public Property fldfilterid() As Integer
      Get
        Return fldfilterid_priv
      End Get
      Set(ByVal value As Integer)
        ' Assigning an equal value neither stores it nor raises the event.
        If Not fldfilterid_priv = value Then
          fldfilterid_priv = value
          OnPropertyChanged("fldfilterid")
        End If
      End Set
    End Property
    Public Property fldfiltername() As String
      Get
        Return fldfiltername_priv
      End Get
      Set(ByVal value As String)
        ' VB string equality treats Nothing and an empty string as equal, so switching between
        ' them raises no event.
        If Not fldfiltername_priv = value Then
          fldfiltername_priv = value
          OnPropertyChanged("fldfiltername")
        End If
      End Set
    End Property
    Public Property fldcolname() As String
      Get
        Return fldcolname_priv
      End Get
      Set(ByVal value As String)
        If Not fldcolname_priv = value Then
          fldcolname_priv = value
          OnPropertyChanged("fldcolname")
        End If
      End Set
    End Property
    Public Property fldcolsort() As String
      Get
        Return fldcolsort_priv
      End Get
      Set(ByVal value As String)
        If Not fldcolsort_priv = value Then
          fldcolsort_priv = value
          OnPropertyChanged("fldcolsort")
        End If
      End Set
    End Property
    Public Property fldcoloperator() As String
      Get
        Return fldcoloperator_priv
      End Get
      Set(ByVal value As String)
        If Not fldcoloperator_priv = value Then
          fldcoloperator_priv = value
          OnPropertyChanged("fldcoloperator")
        End If
      End Set
    End Property
    Public Property fldcollogicaloperator() As String
      Get
        Return fldcollogicaloperator_priv
      End Get
      Set(ByVal value As String)
        If Not fldcollogicaloperator_priv = value Then
          fldcollogicaloperator_priv = value
          OnPropertyChanged("fldcollogicaloperator")
        End If
      End Set
    End Property
    Public Property fldcolvalue() As String
      Get
        Return fldcolvalue_priv
      End Get
      Set(ByVal value As String)
        If Not fldcolvalue_priv = value Then
          fldcolvalue_priv = value
          OnPropertyChanged("fldcolvalue")
        End If
      End Set
    End Property
    Public Property fldcolhidden() As Boolean
      Get
        Return fldcolhidden_priv
      End Get
      Set(ByVal value As Boolean)
        If Not fldcolhidden_priv = value Then
          fldcolhidden_priv = value
          OnPropertyChanged("fldcolhidden")
        End If
      End Set
    End Property
    Public Property fldstandard() As Boolean
      Get
        Return fldstandard_priv
      End Get
      Set(ByVal value As Boolean)
        If Not fldstandard_priv = value Then
          fldstandard_priv = value
          OnPropertyChanged("fldstandard")
        End If
      End Set
    End Property
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises the event with this object as sender and the property name as given, which bound
    ''' controls use to refresh a single column.
    ''' </summary>
    Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
    End Sub
  End Class
End Class
