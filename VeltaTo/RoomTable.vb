' Wraps one Btrieve data file of 85-byte room records in a .NET class: callers fill Keys and
' Fields, call a btr method, then read Fields and Keys back. Each record method allocates
' unmanaged data and key buffers and fills them from the current values (StructtoDB for records,
' VartoKB for key 0). It then passes an operation code plus any lock bias to Func.BTRCALL, or to
' Func.BTRCALLID when a client id is given. On status 0 it copies the buffers back (DBtoStruct,
' KBtoVar) before freeing them. The position block pvPB is reused by every file operation on the
' instance, so btrOpen has to succeed before record calls, and btrClose ends that use. A non-zero
' status is handed back to the caller as the return value rather than raised.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports lybtrcom
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports System.IO
Partial Public Class RoomTable
    ''' <summary>
    ''' Position block handed to every call that works on the opened file. Because it is a field,
    ''' whatever the engine keeps in it lives on between calls on this instance. A second btrOpen on
    ''' the same instance reuses the same 128 bytes.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length reported for every key buffer and for the directory buffer in btrGetDirectory. Each
    ''' of those buffers is allocated with exactly this many bytes, so the length sent always
    ''' matches the memory behind the pointer.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(25) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As ULong
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double


    ''' <summary>
    ''' Key values exchanged with the key buffer. Only key 0 exists, with one Int32 segment. VartoKB
    ''' writes it into the buffer before keyed reads, and KBtoVar refreshes it after successful
    ''' keyed calls.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_Key0_priv As PrimaryKeySegment = New PrimaryKeySegment

        Public Property idx00_Key0 As PrimaryKeySegment
            Get
                Return idx00_Key0_priv
            End Get
            Set(ByVal value As PrimaryKeySegment)
                idx00_Key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' The single segment of key 0, stored as a 4-byte integer at offset 0 of the key buffer.
        ''' </summary>
        Public Class PrimaryKeySegment
            Private sgm00_raumindex_priv As Integer = 0

            Public Property sgm00_raumindex As Integer
                Get
                    Return sgm00_raumindex_priv
                End Get
                Set(ByVal value As Integer)
                    sgm00_raumindex_priv = value
                End Set
            End Property
        End Class
    End Class
    ''' <summary>
    ''' Passed to btrOpen as the key-number argument of the open call, not added to the operation
    ''' code.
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
    ''' Added to the operation code of read and step calls. For example, btrGetEqual with
    ''' Single_No_Wait_Record_Lock sends 5 + 200 = 205, while NoRecordLock leaves the code
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Sent by btrUnlock as its key number. Whenever a non-zero Position pointer is given, a 4-byte
    ''' position is sent as well.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Key0 selects key 0 in VartoKB and KBtoVar. NoCurrencyChange (-1) makes both of them do
    ''' nothing, because they only act on 0. Insert, update and extended insert also skip KBtoVar
    ''' for any negative key number.
    ''' </summary>
    Public Enum KeyName As Integer
        Key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Byte image of one record as it sits in the data buffer. Pack 1 removes padding, so the
    ''' offsets are: RoomIndex 0, RoomNumber 4, indicator 8, Designation 9–34, indicator 35, Color
    ''' 36–43, indicator 44, FontName 45–65, indicator 66, FontSize 67–74, indicator 75, FontColor
    ''' 76–83, FlagsByte 84. The last byte is 84, so the record is 85 bytes, matching Size and the
    ''' 85-byte data length of the record calls. Resizing one field shifts every later offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=85)>
    Friend Structure FieldsClass_priv
        Friend RoomIndex As Integer
        Friend RoomNumber As Integer
        Friend z_008_raumbezeichnung_nullable As Byte
        ''' <summary>
        ''' Inline 26-byte text at offset 9, marshalled with the structure's default ANSI character
        ''' set. On read the string ends at the first 0 byte. On write it is stored with a
        ''' terminating 0, so at most 25 characters are kept.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=26)>
        Friend Designation As String
        Friend z_035_raumfarbe_nullable As Byte
        ''' <summary>
        ''' A VB Long is 8 bytes, which is why the next indicator byte lies at 44 and not at 40.
        ''' </summary>
        Friend Color As Long
        Friend z_044_raumschriftart_nullable As Byte
        ''' <summary>
        ''' Inline 21-byte text at offset 45, handled the same way as Designation.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)>
        Friend FontName As String
        Friend z_066_schriftgroesse_nullable As Byte
        ''' <summary>
        ''' Stored as an 8-byte double at offset 67.
        ''' </summary>
        <MarshalAs(UnmanagedType.R8)>
        Friend FontSize As Double
        Friend z_075_schriftfarbe_nullable As Byte
        Friend FontColor As Long
        ''' <summary>
        ''' Only bit 0 carries data. DBtoStruct reads it into fldraucher, and StructtoDB rewrites
        ''' the whole byte with just that bit.
        ''' </summary>
        Friend FlagsByte As Byte

        Friend Sub initi()
        End Sub
    End Structure

    ''' <summary>
    ''' Managed values of one record as callers see them. Each setter stores the value and raises
    ''' PropertyChanged only when it differs from the current one. As a result, a load through
    ''' DBtoStruct notifies only the fields that changed since the previous record. FontSize and
    ''' FontColor raise their events under those names, while the other properties raise them under
    ''' their own names.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldraumindex_priv As Integer = 0
        Private fldraumnummer_priv As Integer = 0
        Private fldraumbezeichnung_priv As String = String.Empty
        Private fldraumfarbe_priv As Long = 0
        Private fldraumschriftart_priv As String = String.Empty
        Private fldschriftgroesse_priv As Double = 0
        Private fldschriftfarbe_priv As Long = 0
        Private fldraucher_priv As Boolean = False

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property fldraumindex As Integer
            Get
                Return fldraumindex_priv
            End Get
            Set(ByVal value As Integer)
                If Not (fldraumindex_priv = value) Then
                    fldraumindex_priv = value
                    OnPropertyChanged("fldraumindex")
                End If
            End Set
        End Property
        Public Property fldraumnummer As Integer
            Get
                Return fldraumnummer_priv
            End Get
            Set(ByVal value As Integer)
                If Not (fldraumnummer_priv = value) Then
                    fldraumnummer_priv = value
                    OnPropertyChanged("fldraumnummer")
                End If
            End Set
        End Property
        Public Property fldraumbezeichnung As String
            Get
                Return fldraumbezeichnung_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to "". Assigning Nothing while the
                ' field holds "" therefore stores nothing and raises no event; the same holds for
                ' fldraumschriftart.
                If fldraumbezeichnung_priv <> value Then
                    fldraumbezeichnung_priv = value
                    OnPropertyChanged("fldraumbezeichnung")
                End If
            End Set
        End Property
        Public Property fldraumfarbe As Long
            Get
                Return fldraumfarbe_priv
            End Get
            Set(ByVal value As Long)
                If Not (fldraumfarbe_priv = value) Then
                    fldraumfarbe_priv = value
                    OnPropertyChanged("fldraumfarbe")
                End If
            End Set
        End Property
        Public Property fldraumschriftart As String
            Get
                Return fldraumschriftart_priv
            End Get
            Set(ByVal value As String)
                If fldraumschriftart_priv <> value Then
                    fldraumschriftart_priv = value
                    OnPropertyChanged("fldraumschriftart")
                End If
            End Set
        End Property
        Public Property FontSize As Double
            Get
                Return fldschriftgroesse_priv
            End Get
            Set(ByVal value As Double)
                ' NaN never compares equal to itself, so assigning NaN stores it and raises
                ' PropertyChanged on every assignment, even when NaN is already held.
                If Not (fldschriftgroesse_priv = value) Then
                    fldschriftgroesse_priv = value
                    OnPropertyChanged("FontSize")
                End If
            End Set
        End Property
        Public Property FontColor As Long
            Get
                Return fldschriftfarbe_priv
            End Get
            Set(ByVal value As Long)
                If Not (fldschriftfarbe_priv = value) Then
                    fldschriftfarbe_priv = value
                    OnPropertyChanged("FontColor")
                End If
            End Set
        End Property
        Public Property fldraucher As Boolean
            Get
                Return fldraucher_priv
            End Get
            Set(ByVal value As Boolean)
                If Not (fldraucher_priv = value) Then
                    fldraucher_priv = value
                    OnPropertyChanged("fldraucher")
                End If
            End Set
        End Property

        ''' <summary>
        ''' RaiseEvent runs the handlers synchronously on the setting thread. Handlers therefore run
        ''' in the middle of DBtoStruct while a record is being loaded, before the remaining fields
        ''' are copied.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#Region "Current data path"
    ''' <summary>
    ''' Default file location. The DataPath constructors keep only the file-name part of this value
    ''' and place it under a directory the caller supplies.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\katpsqlraum.mkd"
    ''' <summary>
    ''' Directory sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name that btrOpen sends with the open call. An empty or whitespace-only value means no
    ''' owner is sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
#End Region

#Region "Interface to programmer"
    ''' <summary>
    ''' Written into the key buffer before keyed reads and refreshed from it after successful keyed
    ''' calls.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the two text fields as records are loaded; saving does not trim.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Target of DBtoStruct and source of StructtoDB; the forwarding properties below read and
    ''' write whichever object this holds.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; the array's length sets the size of that call's buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Its AmountInserted is set after each btrInsertExtended, whatever the status.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Its members are set by a successful btrGetStat and keep their old values after a failing
    ''' one.
    ''' </summary>
    Private pvStatInfo As StatInfo


    ''' <summary>
    ''' Keeps the default path and loads text fields untrimmed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only the trimming choice differs from the default constructor.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Example: with DataPath "D:\rooms" the path becomes "D:\rooms\" followed by the default file
    ''' name. The directory of the default location is dropped.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        MyBase.New()
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' These properties forward to the current Fields object, so after Fields is replaced they read
    ''' and write the new object.
    ''' </summary>
    Public Property fldraumindex As Integer
       Get
            Return (pvFields.fldraumindex)
       End Get
       Set(ByVal value As Integer)
            pvFields.fldraumindex = value
       End Set
    End Property
    Public Property fldraumnummer As Integer
       Get
            Return (pvFields.fldraumnummer)
       End Get
       Set(ByVal value As Integer)
            pvFields.fldraumnummer = value
       End Set
    End Property
    Public Property fldraumbezeichnung As String
       Get
            Return (pvFields.fldraumbezeichnung)
       End Get
       Set(ByVal value As String)
            pvFields.fldraumbezeichnung = value
       End Set
    End Property
    Public Property fldraumfarbe As Long
       Get
            Return (pvFields.fldraumfarbe)
       End Get
       Set(ByVal value As Long)
            pvFields.fldraumfarbe = value
       End Set
    End Property
    Public Property fldraumschriftart As String
       Get
            Return (pvFields.fldraumschriftart)
       End Get
       Set(ByVal value As String)
            pvFields.fldraumschriftart = value
       End Set
    End Property
    Public Property FontSize As Double
       Get
            Return (pvFields.FontSize)
       End Get
       Set(ByVal value As Double)
            pvFields.FontSize = value
       End Set
    End Property
    Public Property FontColor As Long
       Get
            Return (pvFields.FontColor)
       End Get
       Set(ByVal value As Long)
            pvFields.FontColor = value
       End Set
    End Property
    Public Property fldraucher As Boolean
       Get
            Return (pvFields.fldraucher)
       End Get
       Set(ByVal value As Boolean)
            pvFields.fldraucher = value
       End Set
    End Property

    ''' <summary>
    ''' Read only inside btrOpen, so a new value takes effect at the next open and does not move a
    ''' file that is already open.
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
    ''' Read only by btrOpen, so it must be set before the open that needs it.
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
    ''' Sent by btrSetDirectory and filled by btrGetDirectory; setting it alone sends nothing.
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
    ''' VartoKB and KBtoVar go through pvKeys at call time, so a replaced object is used from the
    ''' next call on.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return (pvKeys)
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Applies to records loaded after the change; values already in Fields stay as they were.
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
    ''' DBtoStruct writes into whichever object pvFields holds, so PropertyChanged handlers attached
    ''' to a replaced object stop seeing loads.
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
    ''' Must be set to an array before btrInsertExtended, which reads its Length to size the buffer.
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
    ''' Holds what the last btrInsertExtended reported.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return (pvStatExt)
        End Get
    End Property
    ''' <summary>
    ''' Holds what the last successful btrGetStat reported.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return (pvStatInfo)
        End Get
    End Property


#End Region

#Region "Internally used code"

    ''' <summary>
    ''' Last record image. DBtoStruct overwrites it from the data buffer, and StructtoDB assigns
    ''' each of its members before marshalling, so no value from an earlier record is written back.
    ''' </summary>
    Dim pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Fills the key buffer for keyed calls. For key 0 the segment is written as a 4-byte integer
    ''' at offset 0. Any other key number, including NoCurrencyChange, writes nothing and leaves the
    ''' buffer as it was allocated.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Short)
        If (pKey = 0) Then
            Call Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_Key0.sgm00_raumindex)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of VartoKB, used after a successful call. For key 0 it copies the 4-byte value
    ''' at offset 0 of the key buffer into Keys; other key numbers leave Keys unchanged.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        If (pKey = 0) Then
            pvKeys.idx00_Key0.sgm00_raumindex = Cmmn_ReadInt32(pPtr4, 0)
        End If
    End Sub

    ''' <summary>
    ''' Copies 85 bytes from the data buffer into pvFieldsIntern, then moves each value into
    ''' pvFields through its setter, which raises change events. The indicator bytes are not read,
    ''' and pDBL does not affect the copy.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        pvFields.fldraumindex = pvFieldsIntern.RoomIndex
        pvFields.fldraumnummer = pvFieldsIntern.RoomNumber
        ' With TrimStrings on, a stored "Lobby" followed by padding spaces comes back as "Lobby".
        ' With it off, the padding is kept and comparisons against unpadded text fail.
        pvFields.fldraumbezeichnung = If(pvTrimStrings, pvFieldsIntern.Designation.Trim, pvFieldsIntern.Designation)
        pvFields.fldraumfarbe = pvFieldsIntern.Color
        pvFields.fldraumschriftart = If(pvTrimStrings, pvFieldsIntern.FontName.Trim, pvFieldsIntern.FontName)
        pvFields.FontSize = pvFieldsIntern.FontSize
        pvFields.FontColor = pvFieldsIntern.FontColor
        ' Only bit 0 decides the value. For example, a stored 3 gives 3 And 1 = 1, which is True,
        ' and a stored 2 gives 0, which is False.
        pvFields.fldraucher = CType(pvFieldsIntern.FlagsByte And 1, Boolean)
    End Sub

    ''' <summary>
    ''' Builds the record image from pvFields and marshals it over the 85-byte buffer. Each
    ''' indicator byte is written as 0 on every save, and callers have no way to set them.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.RoomIndex = pvFields.fldraumindex
        pvFieldsIntern.RoomNumber = pvFields.fldraumnummer
        pvFieldsIntern.z_008_raumbezeichnung_nullable = 0
        pvFieldsIntern.Designation = pvFields.fldraumbezeichnung
        pvFieldsIntern.z_035_raumfarbe_nullable = 0
        pvFieldsIntern.Color = pvFields.fldraumfarbe
        pvFieldsIntern.z_044_raumschriftart_nullable = 0
        pvFieldsIntern.FontName = pvFields.fldraumschriftart
        pvFieldsIntern.z_066_schriftgroesse_nullable = 0
        pvFieldsIntern.FontSize = pvFields.FontSize
        pvFieldsIntern.z_075_schriftfarbe_nullable = 0
        pvFieldsIntern.FontColor = pvFields.FontColor
        ' Clearing first means no other bit survives, so the byte ends up exactly 0 or 1.
        pvFieldsIntern.FlagsByte = 0
        ' CType(True, Byte) is 255 and CType(False, Byte) is 0, so And 1 turns them into 1 and 0
        ' before the bit is merged in.
        pvFieldsIntern.FlagsByte = (CType(pvFields.fldraucher, Byte) And 1) Or pvFieldsIntern.FlagsByte
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

#End Region

#Region "Btrieve procedures"

    ''' <summary>
    ''' Opens the file at DataPath with operation 0, using the owner name as the data buffer and the
    ''' path as the key buffer. Mode goes in the key-number slot. Both unmanaged buffers are freed
    ''' after the call, whatever its status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short


        ' A space is appended to the path. The terminator write further down lands on that space's
        ' byte position, so the path reaches the call ending in a 0 byte.
        Dim FileDescrpt As String = pvDataPath & Cmmn_GetChar(32)
        Dim FilenamePtr As IntPtr
        ' Counted in bytes of the default encoding, not characters. Example: a 10-byte path gives
        ' an 11-byte FileDescrpt and FilenameL 12. Eleven bytes are copied, and 0 is written at
        ' index 10, over the space.
        Dim FilenameL As Short = System.Text.Encoding.Default.GetByteCount(FileDescrpt) + 1
        Dim FileOwnerPtr As IntPtr
        Dim FileOwnerL As Short
        FilenamePtr = Marshal.AllocHGlobal(FilenameL)

        ' An empty or whitespace-only owner is sent as a zero pointer with length 0, and nothing
        ' is allocated for it.
        If (pvOwnerName.Trim.Length = 0) Then
            FileOwnerL = 0
            FileOwnerPtr = IntPtr.Zero
        Else
            ' The length includes one byte for the 0 terminator. Example: "abc" gives 4, so three
            ' bytes are copied and 0 is written at index 3.
            FileOwnerL = pvOwnerName.Length + 1
            FileOwnerPtr = Marshal.AllocHGlobal(FileOwnerL)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, FileOwnerPtr, FileOwnerL - 1)
            Call Cmmn_WriteByte(FileOwnerPtr, FileOwnerL - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(FileDescrpt), 0, FilenamePtr, FilenameL - 1)
        Call Cmmn_WriteByte(FilenamePtr, FilenameL - 2, 0)

        ' The key-buffer length is given as 255 here, not FilenameL. pvPB is passed so this open
        ' and the later file operations share one position block.
        btrOpen = Func.BTRCALLID(0, pvPB, FileOwnerPtr, FileOwnerL, FilenamePtr, 255, Mode, ClientId)

        ' Only a non-empty owner was allocated, so only that case frees the owner buffer; the zero
        ' pointer is never freed.
        If (FileOwnerL > 0) Then
            Marshal.FreeHGlobal(FileOwnerPtr)
        End If
        Marshal.FreeHGlobal(FilenamePtr)
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but through Func.BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim FileDescrpt As String = pvDataPath & Cmmn_GetChar(32)
        Dim FilenamePtr As IntPtr
        Dim FilenameL As Short = System.Text.Encoding.Default.GetByteCount(FileDescrpt) + 1
        Dim FileOwnerPtr As IntPtr
        Dim FileOwnerL As Short
        FilenamePtr = Marshal.AllocHGlobal(FilenameL)

        If (pvOwnerName.Trim.Length = 0) Then
            FileOwnerL = 0
            FileOwnerPtr = IntPtr.Zero
        Else
            FileOwnerL = pvOwnerName.Length + 1
            FileOwnerPtr = Marshal.AllocHGlobal(FileOwnerL)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, FileOwnerPtr, FileOwnerL - 1)
            Call Cmmn_WriteByte(FileOwnerPtr, FileOwnerL - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(FileDescrpt), 0, FilenamePtr, FilenameL - 1)
        Call Cmmn_WriteByte(FilenamePtr, FilenameL - 2, 0)

        btrOpen = Func.BTRCALL(0, pvPB, FileOwnerPtr, FileOwnerL, FilenamePtr, 255, Mode)

        If (FileOwnerL > 0) Then
            Marshal.FreeHGlobal(FileOwnerPtr)
        End If
        Marshal.FreeHGlobal(FilenamePtr)
    End Function

    ''' <summary>
    ''' Operation 1 on the shared position block. It needs no data or key buffer and leaves Fields
    ''' and Keys untouched.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short

        Return Func.BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function

    ''' <summary>
    ''' Writes Fields as a new record with operation 2. On status 0 with Key0, the key buffer holds
    ''' the key of the written record and Keys is refreshed from it; NoCurrencyChange skips that
    ''' step. The Finally block frees both buffers even when marshalling or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)

        Try
            ' Must come before the call, because the freshly allocated buffer has no record in it
            ' until StructtoDB marshals Fields into it.
            Call StructtoDB(pDTAPTR)

            Dim retval As Short = Func.BTRCALLID(2, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0) AndAlso (retval = 0) Then
                Call KBtoVar(pKEYPTR, Key_nr)
            End If
            btrInsert = retval
        Finally
            Marshal.FreeHGlobal(pKEYPTR)
            Marshal.FreeHGlobal(pDTAPTR)
        End Try
    End Function

    ''' <summary>
    ''' Same as the client-id overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)

        Try
            Call StructtoDB(pDTAPTR)

            Dim retval As Short = Func.BTRCALL(2, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
            If (Key_nr >= 0) AndAlso (retval = 0) Then
                Call KBtoVar(pKEYPTR, Key_nr)
            End If
            btrInsert = retval
        Finally
            Marshal.FreeHGlobal(pKEYPTR)
            Marshal.FreeHGlobal(pDTAPTR)
        End Try
    End Function
    ''' <summary>
    ''' Operation 3 rewrites the record the position block currently stands on with the values in
    ''' Fields. The key handling and buffer freeing are the same as in btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)

        Try
            Call StructtoDB(pDTAPTR)

            Dim retval As Short = Func.BTRCALLID(3, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0) AndAlso (retval = 0) Then
                Call KBtoVar(pKEYPTR, Key_nr)
            End If
            btrUpdate = retval
        Finally
            Marshal.FreeHGlobal(pKEYPTR)
            Marshal.FreeHGlobal(pDTAPTR)
        End Try
    End Function

    ''' <summary>
    ''' Same as the client-id overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)

        Try
            Call StructtoDB(pDTAPTR)

            Dim retval As Short = Func.BTRCALL(3, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
            If (Key_nr >= 0) AndAlso (retval = 0) Then
                Call KBtoVar(pKEYPTR, Key_nr)
            End If
            btrUpdate = retval
        Finally
            Marshal.FreeHGlobal(pKEYPTR)
            Marshal.FreeHGlobal(pDTAPTR)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 removes the record the position block stands on. No buffers are passed, and
    ''' Fields and Keys keep their values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short

        Return Func.BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overloads pass NoRecordLock, so the operation code goes out as 5 unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Looks up the record whose key equals Keys. VartoKB writes the search value, then operation 5
    ''' + Lock_Bias runs. On status 0 Fields and Keys are reloaded from the two buffers; on any
    ''' other status both keep their previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(5 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetEqual = retval
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(5 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetEqual = retval
    End Function
    ''' <summary>
    ''' Operation 6 + Lock_Bias. The key buffer is newly allocated on each call, so VartoKB rebuilds
    ''' it from Keys, which the previous successful keyed call refreshed through KBtoVar. Changing
    ''' Keys between two calls therefore changes what is sent.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetNext = retval
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetNext = retval
    End Function

    ''' <summary>
    ''' Overloads that only fill in NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' For callers that keep one key buffer across calls. If KeyBuffer is zero, pbKBL bytes are
    ''' allocated, filled from Keys and handed back through the ByRef argument, and later calls pass
    ''' the same pointer unchanged. This method neither frees the buffer nor runs KBtoVar, so Keys
    ''' is not refreshed. The caller releases the buffer with Marshal.FreeHGlobal when finished.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        Dim retval As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            retval = Func.BTRCALLID(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        Else
            ' An existing buffer is sent as it is, without VartoKB, so the value left in it by the
            ' previous call is the one used.
            retval = Func.BTRCALLID(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        End If
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetNext = retval
    End Function
    ''' <summary>
    ''' Same as the client-id overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        Dim retval As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            retval = Func.BTRCALL(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        Else
            retval = Func.BTRCALL(6 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        End If
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetNext = retval
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 + Lock_Bias; the rebuilding of the key buffer from Keys works as in btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetPrevious = retval
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetPrevious = retval
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 with a caller-owned key buffer. Allocation, ownership and the absence of KBtoVar
    ''' work as in the matching btrGetNext overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        Dim retval As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            retval = Func.BTRCALLID(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        Else
            retval = Func.BTRCALLID(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        End If
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetPrevious = retval
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        Dim retval As Short
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            retval = Func.BTRCALL(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        Else
            retval = Func.BTRCALL(7 + Lock_Bias, pvPB, pDTAPTR, pDTAL, KeyBuffer, pbKBL, Key_nr)
            If (retval = 0) Then
                DBtoStruct(pDTAPTR, pDTAL)
            End If
        End If
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetPrevious = retval
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 + Lock_Bias searches from the value in Keys. On status 0 Fields and Keys hold
    ''' the found record and its key.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(8 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetGreater = retval
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(8 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetGreater = retval
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 + Lock_Bias; buffers and reloading work as in btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(9 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetGreaterThanOrEqual = retval
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(9 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetGreaterThanOrEqual = retval
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 + Lock_Bias; buffers and reloading work as in btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(10 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLessThan = retval
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(10 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLessThan = retval
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 + Lock_Bias; buffers and reloading work as in btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(11 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLessThanOrEqual = retval
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(11 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLessThanOrEqual = retval
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 + Lock_Bias. There is no VartoKB, because the key buffer is only read back. On
    ''' status 0, KBtoVar sets Keys to the key of the first record.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Dim retval As Short = Func.BTRCALLID(12 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetFirst = retval
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Dim retval As Short = Func.BTRCALL(12 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetFirst = retval
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 + Lock_Bias; like btrGetFirst, the key buffer is only read back afterwards.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Dim retval As Short = Func.BTRCALLID(13 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLast = retval
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Dim retval As Short = Func.BTRCALL(13 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetLast = retval
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. The status bytes are read from the data buffer: Int16
    ''' RecordLength at 0, Int16 PageSize at 2, byte NrOfIndexes at 4, byte FileVersion at 5, Int32
    ''' RecordCount at 6. Each is stored only on status 0; otherwise pvStatInfo keeps its previous
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Dim retval As Short = Func.BTRCALL(15, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, -1)
        If (retval = 0) Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pDTAPTR, 0)
        End If
        If (retval = 0) Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pDTAPTR, 2)
        End If
        If (retval = 0) Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pDTAPTR, 4)
        End If
        If (retval = 0) Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pDTAPTR, 5)
        End If
        If (retval = 0) Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pDTAPTR, 6)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrGetStat = retval
    End Function

    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' The directory is sent null-terminated: its encoded bytes are copied, then 0 is written
        ' right after them.
        Dim Path As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, Path, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call Cmmn_WriteByte(Path, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' Operation 17 passes no position block, so it does not depend on an open file. The
        ' terminated directory goes in the key-buffer slot with length 0.
        btrSetDirectory = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, Path, 0, 0, ClientId)
        Marshal.FreeHGlobal(Path)
    End Function

    Public Overridable Function btrSetDirectory() As Short
        Dim Path As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, Path, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call Cmmn_WriteByte(Path, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, Path, 0, 0)
        Marshal.FreeHGlobal(Path)
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot. The returned text is read as ANSI up
    ''' to the first 0 byte and stored in Directory only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim MyDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, MyDir, pbKBL, Disk_Drive_nr, ClientId)
        If (btrGetDirectory = 0) Then
            pvDirectory = Marshal.PtrToStringAnsi(MyDir)
        End If
        Marshal.FreeHGlobal(MyDir)
    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim MyDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, MyDir, pbKBL, Disk_Drive_nr)
        If (btrGetDirectory = 0) Then
            pvDirectory = Marshal.PtrToStringAnsi(MyDir)
        End If
        Marshal.FreeHGlobal(MyDir)
    End Function


    ''' <summary>
    ''' Operation 22. Position must point at at least 4 bytes of caller memory, which receive the
    ''' position. btrGetDirectRecord and btrUnlock read a position from memory of that same form.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

        Return Func.BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overloads that fill in NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4-byte position from the caller's memory to offset 0 of the data buffer, then
    ''' runs operation 23 + Lock_Bias. On status 0 the same buffer holds the record, which is loaded
    ''' into Fields. Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt32(pDTAPTR, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALLID(23 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (btrGetDirectRecord = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt32(pDTAPTR, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALL(23 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (btrGetDirectRecord = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 + Lock_Bias moves through records using only the data buffer. It passes no key
    ''' buffer and leaves Keys untouched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepNext = Func.BTRCALLID(24 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0, ClientId)
        If (btrStepNext = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepNext = Func.BTRCALL(24 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0)
        If (btrStepNext = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    ''' <summary>
    ''' In VB, Nothing for an IntPtr equals IntPtr.Zero, so both tests check the same value. A zero
    ''' pointer sends length 0; any other pointer sends the 4 bytes it points at. UnlockKey goes in
    ''' the key-number slot.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim PosL As Short
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            PosL = 0
        Else
            PosL = 4
        End If
        btrUnlock = Func.BTRCALLID(27, pvPB, Position, PosL, Nothing, 0, UnlockKey, ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim PosL As Short
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            PosL = 0
        Else
            PosL = 4
        End If
        btrUnlock = Func.BTRCALL(27, pvPB, Position, PosL, Nothing, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 on the open file, with an empty data buffer.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, Nothing, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short

        Return Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, Nothing, 0, 0)
    End Function


    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 + Lock_Bias; no key buffer is used, and Fields is loaded on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepFirst = Func.BTRCALLID(33 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0, ClientId)
        If (btrStepFirst = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepFirst = Func.BTRCALL(33 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0)
        If (btrStepFirst = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 + Lock_Bias; handled like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepLast = Func.BTRCALLID(34 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0, ClientId)
        If (btrStepLast = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepLast = Func.BTRCALL(34 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0)
        If (btrStepLast = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 + Lock_Bias; handled like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepPrevious = Func.BTRCALLID(35 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0, ClientId)
        If (btrStepPrevious = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        btrStepPrevious = Func.BTRCALL(35 + Lock_Bias, pvPB, pDTAPTR, pDTAL, Nothing, 0, 0)
        If (btrStepPrevious = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    ''' <summary>
    ''' Sizes the buffer at 87 bytes per record plus 2. For example, 3 records give 263 bytes. Under
    ''' VB's default overflow checking, 377 records give 87 × 377 + 2 = 32801, which exceeds Short,
    ''' so the assignment throws before anything is allocated. An unset array throws at Length.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 87 * pvFieldsExtr.Length + 2
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        ' The buffer holds no data until VartoDB_ext has run, so this step has to come before
        ' operation 40.
        Call VartoDB_ext(pDTAPTR)

        Dim retval As Short = Func.BTRCALLID(40, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0) AndAlso (retval = 0) Then
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        ' Read whatever the status returned, from the first two bytes of the buffer after the
        ' call.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDTAPTR, 0)
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrInsertExtended = retval
    End Function

    ''' <summary>
    ''' Same as the client-id overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pDTAL As Short = 87 * pvFieldsExtr.Length + 2
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(pDTAPTR)

        Dim retval As Short = Func.BTRCALL(40, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (Key_nr >= 0) AndAlso (retval = 0) Then
            Call KBtoVar(pKEYPTR, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDTAPTR, 0)
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrInsertExtended = retval
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer, then runs operation 44 +
    ''' Lock_Bias. On status 0 the buffer holds a record, which is loaded into Fields. Keys is not
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt16(pDTAPTR, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(44 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (btrGetByPercentage = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDTAL As Short = 85
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt16(pDTAPTR, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(44 + Lock_Bias, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (btrGetByPercentage = 0) Then
            DBtoStruct(pDTAPTR, pDTAL)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
    End Function

    ''' <summary>
    ''' Operation 45 locates the record from Keys through VartoKB and uses a 4-byte data buffer. On
    ''' status 0 the Int16 at offset 0 is copied to Percentage; otherwise Percentage keeps the
    ''' caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim pDTAL As Short = 4
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALLID(45, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr, ClientId)
        If (retval = 0) Then
            Percentage = Cmmn_ReadInt16(pDTAPTR, 0)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrFindPercentage = retval
    End Function

    ''' <summary>
    ''' Same as the client-id overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim pDTAL As Short = 4
        Dim pDTAPTR, pKEYPTR As IntPtr
        pDTAPTR = Marshal.AllocHGlobal(pDTAL)
        pKEYPTR = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pKEYPTR, Key_nr)
        Dim retval As Short = Func.BTRCALL(45, pvPB, pDTAPTR, pDTAL, pKEYPTR, pbKBL, Key_nr)
        If (retval = 0) Then
            Percentage = Cmmn_ReadInt16(pDTAPTR, 0)
        End If
        Marshal.FreeHGlobal(pKEYPTR)
        Marshal.FreeHGlobal(pDTAPTR)
        btrFindPercentage = retval
    End Function

#End Region

End Class
