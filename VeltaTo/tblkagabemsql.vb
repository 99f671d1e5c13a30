' Maps one fixed-layout record (an 8-character short name, a flag byte and a remark text) between
' a 3010-byte unmanaged buffer and the bindable FieldsClass, and wraps each file operation of the
' lybtrcom call interface in a method that returns the call's Int16 status. Each operation has one
' overload that goes through BTRCALL and one that goes through BTRCALLID with a client id. A
' caller sets DataPath and Owner, calls btrOpen, then reads or writes through Fields and Keys;
' every later file call passes the same pvPB array, so the operations on one open file go through
' the instance that opened it. Keyed reads fill a key buffer through VartoKB, make the call, and
' on status 0 copy the record into Fields and hand the key buffer to KBtoVar, while writes
' serialize Fields through StructtoDB. Unmanaged buffers are allocated per call and released
' before returning, except the key buffer that the KeyBuffer overloads hand back to the caller.
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class tblkagabemsql
    ''' <summary>
    ''' A 128-byte array passed as the first buffer of every call on the open file, from btrOpen
    ''' through btrClose; only the set-directory and get-directory calls pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer this class allocates, also used for the buffer in
    ''' btrGetDirectory; the same value is passed as the key length to each keyed call.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr, pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    Private pvaBt(3000) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default location of the data file. The constructors that take DataPath keep only its file
    ''' name and put it under the given folder, while the DataPath property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kagabemsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key values that the keyed reads give to VartoKB before a call, and the object that KBtoVar
    ''' is given the returned key buffer for after a successful call.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct
    ''' <summary>
    ''' Read only in DBtoStruct, where it decides whether ShortName is trimmed; the remark text is
    ''' never trimmed.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record as the caller sees it; reads overwrite it on status 0, and inserts and
    ''' updates serialize it through StructtoDB.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass
    ''' <summary>
    ''' Batch of records for btrInsertExtended; it stays Nothing until assigned through Fields_ext,
    ''' and its length sets that call's buffer size.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshalling copy of the record, reused by every DBtoStruct and StructtoDB call rather than
    ''' built fresh each time.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Written only by btrInsertExtended (AmountInserted) and, on the next line, by btrGetStat;
    ''' both are exposed read-only.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Example: a DataPath naming a folder called data gives data\kagabemsql.mkd; any folder part
    ''' of the default path is dropped.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Passes through to pvFields, so it changes only the in-memory record; nothing reaches the
    ''' file until btrInsert or btrUpdate.
    ''' </summary>
    Public Property ShortName As String
        Get
            Return pvFields.ShortName
        End Get
        Set(ByVal value As String)
            pvFields.ShortName = value
        End Set
    End Property
    ''' <summary>
    ''' Remark text of the current record; StructtoDB marshals it into a fixed 3001-byte field, so
    ''' longer text is cut to what that field holds.
    ''' </summary>
    Public Property fldgabemsqlbemerkung As String
        Get
            Return pvFields.fldgabemsqlbemerkung
        End Get
        Set(ByVal value As String)
            pvFields.fldgabemsqlbemerkung = value
        End Set
    End Property
    ''' <summary>
    ''' Read only by btrOpen, so a change takes effect at the next open; unlike the path
    ''' constructors, the setter does not keep the default file name.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Owner name sent with btrOpen; an empty or whitespace-only value means no owner buffer is
    ''' passed at all.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the directory that btrSetDirectory sends and that btrGetDirectory stores on success.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Setting replaces the whole key object; the keyed reads then build their key buffer from the
    ''' new one.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Passed as the key number to every keyed call. Insert, update and extended insert hand the
    ''' key buffer to KBtoVar only when the value is 0 or above, so NoCurrencyChange (-1) leaves
    ''' Keys as it was.
    ''' </summary>
    Public Enum KeyName
        FirstKey = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Holds one index, idx00_key0, whose only segment is the short-name string; a new instance
    ''' starts with an empty segment.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As KeySegment
        Public Sub New()
            idx00_key0_priv = New KeySegment
        End Sub
        Public Property idx00_key0 As KeySegment
            Get
                Return idx00_key0_priv
            End Get
            Set(value As KeySegment)
                idx00_key0_priv = value
            End Set
        End Property
        Public Class KeySegment
            Private sgm00_gabemsqlkurz_priv As String = String.Empty
            Public Property ShortNameSegment As String
                Get
                    Return sgm00_gabemsqlkurz_priv
                End Get
                Set(value As String)
                    sgm00_gabemsqlkurz_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Passed unchanged in the key-number slot of btrOpen.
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
    ''' Takes effect on the next read; a record already in Fields is not trimmed again.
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
    ''' Replacing the object swaps the record instance; DBtoStruct writes into whatever pvFields
    ''' holds at that time, so handlers bound to an earlier FieldsClass no longer see read results.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned before btrInsertExtended; that method sizes its buffer from the array
    ''' length.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds AmountInserted from the last btrInsertExtended, which reads it from the first two
    ''' bytes of its data buffer whatever the call status.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Filled by btrGetStat only on status 0, so after a failed call it still shows the previous
    ''' values.
    ''' </summary>
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Copies the record layout from the unmanaged data buffer into pvFieldsIntern and then into
    ''' pvFields. The 8 bytes at offset 0 become ShortName and the text starting at offset 9 becomes
    ''' the remark. Because the FieldsClass setters compare before assigning, PropertyChanged fires
    ''' only for values that differ from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        pvFieldsIntern = Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        ' With trimming on, a stored name AB padded with six spaces comes back as AB; with it off,
        ' all 8 characters are kept.
        If pvTrimStrings = True Then
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameBytes).Trim()
        Else
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameBytes)
        End If
        ' The remark is taken as marshalled, up to its first null byte, without trimming.
        pvFields.fldgabemsqlbemerkung = pvFieldsIntern.RemarkText
    End Sub
    ''' <summary>
    ''' Fills pvFieldsIntern from pvFields and writes it into the given buffer, which must hold at
    ''' least 3010 bytes; btrInsert and btrUpdate allocate exactly that.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight(8) fills a shorter name with spaces so the 8-character array is complete, e.g.
        ' ABC becomes ABC and five spaces. ShortName must not be Nothing here, or PadRight throws.
        pvFieldsIntern.ShortNameBytes = pvFields.ShortName.PadRight(8).ToCharArray()
        ' The flag byte is set to 0 on every write, whatever was read with the record.
        pvFieldsIntern.z_008_gabemsqlbemerkung_nullable = 0
        pvFieldsIntern.RemarkText = pvFields.fldgabemsqlbemerkung
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Opens the file at DataPath with operation 0. It builds a null-terminated file name and, if
    ''' Owner is set, a null-terminated owner buffer in unmanaged memory, makes the call, frees both
    ''' and returns the status. The open mode travels in the key-number slot, and 255 is passed as
    ''' the file-name buffer length.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
        ' One more character, from Cmmn_GetChar(32), is appended to the path before it is encoded.
        Dim xFName As String = pvDataPath & Cmmn_GetChar(32)
        ' Buffer length is the encoded byte count of the name plus one.
        Dim xFLen As Int16 = Text.Encoding.Default.GetByteCount(xFName) + 1
        Dim xFPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(xFLen)
        Dim xTPtr As IntPtr
        Dim xTLen As Int16

        ' A blank owner leaves both length and pointer zero, which the FreeHGlobal check after the
        ' call relies on.
        If pvOwnerName.Trim.Length = 0 Then
            xTLen = Nothing
            xTPtr = Nothing
        Else
            ' Example: owner ABC gives xTLen 4; three bytes are copied and a zero goes at offset
            ' 3.
            xTLen = pvOwnerName.Length + 1
            xTPtr = Runtime.InteropServices.Marshal.AllocHGlobal(xTLen)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, xTPtr, xTLen - 1)
            Cmmn_WriteByte(xTPtr, xTLen - 1, 0)
        End If
        ' Example: a 20-byte path plus the appended character is 21 bytes, so xFLen is 22; bytes 0
        ' to 20 are copied and the zero is then written at offset 20, in place of the appended
        ' character.
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(xFName), 0, xFPtr, xFLen - 1)
        Cmmn_WriteByte(xFPtr, xFLen - 2, 0)
        Dim xStat As Int16 = BTRCALLID(0, pvPB, xTPtr, xTLen, xFPtr, 255, Mode, ClientId)
        ' Only an owner buffer that was allocated is freed; the name buffer is freed in both
        ' cases.
        If xTLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(xTPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(xFPtr)
        Return xStat
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim xFName As String = pvDataPath & Cmmn_GetChar(32)
        Dim xFLen As Int16 = Text.Encoding.Default.GetByteCount(xFName) + 1
        Dim xFPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(xFLen)
        Dim xTPtr As IntPtr
        Dim xTLen As Int16

        If pvOwnerName.Trim.Length = 0 Then
            xTLen = Nothing
            xTPtr = Nothing
        Else
            xTLen = pvOwnerName.Length + 1
            xTPtr = Runtime.InteropServices.Marshal.AllocHGlobal(xTLen)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, xTPtr, xTLen - 1)
            Cmmn_WriteByte(xTPtr, xTLen - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(xFName), 0, xFPtr, xFLen - 1)
        Cmmn_WriteByte(xFPtr, xFLen - 2, 0)
        Dim xStat As Int16 = BTRCALL(0, pvPB, xTPtr, xTLen, xFPtr, 255, Mode)
        If xTLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(xTPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(xFPtr)
        Return xStat
    End Function

    ''' <summary>
    ''' Operation 1 needs only pvPB; all other buffers and lengths are passed as Nothing.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Int16
        btrClose = BTRCALLID(1, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
    End Function
    Public Overridable Function btrClose() As Int16
        btrClose = BTRCALL(1, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Writes the current Fields as a new record with operation 2. The record is serialized into a
    ''' fresh 3010-byte buffer first. The key buffer is not filled before the call and is read only
    ''' after success. The Try/Finally frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Try
            StructtoDB(pDBA)
            pStat = BTRCALLID(2, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
            ' Keys is refreshed only on status 0 and a key number of 0 or more.
            If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
            Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        End Try
        Return pStat
    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Try
            StructtoDB(pDBA)
            pStat = BTRCALL(2, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
            Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        End Try
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 3 sends the contents of Fields in the same way as btrInsert, with the same rule
    ''' for when the key buffer goes to KBtoVar.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Try
            StructtoDB(pDBA)
            pStat = BTRCALLID(3, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
            Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        End Try
        Return pStat
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Try
            StructtoDB(pDBA)
            pStat = BTRCALL(3, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
            Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        End Try
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 4 sends no record or key data; only pvPB is passed.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Int16
        btrDelete = BTRCALLID(4, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = BTRCALL(4, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function


    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Looks up the record whose key matches the value built from Keys. VartoKB fills the key
    ''' buffer for the key number, operation 5 plus the lock bias is sent, and on status 0 the
    ''' record goes into Fields and the key buffer to KBtoVar. Example: Single_No_Wait_Record_Lock
    ''' makes the code 5 + 200 = 205. On any nonzero status, Fields and Keys stay unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(5 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    ''' <summary>
    ''' Same flow as the overload above, without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(5 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias, e.g. 6 + 300 = 306 for Multiple_Wait_Record_Lock. The key
    ''' buffer is rebuilt from Keys on every call and handed to KBtoVar after success; the KeyBuffer
    ''' overloads below keep one buffer between calls instead.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(6 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(6 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep the unmanaged key buffer across calls. When KeyBuffer is IntPtr.Zero, a
    ''' 255-byte buffer is allocated, filled by VartoKB and written back through the ByRef argument.
    ''' Later calls with that pointer skip VartoKB and send the buffer as the previous call left it.
    ''' The method never frees this buffer, so the caller owns it and must release it with
    ''' Marshal.FreeHGlobal. Only Fields is updated on status 0; Keys is not.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        ' A zero pointer marks the first call of a series.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pStat = BTRCALLID(6 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Else
            ' A reused buffer skips VartoKB, so the current Keys values have no effect on this
            ' call.
            pStat = BTRCALLID(6 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    ''' <summary>
    ''' Same ownership rule as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pStat = BTRCALL(6 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Else
            pStat = BTRCALL(6 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Passing a variable that starts at IntPtr.Zero gets the allocated buffer back in it for the
    ''' next call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of btrGetNext with operation 7 plus the lock bias, e.g. 7 + 100 = 107 for a single
    ''' wait lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(7 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(7 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same buffer ownership as the KeyBuffer form of btrGetNext: a zero pointer gets a new buffer
    ''' that the caller must free, and a non-zero one is sent without VartoKB. Both methods use
    ''' length 255, so one buffer can be passed to either.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pStat = BTRCALLID(7 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Else
            pStat = BTRCALLID(7 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pStat = BTRCALL(7 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Else
            pStat = BTRCALL(7 + Lock_Bias, pvPB, pDBA, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias; otherwise the same fill, call and copy-back steps as
    ''' btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(8 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(8 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias, e.g. 9 + 400 = 409 with Multiple_No_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(9 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(9 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias, with the same key handling as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(10 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(10 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same key handling as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(11 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(11 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. Unlike the other keyed reads, VartoKB is not called, so the
    ''' key buffer goes out with whatever the allocation held and Keys has no effect. On status 0,
    ''' the record and key come back as usual.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALLID(12 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALL(12 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias, with no key input, like btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALLID(13 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALL(13 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then
            DBtoStruct(pDBA, pDBL)
            KBtoVar(pKBA, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1 returns file statistics in the data buffer. On status 0,
    ''' five values are read at fixed offsets: a 2-byte record length at 0, a 2-byte page size at 2,
    ''' one byte each for the index count at 4 and the file version at 5, and a 4-byte record count
    ''' at 6. This operation has no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALL(15, pvPB, pDBA, pDBL, pKBA, pbKBL, -1)
        ' Each read repeats the status test, so a failed call leaves all of StatInformation
        ' unchanged.
        If pStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pDBA, 0)
        If pStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pDBA, 2)
        If pStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pDBA, 4)
        If pStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pDBA, 5)
        If pStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pDBA, 6)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Sends Directory as a null-terminated string in the key-buffer slot of operation 17, with
    ''' pvPB and all lengths passed as Nothing. Example: a 12-byte directory gets a 13-byte buffer
    ''' with the zero at offset 12; an empty Directory sends a one-byte buffer holding only the
    ''' zero.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
        Dim pCWD As IntPtr
        Dim pStat As Int16
        pCWD = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pCWD, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pCWD, Text.Encoding.Default.GetByteCount(pvDirectory), Nothing)
        pStat = BTRCALLID(17, Nothing, Nothing, Nothing, pCWD, Nothing, Nothing, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(pCWD)
        Return pStat
    End Function
    Public Overridable Function btrSetDirectory() As Int16
        Dim pCWD As IntPtr
        Dim pStat As Int16
        pCWD = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pCWD, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pCWD, Text.Encoding.Default.GetByteCount(pvDirectory), Nothing)
        pStat = BTRCALL(17, Nothing, Nothing, Nothing, pCWD, Nothing, Nothing)
        Runtime.InteropServices.Marshal.FreeHGlobal(pCWD)
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot. The result is read as a
    ''' null-terminated ANSI string from a 255-byte buffer and stored in Directory only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId As Byte()) As Int16
        Dim pCWD As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALLID(18, Nothing, Nothing, Nothing, pCWD, pbKBL, Disk_Drive_nr, ClientId)
        If pStat = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pCWD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pCWD)
        Return pStat
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pCWD As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        pStat = BTRCALL(18, Nothing, Nothing, Nothing, pCWD, pbKBL, Disk_Drive_nr)
        If pStat = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pCWD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pCWD)
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 22 writes into the caller's Position memory, passed as a 4-byte data buffer, so
    ''' Position must point to at least 4 writable unmanaged bytes that the caller allocates and
    ''' frees. That pointer is the form btrGetDirectRecord and btrUnlock accept.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, Nothing, Nothing, Nothing, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, Nothing, Nothing, Nothing)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Fetches a record by a position from btrGetPosition, with operation 23 plus the lock bias; on
    ''' status 0 the record goes into Fields.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        ' The target position goes into the first 4 bytes of the data buffer, because Get Direct
        ' reads it from there and then overwrites the buffer with the record. The key buffer
        ' receives the key, but Keys is not refreshed.
        Cmmn_WriteInt32(pDBA, 0, Cmmn_ReadInt32(Position, 0))
        pStat = BTRCALLID(23 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Cmmn_WriteInt32(pDBA, 0, Cmmn_ReadInt32(Position, 0))
        pStat = BTRCALL(23 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias moves without any key. No key buffer is allocated, and only
    ''' Fields changes on status 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALLID(24 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALL(24 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Operation 27 with the unlock kind in the key-number slot. A zero Position sends a data
    ''' length of 0; otherwise Position is sent as a 4-byte data buffer.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        Dim pLen As Int16
        ' Position = Nothing and Position = IntPtr.Zero test the same zero pointer, so either way
        ' the length is 0.
        If Position = Nothing OrElse Position = IntPtr.Zero Then pLen = Nothing Else pLen = 4
        btrUnlock = BTRCALLID(27, pvPB, Position, pLen, Nothing, Nothing, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim pLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then pLen = Nothing Else pLen = 4
        btrUnlock = BTRCALL(27, pvPB, Position, pLen, Nothing, Nothing, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 with only pvPB; nothing local changes, and Owner keeps its value for the next
    ''' btrOpen.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
        Dim pStat As Int16
        pStat = BTRCALLID(30, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
        Return pStat
    End Function
    Public Overridable Function btrClearOwner() As Int16
        Dim pStat As Int16
        pStat = BTRCALL(30, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
        Return pStat
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias, keyless like btrStepNext; Fields changes only on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALLID(33 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALL(33 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias, keyless like btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALLID(34 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALL(34 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias, keyless like btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALLID(35 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pStat As Int16
        pStat = BTRCALL(35 + Lock_Bias, pvPB, pDBA, pDBL, Nothing, Nothing, Nothing)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Inserts the batch in Fields_ext with operation 40. The buffer is 3012 bytes per record plus
    ''' 2 and is filled by VartoDB_ext; e.g. 3 records give 3012 * 3 + 2 = 9038 bytes. The length is
    ''' an Int16, so 10 records (30122 bytes) is the most that fits, and 11 would need 33134, where
    ''' the conversion raises OverflowException. Fields_ext must not be Nothing.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3012 * pvFieldsExtr.Length + 2
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoDB_ext(pDBA)
        pStat = BTRCALLID(40, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        ' Read after the call, whatever the status.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBA, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    ''' <summary>
    ''' BTRCALL form of the extended insert, with the same size rule.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16 = 3012 * pvFieldsExtr.Length + 2
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoDB_ext(pDBA)
        pStat = BTRCALL(40, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso pStat = 0 Then KBtoVar(pKBA, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBA, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId As Byte()) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. The Int16 Percentage is written at offset 0 of the data
    ''' buffer before the call, and on status 0 the buffer's record replaces Fields. Keys is not
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Cmmn_WriteInt16(pDBA, 0, Percentage)
        pStat = BTRCALLID(44 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16 = 3010
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        Cmmn_WriteInt16(pDBA, 0, Percentage)
        pStat = BTRCALL(44 + Lock_Bias, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then DBtoStruct(pDBA, pDBL)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' VartoKB fills the key, and operation 45 returns a value at the start of a 4-byte data
    ''' buffer. On status 0, its first two bytes are stored into the ByRef Percentage; on failure,
    ''' the caller's value stays as passed. Fields is not touched.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
        Dim pDBL As Int16 = 4
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALLID(45, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr, ClientId)
        If pStat = 0 Then Percentage = Cmmn_ReadInt16(pDBA, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pDBL As Int16 = 4
        Dim pDBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBL)
        Dim pKBA As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pStat As Int16
        VartoKB(pKBA, Key_nr)
        pStat = BTRCALL(45, pvPB, pDBA, pDBL, pKBA, pbKBL, Key_nr)
        If pStat = 0 Then Percentage = Cmmn_ReadInt16(pDBA, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBA)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBA)
        Return pStat
    End Function

    ''' <summary>
    ''' Values sent as the key number of btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Added to the base operation code of each read, so NoRecordLock keeps the plain code; e.g.
    ''' btrStepFirst with Single_Wait_Record_Lock sends 33 + 100 = 133.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum


    ''' <summary>
    ''' Byte image of one record. Pack 1 removes padding, so ShortNameBytes takes offsets 0 to 7,
    ''' the flag byte offset 8, and RemarkText offsets 9 to 3009: 8 + 1 + 3001 = 3010, the size
    ''' every single-record buffer allocates. With the default Ansi character set, each Char is one
    ''' byte.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=3010)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' ByValArray of 8; StructtoDB pads the name to 8 characters before assigning so the array
        ''' fills the field.
        ''' </summary>
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ShortNameBytes() As Char
        Friend z_008_gabemsqlbemerkung_nullable As Byte
        ''' <summary>
        ''' ByValTStr keeps room for a terminating null, so at most 3000 remark characters are
        ''' written and read back.
        ''' </summary>
        <Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=3001)> Friend RemarkText As String

        Friend Sub initi()
        End Sub
    End Structure

    ''' <summary>
    ''' Bindable record values; both setters raise PropertyChanged with the property name only when
    ''' the new value differs, so re-reading an unchanged record notifies nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Private fldgabemsqlkurz_priv As String = String.Empty
        Public Property ShortName As String
            Get
                Return fldgabemsqlkurz_priv
            End Get
            Set(value As String)
                ' VB string inequality treats Nothing and an empty string as equal, so switching
                ' between them raises no event.
                If fldgabemsqlkurz_priv <> value Then
                    fldgabemsqlkurz_priv = value
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property
        Private fldgabemsqlbemerkung_priv As String = String.Empty
        Public Property fldgabemsqlbemerkung As String
            Get
                Return fldgabemsqlbemerkung_priv
            End Get
            Set(value As String)
                If fldgabemsqlbemerkung_priv <> value Then
                    fldgabemsqlbemerkung_priv = value
                    OnPropertyChanged("fldgabemsqlbemerkung")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so it can be called from this assembly and from subclasses.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

End Class
