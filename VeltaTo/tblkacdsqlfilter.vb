' Wraps one fixed-layout record file behind btr methods that each end in a call to BTRCALL or
' BTRCALLID with an operation number, the shared block pvPB, a data buffer and a key buffer, and
' return the Int16 status as is. Writes start at the fld properties, which land in pvFields, and
' StructtoDB packs them into an unmanaged 1129-byte buffer shaped by FieldsClass_priv. Successful
' reads go back the same way through DBtoStruct. Every operation comes in two overloads: the one
' taking ClientId ends in BTRCALLID, the other in BTRCALL. Record and step methods pass pvPB
' without filling it themselves, so they rely on what btrOpen and earlier calls left there.
Imports lybtrcom
Imports lybtrcom.Globals
Imports System.Runtime.InteropServices

Partial Public Class tblkacdsqlfilter
    ''' <summary>
    ''' Never written by this class itself; its contents come only from the engine calls that
    ''' receive it, so every record and step method on one instance shares whatever state the
    ''' previous call left in it.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length passed for every key buffer and for the directory reply buffer; 255 bytes are
    ''' allocated each time to match it.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr, pvPtr2 As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvGC As GCHandle
Private pvaBt(500) As Byte
    Private pva16() As UInt16 = New UInt16() {0}
    Private pva32() As UInt32 = New UInt32() {0}
    Private pva64() As UInt64 = New UInt64() {0}
    Private pvaSng() As Single = New Single() {0}
    Private pvaDbl() As Double = New Double() {0}
    ''' <summary>
    ''' Default file; the constructors taking a directory keep only its file name, e.g.
    ''' New("d:\data") gives d:\data\kacdsqlfilter.mkd.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kacdsqlfilter.mkd"
    ''' <summary>
    ''' Replaced by a successful btrGetDirectory and sent by btrSetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent by btrOpen; an empty or whitespace-only name means no owner buffer and a length of 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

''' <summary>
''' Its only member is -1; every method taking Key_nr passes it as Int16 in the key-number slot.
''' </summary>
Public Enum KeyName
    NoCurrencyChange = -1
End Enum
''' <summary>
''' Passed by btrOpen in the key-number slot rather than as a separate argument.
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
''' Passed by btrUnlock in the key-number slot.
''' </summary>
Public Enum Unlock
    SingleRecordLock = 0
    OneRecordFromMultipleRecordLock = -1
    AllMultipleRecordLocks = -2
End Enum
''' <summary>
''' Added to the base operation number by the read and step methods, e.g. btrStepNext with
''' Single_No_Wait_Record_Lock sends 24 + 200 = 224; NoRecordLock leaves the base unchanged.
''' </summary>
Public Enum RecordLocks
    NoRecordLock = 0
    Single_Wait_Record_Lock = 100
    Single_No_Wait_Record_Lock = 200
    Multiple_Wait_Record_Lock = 300
    Multiple_No_Wait_Record_Lock = 400
End Enum
Public Class KeysStruct
End Class
Private pvKeys As New KeysStruct
''' <summary>
''' When True, DBtoStruct trims every string read from a record; values written by StructtoDB are
''' never trimmed.
''' </summary>
Private pvTrimStrings As Boolean = False
''' <summary>
''' Record values as callers see them; each setter stores and raises PropertyChanged only when the
''' new value differs, so bindings refresh once per real change, including the assignments
''' DBtoStruct makes after each read.
''' </summary>
Public Class FieldsClass
    Implements System.ComponentModel.INotifyPropertyChanged

    Private fldfilterid_priv As System.Int32 = 0
    Private fldfiltername_priv As System.String = String.Empty
    Private fldcolname_priv As System.String = String.Empty
    Private fldcolsort_priv As System.String = String.Empty
    Private fldcoloperator_priv As System.String = String.Empty
    Private fldcollogicaloperator_priv As System.String = String.Empty
    Private fldcolvalue_priv As System.String = String.Empty
    Private fldcolhidden_priv As System.Boolean = False
    Private fldstandard_priv As System.Boolean = False

    Public Property fldfilterid As Int32
        Get
            Return fldfilterid_priv
        End Get
        Set(ByVal Value As Int32)
            If Not fldfilterid_priv = Value Then
                fldfilterid_priv = Value
                OnPropertyChanged("fldfilterid")
            End If
        End Set
    End Property
    Public Property fldfiltername As String
        Get
            Return fldfiltername_priv
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning Nothing over an
            ' empty value neither stores it nor raises the event.
            If Not fldfiltername_priv = Value Then
                fldfiltername_priv = Value
                OnPropertyChanged("fldfiltername")
            End If
        End Set
    End Property
    Public Property fldcolname As String
        Get
            Return fldcolname_priv
        End Get
        Set(ByVal Value As String)
            If Not fldcolname_priv = Value Then
                fldcolname_priv = Value
                OnPropertyChanged("fldcolname")
            End If
        End Set
    End Property
    Public Property fldcolsort As String
        Get
            Return fldcolsort_priv
        End Get
        Set(ByVal Value As String)
            If Not fldcolsort_priv = Value Then
                fldcolsort_priv = Value
                OnPropertyChanged("fldcolsort")
            End If
        End Set
    End Property
    Public Property fldcoloperator As String
        Get
            Return fldcoloperator_priv
        End Get
        Set(ByVal Value As String)
            If Not fldcoloperator_priv = Value Then
                fldcoloperator_priv = Value
                OnPropertyChanged("fldcoloperator")
            End If
        End Set
    End Property
    Public Property fldcollogicaloperator As String
        Get
            Return fldcollogicaloperator_priv
        End Get
        Set(ByVal Value As String)
            If Not fldcollogicaloperator_priv = Value Then
                fldcollogicaloperator_priv = Value
                OnPropertyChanged("fldcollogicaloperator")
            End If
        End Set
    End Property
    Public Property fldcolvalue As String
        Get
            Return fldcolvalue_priv
        End Get
        Set(ByVal Value As String)
            If Not fldcolvalue_priv = Value Then
                fldcolvalue_priv = Value
                OnPropertyChanged("fldcolvalue")
            End If
        End Set
    End Property
    Public Property fldcolhidden As Boolean
        Get
            Return fldcolhidden_priv
        End Get
        Set(ByVal Value As Boolean)
            If Not fldcolhidden_priv = Value Then
                fldcolhidden_priv = Value
                OnPropertyChanged("fldcolhidden")
            End If
        End Set
    End Property
    Public Property fldstandard As Boolean
        Get
            Return fldstandard_priv
        End Get
        Set(ByVal Value As Boolean)
            If Not fldstandard_priv = Value Then
                fldstandard_priv = Value
                OnPropertyChanged("fldstandard")
            End If
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
    End Sub
End Class
''' <summary>
''' Byte-exact image of one record: Pack 1 removes padding and each field name gives its offset,
''' e.g. a_004 of 26 chars ends at 30 where a_030 starts, up to a_1128 at 1128, giving Size 1129.
''' ByValTStr with the ANSI CharSet stores each string inline in the system code page with at most
''' SizeConst - 1 characters plus a null, so the filter name keeps 25 characters.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=1, Size:=1129, CharSet:=CharSet.Ansi)> _
Friend Structure FieldsClass_priv
    Friend a_000 As Int32
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=26)> Friend a_004 As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=41)> Friend a_030 As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=51)> Friend a_071 As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> Friend a_122 As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4)> Friend a_623 As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> Friend a_627 As String
    ''' <summary>
    ''' Flag byte: bit value 1 is fldcolhidden and bit value 2 is fldstandard.
    ''' </summary>
    Friend a_1128 As Byte
    Friend Sub initi()
    End Sub
End Structure
''' <summary>
''' Each fld property forwards to pvFields, so a value set here is what the next insert or update
''' writes, and each successful read replaces it.
''' </summary>
Public Property fldfilterid() As Int32
    Get
        fldfilterid = pvFields.fldfilterid
    End Get
    Set(ByVal Value As Int32)
        pvFields.fldfilterid = Value
    End Set
End Property
Public Property fldfiltername() As String
    Get
        fldfiltername = pvFields.fldfiltername
    End Get
    Set(ByVal Value As String)
        pvFields.fldfiltername = Value
    End Set
End Property
Public Property fldcolname() As String
    Get
        fldcolname = pvFields.fldcolname
    End Get
    Set(ByVal Value As String)
        pvFields.fldcolname = Value
    End Set
End Property
Public Property fldcolsort() As String
    Get
        fldcolsort = pvFields.fldcolsort
    End Get
    Set(ByVal Value As String)
        pvFields.fldcolsort = Value
    End Set
End Property
Public Property fldcoloperator() As String
    Get
        fldcoloperator = pvFields.fldcoloperator
    End Get
    Set(ByVal Value As String)
        pvFields.fldcoloperator = Value
    End Set
End Property
Public Property fldcollogicaloperator() As String
    Get
        fldcollogicaloperator = pvFields.fldcollogicaloperator
    End Get
    Set(ByVal Value As String)
        pvFields.fldcollogicaloperator = Value
    End Set
End Property
Public Property fldcolvalue() As String
    Get
        fldcolvalue = pvFields.fldcolvalue
    End Get
    Set(ByVal Value As String)
        pvFields.fldcolvalue = Value
    End Set
End Property
Public Property fldcolhidden() As Boolean
    Get
        fldcolhidden = pvFields.fldcolhidden
    End Get
    Set(ByVal Value As Boolean)
        pvFields.fldcolhidden = Value
    End Set
End Property
Public Property fldstandard() As Boolean
    Get
        fldstandard = pvFields.fldstandard
    End Get
    Set(ByVal Value As Boolean)
        pvFields.fldstandard = Value
    End Set
End Property
Public Property DataPath() As String
    Get
        DataPath = pvDataPath
    End Get
    Set(ByVal Value As String)
        pvDataPath = Value
    End Set
End Property
Public Property Owner() As String
    Get
        Owner = pvOwnerName
    End Get
    Set(ByVal Value As String)
        pvOwnerName = Value
    End Set
End Property
Public Property Directory() As String
    Get
        Directory = pvDirectory
    End Get
    Set(ByVal Value As String)
        pvDirectory = Value
    End Set
End Property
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
''' Replacing Fields changes which object DBtoStruct fills and StructtoDB reads; handlers attached
''' to the old object stop seeing reads.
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
''' Source records for btrInsertExtended; it must be set first, because that method sizes its buffer
''' from the array length.
''' </summary>
Public Property Fields_ext() As FieldsClass()
    Get
        Fields_ext = pvFieldsExtr
    End Get
    Set(ByVal Value() As FieldsClass)
        pvFieldsExtr = Value
    End Set
End Property
''' <summary>
''' Created with the instance, so reads and writes work without assigning Fields first.
''' </summary>
Private pvFields As New FieldsClass
Private pvFieldsExtr() As FieldsClass
''' <summary>
''' Scratch struct reused by every conversion; StructtoDB sets each of its fields before
''' marshalling, so nothing from an earlier read is carried into a write.
''' </summary>
Private pvFieldsIntern As FieldsClass_priv
''' <summary>
''' AmountInserted is set after every btrInsertExtended call.
''' </summary>
Private pvStatExt As StatExtended
Private pvStatInfo As StatInfo
Public ReadOnly Property ExtendedStatInfo() As StatExtended
    Get
        ExtendedStatInfo = pvStatExt
    End Get
End Property
Public ReadOnly Property StatInformation() As StatInfo
    Get
        StatInformation = pvStatInfo
    End Get
End Property
''' <summary>
''' Copies the record the engine left at pPtr1 into pvFieldsIntern, then field by field into
''' pvFields, and each assignment may raise PropertyChanged. The ANSI strings end at their first
''' null, and trailing spaces before it are kept unless TrimStrings is set. Flag example: a byte of
''' 3 sets both flags True, while 2 sets only fldstandard.
''' </summary>
Private Sub DBtoStruct(ByRef pPtr1 As System.IntPtr, ByVal pDBL As Int16)
    pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

    pvFields.fldfilterid = pvFieldsIntern.a_000
    pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.a_004.Trim, pvFieldsIntern.a_004)
    pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.a_030.Trim, pvFieldsIntern.a_030)
    pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.a_071.Trim, pvFieldsIntern.a_071)
    pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.a_122.Trim, pvFieldsIntern.a_122)
    pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.a_623.Trim, pvFieldsIntern.a_623)
    pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.a_627.Trim, pvFieldsIntern.a_627)
    pvFields.fldcolhidden = CBool(pvFieldsIntern.a_1128 And 1)
    pvFields.fldstandard = CBool(pvFieldsIntern.a_1128 And 2)
End Sub
''' <summary>
''' Fills all of pvFieldsIntern from pvFields and marshals it into the 1129 bytes at pPtr2, which
''' the caller allocates and frees.
''' </summary>
Private Sub StructtoDB(ByRef pPtr2 As System.IntPtr)
    pvFieldsIntern.a_000 = pvFields.fldfilterid
    pvFieldsIntern.a_004 = pvFields.fldfiltername
    pvFieldsIntern.a_030 = pvFields.fldcolname
    pvFieldsIntern.a_071 = pvFields.fldcolsort
    pvFieldsIntern.a_122 = pvFields.fldcoloperator
    pvFieldsIntern.a_623 = pvFields.fldcollogicaloperator
    pvFieldsIntern.a_627 = pvFields.fldcolvalue
    ' Flags are rebuilt from zero: CByte(True) is 255, so And 1 and And 2 each keep a single bit,
    ' e.g. hidden True and standard False give 1.
    pvFieldsIntern.a_1128 = 0
    pvFieldsIntern.a_1128 = CByte(((CByte(pvFields.fldcolhidden) And 1) Or pvFieldsIntern.a_1128))
    pvFieldsIntern.a_1128 = CByte(((CByte(pvFields.fldstandard) And 2) Or pvFieldsIntern.a_1128))

    Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
End Sub
''' <summary>
''' Keeps the default path and leaves strings untrimmed.
''' </summary>
Public Sub New()
    pvFieldsIntern.initi()
End Sub
Public Sub New(ByVal Trim_Strings As Boolean)
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
End Sub
''' <summary>
''' Only the directory changes: the default file name is joined to DataPath with Path.Combine.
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
''' Builds two null-terminated ANSI buffers in unmanaged memory, one for the path and one for the
''' optional owner, calls operation 0 with Mode in the key-number slot, and frees both whatever the
''' status.
''' </summary>
Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
    Dim l_POwner As Int16
    Dim lOwner As IntPtr

    ' The character returned by Cmmn_GetChar(32) is appended before the path is encoded.
    Dim l_ODP As String = pvDataPath & Cmmn_GetChar(32)
    Dim lODP As IntPtr
    ' Allocates one byte more than the encoded path plus appended character.
    Dim l_lODP As Int16 = CShort(System.Text.Encoding.Default.GetByteCount(l_ODP) + 1)
        lODP = Marshal.AllocHGlobal(l_lODP)

    If pvOwnerName.Trim.Length = 0 Then
        l_POwner = 0
        lOwner = IntPtr.Zero
    Else
        ' Example: owner "abc" gives l_POwner 4, three bytes copied and a null at offset 3; the
        ' length passed includes that null.
        l_POwner = CShort(pvOwnerName.Length + 1)
            lOwner = Marshal.AllocHGlobal(l_POwner)
        ' The owner's byte count comes from its character count. The owner name must therefore
        ' map to one byte per character in the system ANSI code page.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwner, l_POwner - 1)
        Cmmn_WriteByte(lOwner, l_POwner - 1, 0)
    End If

        ' Every encoded byte is copied, then the byte at l_lODP - 2, the last one copied, becomes
        ' 0. For example, 9 encoded bytes give l_lODP 10, with copies to offsets 0 to 8 and the
        ' null at 8. So when the appended character encodes to one byte, the engine sees the
        ' string end where that character stood.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(l_ODP), 0, lODP, l_lODP - 1)
    Cmmn_WriteByte(lODP, l_lODP - 2, 0)

    ' Returns the raw status; the other methods in this class treat 0 as success.
    btrOpen = BTRCALLID(0, pvPB, lOwner, l_POwner, lODP, 255, CShort(Mode), ClientId)
    ' Only an owner buffer that was actually allocated is freed; the empty-owner branch leaves
    ' IntPtr.Zero.
    If l_POwner > 0 Then
        Marshal.FreeHGlobal(lOwner)
    End If
        Marshal.FreeHGlobal(lODP)
End Function
''' <summary>
''' Same steps as the ClientId overload, ending in BTRCALL instead of BTRCALLID.
''' </summary>
Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
    Dim l_POwner As Int16
    Dim lOwner As IntPtr

    Dim l_ODP As String = pvDataPath & Cmmn_GetChar(32)
    Dim lODP As IntPtr
    Dim l_lODP As Int16 = CShort(System.Text.Encoding.Default.GetByteCount(l_ODP) + 1)
        lODP = Marshal.AllocHGlobal(l_lODP)

    If pvOwnerName.Trim.Length = 0 Then
        l_POwner = 0
        lOwner = IntPtr.Zero
    Else
        l_POwner = CShort(pvOwnerName.Length + 1)
            lOwner = Marshal.AllocHGlobal(l_POwner)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwner, l_POwner - 1)
        Cmmn_WriteByte(lOwner, l_POwner - 1, 0)
    End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(l_ODP), 0, lODP, l_lODP - 1)
    Cmmn_WriteByte(lODP, l_lODP - 2, 0)

    btrOpen = BTRCALL(0, pvPB, lOwner, l_POwner, lODP, 255, CShort(Mode))
    If l_POwner > 0 Then
        Marshal.FreeHGlobal(lOwner)
    End If
        Marshal.FreeHGlobal(lODP)
End Function
''' <summary>
''' Operation 1 with no data or key buffer; only pvPB identifies the file.
''' </summary>
Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
    btrClose = BTRCALLID(1, pvPB, Nothing, 0, System.IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrClose() As Int16
    btrClose = BTRCALL(1, pvPB, Nothing, 0, System.IntPtr.Zero, 0, 0)
End Function
''' <summary>
''' Writes the current Fields as a new record with operation 2; the key buffer is not filled
''' beforehand and is freed without being read.
''' </summary>
Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    ' Finally frees both buffers even if StructtoDB or the call throws.
    Try
        StructtoDB(lDta)

        btrInsert = BTRCALLID(2, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr), ClientId)

    Finally
        Marshal.FreeHGlobal(lKey)
            Marshal.FreeHGlobal(lDta)
    End Try
End Function
Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    Try
        StructtoDB(lDta)

        btrInsert = BTRCALL(2, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr))

    Finally
        Marshal.FreeHGlobal(lKey)
            Marshal.FreeHGlobal(lDta)
    End Try
End Function
''' <summary>
''' Operation 3 rewrites a record from the current Fields; no position is sent, so the record
''' affected is whatever pvPB designates from earlier calls on this instance.
''' </summary>
Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    Try
        StructtoDB(lDta)

        btrUpdate = BTRCALLID(3, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr), ClientId)

    Finally
        Marshal.FreeHGlobal(lKey)
            Marshal.FreeHGlobal(lDta)
    End Try
End Function
Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    Try
        StructtoDB(lDta)

        btrUpdate = BTRCALL(3, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr))

    Finally
        Marshal.FreeHGlobal(lKey)
            Marshal.FreeHGlobal(lDta)
    End Try
End Function
''' <summary>
''' Operation 4 sends no buffers; the record removed is the one pvPB currently designates.
''' </summary>
Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
    btrDelete = BTRCALLID(4, pvPB, Nothing, 0, System.IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrDelete() As Int16
    btrDelete = BTRCALL(4, pvPB, Nothing, 0, System.IntPtr.Zero, 0, 0)
End Function
''' <summary>
''' Sends Directory as a null-terminated string, with no position block.
''' </summary>
Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
    ' Example: a 4-byte directory gets a 5-byte buffer, with its bytes at offsets 0 to 3 and the
    ' null at 4.
    Dim lpDirectory As IntPtr = Marshal.AllocHGlobal(CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))

    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lpDirectory, CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory)))
    Cmmn_WriteByte(lpDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    ' Operation 17 carries the directory in the key-buffer slot with a key length of 0.
    btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, lpDirectory, 0, 0, ClientId)
    Marshal.FreeHGlobal(lpDirectory)
End Function
Public Overridable Function btrSetDirectory() As Int16
    Dim lpDirectory As IntPtr = Marshal.AllocHGlobal(CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))

    Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lpDirectory, CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory)))
    Cmmn_WriteByte(lpDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, lpDirectory, 0, 0)
    Marshal.FreeHGlobal(lpDirectory)
End Function
''' <summary>
''' Operation 18 with Disk_Drive_nr in the key-number slot; on status 0 the reply, read up to its
''' first null, replaces Directory, otherwise Directory keeps its old value.
''' </summary>
Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
    Dim lpDirectory As IntPtr = Marshal.AllocHGlobal(pbKBL)

    btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, lpDirectory, pbKBL, Disk_Drive_nr, ClientId)
    If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lpDirectory)
    Marshal.FreeHGlobal(lpDirectory)
End Function
Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
    Dim lpDirectory As IntPtr = Marshal.AllocHGlobal(pbKBL)

    btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, lpDirectory, pbKBL, Disk_Drive_nr)
    If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lpDirectory)
    Marshal.FreeHGlobal(lpDirectory)
End Function
''' <summary>
''' Operation 22 writes the position of the current record into the 4 bytes Position points to; the
''' caller owns that memory, must allocate it beforehand, and can later pass it to
''' btrGetDirectRecord or btrUnlock.
''' </summary>
Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
    Dim l_Position As Int16 = 4
    btrGetPosition = BTRCALLID(22, pvPB, Position, l_Position, System.IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
    Dim l_Position As Int16 = 4
    btrGetPosition = BTRCALL(22, pvPB, Position, l_Position, System.IntPtr.Zero, 0, 0)
End Function
''' <summary>
''' Defaults to NoRecordLock, so the operation number stays 23.
''' </summary>
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Position must point to at least 4 readable bytes; their Int32 is copied to offset 0 of the data
''' buffer, which the engine then overwrites with the record. Lock_Bias is added to 23, e.g.
''' Multiple_Wait_Record_Lock sends 323. Fields change only on status 0.
''' </summary>
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt32(lDta, 0, Cmmn_ReadInt32(Position, 0))

    btrGetDirectRecord = BTRCALLID(CShort(23 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr), ClientId)
    If btrGetDirectRecord = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lKey)
    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt32(lDta, 0, Cmmn_ReadInt32(Position, 0))

    btrGetDirectRecord = BTRCALL(CShort(23 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr))
    If btrGetDirectRecord = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lKey)
    Marshal.FreeHGlobal(lDta)
End Function
''' <summary>
''' Without a lock this is operation 24.
''' </summary>
Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
    btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepNext() As Int16
    btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Step operations pass no key buffer; each moves from the position held in pvPB and on status 0
''' loads the record into Fields, leaving Fields untouched on any other status.
''' </summary>
Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepNext = BTRCALLID(CShort(24 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0, ClientId)
    If btrStepNext = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepNext = BTRCALL(CShort(24 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0)
    If btrStepNext = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
''' <summary>
''' IntPtr.Zero sends a data length of 0, and any other pointer sends 4 so the engine reads the
''' position stored there; UnlockKey goes in the key-number slot.
''' </summary>
Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
    Dim l_Position As Int16
    ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests check the same condition.
    If Position = Nothing OrElse Position = IntPtr.Zero Then
        l_Position = 0
    Else
        l_Position = 4
    End If
    btrUnlock = BTRCALLID(27, pvPB, Position, l_Position, System.IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
End Function
Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
    Dim l_Position As Int16
    If Position = Nothing OrElse Position = IntPtr.Zero Then
        l_Position = 0
    Else
        l_Position = 4
    End If
    btrUnlock = BTRCALL(27, pvPB, Position, l_Position, System.IntPtr.Zero, 0, CShort(UnlockKey))
End Function
''' <summary>
''' Operation 30 with pvPB and no buffers.
''' </summary>
Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
    btrClearOwner = BTRCALLID(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrClearOwner() As Int16
    btrClearOwner = BTRCALL(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
End Function
''' <summary>
''' Without a lock this is operation 33.
''' </summary>
Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepFirst() As Int16
    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Base 33 plus Lock_Bias, e.g. 133 with Single_Wait_Record_Lock; on status 0 the record replaces
''' Fields.
''' </summary>
Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepFirst = BTRCALLID(CShort(33 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0, ClientId)
    If btrStepFirst = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepFirst = BTRCALL(CShort(33 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0)
    If btrStepFirst = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
    btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepLast() As Int16
    btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Base 34 plus Lock_Bias; on status 0 the loaded record replaces Fields.
''' </summary>
Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepLast = BTRCALLID(CShort(34 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0, ClientId)
    If btrStepLast = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepLast = BTRCALL(CShort(34 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0)
    If btrStepLast = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepPrevious() As Int16
    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Base 35 plus Lock_Bias, e.g. 435 with Multiple_No_Wait_Record_Lock.
''' </summary>
Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepPrevious = BTRCALLID(CShort(35 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0, ClientId)
    If btrStepPrevious = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)

    btrStepPrevious = BTRCALL(CShort(35 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, System.IntPtr.Zero, 0, 0)
    If btrStepPrevious = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lDta)
End Function
''' <summary>
''' Sends every entry of Fields_ext in one operation 40 call, with the buffer filled by VartoDB_ext.
''' The buffer holds 1131 bytes per entry plus 2, so 3 entries give 3395. CShort overflows above 28
''' entries, since 29 give 32801, and an unset Fields_ext throws. Afterwards the Int16 at offset 0
''' is stored as AmountInserted whatever the status.
''' </summary>
Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = CShort(1131 * pvFieldsExtr.Length + 2)
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    VartoDB_ext(lDta)

    btrInsertExtended = BTRCALLID(40, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr), ClientId)
    pvStatExt.AmountInserted = Cmmn_ReadInt16(lDta, 0)

    Marshal.FreeHGlobal(lKey)
        Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
    Dim l_lDta As Int16 = CShort(1131 * pvFieldsExtr.Length + 2)
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    VartoDB_ext(lDta)

    btrInsertExtended = BTRCALL(40, pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr))
    pvStatExt.AmountInserted = Cmmn_ReadInt16(lDta, 0)

    Marshal.FreeHGlobal(lKey)
        Marshal.FreeHGlobal(lDta)
End Function
''' <summary>
''' Defaults to NoRecordLock, so the operation number is 44.
''' </summary>
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Percentage is written as an Int16 at offset 0 of the data buffer, which then receives the
''' record; Lock_Bias is added to 44, and Fields change only on status 0.
''' </summary>
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt16(lDta, 0, Percentage)

    btrGetByPercentage = BTRCALLID(CShort(44 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr), ClientId)
    If btrGetByPercentage = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lKey)
    Marshal.FreeHGlobal(lDta)
End Function
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
    Dim l_lDta As Int16 = 1129
        Dim lDta As IntPtr = Marshal.AllocHGlobal(l_lDta)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt16(lDta, 0, Percentage)

    btrGetByPercentage = BTRCALL(CShort(44 + CShort(Lock_Bias)), pvPB, lDta, l_lDta, lKey, pbKBL, CShort(Key_nr))
    If btrGetByPercentage = 0 Then Call DBtoStruct(lDta, l_lDta)

    Marshal.FreeHGlobal(lKey)
    Marshal.FreeHGlobal(lDta)
End Function
''' <summary>
''' Operation 45 with a 4-byte reply buffer; only on status 0 is its first Int16 copied into
''' Percentage, otherwise the caller's value stays. The key buffer is allocated but never read.
''' </summary>
Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
    Dim l_PercentageIO As Int16 = 4
        Dim PercentageIO As IntPtr = Marshal.AllocHGlobal(l_PercentageIO)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    btrFindPercentage = BTRCALLID(45, pvPB, PercentageIO, l_PercentageIO, lKey, pbKBL, CShort(Key_nr), ClientId)
    If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(PercentageIO, 0)

    Marshal.FreeHGlobal(lKey)
        Marshal.FreeHGlobal(PercentageIO)
End Function
Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
    Dim l_PercentageIO As Int16 = 4
        Dim PercentageIO As IntPtr = Marshal.AllocHGlobal(l_PercentageIO)
        Dim lKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

    btrFindPercentage = BTRCALL(45, pvPB, PercentageIO, l_PercentageIO, lKey, pbKBL, CShort(Key_nr))
    If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(PercentageIO, 0)

    Marshal.FreeHGlobal(lKey)
        Marshal.FreeHGlobal(PercentageIO)
End Function
End Class
