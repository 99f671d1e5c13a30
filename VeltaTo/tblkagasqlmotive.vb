Imports ly000008.Types
Imports ly000008.Globals
Imports ly000008.Exceptions
Imports ly000008.lyBtrVb70


Partial Public Class tblkagasqlmotive

    ''' <summary>
    ''' Holds the key values exchanged with the engine's key buffer. Key 0 is the only key that
    ''' KeyName numbers, and its single segment is sgm00_motivid. The Keys property hands out or
    ''' replaces this object.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeyZeroSegments
        Public Class KeyZeroSegments
            ''' <summary>
            ''' Starts as an empty string rather than Nothing, so reading the segment before any
            ''' fetch or assignment yields "".
            ''' </summary>
            Private sgm00_motivid_priv As String = String.Empty
            Public Property sgm00_motivid() As String
                Get
                    Return sgm00_motivid_priv
                End Get
                Set(ByVal value As String)
                    sgm00_motivid_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' The setter swaps in a whole new segment object. Any code still holding the old
        ''' KeyZeroSegments reference goes on editing an instance that Keys no longer returns.
        ''' </summary>
        Public Property idx00_key0() As KeyZeroSegments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeyZeroSegments)
                idx00_key0_priv = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Sequential layout with Pack:=1 leaves no padding, and Size:=255 matches the 255-byte data
    ''' buffer that every record call allocates. CharSet Ansi marshals each Char as one byte, so the
    ''' fields sit at these offsets: a_000 at 0 (2 bytes), z_002 at 2, a_003 at 3 (60 bytes, through
    ''' 62), z_063 at 63, and a_064 at 64 (191 bytes, through 254). The sum is 2+1+60+1+191 = 255,
    ''' and the digits in each field name equal its offset.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=Runtime.InteropServices.CharSet.Ansi, Size:=255)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' ByValArray with SizeConst embeds the characters inline in the 255 bytes rather than as a
        ''' pointer. StructtoDB pads each string to exactly this count before marshalling.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend a_000 As System.Char()
        ''' <summary>
        ''' A one-byte field between motivid and motiv. StructtoDB always writes 0 here, and
        ''' DBtoStruct reads it with the record but never copies it into FieldsClass.
        ''' </summary>
        Friend z_002_motiv_nullable As System.Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend a_003 As System.Char()
        ''' <summary>
        ''' The matching one-byte field in front of the filler text, at offset 63. It is written as
        ''' 0 and otherwise ignored, just like z_002.
        ''' </summary>
        Friend z_063_filler_nullable As System.Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=191)> _
        Friend a_064 As System.Char()

        Friend Sub initi()
        End Sub

    End Structure

    ''' <summary>
    ''' Managed, change-notifying view of one record. DBtoStruct fills it after reads and StructtoDB
    ''' reads it before writes. It is also the element type of Fields_ext, which holds the batch for
    ''' btrInsertExtended.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The defaults are empty strings because StructtoDB calls PadRight on each field. A field
        ''' set to Nothing makes the next insert or update throw a NullReferenceException instead of
        ''' writing blanks.
        ''' </summary>
        Private fldmotivid_priv As String = String.Empty
        Private fldmotiv_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty

        Public Property fldmotivid() As String
            Get
                Return fldmotivid_priv
            End Get
            Set(ByVal value As String)
                ' VB's string = treats Nothing and "" as equal. Assigning one while the other is
                ' stored therefore returns early: the stored value stays as it was and no event is
                ' raised.
                If (fldmotivid_priv = value) Then
                    Return
                End If
                fldmotivid_priv = value
                ' Raised only after the stored value has actually changed. DBtoStruct assigns
                ' through these setters, so a fetch notifies only the fields whose text differs
                ' from the previous record.
                Me.OnPropertyChanged("fldmotivid")
            End Set
        End Property

        Public Property fldmotiv() As String
            Get
                Return fldmotiv_priv
            End Get
            Set(ByVal value As String)
                If (fldmotiv_priv = value) Then
                    Return
                End If
                fldmotiv_priv = value
                Me.OnPropertyChanged("fldmotiv")
            End Set
        End Property

        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If (fldfiller_priv = value) Then
                    Return
                End If
                fldfiller_priv = value
                Me.OnPropertyChanged("fldfiller")
            End Set
        End Property


        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged synchronously on the calling thread. RaiseEvent does nothing when
        ''' no handler is attached. The name passed must match the property name exactly for data
        ''' bindings to react.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

    ''' <summary>
    ''' Values go into the key-number argument of the engine calls. Insert, update and extended
    ''' insert test Key_nr &gt;= 0, so NoCurrencyChange (-1) skips reading the key buffer back after
    ''' a successful write.
    ''' </summary>
    Public Enum KeyName
        NoCurrencyChange = -1
        PrimaryKeyNumber = 0
    End Enum

    ''' <summary>
    ''' Each value is added to a base operation code rather than passed on its own. btrGetEqual with
    ''' Single_No_Wait_Record_Lock sends 200 + 5 = 205, and btrStepFirst with
    ''' Multiple_Wait_Record_Lock sends 300 + 33 = 333. NoRecordLock (0) leaves the base code
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed as the key-number argument of btrOpen. Hex literals without a type suffix are
    ''' Integer, so &amp;HFFFFFFFF is -1, &amp;HFFFFFFFE is -2, &amp;HFFFFFFFD is -3, &amp;HFFFFFFFC
    ''' is -4, &amp;HFFFFFFE0 is -32 and &amp;HFFFFFFC0 is -64.
    ''' </summary>
    Public Enum OpenModes
        Normal = &H0
        Accelerated = &HFFFFFFFF
        Read_Only = &HFFFFFFFE
        Verify = &HFFFFFFFD
        Exclusive = &HFFFFFFFC
        Single_Engine_File_Sharing = &HFFFFFFE0
        Multi_Engine_File_Sharing = &HFFFFFFC0
    End Enum

    ''' <summary>
    ''' btrUnlock sends this value in the key-number slot. Whether a position travels with it
    ''' depends only on whether Position is zero, not on which value is chosen here.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' A 128-byte array (indices 0 to 127), owned by the instance, that is handed to every
    ''' file-level engine call from btrOpen onward. It keeps the bytes the engine leaves there
    ''' between calls, which is what links later record operations to the file this instance opened.
    ''' The directory calls pass Nothing instead.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer allocated here and the key length sent with it. btrOpen also
    ''' sends 255 as the length for the file-name buffer, and btrGetDirectory allocates its result
    ''' buffer at this size.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As System.IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As System.IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(190) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Built-in full path of the data file. The DataPath constructors keep only its file name and
    ''' place it under the folder they are given. The DataPath property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kagasqlmotive.mkd"
    ''' <summary>
    ''' Input of btrSetDirectory and output of btrGetDirectory; no other method reads it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Read only by btrOpen. Empty or whitespace means no owner name is sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Consulted on every DBtoStruct call, so changing TrimStrings affects the next read but not
    ''' values already loaded.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The current record. The outer fld properties forward to it, StructtoDB reads it and
    ''' DBtoStruct overwrites it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' The batch written by btrInsertExtended. It stays Nothing until Fields_ext is assigned, and
    ''' that method reads its Length without a check.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Updated by btrInsertExtended and exposed through ExtendedStatInfo.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat and exposed through StatInformation.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo


    ''' <summary>
    ''' Keeps the built-in path and leaves string trimming off.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the built-in path. Trim_Strings decides whether DBtoStruct strips whitespace from
    ''' fetched fields.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Path.Combine joins the folder with the default path's bare file name. "D:\Data" gives
    ''' "D:\Data\" followed by that name, and an empty DataPath leaves just the file name, which
    ''' then resolves against the current directory.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same path rule as the DataPath-only constructor, plus the trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Forwards to pvFields. A value set here is what the next insert or update writes, and any
    ''' successful read replaces it.
    ''' </summary>
    Public Property fldmotivid() As String
        Get
            Return pvFields.fldmotivid
        End Get
        Set(ByVal value As String)
            pvFields.fldmotivid = value
        End Set
    End Property

    Public Property fldmotiv() As String
        Get
            Return pvFields.fldmotiv
        End Get
        Set(ByVal value As String)
            pvFields.fldmotiv = value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' The setter takes a full path as given, unlike the constructors, which only supply a folder.
    ''' btrOpen is the only reader, so set it before opening.
    ''' </summary>
    Public Property [DataPath]() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Only btrOpen uses this value, as the owner name sent with the open request.
    ''' </summary>
    Public Property [Owner]() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' btrSetDirectory sends this text, and btrGetDirectory overwrites it on success.
    ''' </summary>
    Public Property [Directory]() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing Keys swaps the whole key object used by later key-based reads.
    ''' </summary>
    Public Property [Keys]() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Swapping the FieldsClass object redirects all later reads, writes and fld property calls.
    ''' PropertyChanged handlers attached to the old object stop seeing updates.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning the array decides how many records btrInsertExtended packs and how large its
    ''' buffer is.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the value btrInsertExtended last stored, even if that call failed.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Reflects the last btrGetStat that returned 0. A failed call leaves the previous values in
    ''' place.
    ''' </summary>
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' PtrToStructure reads the layout's 255 bytes from the buffer into pvFieldsIntern. Each char
    ''' array then becomes a string through the FieldsClass setters, which raise change events.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        pvFieldsIntern = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' With trimming, leading and trailing whitespace is removed: a motiv stored as "Late" plus
        ' 56 spaces comes back as "Late". Without trimming every field keeps its full width of 2,
        ' 60 or 191 characters.
        If (pvTrimStrings = True) Then
            pvFields.fldmotivid = New String(pvFieldsIntern.a_000).Trim
        Else
            pvFields.fldmotivid = New String(pvFieldsIntern.a_000)
        End If
        If (pvTrimStrings = True) Then
            pvFields.fldmotiv = New String(pvFieldsIntern.a_003).Trim
        Else
            pvFields.fldmotiv = New String(pvFieldsIntern.a_003)
        End If
        If (pvTrimStrings = True) Then
            pvFields.fldfiller = New String(pvFieldsIntern.a_064).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.a_064)
        End If

    End Sub

    ''' <summary>
    ''' PadRight brings each field to its declared width. fldmotiv "Late" becomes "Late" followed by
    ''' 56 spaces, and an empty fldmotivid becomes two spaces. PadRight only lengthens, so values
    ''' must not exceed 2, 60 and 191 characters.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.a_000 = pvFields.fldmotivid.PadRight(2).ToCharArray
        ' Nothing assigned to a Byte is 0, so both single-byte fields are always written as zero.
        pvFieldsIntern.z_002_motiv_nullable = Nothing
        pvFieldsIntern.a_003 = pvFields.fldmotiv.PadRight(60).ToCharArray
        pvFieldsIntern.z_063_filler_nullable = Nothing
        pvFieldsIntern.a_064 = pvFields.fldfiller.PadRight(191).ToCharArray

        ' Writes the packed 255 bytes into the caller's buffer, which every write path allocates
        ' at exactly 255 bytes.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Builds two zero-terminated ANSI strings in unmanaged memory: the file specification and an
    ''' optional owner name. It sends them with operation code 0, passing Mode in the key-number
    ''' slot and the ClientId. The buffers are freed after the call, and the engine's status is
    ''' returned.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal [Mode] As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim pFileSpecPtr As IntPtr
        Dim pOwnerSpecPtr As IntPtr
        Dim pOwnerSpecLen As Int16
        ' Cmmn_GetChar(32) is appended to the path, and pFileSpecLen counts the encoded bytes of
        ' the combined string plus one.
        Dim pFileSpecStr As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pFileSpecLen As Int16 = System.Text.Encoding.Default.GetByteCount(pFileSpecStr) + 1
        pFileSpecPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFileSpecLen)
        ' An empty or whitespace-only owner sends a null pointer with length 0 (Nothing for
        ' Int16), and nothing is allocated.
        If (pvOwnerName.Trim.Length = 0) Then
            pOwnerSpecLen = Nothing
            pOwnerSpecPtr = System.IntPtr.Zero
        Else
            ' Length is the character count of the owner name. "abc" gives length 4: three bytes
            ' are copied to indexes 0 to 2 and the terminator goes at index 3.
            pOwnerSpecLen = pvOwnerName.Length + 1
            pOwnerSpecPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerSpecLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerSpecPtr, pOwnerSpecLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(pOwnerSpecPtr, pOwnerSpecLen - 1, 0)
        End If
        ' Copies pFileSpecLen - 1 bytes, which is the whole encoded string. The zero then lands at
        ' pFileSpecLen - 2, the last byte copied, so the appended character is overwritten.
        ' Example: an 8-byte path plus a single-byte character gives 9 bytes and length 10; bytes
        ' 0 to 8 are copied and byte 8 becomes 0, directly after the path.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFileSpecStr), 0, pFileSpecPtr, pFileSpecLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pFileSpecPtr, pFileSpecLen - 2, 0)
        ' The owner pointer and length go in the data-buffer slots, and the file name goes in the
        ' key slot with length 255. pvPB receives whatever the engine stores for the opened file.
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(0, pvPB, pOwnerSpecPtr, pOwnerSpecLen, pFileSpecPtr, 255, [Mode], ClientId)
        ' The owner buffer exists only when its length is above zero, so the free is skipped
        ' exactly when nothing was allocated.
        If (pOwnerSpecLen > 0) Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerSpecPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFileSpecPtr)
        Return pOut
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, but through BTRCALL, which carries no client
    ''' identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal [Mode] As OpenModes) As Int16
        Dim pFileSpecPtr As IntPtr
        Dim pOwnerSpecPtr As IntPtr
        Dim pOwnerSpecLen As Int16
        Dim pFileSpecStr As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pFileSpecLen As Int16 = System.Text.Encoding.Default.GetByteCount(pFileSpecStr) + 1
        pFileSpecPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pFileSpecLen)
        If (pvOwnerName.Trim.Length = 0) Then
            pOwnerSpecLen = Nothing
            pOwnerSpecPtr = System.IntPtr.Zero
        Else
            pOwnerSpecLen = pvOwnerName.Length + 1
            pOwnerSpecPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerSpecLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerSpecPtr, pOwnerSpecLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(pOwnerSpecPtr, pOwnerSpecLen - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFileSpecStr), 0, pFileSpecPtr, pFileSpecLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pFileSpecPtr, pFileSpecLen - 2, 0)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(0, pvPB, pOwnerSpecPtr, pOwnerSpecLen, pFileSpecPtr, 255, [Mode])
        If (pOwnerSpecLen > 0) Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerSpecPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFileSpecPtr)
        Return pOut
    End Function

    ''' <summary>
    ''' Operation code 1 with only the position block. It closes the file that pvPB refers to.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Return lybtrcom.Func.BTRCALLID(1, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
    End Function

    ''' <summary>
    ''' Same close without a ClientId.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        Return lybtrcom.Func.BTRCALL(1, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Packs pvFields into a fresh 255-byte buffer and sends it with operation code 2 under the
    ''' chosen key. On success with a key number of 0 or more, it hands the returned key buffer to
    ''' KBtoVar.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPosBlock As IntPtr
        Dim pDtaBufLen1 As Int16 = 255
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPosBlock)
            ' The key length is reset to 255 immediately before the call, matching the size
            ' allocated for pKeybufPtr1.
            pKbLen1 = pbKBL
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(2, pvPB, pPosBlock, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
            ' A negative key number such as NoCurrencyChange, or any non-zero status, leaves the
            ' key buffer unread.
            If (Key_nr >= 0) Then
                If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
            End If
            Return pOut
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        End Try
    End Function

    ''' <summary>
    ''' Identical insert through BTRCALL without a ClientId.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim pPosBlock As IntPtr
        Dim pDtaBufLen1 As Int16 = 255
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPosBlock)
            pKbLen1 = pbKBL
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(2, pvPB, pPosBlock, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
            If (Key_nr >= 0) Then
                If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
            End If
            Return pOut
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        End Try
    End Function

    ''' <summary>
    ''' Operation code 3 with the full 255-byte record built from pvFields. Every field, including
    ''' fldfiller, is written with its current value, so fields never loaded are sent as blanks.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPosBlock As IntPtr
        Dim pDtaBufLen1 As Int16 = 255
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPosBlock)
            pKbLen1 = pbKBL
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(3, pvPB, pPosBlock, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
            If (Key_nr >= 0) Then
                If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
            End If
            Return pOut
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        End Try
    End Function

    ''' <summary>
    ''' Update through BTRCALL. The buffer handling and the Key_nr &gt;= 0 rule match the ClientId
    ''' overload.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim pPosBlock As IntPtr
        Dim pDtaBufLen1 As Int16 = 255
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPosBlock)
            pKbLen1 = pbKBL
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(3, pvPB, pPosBlock, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
            If (Key_nr >= 0) Then
                If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
            End If
            Return pOut
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        End Try
    End Function

    ''' <summary>
    ''' Operation code 4 with only the position block. No record data or key identifies the target,
    ''' so the engine acts on the position held in pvPB from earlier calls.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Return lybtrcom.Func.BTRCALLID(4, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
    End Function

    ''' <summary>
    ''' Same delete without a ClientId.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        Return lybtrcom.Func.BTRCALL(4, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Shortcut that reads without a record lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' VartoKB writes the search value for Key_nr into the key buffer before the call. After a
    ''' successful read, the record lands in pvFields and the returned key is passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        ' Base code 5 plus the lock value. With Multiple_No_Wait_Record_Lock the engine receives
        ' 405.
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 5, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        ' On any non-zero status both conversions are skipped, so pvFields keeps the previous
        ' record's values.
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Same equality read through BTRCALL. The key buffer is still filled by VartoKB first.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 5, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Base code 6 plus the lock value. The key buffer is freshly filled from the current keys by
    ''' VartoKB on every call, and the returned key and record are read back on success.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Next-by-key through BTRCALL with the same buffer handling.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked next read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked next read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a sequence of next reads instead of rebuilding it
    ''' each time. The returned key is never handed to KBtoVar, so the Keys property is not
    ''' refreshed by this overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        ' A zero KeyBuffer makes this method allocate a pbKBL-byte buffer, fill it through VartoKB
        ' and hand it back through the ByRef argument for later calls.
        If (KeyBuffer.Equals(System.IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            ' Only the data buffer is freed. The key buffer allocated above now belongs to the
            ' caller, who must release it with Marshal.FreeHGlobal when the sequence ends.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        Else
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        End If
    End Function

    ''' <summary>
    ''' Caller-held key buffer variant through BTRCALL. Allocation happens only when KeyBuffer is
    ''' zero, and freeing it stays with the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        If (KeyBuffer.Equals(System.IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        Else
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        End If
    End Function

    ''' <summary>
    ''' Unlocked form of the caller-held key buffer read, with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked form of the caller-held key buffer read, without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 7 plus the lock value, for example 7 + 100 = 107 with Single_Wait_Record_Lock. The
    ''' key buffer is rebuilt from the current keys before each call.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Previous-by-key through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked previous read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked previous read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Backward counterpart of the caller-held key buffer next read. A zero KeyBuffer is allocated
    ''' and filled here, while a non-zero one is reused untouched. KBtoVar is not called, and the
    ''' caller frees the key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        If (KeyBuffer.Equals(System.IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        Else
            Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        End If
    End Function

    ''' <summary>
    ''' Same caller-held key buffer handling through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        If (KeyBuffer.Equals(System.IntPtr.Zero)) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        Else
            Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, pDtaBufPtr1, pDtaBufLen1, KeyBuffer, pbKBL, Key_nr)
            If (pOut = 0) Then
                DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            End If
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
            Return pOut
        End If
    End Function

    ''' <summary>
    ''' Unlocked caller-held key buffer previous read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked caller-held key buffer previous read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Unlocked greater-than read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked greater-than read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 8 plus the lock value. The search value comes from VartoKB. On success the found
    ''' record replaces pvFields and the found key goes to KBtoVar, so Keys then holds the key
    ''' actually reached, not the one searched for.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 8, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Greater-than read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 8, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked greater-or-equal read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked greater-or-equal read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 9 plus the lock value, otherwise the same steps as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 9, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Greater-or-equal read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 9, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked less-than read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked less-than read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 10 plus the lock value. The search key comes from VartoKB, and the result is read
    ''' back on status 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 10, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Less-than read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 10, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked less-or-equal read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked less-or-equal read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 11 plus the lock value, with the same buffer and read-back steps as the other key
    ''' comparisons.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 11, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Less-or-equal read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr1, Key_nr)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 11, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked first-by-key read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked first-by-key read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 12 plus the lock value. VartoKB is not called because no search value is sent, yet
    ''' the key buffer is still allocated so the engine can return the first key for KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 12, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' First-by-key read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 12, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked last-by-key read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked last-by-key read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 13 plus the lock value. Like btrGetFirst, it sends an unfilled key buffer and
    ''' reads the returned key only on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 13, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Last-by-key read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        Dim pKeybufPtr1 As IntPtr
        Dim pKbLen1 As Int16
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pKbLen1 = pbKBL
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 13, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pKbLen1, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
            KBtoVar(pKeybufPtr1, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Sends operation code 15 with key number -1 and reads fixed offsets from the returned buffer
    ''' into pvStatInfo. This operation has no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim pPosBlock As IntPtr
        Dim pDtaBufLen1 As Int16 = 255
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(15, pvPB, pPosBlock, pDtaBufLen1, pKeybufPtr1, pbKBL, -1)
        ' The offsets follow from the field sizes: record length is Int16 at 0, page size is Int16
        ' at 2, index count is a byte at 4, file version is a byte at 5, and record count is Int32
        ' at 6, ending at byte 9. Each read is guarded by the status, so a failed call changes
        ' nothing.
        If (pOut = 0) Then pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pPosBlock, 0)
        If (pOut = 0) Then pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pPosBlock, 2)
        If (pOut = 0) Then pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pPosBlock, 4)
        If (pOut = 0) Then pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pPosBlock, 5)
        If (pOut = 0) Then pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pPosBlock, 6)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        Return pOut
    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string with operation code 17. No position block
    ''' and a key length of 0 are passed.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        ' One extra byte holds the terminator. "D:\Data" is 7 bytes, so 8 are allocated, 7 are
        ' copied and a zero is written at index 7.
        Dim mDirPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, mDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(mDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim retval As Int16 = lybtrcom.Func.BTRCALLID(17, Nothing, Nothing, Nothing, mDirPtr, 0, Nothing, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mDirPtr)
        Return retval
    End Function

    ''' <summary>
    ''' Same directory change without a ClientId.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim mDirPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, mDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(mDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim retval As Int16 = lybtrcom.Func.BTRCALL(17, Nothing, Nothing, Nothing, mDirPtr, 0, Nothing)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mDirPtr)
        Return retval
    End Function

    ''' <summary>
    ''' Operation code 18 with Disk_Drive_nr in the key-number slot and a 255-byte result buffer. On
    ''' success PtrToStringAnsi reads up to the first zero byte and stores the text in pvDirectory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim mDirPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim retval As Int16 = lybtrcom.Func.BTRCALLID(18, Nothing, Nothing, Nothing, mDirPtr, pbKBL, Disk_Drive_nr, ClientId)
        If (retval = 0) Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(mDirPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mDirPtr)
        Return retval
    End Function

    ''' <summary>
    ''' Directory query through BTRCALL; pvDirectory is updated only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim mDirPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim retval As Int16 = lybtrcom.Func.BTRCALL(18, Nothing, Nothing, Nothing, mDirPtr, pbKBL, Disk_Drive_nr)
        If (retval = 0) Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(mDirPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(mDirPtr)
        Return retval
    End Function

    ''' <summary>
    ''' Operation code 22 with a 4-byte data length. Position must point to caller-owned memory of
    ''' at least 4 bytes, which receives the result and can later be passed to btrGetDirectRecord or
    ''' btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim pLen1 As Int16 = 4
        Return lybtrcom.Func.BTRCALLID(22, pvPB, Position, pLen1, Nothing, Nothing, Nothing, ClientId)
    End Function

    ''' <summary>
    ''' Position query without a ClientId, with the same 4-byte buffer rule.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Dim pLen1 As Int16 = 4
        Return lybtrcom.Func.BTRCALL(22, pvPB, Position, pLen1, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Unlocked direct read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked direct read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4-byte value at Position into the first 4 bytes of the data buffer, then sends
    ''' base code 23 plus the lock value. On success the engine's record overwrites the buffer and
    ''' is unpacked. KBtoVar is not called, so Keys keeps its old contents.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pDtaBufPtr1, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 23, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pbKBL, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Direct read through BTRCALL with the same 4-byte position copy.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pDtaBufPtr1, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 23, pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pbKBL, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked forward step with a ClientId.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked forward step without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 24 plus the lock value, with no key buffer, length or key number. It moves through
    ''' records without any key, so only pvFields changes and Keys is left as it was.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 24, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Forward step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 24, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Operation code 27. A zero Position sends data length 0, and any other pointer sends 4 bytes
    ''' from it. The key slot is IntPtr.Zero with length 0, and UnlockKey selects which locks are
    ''' released.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim pOwnerSpecLen As Int16
        If (Position = Nothing OrElse Position = System.IntPtr.Zero) Then
            pOwnerSpecLen = 0
        Else
            pOwnerSpecLen = 4
        End If
        Return lybtrcom.Func.BTRCALLID(27, pvPB, Position, pOwnerSpecLen, System.IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function

    ''' <summary>
    ''' Same unlock without a ClientId.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim pOwnerSpecLen As Int16
        If (Position = Nothing OrElse Position = System.IntPtr.Zero) Then
            pOwnerSpecLen = 0
        Else
            pOwnerSpecLen = 4
        End If
        Return lybtrcom.Func.BTRCALL(27, pvPB, Position, pOwnerSpecLen, System.IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation code 30 with only the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Return lybtrcom.Func.BTRCALLID(30, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing, ClientId)
    End Function

    ''' <summary>
    ''' Same owner clearing without a ClientId.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Int16
        Return lybtrcom.Func.BTRCALL(30, pvPB, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Unlocked first-step with a ClientId.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked first-step without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 33 plus the lock value. No key buffer is used, so the record comes back without a
    ''' key, and only pvFields is updated.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 33, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' First-step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 33, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked last-step with a ClientId.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked last-step without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 34 plus the lock value. Only pvFields changes, and only on status 0.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)

        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 34, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Last-step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)

        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 34, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked backward step with a ClientId.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked backward step without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Base code 35 plus the lock value, with the same key-free handling as the other step
    ''' operations.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(Lock_Bias + 35, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Backward step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(Lock_Bias + 35, pvPB, pDtaBufPtr1, pDtaBufLen1, Nothing, Nothing, Nothing)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Packs every FieldsClass in Fields_ext into one buffer through VartoDB_ext and sends it with
    ''' operation code 40. It then stores the Int16 at offset 0 of the returned buffer as
    ''' AmountInserted. Fields_ext must be assigned first, because its Length is read here.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPosBlock As IntPtr
        ' Allows 257 bytes per record, two more than the 255-byte layout, plus 2 at the start.
        ' Three records need 773 bytes. At 128 records the size is 32898, above Int16's limit of
        ' 32767, so a batch must stay at 127 records or fewer.
        Dim pPosBlockLen1 As Int16 = ((257 * pvFieldsExtr.Length) + 2)
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pPosBlockLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPosBlock)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(40, pvPB, pPosBlock, pPosBlockLen1, pKeybufPtr1, pbKBL, Key_nr, ClientId)
        ' As with single inserts, the returned key is read only for a key number of 0 or more and
        ' a status of 0.
        If (Key_nr >= 0) Then
            If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
        End If
        ' Read whatever the status, so after a failure AmountInserted reflects the buffer's first
        ' two bytes as the call left them.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPosBlock, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        Return pOut
    End Function

    ''' <summary>
    ''' Extended insert through BTRCALL, with the same size limit and the same unconditional
    ''' AmountInserted read.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pPosBlock As IntPtr
        Dim pPosBlockLen1 As Int16 = ((257 * pvFieldsExtr.Length) + 2)
        pPosBlock = System.Runtime.InteropServices.Marshal.AllocHGlobal(pPosBlockLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPosBlock)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(40, pvPB, pPosBlock, pPosBlockLen1, pKeybufPtr1, pbKBL, Key_nr)
        If (Key_nr >= 0) Then
            If (pOut = 0) Then KBtoVar(pKeybufPtr1, Key_nr)
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPosBlock, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPosBlock)
        Return pOut
    End Function

    ''' <summary>
    ''' Unlocked percentage read with a ClientId.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked percentage read without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 into the first two bytes of the data buffer, then sends base
    ''' code 44 plus the lock value under Key_nr. On success the record returned in that buffer
    ''' replaces pvFields, and Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pDtaBufPtr1, 0, Percentage)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID((Lock_Bias + 44), pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pbKBL, Key_nr, ClientId)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Percentage read through BTRCALL with the same two-byte prefix.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDtaBufLen1 As Int16 = 255
        Dim pDtaBufPtr1 As IntPtr
        pDtaBufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDtaBufLen1)
        Dim pKeybufPtr1 As IntPtr
        pKeybufPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pDtaBufPtr1, 0, Percentage)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL((Lock_Bias + 44), pvPB, pDtaBufPtr1, pDtaBufLen1, pKeybufPtr1, pbKBL, Key_nr)
        If (pOut = 0) Then
            DBtoStruct(pDtaBufPtr1, pDtaBufLen1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDtaBufPtr1)
        Return pOut
    End Function

    ''' <summary>
    ''' Fills the key buffer through VartoKB and sends operation code 45 with a 4-byte data buffer.
    ''' On success it copies the Int16 at offset 0 into the ByRef Percentage. A non-zero status
    ''' leaves the caller's value unchanged.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pDataBufPtr As IntPtr
        Dim pDataBufLen1 As Int16 = 4
        pDataBufPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataBufLen1)
        Dim pKeybufPtr As IntPtr
        pKeybufPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr, Key_nr)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALLID(45, pvPB, pDataBufPtr, pDataBufLen1, pKeybufPtr, pbKBL, Key_nr, ClientId)
        If (pOut = 0) Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDataBufPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDataBufPtr)
        Return pOut
    End Function

    ''' <summary>
    ''' Percentage lookup through BTRCALL. Percentage is written only when the status is 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pDataBufPtr As IntPtr
        Dim pDataBufLen1 As Int16 = 4
        pDataBufPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pDataBufLen1)
        Dim pKeybufPtr As IntPtr
        pKeybufPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeybufPtr, Key_nr)
        Dim pOut As Int16 = lybtrcom.Func.BTRCALL(45, pvPB, pDataBufPtr, pDataBufLen1, pKeybufPtr, pbKBL, Key_nr)
        If (pOut = 0) Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pDataBufPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeybufPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDataBufPtr)
        Return pOut
    End Function

End Class
