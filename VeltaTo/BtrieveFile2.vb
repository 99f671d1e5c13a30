' Wraps one Btrieve file of fixed 800-byte records. Each operation that carries data allocates
' unmanaged data and key buffers, calls BTRCALL (or BTRCALLID when a client id is given), frees
' the buffers and returns the engine status as a Short. Inserts and updates go through StructtoDB,
' which moves the strings in Fields into FieldsClass_priv and then into the data buffer; every
' successful read goes back through DBtoStruct into that same Fields object. The 128-byte array
' pvPB is passed to every call except the two directory calls, so btrOpen must come before any
' record call on the same instance and btrClose ends that sequence. Key-based reads seed the key
' buffer with VartoKB and, on status 0, pass it to KBtoVar; step, direct and percentage reads
' leave Keys alone.
Imports System.ComponentModel
Imports LYBTRCOM
Imports LYBTRCOM.Func
Imports LYBTRCOM.Translate

Partial Public Class BtrieveFile2
    '------------------------------------------------------------------------------------------------------------
    '   X64 buffer
    '------------------------------------------------------------------------------------------------------------
    Private pvPB As Byte() = New Byte(127) {}
    ''' <summary>
    ''' Size of every key buffer this class allocates, and the key length sent with it, whatever the
    ''' key number. A caller-supplied KeyBuffer in the ByRef overloads must therefore hold at least
    ''' 255 bytes.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New System.Text.StringBuilder
    '------------------------------------------------------------------------------------------------------------
    '   X64 pointers 
    '------------------------------------------------------------------------------------------------------------
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    '------------------------------------------------------------------------------------------------------------
    '   Private variables
    '------------------------------------------------------------------------------------------------------------
    Private pvaBt As Byte() = New Byte(127) {}
    Private pva16 As UInt16() = New UInt16(0) {}
    Private pva32 As UInt32() = New UInt32(0) {}
    Private pva64 As UInt64() = New UInt64(0) {}
    Private pvaSng As Single() = New Single(0) {}
    Private pvaDbl As Double() = New Double(0) {}
    ''' <summary>
    ''' Full path sent by btrOpen. The String constructors keep only its file name and move it under
    ''' the given directory, while the DataPath property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasseuser\psql\kafalwsql.mkd"
    ''' <summary>
    ''' Shared by the directory calls: btrSetDirectory sends this text, and a successful
    ''' btrGetDirectory overwrites it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent with btrOpen; an empty or whitespace-only value means no owner buffer is
    ''' sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' KeysStruct is a class, so the Keys getter hands out this very object and changes made
    ''' through it persist on the instance.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Read by DBtoStruct on each successful read. When False, strings keep their full marshalled
    ''' width: 4 characters for the key, 128 for most fields and 21 for the filler.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' One FieldsClass instance both receives each record read and supplies each record inserted or
    ''' updated. The fld* properties of this class pass straight through to it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its Length sizes that call's data buffer, so the array must
    ''' be set before the call or reading Length throws NullReferenceException.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Staging copy used for marshalling. DBtoStruct and StructtoDB both overwrite it, so it holds
    ''' whichever record last moved in either direction.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Written only by btrInsertExtended, which stores AmountInserted here after each call whatever
    ''' the status.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled by btrGetStat only on status 0; a failed call leaves the earlier values in place.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Keeps the built-in data path and leaves strings untrimmed.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Picked when a Boolean is passed; passing a String picks the path constructor instead, so the
    ''' path stays the built-in one here.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String)
        ' Keeps the built-in file name and swaps its directory, so DataPath should be a folder,
        ' not a file. An empty DataPath leaves just the bare file name with no directory.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        ' Same path rule as the String-only constructor, then the trimming choice is stored.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    '   Property interfaces
    '-----------------------------------------------------------------------------------------------------
    Public Property fldfalwkey() As String
        Get
            ' The fld* properties here read and write the current Fields object, so assigning a
            ' new FieldsClass to Fields redirects all of them. The change check and
            ' PropertyChanged event come from FieldsClass. The key field is 4 characters wide in
            ' the record.
            Return pvFields.fldfalwkey
        End Get
        Set(value As String)
            ' A Nothing value is stored only when the current text is non-empty (see the
            ' FieldsClass setter). A stored Nothing makes the next insert or update throw in
            ' StructtoDB.
            pvFields.fldfalwkey = value
        End Set
    End Property

    Public Property fldfalwho() As String
        Get
            ' The record holds 128 characters here; StructtoDB pads shorter text with spaces but
            ' does not shorten longer text.
            Return pvFields.fldfalwho
        End Get
        Set(value As String)
            pvFields.fldfalwho = value
        End Set
    End Property

    Public Property fldfalwchip() As String
        Get
            ' Same 128-character width rules as fldfalwho.
            Return pvFields.fldfalwchip
        End Get
        Set(value As String)
            pvFields.fldfalwchip = value
        End Set
    End Property

    Public Property fldfalwfibu() As String
        Get
            ' Same 128-character width rules as fldfalwho.
            Return pvFields.fldfalwfibu
        End Get
        Set(value As String)
            pvFields.fldfalwfibu = value
        End Set
    End Property

    Public Property fldfalwfilebdabr() As String
        Get
            ' Same 128-character width rules as fldfalwho.
            Return pvFields.fldfalwfilebdabr
        End Get
        Set(value As String)
            pvFields.fldfalwfilebdabr = value
        End Set
    End Property

    Public Property fldfalwekarte() As String
        Get
            ' Same 128-character width rules as fldfalwho.
            Return pvFields.fldfalwekarte
        End Get
        Set(value As String)
            pvFields.fldfalwekarte = value
        End Set
    End Property

    Public Property fldfalwmarketing() As String
        Get
            ' Same 128-character width rules as fldfalwho.
            Return pvFields.fldfalwmarketing
        End Get
        Set(value As String)
            pvFields.fldfalwmarketing = value
        End Set
    End Property

    Public Property fldfiller1() As String
        Get
            ' The filler is 21 characters wide, the last field in the record, running from byte
            ' 779 to 799.
            Return pvFields.fldfiller1
        End Get
        Set(value As String)
            pvFields.fldfiller1 = value
        End Set
    End Property

    Public Property DataPath() As String
        Get
            ' btrOpen reads this when it is called, so a change here affects only the next open.
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            ' Replaces the whole path, file name included, unlike the path constructors.
            pvDataPath = value
        End Set
    End Property
    Public Property Owner() As String
        Get
            ' Sent untrimmed, but only when it has non-whitespace text.
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    Public Property Directory() As String
        Get
            ' After a successful btrGetDirectory this holds the engine's answer rather than the
            ' last value set here.
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    Public Property Keys() As KeysStruct
        Get
            ' Returns the live object, not a copy.
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Public Property TrimStrings() As Boolean
        Get
            ' Affects only later reads; values already in Fields keep the width they were read
            ' with.
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    Public Property Fields() As FieldsClass
        Get
            ' Returns the live object that reads overwrite, so a caller holding it sees each new
            ' record and its PropertyChanged events.
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            ' After replacement, reads fill the new object and writes take from it; the old object
            ' stops changing.
            pvFields = value
        End Set
    End Property
    Public Property Fields_ext() As FieldsClass()
        Get
            ' The array reference is kept as given, so element changes made after setting it are
            ' what btrInsertExtended sends.
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            ' Only btrInsertExtended updates this.
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            ' Only btrGetStat updates this, and only its RecordLength, PageSize, NrOfIndexes,
            ' FileVersion and RecordCount fields.
            Return pvStatInfo
        End Get
    End Property
    '--------------------------------------------------------------------------------------------------
    ' Copy the record from DATA Block to structure
    '--------------------------------------------------------------------------------------------------
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure reads the 800-byte packed layout. Because of CharSet.Ansi, each byte of a
        ' Char array becomes one character through the ANSI code page. The nullable bytes are read
        ' into the staging copy but never reach Fields.
        pvFieldsIntern = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(
                                    pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' Trim removes white space at both ends, so leading spaces are lost as well as padding.
        ' NUL characters are not white space and stay in the string.
        If Me.pvTrimStrings Then
            pvFields.fldfalwkey = (New String(pvFieldsIntern.KeyCode)).Trim
        Else : pvFields.fldfalwkey = New String(pvFieldsIntern.KeyCode)
        End If
        ' Each field follows the same pattern. Assigning through FieldsClass raises
        ' PropertyChanged only when the text differs from the previous record's, so an unchanged
        ' field stays silent.
        If Me.pvTrimStrings Then
            pvFields.fldfalwho = (New String(pvFieldsIntern.Who)).Trim
        Else : pvFields.fldfalwho = New String(pvFieldsIntern.Who)
        End If
        If Me.pvTrimStrings Then
            pvFields.fldfalwchip = (New String(pvFieldsIntern.Chip)).Trim
        Else : pvFields.fldfalwchip = New String(pvFieldsIntern.Chip)
        End If
        If Me.pvTrimStrings Then
            pvFields.fldfalwfibu = (New String(pvFieldsIntern.Fibu)).Trim
        Else : pvFields.fldfalwfibu = New String(pvFieldsIntern.Fibu)
        End If
        If Me.pvTrimStrings Then
            pvFields.fldfalwfilebdabr = (New String(pvFieldsIntern.FileBdaBr)).Trim
        Else : pvFields.fldfalwfilebdabr = New String(pvFieldsIntern.FileBdaBr)
        End If
        If Me.pvTrimStrings Then
            pvFields.fldfalwekarte = (New String(pvFieldsIntern.Ekarte)).Trim
        Else : pvFields.fldfalwekarte = New String(pvFieldsIntern.Ekarte)
        End If
        If Me.pvTrimStrings Then
            ' Untrimmed, each of these fields is exactly 128 characters, the SizeConst of its
            ' array.
            pvFields.fldfalwmarketing = (New String(pvFieldsIntern.Marketing)).Trim
        Else : pvFields.fldfalwmarketing = New String(pvFieldsIntern.Marketing)
        End If
        If Me.pvTrimStrings Then
            ' Untrimmed, the filler is 21 characters, ending at byte 799 of the record.
            pvFields.fldfiller1 = (New String(pvFieldsIntern.Filler1Bytes)).Trim
        Else : pvFields.fldfiller1 = New String(pvFieldsIntern.Filler1Bytes)
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------
    ' Copy the record from structure to DATA Block
    '--------------------------------------------------------------------------------------------------
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        ' Pads with spaces to the field width; for example, key "AB" becomes "AB" followed by two
        ' spaces. PadRight never shortens, so a longer value is passed on as it is.
        pvFieldsIntern.KeyCode = pvFields.fldfalwkey.PadRight(4).ToCharArray
        ' Each byte in front of a field is set to 0 on every write, whatever value the last read
        ' brought into the staging copy.
        pvFieldsIntern.z_004_falwho_nullable = 0
        ' A Nothing field value throws NullReferenceException at PadRight, before anything is
        ' written to the buffer. With TrimStrings on, a read-then-write loses any leading spaces
        ' Trim removed, while trailing padding comes back as spaces.
        pvFieldsIntern.Who = pvFields.fldfalwho.PadRight(128).ToCharArray
        pvFieldsIntern.z_133_falwchip_nullable = 0
        pvFieldsIntern.Chip = pvFields.fldfalwchip.PadRight(128).ToCharArray
        pvFieldsIntern.z_262_falwfibu_nullable = 0
        pvFieldsIntern.Fibu = pvFields.fldfalwfibu.PadRight(128).ToCharArray
        pvFieldsIntern.z_391_falwfilebdabr_nullable = 0
        pvFieldsIntern.FileBdaBr = pvFields.fldfalwfilebdabr.PadRight(128).ToCharArray
        pvFieldsIntern.z_520_falwekarte_nullable = 0
        pvFieldsIntern.Ekarte = pvFields.fldfalwekarte.PadRight(128).ToCharArray
        pvFieldsIntern.z_649_falwmarketing_nullable = 0
        pvFieldsIntern.Marketing = pvFields.fldfalwmarketing.PadRight(128).ToCharArray
        pvFieldsIntern.z_778_filler1_nullable = 0
        ' The filler is padded to 21 characters, matching its SizeConst.
        pvFieldsIntern.Filler1Bytes = pvFields.fldfiller1.PadRight(21).ToCharArray
        ' Copies the whole 800-byte layout into the caller's block, so that block must be at least
        ' 800 bytes; each caller here allocates exactly 800.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    '=========================================================================================================
    '   Table Open and Close -Functions Btrieve
    '=========================================================================================================
#Region "Standard Open/Close"
    ''' <summary>
    ''' Opens the file at DataPath. It builds ANSI, zero-terminated copies of the path and, when
    ''' set, the owner name in unmanaged memory, calls operation 0 and frees both blocks before
    ''' returning the status. pvPB given here is the same block every later call on this instance
    ''' receives.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short
        ' One extra character is appended so that the byte count of pldrive + 1 leaves room for
        ' the terminator written below.
        Dim pldrive As String = Me.pvDataPath & Cmmn_GetChar(32)
        Dim pPath As IntPtr
        ' pLen is a Short, so a path of 32767 bytes or more makes this conversion throw
        ' OverflowException before anything is allocated.
        Dim pLen As Short = CType(Text.Encoding.Default.GetByteCount(pldrive) + 1, Short)
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short

        ' For a path of 20 encoded bytes and a one-byte appended character, pldrive is 21 bytes
        ' and pLen is 22.
        pPath = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pLen, Integer))
        ' A whitespace-only owner counts as none: zero pointer and length 0.
        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            ' For owner "abc", pOwnerLen is 4: three bytes go to offsets 0 to 2 and a 0 goes to
            ' offset 3.
            pOwnerLen = CType(Me.pvOwnerName.Length + 1, Short)
            pOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pOwnerLen, Integer))
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, CType(pOwnerLen - 1, Integer))
            Cmmn_WriteByte(pOwner, CType(pOwnerLen - 1, Integer), 0S)
        End If
        ' Copies pLen - 1 bytes, which is the full encoding of pldrive; the last allocated byte is
        ' not written.
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pldrive), 0, pPath, CType(pLen - 1, Integer))
        ' The 0 at offset pLen - 2 overwrites the appended character, so the path ends right after
        ' DataPath. In the 22-byte example, the copy fills offsets 0 to 20 and offset 20 becomes
        ' the terminator.
        Cmmn_WriteByte(pPath, CType(pLen - 2, Integer), 0S)
        ' The owner goes in the data-buffer slot and the path in the key-buffer slot. Mode is sent
        ' as the key number, so Read_Only sends -2 and Exclusive sends -4.
        Dim pstat As Short = BTRCALLID(0S, pvPB, pOwner, pOwnerLen, pPath, 255S, Mode, ClientId)
        ' Freed only when allocated, matching the branch above.
        If pOwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPath)
        Return pstat
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL with no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pldrive As String = Me.pvDataPath & Cmmn_GetChar(32)
        Dim pPath As IntPtr
        Dim pLen As Short = CType(Text.Encoding.Default.GetByteCount(pldrive) + 1, Short)
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short

        pPath = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pLen, Integer))
        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            pOwnerLen = CType(Me.pvOwnerName.Length + 1, Short)
            pOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pOwnerLen, Integer))
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, CType(pOwnerLen - 1, Integer))
            Cmmn_WriteByte(pOwner, CType(pOwnerLen - 1, Integer), 0S)
        End If
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pldrive), 0, pPath, CType(pLen - 1, Integer))
        Cmmn_WriteByte(pPath, CType(pLen - 2, Integer), 0S)
        ' Argument layout matches the client-id overload: owner as data, path as key, Mode as key
        ' number.
        Dim pstat As Short = BTRCALL(0S, pvPB, pOwner, pOwnerLen, pPath, 255S, Mode)
        If pOwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPath)
        Return pstat
    End Function
#End Region
#Region "Standard Btrieve Calls"
    '------------------ Close
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        ' Carries no data or key buffer; only the position block and operation code 1 matter.
        Dim pstat As Short = BTRCALLID(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
        Return pstat
    End Function
    Public Overridable Function btrClose() As Short
        Dim pstat As Short = BTRCALL(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
        Return pstat
    End Function
    '------------------ Insert
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' The data length is the full record size, matching the Size of 800 on FieldsClass_priv.
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        ' Nothing is written to the key buffer before the call; it only receives a key back.
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Try/Finally frees both blocks even when StructtoDB throws, for example on a Nothing
        ' field.
        Try
            StructtoDB(pPtr1)
            Dim pstat As Short = BTRCALLID(2S, pvPB, pPtr1, pDBL, pKBP, pbKBL, Key_nr, ClientId)
            ' Key numbers below 0, such as NoCurrencyChange (-1), skip KBtoVar, and so does any
            ' nonzero status.
            If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
                Me.KBtoVar(pKBP, CType(Key_nr, Short))
            End If
            Return pstat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
            Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try
    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pDBL As Short = CType(800, Short)
        ' Same 800-byte record and 255-byte key buffer as the client-id overload.
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            StructtoDB(pPtr1)
            Dim pstat As Short = BTRCALL(2S, pvPB, pPtr1, pDBL, pKBP, pbKBL, Key_nr)
            If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
                Me.KBtoVar(pKBP, CType(Key_nr, Short))
            End If
            Return pstat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
            Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try
    End Function
    '------------------ Update
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            ' Sends the whole record from Fields, so any field not set since the last read goes
            ' back exactly as that read left it, re-padded to width.
            StructtoDB(pPtr1)
            Dim pstat As Short = BTRCALLID(3S, pvPB, pPtr1, pDBL, pKBP, pbKBL, Key_nr, ClientId)
            ' Keys is refreshed only for a key number of 0 or more after status 0, as in
            ' btrInsert.
            If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
                Me.KBtoVar(pKBP, CType(Key_nr, Short))
            End If
            Return pstat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
            Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Try
            StructtoDB(pPtr1)
            ' Operation code 3 with the same buffers as btrInsert.
            Dim pstat As Short = BTRCALL(3S, pvPB, pPtr1, pDBL, pKBP, pbKBL, Key_nr)
            If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
                Me.KBtoVar(pKBP, CType(Key_nr, Short))
            End If
            Return pstat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
            Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try
    End Function
    '------------------ Delete
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        ' Sends only the position block, so it acts on whichever record the previous calls on this
        ' instance left current.
        Dim pstat As Short = BTRCALLID(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
        Return pstat
    End Function
    Public Overridable Function btrDelete() As Short
        Dim pstat As Short = BTRCALL(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
        Return pstat
    End Function
    '------------------ GetEqual
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' Forwards with NoRecordLock (0), so the operation code stays 5.
        Return Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Key-based read with an optional lock: Lock_Bias is added to the base code. For example, 5 +
    ''' 100 = 105 for Single_Wait_Record_Lock and 5 + 400 = 405 for Multiple_No_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' VartoKB seeds the key buffer for this key number before the call.
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALLID(CType(5S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        ' Fields and the key are refreshed only on status 0; otherwise both keep the previous
        ' record's values.
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Same seeding and refresh as the client-id overload, through BTRCALL.
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALL(CType(5S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetNext
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        ' A fresh key buffer is allocated on each call and seeded by VartoKB, so the key carried
        ' into this step is whatever VartoKB writes, not a buffer kept from the last call.
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' The base code is 6, so Single_No_Wait_Record_Lock gives 6 + 200 = 206.
        Dim pstat As Short = BTRCALLID(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' Same computation through BTRCALL: 6 plus the lock bias.
        Dim pstat As Short = BTRCALL(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. If IntPtr.Zero is passed, a 255-byte block
    ''' is allocated, seeded and returned through KeyBuffer; later calls pass that pointer and the
    ''' key the engine left there is used without reseeding. The caller owns the block and must free
    ''' it with FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            pstat = BTRCALLID(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            ' KBtoVar is not called in this overload, so Keys does not follow the key held in
            ' KeyBuffer.
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        Else
            ' A non-zero KeyBuffer is sent with length pbKBL (255), so it must point to at least
            ' that many bytes.
            pstat = BTRCALLID(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' Allocation and seeding happen only on the first call with a zero pointer; the ByRef
            ' parameter then carries the block back to the caller.
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            pstat = BTRCALL(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        Else
            pstat = BTRCALL(CType(6S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        End If
        ' Only the data buffer is freed here; KeyBuffer stays allocated for the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                           ByVal ClientId As Byte()) As Short
        ' Passes KeyBuffer on by reference, so an allocation made by the overload it calls reaches
        ' this method's caller.
        Return Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    '------------------ GetPrevious
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        ' Mirror of btrGetNext with base code 7; for example, Multiple_Wait_Record_Lock gives 7 +
        ' 300 = 307.
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' Seeded from VartoKB like GetNext, and Keys is refreshed through KBtoVar only after
        ' status 0.
        Dim pstat As Short = BTRCALLID(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALL(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same caller-owned key buffer scheme as the ByRef btrGetNext: a zero pointer is replaced by a
    ''' new 255-byte block the caller must free, and Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            pstat = BTRCALLID(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        Else
            ' Uses the key already in KeyBuffer, with no reseeding from VartoKB.
            pstat = BTRCALLID(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            pstat = BTRCALL(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        Else
            pstat = BTRCALL(CType(7S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If pstat = 0S Then
                Me.DBtoStruct(pPtr1, pDBL)
            End If
        End If
        ' Only the data buffer is freed; KeyBuffer belongs to the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr,
                                               ByVal ClientId As Byte()) As Short
        Return Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    '------------------ GetGreater
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 8 plus the lock bias. The key buffer is seeded before the call and, on success,
    ''' holds the key of the record found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' With NoRecordLock the code sent is exactly 8.
        Dim pstat As Short = BTRCALLID(CType(8S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' Same as the client-id overload through BTRCALL.
        Dim pstat As Short = BTRCALL(CType(8S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetGreaterOrEqual
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 9 plus the lock bias, with the same seed-then-refresh pattern as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' With Single_Wait_Record_Lock the code sent is 9 + 100 = 109.
        Dim pstat As Short = BTRCALLID(CType(9S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALL(CType(9S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetLessThan
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 10 plus the lock bias, seeded and refreshed like the other key comparisons.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' With Single_No_Wait_Record_Lock the code sent is 10 + 200 = 210.
        Dim pstat As Short = BTRCALLID(CType(10S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALL(CType(10S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetLessThanOrEqual
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 11 plus the lock bias; for example, Multiple_No_Wait_Record_Lock gives 11 + 400 =
    ''' 411.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' The key buffer comes from VartoKB, and Fields and Keys change only on status 0.
        Dim pstat As Short = BTRCALLID(CType(11S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        Dim pstat As Short = BTRCALL(CType(11S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetFirst
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 12 plus the lock bias. VartoKB is not called, so the key buffer goes in
    ''' uninitialized and only its returned contents are used, through KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' With NoRecordLock the code sent is exactly 12.
        Dim pstat As Short = BTRCALLID(CType(12S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim pstat As Short = BTRCALL(CType(12S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ GetLast
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base code 13 plus the lock bias. Like btrGetFirst, the key buffer is not seeded beforehand.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' With Single_Wait_Record_Lock the code sent is 13 + 100 = 113.
        Dim pstat As Short = BTRCALLID(CType(13S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim pstat As Short = BTRCALL(CType(13S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
#End Region
#Region "Btrieve Interfaces Needing Implementation"
    '------------------ Get Statistics
    Public Overridable Function btrGetStat() As Short
        ' Operation 15 with key number -1, and no client-id overload. On success, fixed offsets of
        ' the returned buffer are read: Int16 at 0 and 2, single bytes at 4 and 5, and Int32 at 6.
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim pstat As Short = BTRCALL(15S, pvPB, pPtr1, pDBL, pKBP, pbKBL, -1S)
        ' Each read is guarded by status 0, so on failure pvStatInfo keeps all its earlier values.
        If pstat = 0S Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pPtr1, 0)
        End If
        If pstat = 0S Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pPtr1, 2)
        End If
        If pstat = 0S Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pPtr1, 4)
        End If
        If pstat = 0S Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pPtr1, 5)
        End If
        If pstat = 0S Then
            ' The record count is a 32-bit value read from bytes 6 to 9.
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pPtr1, 6)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------ Set Directory
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        ' The extra byte holds the zero terminator written below.
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1, Integer))
        ' Copies the encoded directory without a terminator; the next line adds the 0 at offset
        ' byte-count. For "d:\x", 4 bytes are copied to offsets 0 to 3 and the 0 goes to offset 3
        ' + 1 = 4.
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pKBP, CType(Text.Encoding.Default.GetByteCount(Me.pvDirectory), Integer))
        Cmmn_WriteByte(pKBP, Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0S)
        ' Nothing is passed in place of the position block, so no open file is needed; the
        ' directory travels in the key-buffer slot with length 0.
        Dim pstat As Short = BTRCALLID(17S, Nothing, IntPtr.Zero, 0S, pKBP, 0S, 0S, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Return pstat
    End Function
    Public Overridable Function btrSetDirectory() As Short
        ' Same buffer sizing as the client-id overload: byte count plus one for the terminator.
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1, Integer))
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pKBP, CType(Text.Encoding.Default.GetByteCount(Me.pvDirectory), Integer))
        Cmmn_WriteByte(pKBP, Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0S)
        ' Goes through BTRCALL with no position block and no client id.
        Dim pstat As Short = BTRCALL(17S, Nothing, IntPtr.Zero, 0S, pKBP, 0S, 0S)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Return pstat
    End Function
    '------------------ Get Directory
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short
        ' The answer comes back in a 255-byte key buffer, and Disk_Drive_nr is sent as the key
        ' number.
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim pstat As Short = BTRCALLID(18S, Nothing, IntPtr.Zero, 0S, pKBP, Me.pbKBL, Disk_Drive_nr, ClientId)
        If pstat = 0S Then
            ' Reads an ANSI string up to the first zero byte and stores it in Directory, replacing
            ' what btrSetDirectory would send next.
            Me.pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pKBP)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Return pstat
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Dim pstat As Short = BTRCALL(18S, Nothing, IntPtr.Zero, 0S, pKBP, Me.pbKBL, Disk_Drive_nr)
        If pstat = 0S Then
            Me.pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pKBP)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Return pstat
    End Function
    '----------------- Get Position
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        ' Position must point to caller memory of at least 4 bytes; the engine writes the position
        ' there as a 4-byte data buffer. Pass the same pointer to btrGetDirectRecord later.
        Dim pstat As Short = BTRCALLID(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S, ClientId)
        Return pstat
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        ' Same 4-byte data-buffer contract as the client-id overload.
        Dim pstat As Short = BTRCALL(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S)
        Return pstat
    End Function
    '----------------- Get Direct Record
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr,
                                                   ByVal ClientId As Byte()) As Short
        Return Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Fetches the record at a position from btrGetPosition, with base code 23 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Copies the 4-byte position into the first bytes of the data buffer; on success the
        ' returned record overwrites it.
        Cmmn_WriteInt32(pPtr1, 0, Cmmn_ReadInt32(Position, 0))
        ' The key buffer receives the key, but Keys is not refreshed, though Key_nr picks the key
        ' path that becomes current for later Next and Previous calls.
        Dim pstat As Short = BTRCALLID(CType(23S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Position is read as an Int32, so it must point to at least 4 readable bytes.
        Cmmn_WriteInt32(pPtr1, 0, Cmmn_ReadInt32(Position, 0))
        ' As in the client-id overload, the key buffer is filled but Keys is left as it was.
        Dim pstat As Short = BTRCALL(CType(23S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '-------------------- Step Next
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        Return Me.btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return Me.btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias, with no key buffer and key number 0. Keys is untouched, and
    ''' only Fields changes on success.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALLID(CType(24S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S, ClientId)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        ' Same step call through BTRCALL.
        Dim pstat As Short = BTRCALL(CType(24S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '-------------------- Unlock
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        ' Nothing for an IntPtr is IntPtr.Zero, so both tests ask the same question: a zero
        ' pointer sends data length 0, any other pointer sends 4, matching the 4-byte position
        ' from btrGetPosition.
        Dim Pos_len As Short = CType(If(Position = Nothing OrElse Position = IntPtr.Zero, 0S, 4S), Short)
        ' The Unlock value goes as the key number: 0, -1 or -2.
        Dim pstat As Short = BTRCALLID(27S, pvPB, Position, Pos_len, IntPtr.Zero, 0S, CType(UnlockKey, Short), ClientId)
        Return pstat
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim Pos_len As Short = CType(If(Position = Nothing OrElse Position = IntPtr.Zero, 0S, 4S), Short)
        ' Same length rule and key number as the client-id overload.
        Dim pstat As Short = BTRCALL(27S, pvPB, Position, Pos_len, IntPtr.Zero, 0S, CType(UnlockKey, Short))
        Return pstat
    End Function
    '-------------------- Clear Owner
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        ' Operation 30, with only the position block sent.
        Dim pstat As Short = BTRCALLID(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
        Return pstat
    End Function
    Public Overridable Function btrClearOwner() As Short
        Dim pstat As Short = BTRCALL(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
        Return pstat
    End Function
    '-------------------- Step First
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short
        Return Me.btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return Me.btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias, with no key buffer, so Keys is not touched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALLID(CType(33S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S, ClientId)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        ' Same step call through BTRCALL.
        Dim pstat As Short = BTRCALL(CType(33S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '-------------------- Step Last
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        Return Me.btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return Me.btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias; only Fields changes on success.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALLID(CType(34S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S, ClientId)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALL(CType(34S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '-------------------- Step Previous
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        Return Me.btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Return Me.btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias; for example, Single_Wait_Record_Lock gives 35 + 100 = 135.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALLID(CType(35S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S, ClientId)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pstat As Short = BTRCALL(CType(35S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, IntPtr.Zero, 0S, 0S)
        If pstat = 0 Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------------------------------------------------------------------------------------------------
    '   Extended Insert 
    '------------------------------------------------------------------------------------------------------------
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' The buffer takes 802 bytes per record plus 2; for example, 3 records give 2408. From 41
        ' records on (802 * 41 + 2 = 32884), the conversion to Short throws OverflowException, and
        ' an empty array gives just 2.
        Dim pDBL As Short = CType(802 * Me.pvFieldsExtr.Length + 2, Short)
        Dim pPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pDBL, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' VartoDB_ext fills the buffer from the records in Fields_ext before the call.
        Me.VartoDB_ext(pPtr)
        Dim pstat As Short = BTRCALLID(40S, pvPB, pPtr, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        ' Read whatever the status: the Int16 at offset 0 of the returned buffer becomes
        ' AmountInserted.
        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
        Return pstat
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        ' Same sizing as the client-id overload, so the same 40-record limit applies.
        Dim pDBL As Short = CType(802 * Me.pvFieldsExtr.Length + 2, Short)
        Dim pPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(pDBL, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoDB_ext(pPtr)
        Dim pstat As Short = BTRCALL(40S, pvPB, pPtr, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If CType(Key_nr, Short) >= 0 AndAlso pstat = 0 Then
            Me.KBtoVar(pKBP, CType(Key_nr, Short))
        End If
        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
        Return pstat
    End Function

    '------------------------------------------------------------------------------------------------------------
    '   Get by %
    '------------------------------------------------------------------------------------------------------------
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        Return Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. The first two bytes of the data buffer carry Percentage
    ''' into the call and, on success, the record found overwrites them.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Percentage is written as an Int16 at offset 0 of the 800-byte buffer.
        Cmmn_WriteInt16(pPtr1, 0, Percentage)
        ' Keys is not refreshed here, even though a key buffer of pbKBL bytes is passed.
        Dim pstat As Short = BTRCALLID(CType(44S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short,
                                                   ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = CType(800, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(800S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        ' Same request layout as the client-id overload: Int16 percentage at offset 0.
        Cmmn_WriteInt16(pPtr1, 0, Percentage)
        Dim pstat As Short = BTRCALL(CType(44S + CType(Lock_Bias, Short), Short), pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Me.DBtoStruct(pPtr1, pDBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    '------------------------------------------------------------------------------------------------------------
    '  Find %
    '------------------------------------------------------------------------------------------------------------
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short
        ' Operation 45 seeds the key buffer from VartoKB and gets a 4-byte data buffer back. The
        ' Int16 at its offset 0 becomes Percentage on success; on failure the caller's Percentage
        ' is left as it was.
        Dim pDBL As Short = CType(4S, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(4S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' No lock bias is added, so the code is always 45.
        Dim pstat As Short = BTRCALLID(45, pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short), ClientId)
        If pstat = 0S Then
            Percentage = Cmmn_ReadInt16(pPtr1, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim pDBL As Short = CType(4S, Short)
        Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(4S, Integer))
        Dim pKBP As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CType(Me.pbKBL, Integer))
        Me.VartoKB(pKBP, CType(Key_nr, Short))
        ' Same 4-byte exchange as the client-id overload.
        Dim pstat As Short = BTRCALL(45, pvPB, pPtr1, pDBL, pKBP, pbKBL, CType(Key_nr, Short))
        If pstat = 0S Then
            Percentage = Cmmn_ReadInt16(pPtr1, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBP)
        Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        Return pstat
    End Function

#End Region
    '------------------------------------------------------------------------------------------------------------
    '   Define File-Layout
    '------------------------------------------------------------------------------------------------------------
#Region "Structures - Field/keys"
    ''' <summary>
    ''' Sent as the key number. The operations test for a value of 0 or more before calling KBtoVar,
    ''' so NoCurrencyChange (-1) always skips it.
    ''' </summary>
    Enum KeyName As Integer
        PrimaryKey = 0
        ''' <summary>
        ''' A negative key number skips KBtoVar in insert, update and insert-extended calls.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
    '-----------------------------------------------------------------------------------------------------
    '   structure for fields
    '-----------------------------------------------------------------------------------------------------
    <Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, _
                                          Pack:=1, Size:=800, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Friend Structure FieldsClass_priv
        ' Record Length is 800 bytes
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend KeyCode() As Char                     'falwkey
        ''' <summary>
        ''' The packed layout adds up to 800 bytes: key at 0 to 3, this byte at 4, Who at 5 to 132,
        ''' then a byte at 133, 262, 391, 520, 649 and 778 before each following field, and the
        ''' 21-character filler at 779 to 799. The number in each name is that byte's offset.
        ''' </summary>
        Friend z_004_falwho_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend Who() As Char                         'falwho
        Friend z_133_falwchip_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend Chip() As Char                        'falwchip
        Friend z_262_falwfibu_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend Fibu() As Char                        'falwfibu
        Friend z_391_falwfilebdabr_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend FileBdaBr() As Char                   'falwfilebdabr
        Friend z_520_falwekarte_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend Ekarte() As Char                      'falwekarte
        Friend z_649_falwmarketing_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Friend Marketing() As Char                   'falwmarketing
        Friend z_778_filler1_nullable As Byte
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=21)> _
        Friend Filler1Bytes() As Char                'filler1
        ''' <summary>
        ''' Called by every constructor on the staging copy.
        ''' </summary>
        Friend Sub initi()
        End Sub
    End Structure
    '-----------------------------------------------------------------------------------------------------
    '   class with properties for fields
    '-----------------------------------------------------------------------------------------------------
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Fields start as empty strings, so a record written before any read or assignment is all
        ''' spaces in its text fields.
        ''' </summary>
        Private fldfalwkey_priv As String = String.Empty            'falwkey
        Private fldfalwho_priv As String = String.Empty             'falwho
        Private fldfalwchip_priv As String = String.Empty           'falwchip
        Private fldfalwfibu_priv As String = String.Empty           'falwfibu
        Private fldfalwfilebdabr_priv As String = String.Empty      'falwfilebdabr
        Private fldfalwekarte_priv As String = String.Empty         'falwekarte
        Private fldfalwmarketing_priv As String = String.Empty      'falwmarketing
        Private fldfiller1_priv As String = String.Empty            'filler1

        Property fldfalwkey() As String
            Get
                Return (fldfalwkey_priv)
            End Get
            Set(ByVal value As String)
                ' VB's string <> treats Nothing and an empty string as equal, so assigning Nothing
                ' while the value is empty changes nothing and raises no event. Under the default
                ' Option Compare Binary, a change of letter case does count as a change.
                If fldfalwkey_priv <> value Then
                    fldfalwkey_priv = value
                    OnPropertyChanged("fldfalwkey")
                End If
            End Set
        End Property
        Property fldfalwho() As String
            Get
                Return (fldfalwho_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwho_priv <> value Then
                    fldfalwho_priv = value
                    OnPropertyChanged("fldfalwho")
                End If
            End Set
        End Property
        Property fldfalwchip() As String
            Get
                Return (fldfalwchip_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwchip_priv <> value Then
                    fldfalwchip_priv = value
                    OnPropertyChanged("fldfalwchip")
                End If
            End Set
        End Property
        Property fldfalwfibu() As String
            Get
                Return (fldfalwfibu_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwfibu_priv <> value Then
                    fldfalwfibu_priv = value
                    OnPropertyChanged("fldfalwfibu")
                End If
            End Set
        End Property
        Property fldfalwfilebdabr() As String
            Get
                Return (fldfalwfilebdabr_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwfilebdabr_priv <> value Then
                    fldfalwfilebdabr_priv = value
                    OnPropertyChanged("fldfalwfilebdabr")
                End If
            End Set
        End Property
        Property fldfalwekarte() As String
            Get
                Return (fldfalwekarte_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwekarte_priv <> value Then
                    fldfalwekarte_priv = value
                    OnPropertyChanged("fldfalwekarte")
                End If
            End Set
        End Property
        Property fldfalwmarketing() As String
            Get
                Return (fldfalwmarketing_priv)
            End Get
            Set(ByVal value As String)
                If fldfalwmarketing_priv <> value Then
                    fldfalwmarketing_priv = value
                    OnPropertyChanged("fldfalwmarketing")
                End If
            End Set
        End Property
        Property fldfiller1() As String
            Get
                Return (fldfiller1_priv)
            End Get
            Set(ByVal value As String)
                If fldfiller1_priv <> value Then
                    fldfiller1_priv = value
                    OnPropertyChanged("fldfiller1")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Raised once per changed property; DBtoStruct can raise up to eight of these for a single
        ''' record read.
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raised with Me as sender and the property name exactly as spelled in the setters.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region
    '------------------------------------------------------------------------------------------------------------
    '   key structure
    '------------------------------------------------------------------------------------------------------------
    Public Class KeysStruct
        ''' <summary>
        ''' Holds the text of the single key segment.
        ''' </summary>
        Public Class KeySegment
            Public Property sgm00_falwkey() As String = String.Empty
        End Class
        ''' <summary>
        ''' Created with an empty segment, so idx00_key0 is never Nothing unless a caller assigns
        ''' Nothing.
        ''' </summary>
        Private idx00_key0_priv As New KeySegment
        Public Property idx00_key0() As KeySegment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeySegment)
                idx00_key0_priv = value
            End Set
        End Property

    End Class
    '------------------------------------------------------------------------------------------------------------
    '   Btrieve Enumerations
    '------------------------------------------------------------------------------------------------------------
#Region "Enumerations"
    ''' <summary>
    ''' Passed to btrOpen as the key number; Normal is 0 and the other modes are negative.
    ''' </summary>
    Enum OpenModes As Integer
        Normal = 0S
        Accelerated = -1S
        Read_Only = -2S
        Verify = -3S
        Exclusive = -4S
        Single_Engine_File_Sharing = -32S
        Multi_Engine_File_Sharing = -64S
    End Enum
    ''' <summary>
    ''' Added to the base operation code of each read, so each lock choice shifts the code by a
    ''' whole hundred: 0, 100, 200, 300 or 400.
    ''' </summary>
    Enum RecordLocks As Integer
        NoRecordLock = 0S
        Single_Wait_Record_Lock = 100S
        Single_No_Wait_Record_Lock = 200S
        Multiple_Wait_Record_Lock = 300S
        Multiple_No_Wait_Record_Lock = 400S
    End Enum
    ''' <summary>
    ''' Passed to btrUnlock as the key number; the two negative values go with a zero or non-zero
    ''' Position as the caller chooses.
    ''' </summary>
    Enum Unlock As Integer
        SingleRecordLock = 0S
        OneRecordFromMultipleRecordLock = -1S
        AllMultipleRecordLocks = -2S
    End Enum
#End Region
End Class
