' Wraps one fixed-layout data file behind a record-manager call interface. Each public method
' allocates unmanaged data and key buffers, calls BTRCALL or BTRCALLID with an operation number,
' and converts the results back into managed properties. Writes go from the Fields object through
' StructtoDB into a 498-byte record, and reads come back through DBtoStruct into that same object,
' while KBtoVar copies a returned key into Keys. Every call on an instance passes the shared pvPB
' buffer, so opening, reading, writing and closing one file all go through the same instance. Most
' operations have a ClientId overload routed through BTRCALLID and a plain one routed through
' BTRCALL, and lock biases are added to the read operation numbers.
Imports lybtrcom.Translate
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class tblkalasql
    ''' <summary>
    ''' A 128-byte buffer passed to every operation here except the two directory calls, which pass
    ''' Nothing. Because it is a field, whatever a call leaves in it carries over to the next call
    ''' on this instance. A new instance starts with its own zero-filled buffer.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Sets the size of every key buffer allocated in this class and the key length sent with it.
    ''' btrGetDirectory also reads its result from a buffer of this size, so the text it gets back
    ''' must fit, terminator included, in these 255 bytes.
    ''' </summary>
    Private pbKBL As Int16 = 255            'max size of the key buffer

    'needed variables
    Private pvStBld As New StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(463) As Byte
    Private pva16(0) As UInt16 'Integer
    Private pva32(0) As UInt32 'Long
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

#Region "-Key-Definitions-"
    ''' <summary>
    ''' btrOpen passes the chosen value in the slot where the other operations pass a key number.
    ''' Every value is zero or negative.
    ''' </summary>
    Enum OpenModes As Integer
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4

        ''' <summary>
        ''' Single Engine File Sharing, use in Multi User enb together with local engine (2009 feature) und
        ''' per thread (2010 feature)
        ''' </summary>
        Single_Engine_File_Sharing = -32                'hex -0x20
        ''' <summary>
        ''' Multi Engine File Sharing, normal open mode for multi user enviroment
        ''' </summary>
        Multi_Engine_File_Sharing = -64                 'hex -0x40
    End Enum

    ''' <summary>
    ''' Each value is added to the base operation number of a read or step. For example, btrGetEqual
    ''' with Single_No_Wait_Record_Lock sends 200 + 5 = 205, and NoRecordLock leaves the plain
    ''' number.
    ''' </summary>
    Enum RecordLocks As Integer
        ''' <summary>
        ''' No Record Lock, normal open mode
        ''' </summary>
        NoRecordLock = 0
        ''' <summary>
        ''' get record with lock, wait if record locked by other user
        ''' </summary>
        Single_Wait_Record_Lock = 100
        ''' <summary>
        ''' get record with lock, return 84 if record locked by other user
        ''' </summary>
        Single_No_Wait_Record_Lock = 200
        ''' <summary>
        ''' get record with lock, wait if record locked by other user
        ''' </summary>
        Multiple_Wait_Record_Lock = 300
        ''' <summary>
        ''' get record with lock, return 84 if record locked by other user
        ''' </summary>
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' btrUnlock sends this value as the key number of operation 27, together with an optional
    ''' 4-byte position.
    ''' </summary>
    Enum Unlock As Integer
        ''' <summary>
        ''' unlock last single record
        ''' </summary>
        SingleRecordLock = 0
        ''' <summary>
        ''' unlock one record from multiple record lock
        ''' </summary>
        OneRecordFromMultipleRecordLock = -1
        ''' <summary>
        ''' unlock all multiple record locks
        ''' </summary>
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Values are sent as the key number of keyed operations. KBtoVar decodes only key0.
    ''' </summary>
    Enum KeyName As Integer
        ''' <summary>
        ''' Index key0: unique asc
        ''' </summary>
        key0 = 0
        ''' <summary>
        ''' The value -1 is sent as the key number. btrInsert, btrUpdate and btrInsertExtended test
        ''' Key_nr &gt;= 0, so for this value they skip reading the key buffer back into Keys.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
#End Region

#Region "-Structs-"
    ''' <summary>
    ''' A reference type holding the last key value decoded by KBtoVar. The Keys property hands out
    ''' this same object, so a saved reference keeps seeing later updates until Keys is replaced.
    ''' </summary>
    Public Class KeysStruct
        Public Class Key0Struct
            Private Number_priv As Decimal = Decimal.Zero
            Public Property Number As Decimal
                Get
                    Number = Number_priv
                End Get
                Set(value As Decimal)
                    Number_priv = value
                End Set
            End Property
        End Class
        '
        Private idx00_key0_priv As Key0Struct = New Key0Struct
        ''' <summary>
        ''' KBtoVar writes through this property into whichever Key0Struct is current. Replacing the
        ''' Key0Struct sends later key updates to the new object.
        ''' </summary>
        Public Property idx00_key0 As Key0Struct
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(value As Key0Struct)
                idx00_key0_priv = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Pack 1 plus the default ANSI character set give one byte per Char. The fields therefore
    ''' occupy offsets 0-1 (packed number), 2, 3-32 (name), 33 and 34-497 (filler), which sums to
    ''' the declared 498 bytes that DBtoStruct reads and StructtoDB writes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=498)>
    Friend Structure FieldsClass_priv
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend NumberBytes() As Byte
        ''' <summary>
        ''' The byte at offset 2, just before the name. StructtoDB sets it to zero on every write.
        ''' </summary>
        Friend z_002_lasqlbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Friend NameChars() As Char
        ''' <summary>
        ''' The byte at offset 33, just before the filler. It is also zeroed on every write.
        ''' </summary>
        Friend z_033_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=464)>
        Friend FillerChars() As Char
        '
        Friend Sub initi()
            ' Gives NumberBytes its two elements. In a fresh structure the array is Nothing, and
            ' StructtoDB indexes elements 0 and 1 directly, so every constructor calls this before
            ' any write can happen.
            ReDim NumberBytes(1)
        End Sub
    End Structure

    ''' <summary>
    ''' Managed copy of one record and the object that bound controls can observe. Every setter
    ''' raises PropertyChanged only when the value really differs, so loading the same record twice
    ''' fires no events the second time.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        '
        Private fldlasqlnr_priv As Decimal = Decimal.Zero
        Public Property Number As Decimal
            Get
                Number = fldlasqlnr_priv
            End Get
            Set(value As Decimal)
                ' Decimal comparison is by value, so 5 and 5.0 count as equal and raise no event.
                If Not fldlasqlnr_priv = value Then
                    fldlasqlnr_priv = value
                    OnPropertyChanged("Number")
                End If
            End Set
        End Property
        '
        Private fldlasqlbez_priv As String = String.Empty
        Public Property Name As String
            Get
                Name = fldlasqlbez_priv
            End Get
            Set(value As String)
                ' VB's string = treats Nothing and an empty string as equal. Assigning Nothing
                ' over an empty Name therefore changes nothing and raises no event.
                If Not fldlasqlbez_priv = value Then
                    fldlasqlbez_priv = value
                    OnPropertyChanged("Name")
                End If
            End Set
        End Property
        '
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(value As String)
                If Not fldfiller_priv = value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        '
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises the event with the property's own name, as the setters above pass it. A listener
        ''' re-reads that one property.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

#End Region

#Region "-Variables-"
    ''' <summary>
    ''' The full path used by btrOpen. The constructors that take a folder keep only the file name
    ''' part of this default.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kalasql.mkd"
    ''' <summary>
    ''' Shared by btrSetDirectory, which sends it, and btrGetDirectory, which overwrites it on
    ''' success.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' The owner name that btrOpen sends. An empty or whitespace-only value means no owner is sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct()
    ''' <summary>
    ''' Decides whether DBtoStruct trims the name and filler strings it reads.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    'locality
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' The records for btrInsertExtended. They must be set through Fields_ext before that call,
    ''' because the array's length sizes the buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Fixed-layout staging copy between the unmanaged buffers and pvFields. Each DBtoStruct
    ''' replaces it whole, and StructtoDB refills it before marshalling.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    'needed structures for extended calls
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' btrGetStat fills this on a successful call. pvStatExt is set by btrInsertExtended.
    ''' </summary>
    Private pvStatInfo As StatInfo

#End Region

#Region "-Constructors-"
    ''' <summary>
    ''' Every constructor ends with initi, so a write can happen before any read.
    ''' </summary>
    Public Sub New()
        Me.pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Trim_Strings sets the starting value of TrimStrings; the property can change it later.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
    Public Sub New(DataPath As String)
        ' Keeps the default file name and replaces only the folder. Passing d:\data yields d:\data
        ' followed by that file name.
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvFieldsIntern.initi()
    End Sub
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        ' Same folder replacement as the single-argument path constructor, combined with the
        ' trimming choice.
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
#End Region

#Region "-Properties-"
    ''' <summary>
    ''' Forwards to the current Fields object, so after Fields is replaced this reads and writes the
    ''' new object.
    ''' </summary>
    Public Property Number As Decimal
        Get
            Number = pvFields.Number
        End Get
        Set(value As Decimal)
            pvFields.Number = value
        End Set
    End Property
    Public Property Name As String
        Get
            Name = pvFields.Name
        End Get
        Set(value As String)
            pvFields.Name = value
        End Set
    End Property
    Public Property fldfiller As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the folder-taking constructors, this replaces the whole path, file name included. It
    ''' is read at the next btrOpen.
    ''' </summary>
    Public Property DataPath As String
        Get
            DataPath = pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen only, so a change matters for the next open.
    ''' </summary>
    Public Property Owner As String
        Get
            Owner = pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Set this before btrSetDirectory. btrGetDirectory fills it after a successful call.
    ''' </summary>
    Public Property Directory As String
        Get
            Directory = pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live object that KBtoVar updates, not a snapshot.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Public Property TrimStrings As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object redirects all later transfers: DBtoStruct fills the new object and
    ''' StructtoDB writes from it. The Number, Name and fldfiller properties also follow the
    ''' replacement.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' The array read by btrInsertExtended. Its length decides the size of the extended data
    ''' buffer.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the AmountInserted value stored by the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Changes only after a successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation As StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

#End Region

#Region "-KeyHelper-"
    ''' <summary>
    ''' Decodes the packed-decimal key in the key buffer into Keys.idx00_key0.Number. It uses the
    ''' same two-byte layout as the record number: three digits, the last in the high nibble of byte
    ''' 1 and the sign in its low nibble. Only key 0 is decoded, and any other key number leaves
    ''' Keys unchanged. For example, bytes 12 3C give the text 123 and so 123, while bytes 00 7D
    ''' give 007, which parses as 7 and is negated to -7.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        If pKey = 0 Then
            Dim bByte, i As Integer
            Dim stBuilder As New StringBuilder(2)
            ' Masking with 240 keeps the high nibble. Dividing by 16 is exact because the masked
            ' value is a multiple of 16, so the Integer assignment does no rounding. Each digit is
            ' inserted at position 0, so the text builds from right to left.
            Dim n As Integer = (Cmmn_ReadByte(pPtr4, 1) And 240) / 16
            stBuilder.Insert(0, n)
            ' Runs once, for byte 0. Its low nibble goes in front of the last digit, then its high
            ' nibble in front of that.
            For i = 2 To 2
                bByte = Marshal.ReadByte(pPtr4, 2 - i)
                n = bByte And 15
                stBuilder.Insert(0, n)
                n = ((bByte And 240) / 16)
                stBuilder.Insert(0, n)
            Next
            ' Decimal.Parse accepts the leading zeros, so 042 becomes 42.
            pvKeys.idx00_key0.Number = Decimal.Parse(stBuilder.ToString())
            n = Cmmn_ReadByte(pPtr4, 1) And 15
            ' Only a sign nibble of 13 makes the value negative. The value 12 or any other nibble
            ' leaves it positive.
            If n = 13 Then
                pvKeys.idx00_key0.Number = Decimal.Negate(pvKeys.idx00_key0.Number)
            End If
        End If
    End Sub
#End Region

#Region "-DataHelper-"
    ''' <summary>
    ''' Copies a 498-byte record from the unmanaged data buffer into pvFieldsIntern and then into
    ''' pvFields. The packed number is decoded as in KBtoVar, and the name and filler become
    ''' strings, trimmed only when TrimStrings is set. pDBL is not read: the structure size alone
    ''' decides how many bytes are copied. Every read method calls this only after a status of 0, so
    ''' a failed read leaves Fields as it was.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim bByte, i As Integer
        Dim stBuilder As StringBuilder
        Dim n As Integer

        ' PtrToStructure creates fresh arrays sized by SizeConst. After this call NumberBytes has
        ' 2 elements, NameChars 30 and FillerChars 464, whatever earlier writes left there.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        stBuilder = New StringBuilder(2)
        ' Same nibble decoding as KBtoVar. Bytes 04 2C, for example, build the text 042 and give
        ' 42.
        n = ((pvFieldsIntern.NumberBytes(1) And 240) / 16)
        stBuilder.Insert(0, n)
        For i = 2 To 2
            bByte = pvFieldsIntern.NumberBytes(2 - i)
            n = (bByte And 15)
            stBuilder.Insert(0, n)
            n = ((bByte And 240) / 16)
            stBuilder.Insert(0, n)
        Next
        pvFields.Number = Decimal.Parse(stBuilder.ToString())
        n = pvFieldsIntern.NumberBytes(1) And 15
        ' A sign nibble of 13 negates the value. The value 12, or any other nibble, keeps it
        ' positive.
        If n = 13 Then
            pvFields.Number = Decimal.Negate(pvFields.Number)
        End If
        '
        If (pvTrimStrings = True) Then
            ' Without trimming, Name comes back padded to its full 30 characters: a name written
            ' as ABC returns as ABC followed by 27 spaces. Trim removes leading and trailing white
            ' space.
            pvFields.Name = New String(pvFieldsIntern.NameChars).Trim
        Else
            pvFields.Name = New String(pvFieldsIntern.NameChars)
        End If
        '
        If (pvTrimStrings = True) Then
            ' The filler is 464 characters long and follows the same trimming rule as Name.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Writes the current Fields as a 498-byte record to pPtr2. The number is stored as packed
    ''' decimal: the last digit goes in the high nibble of byte 1 and the sign in its low nibble (12
    ''' positive, 13 negative). The one or two digits before the last go into byte 0. Example:
    ''' 42 gives bytes 04 2C, 123 gives 12 3C, -7 gives 00 7D, and 0 gives 00 0C.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim i, j As Integer
        ' F0 rounds to a whole number first, so any fraction is lost. For example, 12.6 is stored
        ' as 13.
        Dim st As String = pvFields.Number.ToString("F0")
        Dim A, B, C As Integer
        ' The sign is read before the loop below strips the minus sign. C becomes the low nibble
        ' of byte 1.
        If st.Chars(0) = "-" Then C = 13 Else C = 12
        ' Walks backwards so that removing a character does not shift the indexes still to be
        ' checked. Afterwards st holds digits only, so -42 becomes 42 with C = 13.
        For i = st.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(st.Chars(i)) Then st = st.Remove(i, 1)
        Next i
        j = 0
        ' The last digit goes into the high nibble next to the sign. For 42, A = 2 and byte 1 = 12
        ' + 32 = 44, which is hex 2C.
        A = Cmmn_ChrToInt(st.Chars(st.Length - 1))
        pvFieldsIntern.NumberBytes(1) = C + (A * 16)
        i = st.Length - 2
        ' Pairs two digits into byte 0 while at least two digits precede the last one. Because j
        ' starts at 0, this loop fills at most one byte. For 123: i = 1, B = 2, A = 1, so byte 0 =
        ' 2 + 16 = 18 (hex 12), then j = -1 and i = -1.
        Do While (i > 0) And (j >= 0)
            B = Cmmn_ChrToInt(st.Chars(i))
            A = Cmmn_ChrToInt(st.Chars(i - 1))
            pvFieldsIntern.NumberBytes(j) = B + (A * 16)
            j -= 1
            i -= 2
        Loop
        ' A single leftover digit goes into the low nibble of byte 0: for 42, i is 0 here and 4 is
        ' written, giving 04. With four or more digits j is already -1, so only the last three
        ' digits are kept, and 1234 is written as 23 4C.
        If i >= 0 And j >= 0 Then
            pvFieldsIntern.NumberBytes(j) = Cmmn_ChrToInt(st.Chars(i))
            j -= 1
        End If
        ' Zeroes any byte not filled yet, so a one-digit number such as 7 gets 0 in byte 0. When j
        ' is -1 this loop does nothing.
        For j = j To 0 Step -1
            pvFieldsIntern.NumberBytes(j) = CByte(0)
        Next j
        '
        pvFieldsIntern.z_002_lasqlbez_nullable = CByte(0)
        ' Padding to 30 fills the fixed name area with spaces. Name must not be Nothing at this
        ' point, or PadRight throws before anything is written to the buffer.
        pvFieldsIntern.NameChars = pvFields.Name.PadRight(30).ToCharArray()
        '
        pvFieldsIntern.z_033_filler_nullable = CByte(0)
        ' Pads the filler to its fixed 464 characters. As with Name, fldfiller must not be
        ' Nothing.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(464).ToCharArray()

        ' Writes the whole 498-byte structure, so the buffer passed in must hold at least that
        ' many bytes. Every caller allocates exactly 498.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region

#Region "-BtrBasicFunctions-"
    ''' <summary>
    ''' Opens pvDataPath with operation 0. The file name goes in the key buffer as a zero-terminated
    ''' string in the default encoding, and the owner name, if there is one, goes in the data
    ''' buffer. The open mode takes the key-number slot, and ClientId is passed through to
    ''' BTRCALLID. The call's status is returned unchanged; the rest of this class treats 0 as
    ''' success.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        ' One extra character is appended here, and its byte is later overwritten by the
        ' terminator.
        Dim datafile As String = pvDataPath & Cmmn_GetChar(32)
        Dim pPtr0, pPtr1 As IntPtr
        Dim keyLen, dtLen As Int16
        Dim retCode As Int16

        'Allocate some memory
        keyLen = (System.Text.Encoding.Default.GetByteCount(datafile) + 1)
        ' keyLen is the encoded byte count plus one. A 20-byte path plus the appended character
        ' gives 21 bytes and keyLen 22. All 21 bytes are copied, the zero written at offset 20
        ' replaces the appended character, and offset 21 is left unwritten.
        pPtr0 = System.Runtime.InteropServices.Marshal.AllocHGlobal(keyLen)
        ' An empty or whitespace-only owner is not sent: the data buffer goes out as a zero
        ' pointer with length 0.
        If (pvOwnerName.Trim.Length = 0) Then
            dtLen = 0
            pPtr1 = IntPtr.Zero
        Else
            ' A nonblank owner is sent untrimmed and zero-terminated. dtLen counts its characters
            ' plus one, and one byte fewer than dtLen is copied from its encoding before the zero.
            dtLen = (pvOwnerName.Length + 1)
            pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(dtLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pPtr1, dtLen - 1)
            Cmmn_WriteByte(pPtr1, dtLen - 1, 0)
        End If
        ' Copies the encoded name including the appended character. The next line ends the string
        ' by writing a zero over that last character. The key length sent to the call is the fixed
        ' 255, not keyLen.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(datafile), 0, pPtr0, keyLen - 1)
        Cmmn_WriteByte(pPtr0, keyLen - 2, 0)

        'do some work
        retCode = BTRCALLID(0, pvPB, pPtr1, dtLen, pPtr0, 255, Mode, ClientId)

        'Release the memory
        If (dtLen > 0) Then
            ' The owner buffer is freed only when it was allocated, matching the dtLen > 0 test.
            ' The name buffer is freed next.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr0)

        btrOpen = retCode
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim datafile As String = pvDataPath & Cmmn_GetChar(32)
        Dim pPtr0, pPtr1 As IntPtr
        Dim keyLen, dtLen As Int16
        Dim retCode As Int16

        'Allocate some memory
        keyLen = (System.Text.Encoding.Default.GetByteCount(datafile) + 1)
        pPtr0 = System.Runtime.InteropServices.Marshal.AllocHGlobal(keyLen)
        If (pvOwnerName.Trim.Length = 0) Then
            dtLen = 0
            pPtr1 = IntPtr.Zero
        Else
            dtLen = (pvOwnerName.Length + 1)
            pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(dtLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pPtr1, dtLen - 1)
            Cmmn_WriteByte(pPtr1, dtLen - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(datafile), 0, pPtr0, keyLen - 1)
        Cmmn_WriteByte(pPtr0, keyLen - 2, 0)

        'do some work
        retCode = BTRCALL(0, pvPB, pPtr1, dtLen, pPtr0, 255, Mode)

        'Release the memory
        If (dtLen > 0) Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr0)

        btrOpen = retCode
    End Function

    ''' <summary>
    ''' Operation 1 sends no data or key buffer; only pvPB goes with it.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        btrClose = BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same close through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        btrClose = BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Inserts the current Fields as a new record with operation 2. StructtoDB fills a 498-byte
    ''' data buffer, and a 255-byte key buffer is sent along. On status 0, KBtoVar decodes the
    ''' returned key into Keys unless Key_nr is NoCurrencyChange. The Finally block frees both
    ''' buffers even if StructtoDB throws, for example on a Nothing Name.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr2)
            retCode = BTRCALLID(2, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0) AndAlso (retCode = 0) Then
                KBtoVar(pPtr3, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        End Try
        btrInsert = retCode
    End Function
    ''' <summary>
    ''' Same insert through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr2)
            retCode = BTRCALL(2, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
            If (Key_nr >= 0) AndAlso (retCode = 0) Then
                KBtoVar(pPtr3, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        End Try
        btrInsert = retCode
    End Function

    ''' <summary>
    ''' Sends the current Fields with operation 3. It uses the same buffers, the same key read-back
    ''' into Keys on success and the same Finally cleanup as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        'Do some work....
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr2)
            retCode = BTRCALLID(3, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0) AndAlso (retCode = 0) Then
                KBtoVar(pPtr3, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        End Try
        btrUpdate = retCode
    End Function
    ''' <summary>
    ''' Same update through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        'Do some work....
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr2)
            retCode = BTRCALL(3, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
            If (Key_nr >= 0) AndAlso (retCode = 0) Then
                KBtoVar(pPtr3, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        End Try
        btrUpdate = retCode
    End Function

    ''' <summary>
    ''' Operation 4 sends no data or key buffer; only pvPB goes with it.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        btrDelete = BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

#Region "-get-equal-"
    ''' <summary>
    ''' Passes NoRecordLock, which adds 0 to the operation number.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Looks up a record by key with operation 5 plus the lock bias. VartoKB prepares the key
    ''' buffer before the call. On status 0, DBtoStruct loads the record into Fields and KBtoVar
    ''' refreshes Keys from the key buffer; on any other status both keep their earlier values. Both
    ''' buffers are released before returning.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        ' The lock bias shifts the operation number: Multiple_Wait_Record_Lock gives 300 + 5 =
        ' 305.
        retCode = BTRCALLID(Lock_Bias + 5, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetEqual = retCode
    End Function
    ''' <summary>
    ''' Same lookup through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 5, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetEqual = retCode
    End Function
#End Region

#Region "-get-next-"
    ''' <summary>
    ''' Operation 6 plus the lock bias. It uses a fresh key buffer prepared by VartoKB and, on
    ''' status 0, loads both Fields and Keys, just as btrGetEqual does.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        pPtr3 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 6, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr3)
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        pPtr3 = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 6, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr3)
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = retCode
    End Function

    ''' <summary>
    ''' Passes NoRecordLock, so the operation number stays 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep the key buffer across calls. When KeyBuffer is a zero pointer, a
    ''' 255-byte buffer is allocated, filled by VartoKB and handed back through KeyBuffer. On later
    ''' calls the buffer is sent as it is, so the key the previous call left there is used. The
    ''' buffer is never freed here, so the caller must release it with Marshal.FreeHGlobal. Keys is
    ''' not updated by this overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        ' Only this first-call branch prepares the key. Apart from that, both branches send the
        ' same call and decode Fields the same way.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            retCode = BTRCALLID(Lock_Bias + 6, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If retCode = 0 Then
                DBtoStruct(pPtr2, lDBL)
            End If
        Else
            retCode = BTRCALLID(Lock_Bias + 6, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If retCode = 0 Then
                DBtoStruct(pPtr2, lDBL)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = retCode
    End Function
    ''' <summary>
    ''' Same caller-owned buffer handling as above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            retCode = BTRCALL(Lock_Bias + 6, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr)
            If retCode = 0 Then
                DBtoStruct(pPtr2, lDBL)
            End If
        Else
            retCode = BTRCALL(Lock_Bias + 6, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr)
            If retCode = 0 Then
                DBtoStruct(pPtr2, lDBL)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = retCode
    End Function

    ''' <summary>
    ''' Passes NoRecordLock and forwards KeyBuffer by reference, so an allocation made inside
    ''' reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region "-get-previous-"
    ''' <summary>
    ''' Operation 7 plus the lock bias. It follows the same key preparation, decoding and cleanup as
    ''' the fresh-buffer btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 7, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 7, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = retCode
    End Function


    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant, as for btrGetNext. The buffer is allocated and prepared
    ''' only when KeyBuffer is zero, it is never freed here, and Keys is left unchanged.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        If (KeyBuffer.Equals(IntPtr.Zero) = True) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            retCode = BTRCALLID(Lock_Bias + 7, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retCode = 0) Then
                DBtoStruct(pPtr2, lDBL)
            End If
        Else
            retCode = BTRCALLID(Lock_Bias + 7, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (retCode = 0) Then
                DBtoStruct(pPtr2, lDBL)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = Marshal.AllocHGlobal(lDBL)
        If (KeyBuffer.Equals(IntPtr.Zero) = True) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            retCode = BTRCALL(Lock_Bias + 7, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr)
            If (retCode = 0) Then
                DBtoStruct(pPtr2, lDBL)
            End If
        Else
            retCode = BTRCALL(Lock_Bias + 7, pvPB, pPtr2, lDBL, KeyBuffer, pbKBL, Key_nr)
            If (retCode = 0) Then
                DBtoStruct(pPtr2, lDBL)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = retCode
    End Function


    ''' <summary>
    ''' Passes NoRecordLock and forwards KeyBuffer by reference.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region "-get-greater-"
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias. VartoKB prepares the key, and on status 0 both Fields and
    ''' Keys take the record that was found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 8, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetGreater = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 8, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetGreater = retCode
    End Function

#End Region

#Region "-get-greater-or-equal-"
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same key preparation and decoding as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 9, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetGreaterThanOrEqual = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 9, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetGreaterThanOrEqual = retCode
    End Function

#End Region


#Region "-get-less-than-"
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias. On status 0 both Fields and Keys are loaded.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 10, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLessThan = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 10, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLessThan = retCode
    End Function

#End Region

#Region "-get-less-than-or-equal-"
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same key preparation and decoding as the other
    ''' keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(Lock_Bias + 11, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLessThanOrEqual = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(Lock_Bias + 11, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLessThanOrEqual = retCode
    End Function

#End Region


#Region "-get-first-"
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias, with no VartoKB call. The key buffer goes out unprepared,
    ''' and on status 0 KBtoVar decodes whatever key it holds after the call.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        retCode = BTRCALLID(Lock_Bias + 12, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetFirst = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        retCode = BTRCALL(Lock_Bias + 12, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetFirst = retCode
    End Function
#End Region

#Region "-get-last-"
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst, it sends an unprepared key buffer and
    ''' decodes it into Keys on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        retCode = BTRCALLID(Lock_Bias + 13, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLast = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        retCode = BTRCALL(Lock_Bias + 13, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
            KBtoVar(pPtr3, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetLast = retCode
    End Function
#End Region

#Region "-get-stat-"
    ''' <summary>
    ''' Reads file statistics with operation 15 and key number -1 into pvStatInfo. It takes the
    ''' record length from the Int16 at offset 0, the page size from offset 2, the index count from
    ''' the byte at 4, the file version from the byte at 5 and the record count from the Int32 at 6.
    ''' On a nonzero status no field changes, so StatInformation keeps its previous values. There is
    ''' only a plain overload, with no ClientId.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The key buffer is allocated and sent but never read afterwards.
        retCode = BTRCALL(15, pvPB, pPtr2, lDBL, pPtr3, pbKBL, -1)
        If retCode = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pPtr2, 0)
        End If
        If retCode = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pPtr2, 2)
        End If
        If retCode = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pPtr2, 4)
        End If
        If retCode = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pPtr2, 5)
        End If
        If retCode = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pPtr2, 6)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetStat = retCode
    End Function
#End Region

#Region "-set-directory-"
    ''' <summary>
    ''' Sends pvDirectory with operation 17 as a zero-terminated string in the default encoding,
    ''' placed in the key-buffer slot. No pvPB is passed (Nothing), and the data length is 0.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim hMem1 As IntPtr
        Dim retcode As Int16
        ' Allocates the encoded length plus one. A 7-byte directory, for example, gets an 8-byte
        ' buffer with the zero written at offset 7.
        hMem1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, hMem1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(hMem1, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim Pos As Int16 = 0
        ' Pos is a local set to 0 and sent as the data length.
        retcode = BTRCALLID(17, Nothing, IntPtr.Zero, Pos, hMem1, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(hMem1)
        btrSetDirectory = retcode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim hMem1 As IntPtr
        Dim retcode As Int16
        hMem1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, hMem1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(hMem1, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim Pos As Int16 = 0
        retcode = BTRCALL(17, Nothing, IntPtr.Zero, Pos, hMem1, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(hMem1)
        btrSetDirectory = retcode
    End Function
#End Region

#Region "-get-directory-"
    ''' <summary>
    ''' Operation 18, with Disk_Drive_nr sent as the key number. On status 0, the 255-byte buffer is
    ''' read as ANSI text up to its first zero byte and stored in pvDirectory, where Directory
    ''' returns it. On failure pvDirectory keeps its previous text.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim hMem1 As IntPtr
        Dim retcode As Int16

        hMem1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim Pos As Int16 = 0
        retcode = BTRCALLID(18, Nothing, IntPtr.Zero, Pos, hMem1, pbKBL, Disk_Drive_nr, ClientId)
        If retcode = 0 Then pvDirectory = Marshal.PtrToStringAnsi(hMem1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(hMem1)
        btrGetDirectory = retcode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim hMem1 As IntPtr
        Dim retcode As Int16

        hMem1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim Pos As Int16 = 0
        retcode = BTRCALL(18, Nothing, IntPtr.Zero, Pos, hMem1, pbKBL, Disk_Drive_nr)
        If retcode = 0 Then pvDirectory = Marshal.PtrToStringAnsi(hMem1)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(hMem1)
        btrGetDirectory = retcode
    End Function
#End Region

#Region "-get-position-"
    ''' <summary>
    ''' The caller supplies Position: a pointer to at least 4 bytes of unmanaged memory that serves
    ''' as the 4-byte data buffer of operation 22. Nothing is allocated or freed here.
    ''' btrGetDirectRecord and btrUnlock each read 4 bytes from such a pointer.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region "-get-direct-record-"
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 23 plus the lock bias. The 4-byte value at Position is copied to the start of the
    ''' data buffer before the call, and on status 0 the buffer is decoded by DBtoStruct. Keys is
    ''' not updated, even though a key buffer is allocated and sent with Key_nr.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Position must point to at least 4 readable bytes, for example the memory used with
        ' btrGetPosition.
        Cmmn_WriteInt32(pPtr2, 0, Cmmn_ReadInt32(Position, 0))
        retCode = BTRCALLID(Lock_Bias + 23, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetDirectRecord = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(pPtr2, 0, Cmmn_ReadInt32(Position, 0))
        retCode = BTRCALL(Lock_Bias + 23, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetDirectRecord = retCode
    End Function
#End Region

#Region "-step-next-"
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias, sending no key buffer and key number 0. On status 0 the
    ''' record goes into Fields, while Keys stays unchanged.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALLID(Lock_Bias + 24, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepNext = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALL(Lock_Bias + 24, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepNext = retCode
    End Function

#End Region

#Region "-unlock-"
    ''' <summary>
    ''' Operation 27, with UnlockKey as the key number. A zero Position sends data length 0; any
    ''' other pointer sends 4 bytes from it, for example a position obtained through btrGetPosition
    ''' together with OneRecordFromMultipleRecordLock (-1).
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Int16
        Dim lDBL As Int16
        ' CType(Nothing, IntPtr) is IntPtr.Zero, so both tests check for the zero pointer.
        If (Position = CType(Nothing, IntPtr)) OrElse (Position = IntPtr.Zero) Then lDBL = 0 Else lDBL = 4
        btrUnlock = BTRCALLID(27, pvPB, Position, lDBL, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Int16
        Dim lDBL As Int16
        If (Position = CType(Nothing, IntPtr)) OrElse (Position = IntPtr.Zero) Then lDBL = 0 Else lDBL = 4
        btrUnlock = BTRCALL(27, pvPB, Position, lDBL, IntPtr.Zero, 0, UnlockKey)
    End Function

#End Region

#Region "-clear-owner-"
    ''' <summary>
    ''' Operation 30 sends no data or key buffer; only pvPB goes with it.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "-step-first/last/previous-"
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias, with no key buffer. On status 0 only Fields is loaded.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALLID(Lock_Bias + 33, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepFirst = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALL(Lock_Bias + 33, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepFirst = retCode
    End Function


    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias, decoded into Fields only, like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALLID(Lock_Bias + 34, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepLast = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALL(Lock_Bias + 34, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepLast = retCode
    End Function


    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, with no key buffer and no update to Keys.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALLID(Lock_Bias + 35, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepPrevious = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16

        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        retCode = BTRCALL(Lock_Bias + 35, pvPB, pPtr2, lDBL, IntPtr.Zero, 0, 0)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrStepPrevious = retCode
    End Function

#End Region
#End Region

#Region "-BtrExtendedFunctions-"
    ''' <summary>
    ''' Inserts every record in Fields_ext with a single operation 40. VartoDB_ext fills a buffer of
    ''' 500 bytes per record plus 2, so 3 records need 1502 bytes. After the call the Int16 at
    ''' offset 0 of that buffer is stored as AmountInserted whatever the status. On status 0 the
    ''' returned key is decoded into Keys when Key_nr is 0 or more.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        ' Fields_ext must be set, or Length throws. From 66 records on, 500 * 66 + 2 = 33002
        ' exceeds Int16, and CType throws an OverflowException before anything is allocated, so 65
        ' records (32502 bytes) is the most one call takes.
        Dim lDBL As Int16 = CType(500 * (pvFieldsExtr.Length) + 2, Int16)
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPtr2)
        retCode = BTRCALLID(40, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0) AndAlso (retCode = 0) Then
            KBtoVar(pPtr3, Key_nr)
        End If
        ' Read on every status, so AmountInserted holds whatever the first two bytes of the buffer
        ' contain after the call.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr2, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrInsertExtended = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = CType(500 * (pvFieldsExtr.Length) + 2, Int16)
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPtr2)
        retCode = BTRCALL(40, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If (Key_nr >= 0) AndAlso (retCode = 0) Then
            KBtoVar(pPtr3, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr2, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrInsertExtended = retCode
    End Function

#Region "-getByPercentage-"
    ''' <summary>
    ''' Passes NoRecordLock, which adds 0 to the operation number.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus the lock bias. Percentage is written as an Int16 at the start of the data
    ''' buffer before the call, and on status 0 the returned record goes into Fields. Keys stays
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pPtr2, 0, Percentage)
        retCode = BTRCALLID(Lock_Bias + 44, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetByPercentage = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 498
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pPtr2, 0, Percentage)
        retCode = BTRCALL(Lock_Bias + 44, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            DBtoStruct(pPtr2, lDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrGetByPercentage = retCode
    End Function
#End Region

#Region "-findPercentage-"
    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer. VartoKB prepares the key, and on status 0 the Int16
    ''' at offset 0 is returned through Percentage. On any other status Percentage keeps the
    ''' caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 4
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALLID(45, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr, ClientId)
        If retCode = 0 Then
            Percentage = Cmmn_ReadInt16(pPtr2, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrFindPercentage = retCode
    End Function
    ''' <summary>
    ''' Same as above through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pPtr2, pPtr3 As IntPtr
        Dim lDBL As Int16 = 4
        Dim retCode As Int16
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDBL)
        pPtr3 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr3, Key_nr)
        retCode = BTRCALL(45, pvPB, pPtr2, lDBL, pPtr3, pbKBL, Key_nr)
        If retCode = 0 Then
            Percentage = Cmmn_ReadInt16(pPtr2, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr3)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        btrFindPercentage = retCode
    End Function
#End Region
#End Region


End Class
