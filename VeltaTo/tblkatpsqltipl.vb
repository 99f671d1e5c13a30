' Wraps one record file of fixed 150-byte records in a class that moves data between a
' change-notifying FieldsClass and native buffers passed to the lybtrcom call functions. Every
' file operation allocates its buffers with Marshal.AllocHGlobal and passes an operation code, the
' shared array pvPB, a data buffer, a key buffer and a key number, then frees the buffers again.
' The returned Short is the engine status, and the code treats only 0 as success. Reads decode the
' data buffer through FieldsClass_priv into Fields and copy key 0 back into Keys, while writes go
' the other way through StructtoDB. btrOpen has to run before any call that uses pvPB, and each
' overload taking ClientId matches its partner except that it calls BTRCALLID with that id.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel

''' <summary>
''' Represents a record in the katpsqltipl file.
''' </summary>
Partial Public Class tblkatpsqltipl

    ''' <summary>
    ''' The same 128-element array goes to open, close and every record, position and lock call, and
    ''' is left out only by the directory calls. All those calls therefore act on whatever file was
    ''' last opened through this instance, and one instance stands for one open file at a time.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size of every key buffer that is allocated, and the key length passed with it: 255 bytes.
    ''' Only the first 4 bytes are ever written or read here, by VartoKB and KBtoVar.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

#Region "Storage arrays"

    Private pvaBt(20) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

#End Region

#Region "DataPath and Keylength"

    ''' <summary>
    ''' Default full path of the file. The constructors that take a folder keep only the file name
    ''' from it, so New("d:\data") yields d:\data\katpsqltipl.mkd.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katpsqltipl.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by btrGetDirectory when that call returns status 0.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Read only by btrOpen. An empty or whitespace-only value means no owner buffer is sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

#End Region

    ''' <summary>
    ''' Holds the one Int32 segment of key 0. Searches copy it into the key buffer before the call,
    ''' and successful calls overwrite it from the key buffer the engine returns.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct
    ''' <summary>
    ''' Affects reads only. DBtoStruct trims the three string fields when it is set, and writes
    ''' always send strings exactly as they stand in Fields.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The public record. Reads overwrite its values in place, so PropertyChanged fires only for
    ''' fields whose value differs, and inserts and updates read every value from it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is assigned. btrInsertExtended takes its Length to size the
    ''' data buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshaling mirror of the raw record. It keeps the last record read or written, and because
    ''' it is a structure, assigning the result of PtrToStructure replaces every field at once.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only AmountInserted is written here, by btrInsertExtended.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled by btrGetStat on status 0. On any other status it keeps the values from the previous
    ''' successful call.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Keeps the default path and leaves string trimming off.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        pvFieldsIntern.initi()

    End Sub
    ''' <summary>
    ''' Keeps the default path and sets only the trimming flag.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)

        MyBase.New()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub
    ''' <summary>
    ''' IO.Path.Combine joins the given folder with the default file name. A rooted file name would
    ''' replace the folder, but GetFileName never returns a rooted value, so the folder always
    ''' survives.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)

        MyBase.New()

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub
    ''' <summary>
    ''' Same path rule as the single-folder constructor, plus the trimming flag.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

        MyBase.New()

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Every record property from here on reads and writes the current Fields instance. After
    ''' Fields is replaced, they follow the new instance, and notifications come from whichever
    ''' instance is current.
    ''' </summary>
    Public Property fldid() As Int32
        Get
            Return pvFields.fldid
        End Get
        Set(ByVal value As Int32)
            pvFields.fldid = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in an 11-byte field, so a write keeps at most 10 characters, because the marshaled
    ''' field also holds a terminating zero.
    ''' </summary>
    Public Property fldbezeichnung() As String
        Get
            Return pvFields.fldbezeichnung
        End Get
        Set(ByVal value As String)
            pvFields.fldbezeichnung = value
        End Set
    End Property
    Public Property fldbuttonx() As Int32
        Get
            Return pvFields.fldbuttonx
        End Get
        Set(ByVal value As Int32)
            pvFields.fldbuttonx = value
        End Set
    End Property
    Public Property fldbuttony() As Int32
        Get
            Return pvFields.fldbuttony
        End Get
        Set(ByVal value As Int32)
            pvFields.fldbuttony = value
        End Set
    End Property
    Public Property fldsizew() As Int32
        Get
            Return pvFields.fldsizew
        End Get
        Set(ByVal value As Int32)
            pvFields.fldsizew = value
        End Set
    End Property
    Public Property fldsizeh() As Int32
        Get
            Return pvFields.fldsizeh
        End Get
        Set(ByVal value As Int32)
            pvFields.fldsizeh = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in a 21-byte field, so a write keeps at most 20 characters.
    ''' </summary>
    Public Property fldbuttontag() As String
        Get
            Return pvFields.fldbuttontag
        End Get
        Set(ByVal value As String)
            pvFields.fldbuttontag = value
        End Set
    End Property
    Public Property fldtischfarbe() As Int64
        Get
            Return pvFields.fldtischfarbe
        End Get
        Set(ByVal value As Int64)
            pvFields.fldtischfarbe = value
        End Set
    End Property
    ''' <summary>
    ''' One raw byte in the record. No range beyond 0 to 255 is enforced here.
    ''' </summary>
    Public Property fldtischrund() As Byte
        Get
            Return pvFields.fldtischrund
        End Get
        Set(ByVal value As Byte)
            pvFields.fldtischrund = value
        End Set
    End Property
    Public Property fldtischfarbe2() As Int64
        Get
            Return pvFields.fldtischfarbe2
        End Get
        Set(ByVal value As Int64)
            pvFields.fldtischfarbe2 = value
        End Set
    End Property
    Public Property fldtischbutton() As Byte
        Get
            Return pvFields.fldtischbutton
        End Get
        Set(ByVal value As Byte)
            pvFields.fldtischbutton = value
        End Set
    End Property
    Public Property fldraum() As Int32
        Get
            Return pvFields.fldraum
        End Get
        Set(ByVal value As Int32)
            pvFields.fldraum = value
        End Set
    End Property
    ''' <summary>
    ''' Marshaled as an 8-byte double that starts at byte 75 of the record.
    ''' </summary>
    Public Property FontSize() As Double
        Get
            Return pvFields.FontSize
        End Get
        Set(ByVal value As Double)
            pvFields.FontSize = value
        End Set
    End Property
    Public Property FontColor() As Int64
        Get
            Return pvFields.FontColor
        End Get
        Set(ByVal value As Int64)
            pvFields.FontColor = value
        End Set
    End Property
    ''' <summary>
    ''' Shares the 21-byte limit of the button tag field: at most 20 characters reach the file.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return pvFields.FontName
        End Get
        Set(ByVal value As String)
            pvFields.FontName = value
        End Set
    End Property
    Public Property fldsichtbar() As Byte
        Get
            Return pvFields.fldsichtbar
        End Get
        Set(ByVal value As Byte)
            pvFields.fldsichtbar = value
        End Set
    End Property
    Public Property fldtischkomma() As Byte
        Get
            Return pvFields.fldtischkomma
        End Get
        Set(ByVal value As Byte)
            pvFields.fldtischkomma = value
        End Set
    End Property
    ''' <summary>
    ''' Two-byte signed value, so the range is -32768 to 32767.
    ''' </summary>
    Public Property fldwinkel() As Int16
        Get
            Return pvFields.fldwinkel
        End Get
        Set(ByVal value As Int16)
            pvFields.fldwinkel = value
        End Set
    End Property
    Public Property fldtischnummer() As Int64
        Get
            Return pvFields.fldtischnummer
        End Get
        Set(ByVal value As Int64)
            pvFields.fldtischnummer = value
        End Set
    End Property
    Public Property fldpersonen() As Int64
        Get
            Return pvFields.fldpersonen
        End Get
        Set(ByVal value As Int64)
            pvFields.fldpersonen = value
        End Set
    End Property
    Public Property fldalternatetable() As Int64
        Get
            Return pvFields.fldalternatetable
        End Get
        Set(ByVal value As Int64)
            pvFields.fldalternatetable = value
        End Set
    End Property
    Public Property fldalternatetable2() As Int64
        Get
            Return pvFields.fldalternatetable2
        End Get
        Set(ByVal value As Int64)
            pvFields.fldalternatetable2 = value
        End Set
    End Property

    ''' <summary>
    ''' Only btrOpen reads this. Changing it while a file is open has no effect until the next open.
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
    ''' Sent on open as a zero-terminated buffer one byte longer than the name's character count.
    ''' The name is sent untrimmed unless it is all whitespace, in which case nothing is sent.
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
    ''' Carries the value between btrGetDirectory and btrSetDirectory. Neither call touches the open
    ''' file's path.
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
    ''' Returns the live instance, so setting Keys.idx00_Key0.SegmentId directly changes what the
    ''' next search sends.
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
    ''' A change applies from the next read on. Values already loaded into Fields keep their old
    ''' padding.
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
    ''' Replacing the instance moves all later reads and writes to the new object. Handlers attached
    ''' to the old instance stop receiving notifications.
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
    ''' Must be assigned before btrInsertExtended. Its Length sizes the data buffer, so Nothing
    ''' makes that call throw before any native call.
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
    ''' Only AmountInserted changes in this class, after each extended insert.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Reflects the last btrGetStat that returned status 0.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

#Region "Internal to External Copy Routines"

    ''' <summary>
    ''' Copies key 0's segment into the first 4 bytes of the key buffer. Any other key number,
    ''' including -1, leaves the buffer as allocated. For example, with SegmentId 42 the buffer
    ''' starts with the 4-byte Int32 42 before the search.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Int16)

        If pKey = 0 Then
            lybtrcom.Translate.Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_Key0.SegmentId)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of VartoKB: after a successful call, the first 4 bytes of the returned key buffer
    ''' become the new SegmentId. It does this for key 0 only.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)

        If pKey = 0 Then
            pvKeys.idx00_Key0.SegmentId = lybtrcom.Translate.Cmmn_ReadInt32(pPtr4, 0)
        End If

    End Sub

    ''' <summary>
    ''' Copies the raw 150 bytes into pvFieldsIntern in one PtrToStructure step, then assigns each
    ''' field to Fields. Each assignment goes through a setter that raises PropertyChanged only on a
    ''' real change, so reading the same record twice raises no events the second time.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)

        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        pvFields.fldid = pvFieldsIntern._recordId
        ' Trimming applies only to the three string fields and removes padding at both ends.
        ' Nothing else is altered on the way in.
        pvFields.fldbezeichnung = If(pvTrimStrings, pvFieldsIntern._description.Trim, pvFieldsIntern._description)
        pvFields.fldbuttonx = pvFieldsIntern._buttonX
        pvFields.fldbuttony = pvFieldsIntern._buttonY
        pvFields.fldsizew = pvFieldsIntern._width
        pvFields.fldsizeh = pvFieldsIntern._height
        pvFields.fldbuttontag = If(pvTrimStrings, pvFieldsIntern._buttonTag.Trim, pvFieldsIntern._buttonTag)
        pvFields.fldtischfarbe = pvFieldsIntern._tableColor
        pvFields.fldtischrund = pvFieldsIntern._tableRound
        pvFields.fldtischfarbe2 = pvFieldsIntern._tableColor2
        pvFields.fldtischbutton = pvFieldsIntern._tableButton
        pvFields.fldraum = pvFieldsIntern._room
        pvFields.FontSize = pvFieldsIntern._fontSize
        pvFields.FontColor = pvFieldsIntern._fontColor
        pvFields.FontName = If(pvTrimStrings, pvFieldsIntern._fontName.Trim, pvFieldsIntern._fontName)
        pvFields.fldsichtbar = pvFieldsIntern._visible
        pvFields.fldtischkomma = pvFieldsIntern._tableDecimal
        pvFields.fldwinkel = pvFieldsIntern._angle
        pvFields.fldtischnummer = pvFieldsIntern._tableNumber
        pvFields.fldpersonen = pvFieldsIntern._persons
        pvFields.fldalternatetable = pvFieldsIntern._alternateTable
        pvFields.fldalternatetable2 = pvFieldsIntern._alternateTable2

    End Sub
    ''' <summary>
    ''' Overwrites every field of pvFieldsIntern from Fields, so nothing from an earlier read leaks
    ''' into the bytes written. The result is the full 150-byte image at pPtr2.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        pvFieldsIntern._recordId = pvFields.fldid
        pvFieldsIntern._description = pvFields.fldbezeichnung
        pvFieldsIntern._buttonX = pvFields.fldbuttonx
        pvFieldsIntern._buttonY = pvFields.fldbuttony
        pvFieldsIntern._width = pvFields.fldsizew
        pvFieldsIntern._height = pvFields.fldsizeh
        pvFieldsIntern._buttonTag = pvFields.fldbuttontag
        pvFieldsIntern._tableColor = pvFields.fldtischfarbe
        pvFieldsIntern._tableRound = pvFields.fldtischrund
        pvFieldsIntern._tableColor2 = pvFields.fldtischfarbe2
        pvFieldsIntern._tableButton = pvFields.fldtischbutton
        pvFieldsIntern._room = pvFields.fldraum
        ' The single bytes at offsets 74, 83 and 92 are always written as zero, whatever value was
        ' read for them.
        pvFieldsIntern.z_074_schriftgroesse_nullable = 0
        pvFieldsIntern._fontSize = pvFields.FontSize
        pvFieldsIntern.z_083_schriftfarbe_nullable = 0
        pvFieldsIntern._fontColor = pvFields.FontColor
        pvFieldsIntern.z_092_schriftart_nullable = 0
        pvFieldsIntern._fontName = pvFields.FontName
        pvFieldsIntern._visible = pvFields.fldsichtbar
        pvFieldsIntern._tableDecimal = pvFields.fldtischkomma
        pvFieldsIntern._angle = pvFields.fldwinkel
        pvFieldsIntern._tableNumber = pvFields.fldtischnummer
        pvFieldsIntern._persons = pvFields.fldpersonen
        pvFieldsIntern._alternateTable = pvFields.fldalternatetable
        pvFieldsIntern._alternateTable2 = pvFields.fldalternatetable2

        ' Writes exactly 150 bytes, the structure's declared size. Every caller allocates a buffer
        ' of that size before calling.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

#End Region

#Region "Btrv Section"

    ''' <summary>
    ''' Opens the file named by DataPath with operation 0, passing Mode as the key number, so
    ''' Read_Only sends -2. The path and the optional owner travel as zero-terminated native
    ''' buffers, and both are freed after the call whatever its status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short

        Dim ptrOwn As IntPtr
        Dim pownLen As Short
        Dim fs As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim ptrPath As IntPtr
        ' Example: a 10-byte path gives fs 11 bytes after the appended character, so pPathLen is
        ' 12.
        Dim pPathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(fs) + 1)

        ptrPath = Marshal.AllocHGlobal(pPathLen)
        ' Whitespace-only owners count as empty, so no owner buffer is sent and its length is 0.
        If pvOwnerName.Trim.Length = 0 Then
            pownLen = 0
            ptrOwn = IntPtr.Zero
        Else
            ' The owner bytes go to indexes 0 to n-1, and index n is set to zero, giving the
            ' engine a terminated string of length n+1.
            pownLen = CShort(pvOwnerName.Length + 1) : ptrOwn = Marshal.AllocHGlobal(pownLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ptrOwn, pownLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(ptrOwn, pownLen - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(fs), 0, ptrPath, pPathLen - 1)
        ' The zero lands on index pPathLen-2, the last byte of fs, which is where the appended
        ' character was copied. Continuing the example, bytes 0 to 10 are copied and byte 10 is
        ' then zeroed, so the engine reads the 10 path bytes followed by a zero.
        lybtrcom.Translate.Cmmn_WriteByte(ptrPath, pPathLen - 2, 0)

        btrOpen = lybtrcom.Func.BTRCALLID(0, pvPB, ptrOwn, pownLen, ptrPath, 255, CShort(Mode), ClientId)

        ' The owner buffer exists only when pownLen is above 0, so it is freed only in that case.
        If pownLen > 0 Then Marshal.FreeHGlobal(ptrOwn)
        Marshal.FreeHGlobal(ptrPath)

    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, but the call goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim ptrOwn As IntPtr
        Dim pownLen As Short
        Dim fs As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim ptrPath As IntPtr
        Dim pPathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(fs) + 1)

        ptrPath = Marshal.AllocHGlobal(pPathLen)
        If pvOwnerName.Trim.Length = 0 Then
            pownLen = 0
            ptrOwn = IntPtr.Zero
        Else
            pownLen = CShort(pvOwnerName.Length + 1) : ptrOwn = Marshal.AllocHGlobal(pownLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ptrOwn, pownLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(ptrOwn, pownLen - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(fs), 0, ptrPath, pPathLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(ptrPath, pPathLen - 2, 0)

        btrOpen = lybtrcom.Func.BTRCALL(0, pvPB, ptrOwn, pownLen, ptrPath, 255, CShort(Mode))

        If pownLen > 0 Then Marshal.FreeHGlobal(ptrOwn)
        Marshal.FreeHGlobal(ptrPath)

    End Function

    ''' <summary>
    ''' Operation 1 on the current position block, with no data or key buffer. Close once for each
    ''' successful open.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short

        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)

    End Function

    Public Overridable Function btrClose() As Short

        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, 0)

    End Function

#Region "Overridables"

    ''' <summary>
    ''' Operation 2 sends the whole record built from Fields. The Finally block frees both buffers
    ''' even if marshaling or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPtr1)

            btrInsert = lybtrcom.Func.BTRCALLID(2, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

            ' Not applies after the comparison, so the test means the status equals 0. A negative
            ' key number such as NoCurrencyChange skips reading the key back, leaving Keys
            ' untouched.
            If Key_nr >= 0 AndAlso Not btrInsert <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))

        Finally
            Marshal.FreeHGlobal(pPtr2)
            Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPtr1)

            btrInsert = lybtrcom.Func.BTRCALL(2, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

            If Key_nr >= 0 AndAlso Not btrInsert <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))

        Finally
            Marshal.FreeHGlobal(pPtr2)
            Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    ''' <summary>
    ''' Operation 3 sends every field of Fields, not just the changed ones. A field left unset is
    ''' written with its default, such as 0 or an empty string.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPtr1)

            btrUpdate = lybtrcom.Func.BTRCALLID(3, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

            ' Same rule as insert: the key comes back into Keys only on status 0 with a key number
            ' of 0 or more.
            If Key_nr >= 0 AndAlso Not btrUpdate <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))

        Finally
            Marshal.FreeHGlobal(pPtr2)
            Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pPtr1)

            btrUpdate = lybtrcom.Func.BTRCALL(3, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

            If Key_nr >= 0 AndAlso Not btrUpdate <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))

        Finally
            Marshal.FreeHGlobal(pPtr2)
            Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    ''' <summary>
    ''' Operation 4 sends no buffers. Which record it acts on is held in pvPB by the calls made
    ''' before it.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short

        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)

    End Function

    Public Overridable Function btrDelete() As Short

        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, 0)

    End Function

    ''' <summary>
    ''' The short overloads pass NoRecordLock to the Overridable full overload, so a subclass
    ''' overriding that one changes these too.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short

        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Seeds the key buffer from Keys, then calls operation 5 plus the lock value. For example,
    ''' Single_No_Wait_Record_Lock (200) sends 205. On status 0 the record fills Fields and the
    ''' found key fills Keys.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetEqual = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 5), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        ' In a single-line If, every statement after Then, colon-separated, is conditional. A
        ' failed search therefore leaves both Fields and Keys as they were.
        If Not btrGetEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetEqual = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 5), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Operation 6 plus the lock value, so Multiple_Wait_Record_Lock sends 306. The key buffer is
    ''' re-seeded from Keys on each call, so Keys must still hold the key from the previous read.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetNext = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetNext = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short

        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' When KeyBuffer is IntPtr.Zero, a 255-byte buffer is allocated, seeded from Keys and handed
    ''' back through the ByRef argument. It is never freed here, so the caller owns it and must
    ''' release it with Marshal.FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetNext = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM)
        Else
            ' A buffer passed in is sent exactly as left by the previous call, so the engine sees
            ' the key it returned last time. Keys is not updated in either branch.
            btrGetNext = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM)
        End If

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetNext = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr))
            If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM)
        Else
            btrGetNext = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr))
            If Not btrGetNext <> 0 Then DBtoStruct(pPtr1, pPTM)
        End If

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 7 plus the lock value, seeded from Keys like the next-record call. Fields and Keys
    ''' change only on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetPrevious = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetPrevious = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Same ownership rule as the buffer-taking next-record overload: a Zero KeyBuffer comes back
    ''' allocated, and the caller frees it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetPrevious = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)
        Else
            btrGetPrevious = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)
        End If

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            btrGetPrevious = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr))
            If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)
        Else
            btrGetPrevious = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, pPtr1, pPTM, KeyBuffer, pbKBL, CShort(Key_nr))
            If Not btrGetPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)
        End If

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short

        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 8 plus the lock value. The search key is SegmentId from Keys, and on success Keys
    ''' holds the key of the record found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetGreater = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 8), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetGreater <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetGreater = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 8), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetGreater <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 9 plus the lock value, otherwise the same steps as the greater-than search.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetGreaterThanOrEqual = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 9), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetGreaterThanOrEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetGreaterThanOrEqual = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 9), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetGreaterThanOrEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 10 plus the lock value, otherwise the same steps as the greater-than search.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetLessThan = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 10), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetLessThan <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetLessThan = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 10), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetLessThan <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 11 plus the lock value, otherwise the same steps as the greater-than search.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetLessThanOrEqual = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 11), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetLessThanOrEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrGetLessThanOrEqual = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 11), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetLessThanOrEqual <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 12 plus the lock value. Unlike the searches, the key buffer is not seeded from
    ''' Keys first; only its returned content is read.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 12), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetFirst <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 12), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetFirst <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short

        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 13 plus the lock value, with the same unseeded key buffer as the first-record
    ''' call.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        btrGetLast = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 13), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetLast <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        btrGetLast = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 13), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetLast <> 0 Then DBtoStruct(pPtr1, pPTM) : KBtoVar(pPtr2, CShort(Key_nr))

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

#End Region

#Region "Normals"

    ''' <summary>
    ''' Operation 15 with key number -1 fills the 150-byte data buffer, which is then decoded at
    ''' fixed offsets. The record length is at 0 and the page size at 2 (Int16 each), the index
    ''' count at 4 and the version byte at 5 (one byte each), and the record count at 6 (Int32).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 150
        Dim pKBL As Short = 255
        Dim pBtrV As Short

        pPtr1 = Marshal.AllocHGlobal(150)
        pPtr2 = Marshal.AllocHGlobal(255)

        pBtrV = lybtrcom.Func.BTRCALL(15, pvPB, pPtr1, pPTM, pPtr2, pKBL, -1)

        ' Each field is read only on status 0. For example, a status of 3 leaves every member of
        ' StatInformation at its earlier value.
        If pBtrV = 0 Then pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0)
        If pBtrV = 0 Then pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 2)
        If pBtrV = 0 Then pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pPtr1, 4)
        If pBtrV = 0 Then pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pPtr1, 5)
        If pBtrV = 0 Then pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pPtr1, 6)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

        btrGetStat = pBtrV

    End Function

    ''' <summary>
    ''' Operation 17 takes no position block, and the directory travels in the key buffer as a
    ''' zero-terminated string. An empty Directory sends a single zero byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short

        Dim pPtr As IntPtr

        pPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        btrSetDirectory = lybtrcom.Func.BTRCALLID(17, Nothing, Nothing, 0, pPtr, 0, 0, ClientId)

        Marshal.FreeHGlobal(pPtr)

    End Function

    Public Overridable Function btrSetDirectory() As Short

        Dim pPtr As IntPtr

        pPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        btrSetDirectory = lybtrcom.Func.BTRCALL(17, Nothing, Nothing, 0, pPtr, 0, 0)

        Marshal.FreeHGlobal(pPtr)

    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr passed as the key number. The answer is read as ANSI text up
    ''' to the first zero byte in the 255-byte key buffer, and pvDirectory changes only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short

        Dim pPtr As IntPtr
        Dim pBtrV As Short
        Dim pKBL As Short = 255

        pPtr = Marshal.AllocHGlobal(pKBL)

        pBtrV = lybtrcom.Func.BTRCALLID(18, Nothing, Nothing, 0, pPtr, pKBL, Disk_Drive_nr, ClientId)

        If pBtrV = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pPtr)

        Marshal.FreeHGlobal(pPtr)
        btrGetDirectory = pBtrV

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim pPtr As IntPtr
        Dim pBtrV As Short
        Dim pKBL As Short = 255

        pPtr = Marshal.AllocHGlobal(pKBL)

        pBtrV = lybtrcom.Func.BTRCALL(18, Nothing, Nothing, 0, pPtr, pKBL, Disk_Drive_nr)

        If pBtrV = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pPtr)

        Marshal.FreeHGlobal(pPtr)
        btrGetDirectory = pBtrV

    End Function

    ''' <summary>
    ''' Operation 22 writes into the caller's buffer with a data length of 4. Position must point to
    ''' at least 4 writable bytes, and although it is ByRef, the pointer itself is never reassigned.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)

    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock to the Overridable lock overload.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 23 expects the position in the first 4 bytes of the data buffer and returns the
    ''' record over it. That is why the position is copied in before the call. Key_nr selects the
    ''' key path the engine positions on. The key buffer receives the key, but Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        Dim pPtr2 As IntPtr
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        ' Only the first 4 bytes at Position are read, so a buffer filled by btrGetPosition can be
        ' passed straight in.
        lybtrcom.Translate.Cmmn_WriteInt32(pPtr1, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 23), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetDirectRecord <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        Dim pPtr2 As IntPtr
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        lybtrcom.Translate.Cmmn_WriteInt32(pPtr1, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 23), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetDirectRecord <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepNext() As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 24 plus the lock value, with no key buffer and key number 0. Only Fields changes
    ''' on success, and Keys is left untouched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepNext = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 24), pvPB, pPtr1, pPTM, Nothing, 0, 0, ClientId)

        If Not btrStepNext <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepNext = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 24), pvPB, pPtr1, pPTM, Nothing, 0, 0)

        If Not btrStepNext <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Operation 27 passes UnlockKey as the key number. A position buffer of length 4 is sent only
    ''' when one is given. Nothing for an IntPtr is IntPtr.Zero, so both tests pick the same case.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId As Byte()) As Short

        Dim pPTM As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pPTM = 0
        Else
            pPTM = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALLID(27, pvPB, Position, pPTM, Nothing, 0, CShort(UnlockKey), ClientId)

    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short

        Dim pPTM As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pPTM = 0
        Else
            pPTM = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, pPTM, Nothing, 0, CShort(UnlockKey))

    End Function

    ''' <summary>
    ''' Operation 30 with no buffers, acting on the file held in pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short

        btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)

    End Function

    Public Overridable Function btrClearOwner() As Short

        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, Nothing, 0, Nothing, 0, 0)

    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepFirst() As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 33 plus the lock value, with the same no-key shape as the step-next call.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepFirst = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 33), pvPB, pPtr1, pPTM, Nothing, 0, 0, ClientId)

        If Not btrStepFirst <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepFirst = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 33), pvPB, pPtr1, pPTM, Nothing, 0, 0)

        If Not btrStepFirst <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepLast() As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 34 plus the lock value, with the same no-key shape as the step-next call.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepLast = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 34), pvPB, pPtr1, pPTM, Nothing, 0, 0, ClientId)

        If Not btrStepLast <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepLast = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 34), pvPB, pPtr1, pPTM, Nothing, 0, 0)

        If Not btrStepLast <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepPrevious() As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 35 plus the lock value, with the same no-key shape as the step-next call.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepPrevious = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 35), pvPB, pPtr1, pPTM, Nothing, 0, 0, ClientId)

        If Not btrStepPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)

        btrStepPrevious = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 35), pvPB, pPtr1, pPTM, Nothing, 0, 0)

        If Not btrStepPrevious <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr1)

    End Function

#End Region

#Region "Extended"

    ''' <summary>
    ''' Operation 40 with a data buffer of 152 bytes per entry in Fields_ext plus 2. For 3 entries
    ''' that is 458 bytes. CShort overflows from 216 entries on, since 152*216+2 = 32834 exceeds
    ''' 32767, so at most 215 entries fit.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = CShort(152 * pvFieldsExtr.Length + 2)

        pPtr1 = Marshal.AllocHGlobal(pPTM)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pPtr1)

        btrInsertExtended = lybtrcom.Func.BTRCALLID(40, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Key_nr >= 0 AndAlso Not btrInsertExtended <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))
        ' AmountInserted is read from the first two bytes whatever the status, so after a failure
        ' it holds whatever those bytes contain.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = CShort(152 * pvFieldsExtr.Length + 2)

        pPtr1 = Marshal.AllocHGlobal(pPTM)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pPtr1)

        btrInsertExtended = lybtrcom.Func.BTRCALL(40, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Key_nr >= 0 AndAlso Not btrInsertExtended <> 0 Then KBtoVar(pPtr2, CShort(Key_nr))
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock to the Overridable lock overload.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' The percentage goes into the first 2 bytes of the data buffer, and operation 44 plus the
    ''' lock value returns the record over it. The key buffer is neither seeded nor read back, so
    ''' Keys keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        Dim pPtr2 As IntPtr
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        lybtrcom.Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)

        btrGetByPercentage = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 44), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrGetByPercentage <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim pPtr1 As IntPtr
        Dim pPTM As Short = 150

        pPtr1 = Marshal.AllocHGlobal(150)
        Dim pPtr2 As IntPtr
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        lybtrcom.Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)

        btrGetByPercentage = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 44), pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrGetByPercentage <> 0 Then DBtoStruct(pPtr1, pPTM)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Operation 45 uses a 4-byte data buffer and a key seeded from Keys. On status 0 the Int16 at
    ''' offset 0 is written to Percentage; on any other status Percentage is left as the caller
    ''' passed it.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 4

        pPtr1 = Marshal.AllocHGlobal(pPTM)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrFindPercentage = lybtrcom.Func.BTRCALLID(45, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr), ClientId)

        If Not btrFindPercentage <> 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr
        Dim pPTM As Short = 4

        pPtr1 = Marshal.AllocHGlobal(pPTM)
        pPtr2 = Marshal.AllocHGlobal(pbKBL)

        VartoKB(pPtr2, CShort(Key_nr))

        btrFindPercentage = lybtrcom.Func.BTRCALL(45, pvPB, pPtr1, pPTM, pPtr2, pbKBL, CShort(Key_nr))

        If Not btrFindPercentage <> 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0)

        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr1)

    End Function

#End Region

#End Region

#Region "Keys Structure"

    ''' <summary>
    ''' A class, not a structure, so the Keys property hands out a shared reference. Its one segment
    ''' is the only key state the read and search calls keep.
    ''' </summary>
    Public Class KeysStruct
        Public Class KeySegmentZero
            ''' <summary>
            ''' Written into and read from the first 4 bytes of the key buffer, and only when the
            ''' key number is 0.
            ''' </summary>
            Public Property SegmentId() As Int32
        End Class
        Private idx00_Key0_priv As KeySegmentZero = New KeySegmentZero
        Public Property idx00_Key0() As KeySegmentZero
            Get
                Return idx00_Key0_priv
            End Get
            Set(ByVal value As KeySegmentZero)
                idx00_Key0_priv = value
            End Set
        End Property
    End Class

#End Region

#Region "DataStructure Section"

    ''' <summary>
    ''' Pack 1 leaves no padding, so the fields lie back to back. With one byte per character in the
    ''' string fields, their sizes add up to exactly the declared 150 bytes, and the last Int64 ends
    ''' at byte 149.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=150)> _
    Friend Structure FieldsClass_priv
        Friend _recordId As Int32
        ''' <summary>
        ''' Bytes 4 to 14, directly after the 4-byte record id.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=11)> _
        Friend _description As String
        Friend _buttonX As Int32
        Friend _buttonY As Int32
        Friend _width As Int32
        Friend _height As Int32
        ''' <summary>
        ''' Bytes 31 to 51.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)> _
        Friend _buttonTag As String
        ''' <summary>
        ''' Starts at byte 52, unaligned, which is why Pack 1 matters here: a default alignment
        ''' would shift it and every field after it.
        ''' </summary>
        Friend _tableColor As Int64
        Friend _tableRound As Byte
        Friend _tableColor2 As Int64
        Friend _tableButton As Byte
        Friend _room As Int32
        ''' <summary>
        ''' Byte 74, immediately before the 8-byte font size at 75 to 82.
        ''' </summary>
        Friend z_074_schriftgroesse_nullable As Byte
        <MarshalAs(UnmanagedType.R8)> _
        Friend _fontSize As Double
        ''' <summary>
        ''' Byte 83, followed by the font colour at 84 to 91.
        ''' </summary>
        Friend z_083_schriftfarbe_nullable As Byte
        Friend _fontColor As Int64
        ''' <summary>
        ''' Byte 92, followed by the font name at 93 to 113.
        ''' </summary>
        Friend z_092_schriftart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)> _
        Friend _fontName As String
        Friend _visible As Byte
        Friend _tableDecimal As Byte
        ''' <summary>
        ''' Bytes 116 and 117. The four Int64 fields that follow fill 118 to 149.
        ''' </summary>
        Friend _angle As Int16
        Friend _tableNumber As Int64
        Friend _persons As Int64
        Friend _alternateTable As Int64
        Friend _alternateTable2 As Int64

        Friend Sub initi()
        End Sub
    End Structure

    ''' <summary>
    ''' Public record holder for this file. Each setter stores the value and raises PropertyChanged
    ''' with the property's own name, but only when the new value differs from the stored one.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldid_priv As Int32 = 0
        Private fldbezeichnung_priv As String = String.Empty
        Private fldbuttonx_priv As Int32 = 0
        Private fldbuttony_priv As Int32 = 0
        Private fldsizew_priv As Int32 = 0
        Private fldsizeh_priv As Int32 = 0
        Private fldbuttontag_priv As String = String.Empty
        Private fldtischfarbe_priv As Int64 = 0
        Private fldtischrund_priv As Byte = 0
        Private fldtischfarbe2_priv As Int64 = 0
        Private fldtischbutton_priv As Byte = 0
        Private fldraum_priv As Int32 = 0
        Private fldschriftgroesse_priv As Double = 0
        Private fldschriftfarbe_priv As Int64 = 0
        Private fldschriftart_priv As String = String.Empty
        Private fldsichtbar_priv As Byte = 0
        Private fldtischkomma_priv As Byte = 0
        Private fldwinkel_priv As Int16 = 0
        Private fldtischnummer_priv As Int64 = 0
        Private fldpersonen_priv As Int64 = 0
        Private fldalternatetable_priv As Int64 = 0
        Private fldalternatetable2_priv As Int64 = 0

        Public Property fldid() As Int32
            Get
                Return fldid_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldid_priv = value Then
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
                ' VB string comparison treats Nothing and an empty string as equal. Setting
                ' Nothing while the value is empty raises nothing and keeps the empty string.
                If fldbezeichnung_priv <> value Then
                    fldbezeichnung_priv = value
                    OnPropertyChanged("fldbezeichnung")
                End If
            End Set
        End Property
        Public Property fldbuttonx() As Int32
            Get
                Return fldbuttonx_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldbuttonx_priv = value Then
                    fldbuttonx_priv = value
                    OnPropertyChanged("fldbuttonx")
                End If
            End Set
        End Property
        Public Property fldbuttony() As Int32
            Get
                Return fldbuttony_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldbuttony_priv = value Then
                    fldbuttony_priv = value
                    OnPropertyChanged("fldbuttony")
                End If
            End Set
        End Property
        Public Property fldsizew() As Int32
            Get
                Return fldsizew_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldsizew_priv = value Then
                    fldsizew_priv = value
                    OnPropertyChanged("fldsizew")
                End If
            End Set
        End Property
        Public Property fldsizeh() As Int32
            Get
                Return fldsizeh_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldsizeh_priv = value Then
                    fldsizeh_priv = value
                    OnPropertyChanged("fldsizeh")
                End If
            End Set
        End Property
        Public Property fldbuttontag() As String
            Get
                Return fldbuttontag_priv
            End Get
            Set(ByVal value As String)
                If fldbuttontag_priv <> value Then
                    fldbuttontag_priv = value
                    OnPropertyChanged("fldbuttontag")
                End If
            End Set
        End Property
        Public Property fldtischfarbe() As Int64
            Get
                Return fldtischfarbe_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldtischfarbe_priv = value Then
                    fldtischfarbe_priv = value
                    OnPropertyChanged("fldtischfarbe")
                End If
            End Set
        End Property
        Public Property fldtischrund() As Byte
            Get
                Return fldtischrund_priv
            End Get
            Set(ByVal value As Byte)
                If Not fldtischrund_priv = value Then
                    fldtischrund_priv = value
                    OnPropertyChanged("fldtischrund")
                End If
            End Set
        End Property
        Public Property fldtischfarbe2() As Int64
            Get
                Return fldtischfarbe2_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldtischfarbe2_priv = value Then
                    fldtischfarbe2_priv = value
                    OnPropertyChanged("fldtischfarbe2")
                End If
            End Set
        End Property
        Public Property fldtischbutton() As Byte
            Get
                Return fldtischbutton_priv
            End Get
            Set(ByVal value As Byte)
                If Not fldtischbutton_priv = value Then
                    fldtischbutton_priv = value
                    OnPropertyChanged("fldtischbutton")
                End If
            End Set
        End Property
        Public Property fldraum() As Int32
            Get
                Return fldraum_priv
            End Get
            Set(ByVal value As Int32)
                If Not fldraum_priv = value Then
                    fldraum_priv = value
                    OnPropertyChanged("fldraum")
                End If
            End Set
        End Property
        Public Property FontSize() As Double
            Get
                Return fldschriftgroesse_priv
            End Get
            Set(ByVal value As Double)
                ' NaN never equals itself, so assigning NaN raises PropertyChanged every time,
                ' even when the stored value is already NaN.
                If Not fldschriftgroesse_priv = value Then
                    fldschriftgroesse_priv = value
                    OnPropertyChanged("FontSize")
                End If
            End Set
        End Property
        Public Property FontColor() As Int64
            Get
                Return fldschriftfarbe_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldschriftfarbe_priv = value Then
                    fldschriftfarbe_priv = value
                    OnPropertyChanged("FontColor")
                End If
            End Set
        End Property
        Public Property FontName() As String
            Get
                Return fldschriftart_priv
            End Get
            Set(ByVal value As String)
                If fldschriftart_priv <> value Then
                    fldschriftart_priv = value
                    OnPropertyChanged("FontName")
                End If
            End Set
        End Property
        Public Property fldsichtbar() As Byte
            Get
                Return fldsichtbar_priv
            End Get
            Set(ByVal value As Byte)
                If Not fldsichtbar_priv = value Then
                    fldsichtbar_priv = value
                    OnPropertyChanged("fldsichtbar")
                End If
            End Set
        End Property
        Public Property fldtischkomma() As Byte
            Get
                Return fldtischkomma_priv
            End Get
            Set(ByVal value As Byte)
                If Not fldtischkomma_priv = value Then
                    fldtischkomma_priv = value
                    OnPropertyChanged("fldtischkomma")
                End If
            End Set
        End Property
        Public Property fldwinkel() As Int16
            Get
                Return fldwinkel_priv
            End Get
            Set(ByVal value As Int16)
                If Not fldwinkel_priv = value Then
                    fldwinkel_priv = value
                    OnPropertyChanged("fldwinkel")
                End If
            End Set
        End Property
        Public Property fldtischnummer() As Int64
            Get
                Return fldtischnummer_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldtischnummer_priv = value Then
                    fldtischnummer_priv = value
                    OnPropertyChanged("fldtischnummer")
                End If
            End Set
        End Property
        Public Property fldpersonen() As Int64
            Get
                Return fldpersonen_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldpersonen_priv = value Then
                    fldpersonen_priv = value
                    OnPropertyChanged("fldpersonen")
                End If
            End Set
        End Property
        Public Property fldalternatetable() As Int64
            Get
                Return fldalternatetable_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldalternatetable_priv = value Then
                    fldalternatetable_priv = value
                    OnPropertyChanged("fldalternatetable")
                End If
            End Set
        End Property
        Public Property fldalternatetable2() As Int64
            Get
                Return fldalternatetable2_priv
            End Get
            Set(ByVal value As Int64)
                If Not fldalternatetable2_priv = value Then
                    fldalternatetable2_priv = value
                    OnPropertyChanged("fldalternatetable2")
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises the event on the calling thread with this instance as sender. Handlers therefore
        ''' run during DBtoStruct, in the middle of filling the record.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#End Region

#Region "Enumeration Section"

    ''' <summary>
    ''' Passed to the engine through CShort as the key number. Only Key0 is copied to and from Keys,
    ''' and the negative value makes insert and update skip reading the key back.
    ''' </summary>
    Public Enum KeyName As Integer
        Key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Cast to Short and sent as the key number of the open call, so the chosen mode reaches the
    ''' engine as 0 or a negative value.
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
    ''' Added to each read operation's base code. For example, Single_Wait_Record_Lock turns
    ''' get-first from 12 into 112, and Multiple_No_Wait_Record_Lock turns step-next from 24 into
    ''' 424.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number of the unlock call. A position buffer is passed alongside only when
    ''' the caller supplies one.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region

End Class
