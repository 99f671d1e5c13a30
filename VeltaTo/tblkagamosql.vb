Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports System.Text

Partial Public Class tblkagamosql

    Inherits System.Object
    ' System.Object is the default for a class or structure declaration.

    ' Declaration Section
    ' -------------------
    Dim pvPB(128 - 1) As Byte
    ''' <summary>
    ''' Every key buffer is allocated and announced at 255 bytes, the largest key length the engine
    ''' accepts, so any key fits.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Dim pvStBld As New StringBuilder
    Dim pvPtr, pvPtr2 As IntPtr
    Dim pvGC As GCHandle
    Dim pvaBt((87) - 1) As Byte
    Dim pva16(1 - 1) As UInt16
    Dim pva32(1 - 1) As UInt32
    Dim pva64(1 - 1) As UInt64
    Dim pvaSng(1 - 1) As Single
    Dim pvaDbl(1 - 1) As Double

    Private pvDataPath As String = "k:\testkasse\psql\kagamosql.mkd"
    Dim pvDirectory As String = String.Empty
    Dim pvOwnerName As String = String.Empty

    Dim pvKeys As KeysStruct = New KeysStruct 'local instance
    Dim pvTrimStrings As Boolean = False
    Dim pvFields As FieldsClass = New FieldsClass 'local instance
    Dim pvFieldsExtr() As FieldsClass
    Dim pvFieldsIntern As FieldsClass_priv
    Dim pvStatExt As lybtrcom.Globals.StatExtended
    Dim pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary> Initialisiert: Constructor-Instance
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Add any initialization after the MyBase.New() call.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary> Initialisiert: Constructor-Instance, Trims
    ''' </summary>
    ''' <param name="Trim_Strings"></param>
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()

        ' Add any initialization after the MyBase.New() call.
        pvTrimStrings = Trim_Strings
        ' Every constructor must call initi before any insert or update, or the BCD array is
        ' Nothing when StructtoDB writes into it.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary> Initialisiert: Constructor-Instance, GlobalPath
    ''' </summary>
    ''' <param name="DataPath"></param>
    Public Sub New(ByVal DataPath As String)
        ' Only the folder is taken from DataPath. The file name of the default path is kept and
        ' combined with it. The DataPath property, by contrast, replaces the whole path.
        MyBase.New()

        ' Add any initialization after the MyBase.New() call.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))

        pvFieldsIntern.initi()
    End Sub

    ''' <summary> Initialisiert: Constructor-Instance, GlobalPath, Trims
    ''' </summary>
    ''' <param name="DataPath"></param>
    ''' <param name="Trim_Strings"></param>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()

        ' Add any initialization after the MyBase.New() call.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub


    ''' <summary>Gets or sets the data to field "gamosqlkurz"</summary>
    ''' <value>Data of field gamosqlkurz</value>
    ''' <returns>Data of field gamosqlkurz</returns>
    Public Property ShortName() As String

        Get
            ShortName = pvFields.fldgamosqlkurz
        End Get
        Set(ByVal Value As String)
            pvFields.fldgamosqlkurz = Value
        End Set
    End Property

    ''' <summary>Gets or sets the data to field "gamosqlzeilennr"</summary>
    ''' <value>Data of field gamosqlzeilennr</value>
    ''' <returns>Data of field gamosqlzeilennr</returns>
    Public Property fldgamosqlzeilennr() As Decimal

        Get
            fldgamosqlzeilennr = pvFields.fldgamosqlzeilennr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldgamosqlzeilennr = Value
        End Set
    End Property

    ''' <summary>Gets or sets the data to field "gamosqlmotiv"</summary>
    ''' <value>Data of field gamosqlmotiv</value>
    ''' <returns>Data of field gamosqlmotiv</returns>
    Public Property fldgamosqlmotiv() As String

        Get
            fldgamosqlmotiv = pvFields.fldgamosqlmotiv
        End Get
        Set(ByVal Value As String)
            pvFields.fldgamosqlmotiv = Value
        End Set
    End Property

    ''' <summary>Gets or sets the data to field "filler"</summary>
    ''' <value>Data of field filler</value>
    ''' <returns>Data of field filler</returns>
    Public Property fldfiller() As String

        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>Gets or sets the GlobalPath of database tblkagamosql</summary>
    ''' <value>Data of GlobalPath of database "tblkagamosql"</value>
    ''' <returns>Data of GlobalPath of database "tblkagamosql"</returns>
    Public Property DataPath() As String

        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>Gets or sets the OwnerName of database tblkagamosql</summary>
    ''' <value>Data of Ownername of database "tblkagamosql"</value>
    ''' <returns>Data of Ownername of database "tblkagamosql"</returns>
    Public Property Owner() As String

        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>Gets or sets the Directory of database tblkagamosql</summary>
    ''' <value>Data of Directory-Path of database "tblkagamosql"</value>
    ''' <returns>Data Directory of database "tblkagamosql"</returns>
    Public Property Directory() As String

        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>Gets or sets the Keys of database tblkagamosql</summary>
    ''' <value>Data of Keys of database "tblkagamosql"</value>
    ''' <returns>Data of Keys of database "tblkagamosql"</returns>
    Public Property Keys() As KeysStruct

        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            ' Keys returns the live instance, so changing its properties changes the search key of
            ' the next get.
            pvKeys = Value
        End Set
    End Property

    ''' <summary>Gets or sets the TrimStrings and Skip the first (pad)character of database tblkagamosql</summary>
    ''' <value>Data of TrimStrings of database "tblkagamosql"</value>
    ''' <returns>Data of TrimStrings of database "tblkagamosql"</returns>
    Public Property TrimStrings() As Boolean

        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            ' This affects reads only. Writes always pad to the fixed widths.
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>Gets or sets the structure of all fields of database tblkagamosql</summary>
    ''' <value>The structure is given from class FieldsClass's structure. The fields of this structure
    ''' are publicly available</value>
    ''' <returns>Data of all fields of database "tblkagamosql"</returns>
    Public Property Fields() As FieldsClass

        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            ' Replacing Fields swaps the object this class reads into and writes from. Handlers
            ' attached to the old object receive no further events.
            pvFields = Value
        End Set
    End Property

    ''' <summary>Gets or sets the structure of all fields (multiple) of database tblkagamosql</summary>
    ''' <value>The structure is given from class FieldsClass's structure. The fields of this structure
    ''' are publicly available</value>
    ''' <returns>Data of all fields (multiple) of database "tblkagamosql"</returns>
    Public Property Fields_ext() As FieldsClass()

        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>Gets the Extended StatistikInfos (Writing) of database (and Index for insert_extended) tblkagamosql</summary>
    ''' <returns>Written Record Count of database (and Index for insert_extended) "tblkagamosql",
    ''' from Inserted_InLastStep, Inserted_InLastStep2, InsertExtended_Index_Number</returns>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>Gets the StatistikInfos of database tblkagamosql, RecordLength, PageSize, NrOfIndexes, FileVersion, RecordCount</summary>
    ''' <returns>Reading Statistik Data of database "tblkagamosql",
    ''' RecordLength, PageSize, NrOfIndexes, FileVersion, RecordCount </returns>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

#Region "intern: Cobol DB to Struct to Array and Array to Struct to DB"
    ' ***********************************************************************************
    ' Private intern: Cobol DB to Struct to Array and Array to Struct to DB
    ' ***********************************************************************************
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' ######################################################################
        ' ######## This is machine generated
        ' ######################################################################

        Dim obj As Object
        Dim pvLoLevelByte2, pvLoop02 As Integer
        Dim pvLoLevelStr2 As StringBuilder
        Dim pvLoLevelInt2 As Integer

        ' The buffer is copied through the declared layout of FieldsClass_priv. pDBL is not
        ' consulted, so the buffer must hold a full 102-byte record.
        obj = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        Me.pvFieldsIntern = If(obj Is Nothing, Nothing, CType(obj, FieldsClass_priv))

        ' ### Field: (pvLoByte: 0, BlockType: Cobol)
        If pvTrimStrings = True Then
            ' Trim removes the space padding that StructtoDB adds with PadRight. Without
            ' TrimStrings the strings keep their full fixed widths of 8, 2 and 87 characters.
            pvFields.fldgamosqlkurz = New String(pvFieldsIntern._shortNameChars).Trim
        Else
            pvFields.fldgamosqlkurz = New String(pvFieldsIntern._shortNameChars)
        End If
        pvLoLevelStr2 = New StringBuilder(3)
        ' The line number is a three-byte packed decimal: five digit nibbles, then a sign nibble.
        ' The high nibble of the last byte holds the lowest digit. Each Insert(0, ...) prepends,
        ' so the string grows from the right. Example: bytes 00 12 3C give "3", then "23", "123",
        ' "0123", "00123", parsed as 123.
        pvLoLevelInt2 = CInt((pvFieldsIntern._lineNumberBcd(2) And 240) / 16)
        pvLoLevelStr2.Insert(0, pvLoLevelInt2)
        For pvLoop02 = 2 To 3

            ' pvLoop02 values 2 and 3 select bytes 1 and 0, walking towards the most significant
            ' byte. The low nibble is taken first because it is the lower digit of the pair.
            pvLoLevelByte2 = pvFieldsIntern._lineNumberBcd(3 - pvLoop02)
            pvLoLevelInt2 = pvLoLevelByte2 And 15
            pvLoLevelStr2.Insert(0, pvLoLevelInt2)
            pvLoLevelInt2 = CInt((pvLoLevelByte2 And 240) / 16)
            pvLoLevelStr2.Insert(0, pvLoLevelInt2)

        Next

        ' Decimal.Parse sees only digits here, so the sign has to be applied afterwards from the
        ' sign nibble.
        pvFields.fldgamosqlzeilennr = Decimal.Parse(pvLoLevelStr2.ToString)

        pvLoLevelInt2 = pvFieldsIntern._lineNumberBcd(2) And 15
        ' Only sign nibble 13 makes the value negative; 12 and any other value are read as
        ' positive. Example: 00 12 3D gives -123.
        If pvLoLevelInt2 = 13 Then
            pvFields.fldgamosqlzeilennr = Decimal.Negate(pvFields.fldgamosqlzeilennr)
        End If


        ' ### Field: (pvLoByte: 11, BlockType: Cobol)
        If pvTrimStrings = True Then
            pvFields.fldgamosqlmotiv = New String(pvFieldsIntern._motiveChars).Trim
        Else
            pvFields.fldgamosqlmotiv = New String(pvFieldsIntern._motiveChars)
        End If


        ' ### Field: (pvLoByte: 14, BlockType: Cobol)
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If

    End Sub
    ''' <summary>
    ''' Packs pvFields into the 102-byte record layout and writes it to pPtr2, which must point to
    ''' at least 102 bytes.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' ######################################################################
        ' ######## This is machine generated
        ' ######################################################################

        Dim pvLoLevelByte, pvBytePtr As Integer
        Dim pvLoLevelStr As String
        Dim pvLoLevelInt, pvLowInt, pvSignInt As Integer


        ' ### Field: (pvLoByte: 0, BlockType: Cobol)
        pvFieldsIntern._shortNameChars = pvFields.fldgamosqlkurz.PadRight(8).ToCharArray

        ' ### Field: (pvLoByte: 8, BlockType: Cobol)

        pvLoLevelStr = pvFields.fldgamosqlzeilennr.ToString("F0")

        ' The sign is taken from the formatted text before the digits are filtered. 13 means
        ' negative and 12 positive, the same nibbles DBtoStruct reads back.
        If pvLoLevelStr.Chars(0) = "-" Then
            pvSignInt = 13
        Else
            pvSignInt = 12
        End If

        For pvLoLevelByte = (pvLoLevelStr.Length - 1) To 0 Step -1
            ' Characters rejected by Cmmn_IsDigit are dropped. The minus sign is already recorded
            ' in pvSignInt, so the packing below must see digits only.
            If Cmmn_IsDigit(pvLoLevelStr.Chars(pvLoLevelByte)) = False Then
                pvLoLevelStr = pvLoLevelStr.Remove(pvLoLevelByte, 1)
            End If
        Next

        pvBytePtr = 1

        ' The last digit goes into the high nibble of byte 2 and the sign into its low nibble.
        ' Example: 123 gives byte 2 = 3 * 16 + 12 = 60 (3C).
        pvLoLevelInt = Cmmn_ChrToInt(pvLoLevelStr.Chars(pvLoLevelStr.Length - 1))

        pvFieldsIntern._lineNumberBcd(2) = CByte(pvSignInt + (pvLoLevelInt * 16))

        pvLoLevelByte = pvLoLevelStr.Length - 2
        ' Pairs of digits are packed right to left, with the earlier digit in the high nibble. For
        ' 123 this writes byte 1 = 1 * 16 + 2 = 18 (12) and leaves pvBytePtr at 0.
        Do While pvLoLevelByte > 0 And pvBytePtr >= 0
            pvLowInt = Cmmn_ChrToInt(pvLoLevelStr.Chars(pvLoLevelByte))
            pvLoLevelInt = Cmmn_ChrToInt(pvLoLevelStr.Chars(pvLoLevelByte - 1))

            pvFieldsIntern._lineNumberBcd(pvBytePtr) = CByte(pvLowInt + (pvLoLevelInt * 16))
            pvBytePtr -= 1
            pvLoLevelByte -= 2
        Loop

        ' A single leftover digit fills only the low nibble of the next byte towards the front.
        If pvLoLevelByte >= 0 And pvBytePtr >= 0 Then
            pvFieldsIntern._lineNumberBcd(pvBytePtr) = CByte(Cmmn_ChrToInt(pvLoLevelStr.Chars(pvLoLevelByte)))
            pvBytePtr -= 1
        End If

        ' Bytes the digits did not reach are zeroed, so packed digits from an earlier record in
        ' pvFieldsIntern do not survive. For 123 this clears byte 0, giving 00 12 3C.
        For pvBytePtr = pvBytePtr To 0 Step -1
            pvFieldsIntern._lineNumberBcd(pvBytePtr) = 0
        Next


        ' ### Field: (pvLoByte: 11, BlockType: Cobol)
        pvFieldsIntern.z_011_gamosqlmotiv_nullable = CByte(0)
        pvFieldsIntern._motiveChars = pvFields.fldgamosqlmotiv.PadRight(2).ToCharArray

        ' ### Field: (pvLoByte: 14, BlockType: Cobol)
        pvFieldsIntern.z_014_filler_nullable = CByte(0)
        ' The filler is padded to 87 characters, so every record written carries the full 102
        ' bytes.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(87).ToCharArray

        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region
#Region "btrOpen"
    ' ***********************************************************************************
    ' Public Overridable btrOpen(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvSrvL As Int16
        Dim pvStr As String
        Dim pvBytePtr As IntPtr
        Dim pvNameL As Int16
        Dim pvStat As Int16

        ' The engine expects the file path in the key buffer as a null-terminated string. A space
        ' is appended and then overwritten by the terminator at pvSrvL - 2. Example: a
        ' 10-character path gives pvSrvL 12, copies 11 bytes and writes 0 at offset 10.
        pvStr = pvDataPath & Cmmn_GetChar(32) 'Space(1)
        pvSrvL = CType(System.Text.Encoding.Default.GetByteCount(pvStr) + 1, Int16)
        pvBytePtr = Marshal.AllocHGlobal(pvSrvL)

        ' A blank owner name means no owner, so the data buffer is a null pointer with length 0.
        ' Otherwise the name goes in the data buffer null-terminated, and its length includes the
        ' terminator.
        If pvOwnerName.Trim.Length = 0 Then
            pvNameL = 0
            pvDtaPtr = IntPtr.Zero
        Else
            pvNameL = CType(pvOwnerName.Length + 1, Int16)
            pvDtaPtr = Marshal.AllocHGlobal(pvNameL)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvDtaPtr, (pvNameL - 1))
            Cmmn_WriteByte(pvDtaPtr, (pvNameL - 1), 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvStr), 0, pvBytePtr, (pvSrvL - 1))
        Cmmn_WriteByte(pvBytePtr, (pvSrvL - 2), 0)
        ' Operation 0 opens the file, and Mode travels in the key number. The engine fills the
        ' 128-byte position block pvPB, and every later call on this instance passes it. One
        ' instance therefore handles one open file at a time.
        pvStat = BTRCALLID(0, pvPB, pvDtaPtr, pvNameL, pvBytePtr, 255, Mode, ClientId)
        ' The owner buffer is allocated only when pvNameL > 0, so it is freed only then.
        If pvNameL > 0 Then Marshal.FreeHGlobal(pvDtaPtr)
        Marshal.FreeHGlobal(pvBytePtr)
        btrOpen = pvStat

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, except that no client identifier is passed.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvSrvL As Int16
        Dim pvStr As String
        Dim pvBytePtr As IntPtr
        Dim pvNameL As Int16
        Dim pvStat As Int16

        pvStr = pvDataPath & Cmmn_GetChar(32) 'Space(1)
        pvSrvL = CType(System.Text.Encoding.Default.GetByteCount(pvStr) + 1, Int16)
        pvBytePtr = Marshal.AllocHGlobal(pvSrvL)

        If pvOwnerName.Trim.Length = 0 Then
            pvNameL = 0
            pvDtaPtr = IntPtr.Zero
        Else
            pvNameL = CType(pvOwnerName.Length + 1, Int16)
            pvDtaPtr = Marshal.AllocHGlobal(pvNameL)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvDtaPtr, (pvNameL - 1))
            Cmmn_WriteByte(pvDtaPtr, (pvNameL - 1), 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvStr), 0, pvBytePtr, (pvSrvL - 1))
        Cmmn_WriteByte(pvBytePtr, (pvSrvL - 2), 0)
        pvStat = BTRCALL(0, pvPB, pvDtaPtr, pvNameL, pvBytePtr, 255, Mode)
        If pvNameL > 0 Then Marshal.FreeHGlobal(pvDtaPtr)
        Marshal.FreeHGlobal(pvBytePtr)
        btrOpen = pvStat

    End Function
#End Region
#Region "btrClose"
    ' ***********************************************************************************
    ' Public Overridable btrClose(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16

        ' Operation 1 closes the file bound to pvPB. Record operations on this instance need a new
        ' btrOpen afterwards.
        Return BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)

    End Function
    Public Overridable Function btrClose() As Int16
        Return BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function
#End Region
#Region "btrInsert"
    ' ***********************************************************************************
    ' Public Overridable Insert_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        ' 102 is the record length of FieldsClass_priv. StructtoDB writes exactly that many bytes
        ' into this buffer.
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        Try
            StructtoDB(pvDtaPtr)

            ' Operation 2 inserts the record built from pvFields.
            pvStat = BTRCALLID(2, pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

            ' With KeyName.NoCurrencyChange (-1) the key buffer is not read back, so Keys stays as it
            ' was. Otherwise Keys is refreshed only on status 0.
            If CType(Key_nr, Integer) >= 0 Then
                If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKbPtr)
            Marshal.FreeHGlobal(pvDtaPtr)
        End Try

        btrInsert = pvStat

    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        Try
            StructtoDB(pvDtaPtr)

            pvStat = BTRCALL(2, pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

            If CType(Key_nr, Integer) >= 0 Then
                If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKbPtr)
            Marshal.FreeHGlobal(pvDtaPtr)
        End Try

        btrInsert = pvStat

    End Function
#End Region
#Region "btrUpdate"
    ' ***********************************************************************************
    ' Public Overridable Update_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        Try
            StructtoDB(pvDtaPtr)

            ' Operation 3 rewrites the record at the current position. A successful get or step must
            ' have positioned pvPB first.
            pvStat = BTRCALLID(3, pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

            If CType(Key_nr, Integer) >= 0 Then
                If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKbPtr)
            Marshal.FreeHGlobal(pvDtaPtr)
        End Try

        btrUpdate = pvStat

    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        Try
            StructtoDB(pvDtaPtr)

            pvStat = BTRCALL(3, pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

            If CType(Key_nr, Integer) >= 0 Then
                If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(pvKbPtr)
            Marshal.FreeHGlobal(pvDtaPtr)
        End Try

        btrUpdate = pvStat

    End Function
#End Region
#Region "btrDelete"
    ' ***********************************************************************************
    ' Public Overridable btrDelete(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16

        ' Operation 4 deletes the record at the current position and needs no buffers. A get or
        ' step must come first.
        Return BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)

    End Function
    Public Overridable Function btrDelete() As Int16
        Return BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function
#End Region
#Region "btrGetEqual"
    ' ***********************************************************************************
    ' Public Overridable Get_record_Equal(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        ' The key buffer is filled by VartoKB from Keys before the call, so Keys.idx00_key0 must
        ' hold the value searched for.
        VartoKB(pvKbPtr, Key_nr)

        ' The lock bias is added to the operation code. Get equal is 5, so Single_Wait_Record_Lock
        ' gives 105 and Multiple_No_Wait_Record_Lock gives 405.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 5, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        ' On a non-zero status neither Fields nor Keys changes, so both still describe the
        ' previous record.
        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetEqual = pvStat

    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 5, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetEqual = pvStat

    End Function
#End Region
#Region "btrGetNext"
    ' ***********************************************************************************
    ' Public Overridable Get_next_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 6 continues from the key buffer. Because the buffer is rebuilt from Keys, Keys
        ' must still hold the key of the last record read.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetNext = pvStat

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetNext = pvStat

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        ' When KeyBuffer is IntPtr.Zero, a 255-byte buffer is allocated, filled from Keys and
        ' handed back through the ByRef parameter. It is not freed here. The caller owns it,
        ' passes it back on the next call, and releases it with Marshal.FreeHGlobal.
        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, Key_nr)

            pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr, ClientId)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If

        Else
            ' The caller's buffer is passed as is, so the engine's own key bytes carry the
            ' position forward. Keys is never updated on either path of this overload; only Fields
            ' is.
            pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr, ClientId)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If
        End If

        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetNext = pvStat

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, Key_nr)

            pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If

        Else
            pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 6, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If
        End If

        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetNext = pvStat

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region
#Region "btrGetPrevious"
    ' ***********************************************************************************
    ' Public Overridable Get_Previous_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 7, get previous, with the lock bias added.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetPrevious = pvStat

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetPrevious = pvStat

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, Key_nr)

            pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr, ClientId)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If

        Else
            pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr, ClientId)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If
        End If

        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetPrevious = pvStat

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, Key_nr)

            pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If

        Else
            pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 7, Int16), pvPB, pvDtaPtr, pvDtaL, KeyBuffer, pbKBL, Key_nr)

            If pvStat = 0 Then
                DBtoStruct(pvDtaPtr, pvDtaL)
            End If
        End If

        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetPrevious = pvStat

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region
#Region "btrGetGreater"
    ' ***********************************************************************************
    ' Public Overridable Get_record_Greater(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 8 returns the first record whose key is greater than the key buffer value.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 8, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetGreater = pvStat

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 8, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetGreater = pvStat

    End Function
#End Region
#Region "btrGetGreaterThanOrEqual"
    ' ***********************************************************************************
    ' Public Overridable Get_record_GreaterThanOrEqual(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 9 returns the first record whose key is greater than or equal to the key
        ' buffer value.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 9, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetGreaterThanOrEqual = pvStat

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 9, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetGreaterThanOrEqual = pvStat

    End Function
#End Region
#Region "btrGetLessThan"
    ' ***********************************************************************************
    ' Public Overridable Get_record_LessThan(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 10 returns the last record whose key is less than the key buffer value.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 10, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLessThan = pvStat

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 10, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLessThan = pvStat

    End Function
#End Region
#Region "btrGetLessThanOrEqual"
    ' ***********************************************************************************
    ' Public Overridable Get_record_LessThanOrEqual(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        ' Operation 11 returns the last record whose key is less than or equal to the key buffer
        ' value.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 11, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr, ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLessThanOrEqual = pvStat

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoKB(pvKbPtr, Key_nr)

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 11, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, Key_nr)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLessThanOrEqual = pvStat

    End Function
#End Region
#Region "btrGetFirst"
    ' ***********************************************************************************
    ' Public Overridable Get_first_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        ' Operations 12 and 13 need no search value, so the key buffer is not filled before the
        ' call. It only receives the key of the record found.
        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 12, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16), ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetFirst = pvStat

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 12, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16))

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetFirst = pvStat

    End Function
#End Region
#Region "btrGetLast"
    ' ***********************************************************************************
    ' Public Overridable Get_last_record(): Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16

        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        pvStat = BTRCALLID(CType(CType(Lock_Bias, Int32) + 13, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16), ClientId)

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLast = pvStat

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16


        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        pvStat = BTRCALL(CType(CType(Lock_Bias, Int32) + 13, Int16), pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16))

        If pvStat = 0 Then
            DBtoStruct(pvDtaPtr, pvDtaL)
            KBtoVar(pvKbPtr, Key_nr)
        End If


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetLast = pvStat

    End Function
#End Region
#Region "btrGetStat"
    ' ***********************************************************************************
    ' Public Overridable GET Statistik Data: Call for Btrieve function
    ' ***********************************************************************************
    Public Overridable Function btrGetStat() As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16
        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        ' Operation 15 returns the file statistics in the data buffer, with key number -1.
        pvStat = BTRCALL(15, pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, -1)

        ' The values are read from fixed offsets: record length at 0 (2 bytes), page size at 2 (2
        ' bytes), number of indexes at 4, file version at 5, and record count at 6 (4 bytes).
        ' StatInformation keeps its earlier values when the call fails.
        If pvStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pvDtaPtr, 0)
        If pvStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pvDtaPtr, 2)
        If pvStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvDtaPtr, 4)
        If pvStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pvDtaPtr, 5)
        If pvStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pvDtaPtr, 6)


        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrGetStat = pvStat

    End Function
#End Region
#Region "Misc Inventory Functions (Btrieve Miscellaneous Functions)"
    ''' <summary> Misc Inventory Functions (Btrieve Miscellaneous Functions), Set a Directory
    '''           Diese Funktion setzt das Default-Verzeichnis fuer alle Dateien einer Datenbank,
    '''           von dem aus bei Open Operationen die Datei gesucht wird.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvStat As Int16

        ' Operation 17 takes the directory as a null-terminated string in the key buffer and
        ' passes no position block. An empty Directory sends just the terminator.
        pvDtaPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDtaPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvDtaPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        pvStat = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pvDtaPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(pvDtaPtr)
        btrSetDirectory = pvStat
    End Function
    Public Overridable Function btrSetDirectory() As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvStat As Int16

        pvDtaPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDtaPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvDtaPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        pvStat = BTRCALL(17, Nothing, IntPtr.Zero, 0, pvDtaPtr, 0, 0)
        Marshal.FreeHGlobal(pvDtaPtr)
        btrSetDirectory = pvStat
    End Function
    ''' <summary> Misc Inventory Functions (Btrieve Miscellaneous Functions), Get a Directory
    '''           Diese Funktion fragt das Default-Verzeichnis ab, von dem aus Open Operationen die Datei suchen.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvStat As Int16

        pvDtaPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' Operation 18 writes the directory into the key buffer, so the buffer is allocated at the
        ' full 255 bytes. Disk_Drive_nr goes in the key number. Directory changes only on status
        ' 0.
        pvStat = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pvDtaPtr, pbKBL, Disk_Drive_nr, ClientId)
        If pvStat = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvDtaPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
        btrGetDirectory = pvStat
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvStat As Int16

        pvDtaPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        pvStat = BTRCALL(18, Nothing, IntPtr.Zero, 0, pvDtaPtr, pbKBL, Disk_Drive_nr)
        If pvStat = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvDtaPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
        btrGetDirectory = pvStat
    End Function
#End Region
#Region "Positioning"
    ''' <summary> Get a Position Function for a Record i.e. Save a Position for later Usage.
    '''           Diese Funktion ist Teil der Pocessing-Funktionen fuer Btrieve und wird
    '''           aufgerufen, um die Position eines Datensatz zu finden und abzufragen.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim pvUL16 As Int16

        ' Operation 22 returns the 4-byte physical position of the record currently positioned by
        ' pvPB.
        pvUL16 = 4
        btrGetPosition = BTRCALLID(22, Me.pvPB, Position, pvUL16, Nothing, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Dim pvUL16 As Int16

        pvUL16 = 4
        btrGetPosition = BTRCALL(22, Me.pvPB, Position, pvUL16, Nothing, 0, 0)
    End Function
#End Region
#Region "Direct Record Operations"
    ''' <summary> Get Direct Record Function
    '''           Diese Funktion ruft Daten eines Datensatzes anhand der Adresse (Position) eines Datensatzes auf.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, _
        ByVal ClientId() As Byte) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' The data buffer carries the 4-byte position in on the call and the record out. Position
        ' must point to memory holding a value from btrGetPosition.
        Cmmn_WriteInt32(pvDtaPtr, 0, Cmmn_ReadInt32(Position, 0))

        ' Operation 23 plus the lock bias. Key_nr selects the key path along which later get next
        ' or get previous calls continue.
        btrGetDirectRecord = BTRCALLID(CType(Lock_Bias + 23S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16), ClientId)
        ' Fields changes only on status 0. Keys is never updated by a direct read.
        If btrGetDirectRecord = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Cmmn_WriteInt32(pvDtaPtr, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALL(CType(Lock_Bias + 23S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16))
        If btrGetDirectRecord = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
#End Region
#Region "Step Operations"
    'STEP FUNCTIONS...
    'If you don't know the key value, because you want to access the file
    'in physical order instead of logical (key) order, then you can use the talents of the
    'step functions.
    ''' <summary>Gets the next record.
    ''' The step next function returns the next logical record relative to the current
    ''' position in the data file. It does not use a key to sequence to the next record. To use this
    ''' function, a prior step function operation (step first or step next) must first successfuly execute.
    ''' Recall that a get first or get next operation uses a key to access records instead
    ''' of the file's physical position. This function is most useful when sequentially browsing the
    ''' data file. The step next and step next extended operations are the most efficient way to access
    ''' records in key 0 order.</summary>
    ''' <param name="Lock_Bias">Allows Locking to be specified, defaults to no locks."></param>
    ''' <returns>Byte value.</returns>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        ' Step operations 24, 33, 34 and 35 walk physical order and use no key buffer. Keys is
        ' left untouched; only Fields is updated on status 0.
        pvStat = BTRCALLID(CType(Lock_Bias + 24S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0, ClientId)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepNext = pvStat
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALL(CType(Lock_Bias + 24S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepNext = pvStat
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
#End Region
#Region "Unlock Operations"
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim pvRequiresReadLen As Int16

        ' A data length of 4 passes a position, which is needed to release one record out of a
        ' multiple-record lock. With no position the length is 0.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvRequiresReadLen = 0
        Else
            pvRequiresReadLen = 4
        End If

        ' Operation 27 takes UnlockKey in the key number: 0 releases a single lock, -1 releases
        ' one record of a multiple lock and needs Position, -2 releases all multiple locks.
        btrUnlock = BTRCALLID(27S, Me.pvPB, Position, pvRequiresReadLen, Nothing, 0, CType(UnlockKey, Int16), ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim pvRequiresReadLen As Int16

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvRequiresReadLen = 0
        Else
            pvRequiresReadLen = 4
        End If

        btrUnlock = BTRCALL(27S, Me.pvPB, Position, pvRequiresReadLen, Nothing, 0, CType(UnlockKey, Int16))
    End Function
#End Region
#Region "Close &Clear Operations"
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        ' Operation 30 removes the owner name from the file open on pvPB.
        btrClearOwner = BTRCALLID(30S, Me.pvPB, IntPtr.Zero, 0, Nothing, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = BTRCALL(30S, Me.pvPB, IntPtr.Zero, 0, Nothing, 0, 0)
    End Function
#End Region
#Region "Re-Index Operations"
    ''' <summary>Gets the first record.
    ''' The step first function returns the first logical record relative to the current
    ''' position in the data file. It does not use a key to sequence to the first record. To use this
    ''' function, a prior step function operation (step first or step next) must first successfuly execute.
    ''' Recall that a get first or get next operation uses a key to access records instead
    ''' of the file's physical position. This function is most useful when sequentially browsing the
    ''' data file. The step next and step next extended operations are the most efficient way to access
    ''' records in key 0 order.</summary>
    ''' <returns>Byte value.</returns>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALLID(CType(Lock_Bias + 33S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0, ClientId)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepFirst = pvStat
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALL(CType(Lock_Bias + 33S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepFirst = pvStat
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>Gets the last record.
    ''' The step last function returns the last logical record relative to the current
    ''' position in the data file. It does not use a key to sequence to the last record. To use this
    ''' function, a prior step function operation (step first or step next) must first successfuly execute.
    ''' Recall that a get first or get next operation uses a key to access records instead
    ''' of the file's physical position. This function is most useful when sequentially browsing the
    ''' data file. The step next and step next extended operations are the most efficient way to access
    ''' records in key 0 order.</summary>
    ''' <returns>Byte value.</returns>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALLID(CType(Lock_Bias + 34S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0, ClientId)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepLast = pvStat
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALL(CType(Lock_Bias + 34S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepLast = pvStat
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
#End Region
#Region "Step Operations"
    ''' <summary>Gets the previous record.
    ''' The step previous function returns the previous logical record relative to the current
    ''' position in the data file. It does not use a key to sequence to the previous record. To use this
    ''' function, a prior step function operation (step first or step next) must first successfuly execute.
    ''' Recall that a get first or get next operation uses a key to access records instead
    ''' of the file's physical position. This function is most useful when sequentially browsing the
    ''' data file. The step next and step next extended operations are the most efficient way to access
    ''' records in key 0 order.</summary>
    ''' <param name="Lock_Bias">Allows Locking to be specified, defaults to no locks."></param>
    ''' <returns>Byte value.</returns>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALLID(CType(Lock_Bias + 35S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0, ClientId)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepPrevious = pvStat
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvStat As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        pvStat = BTRCALL(CType(Lock_Bias + 35S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, Nothing, 0, 0)

        If pvStat = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvDtaPtr)

        btrStepPrevious = pvStat
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
#End Region
#Region "Special FieldsClass"
    ''' <summary> Inserts records with an extended datablock of 104 bytes per extended field set.
    ''' </summary>
    ''' <param name="Key_nr">Key_nr of type KeyName</param>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16

        ' The extended insert buffer holds a 2-byte record count, followed for each record by a
        ' 2-byte length and the 102-byte record, 104 bytes per record. Example: 3 records need 3 *
        ' 104 + 2 = 314 bytes. Fields_ext must be set before the call. The Int16 conversion throws
        ' OverflowException above 315 records, since 316 * 104 + 2 = 32866.
        pvDtaL = CType(104 * pvFieldsExtr.Length + 2, Int16) 'DatenBlock für extended Insert

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        ' VartoDB_ext builds the buffer contents from Fields_ext.
        VartoDB_ext(pvDtaPtr)

        ' Operation 40, insert extended.
        pvStat = BTRCALLID(40S, Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16), ClientId)

        If CType(Key_nr, Integer) >= 0 Then
            If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
        End If

        ' This is read even on a non-zero status, so ExtendedStatInfo reports how many records
        ' went in before the engine stopped.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDtaPtr, 0)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrInsertExtended = pvStat

    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16

        Dim pvDtaPtr As IntPtr
        Dim pvDtaL As Int16
        Dim pvStat As Int16

        pvDtaL = CType(104 * pvFieldsExtr.Length + 2, Int16) 'DatenBlock für extended Insert

        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)

        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))

        VartoDB_ext(pvDtaPtr)

        pvStat = BTRCALL(40S, Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16))

        If CType(Key_nr, Integer) >= 0 Then
            If pvStat = 0 Then KBtoVar(pvKbPtr, Key_nr)
        End If

        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDtaPtr, 0)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)

        btrInsertExtended = pvStat

    End Function
    ''' <summary> Get By Percentage Function
    '''           This function returns one and only one record from the file. 
    '''           To use this call, the file must contain at least one file record.
    '''           The value of Percentage is based on the assumption that the data in the file is unifromly distributed.
    '''           Most successful when key value is percentage value of 0 through 100 (for 0%? through 100% of file).
    '''           Mostly used for equally divided groups.
    ''' </summary>
    ''' <returns>Int16</returns>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, _
        ByVal ClientId() As Byte) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' Percentage goes into the first 2 bytes of the data buffer, which the engine then
        ' replaces with the record found. The engine counts in hundredths of a percent, 0 to
        ' 10000, so 5000 is the middle of the key range.
        Cmmn_WriteInt16(pvDtaPtr, 0, Percentage)

        ' Operation 44 plus the lock bias; the key buffer receives the key.
        btrGetByPercentage = BTRCALLID(CType(Lock_Bias + 44S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16), ClientId)
        ' Fields changes only on status 0, and Keys is not updated here.
        If btrGetByPercentage = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks _
        ) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr

        pvDtaL = 102
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        Dim pvKbPtr As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Cmmn_WriteInt16(pvDtaPtr, 0, Percentage)

        btrGetByPercentage = BTRCALL(CType(Lock_Bias + 44S, Int16), Me.pvPB, pvDtaPtr, pvDtaL, pvKbPtr, pbKBL, CType(Key_nr, Int16))
        If btrGetByPercentage = 0 Then DBtoStruct(pvDtaPtr, pvDtaL)

        Marshal.FreeHGlobal(pvKbPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
    ''' <summary> Find Percentage Function
    '''           This function returns the approximate percentage which the input key value falls in the data file's key range. 
    '''           To use this function, the file must be at least one recordstate.
    '''           Usually this call only returns a percentage - (not one set of record data) as is done it other Btrieve functions.
    '''           The value of Percentage (16-bits) ranges in value from 0 to +10,000.
    ''' </summary>
    ''' <returns>Int16</returns>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvKeyPtr As IntPtr

        ' Only 4 bytes are needed, because operation 45 returns the percentage in the first 2
        ' bytes instead of a record. Percentage stays unchanged on failure.
        pvDtaL = 4
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        pvKeyPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        ' The key value whose position is measured comes from Keys.
        VartoKB(pvKeyPtr, Key_nr)

        btrFindPercentage = BTRCALLID(45S, Me.pvPB, pvDtaPtr, pvDtaL, pvKeyPtr, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pvDtaPtr, 0)

        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pvDtaL As Int16
        Dim pvDtaPtr As IntPtr
        Dim pvKeyPtr As IntPtr

        pvDtaL = 4
        pvDtaPtr = Marshal.AllocHGlobal(pvDtaL)
        pvKeyPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        VartoKB(pvKeyPtr, Key_nr)

        btrFindPercentage = BTRCALL(45S, Me.pvPB, pvDtaPtr, pvDtaL, pvKeyPtr, pbKBL, CType(Key_nr, Int16))
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pvDtaPtr, 0)

        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvDtaPtr)
    End Function
#End Region
#Region "structures Fields of database tblkagamosql"
    ''' <summary> Structure of database Keys of database tblkagamosql
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>Structure "PrimaryKeyRecord" for index "idx00_key0" of database "tblkagamosql"</summary>
        Public Property idx00_key0() As PrimaryKeyRecord = New PrimaryKeyRecord
        Public Class PrimaryKeyRecord
            ''' <summary>Gets or sets the data to field "gamosqlkurz" in key "idx00_key0"</summary>
            ''' <value>Data of field gamosqlkurz</value>
            ''' <returns>Data of field gamosqlkurz in key idx00_key0</returns>
            Public Property ShortName() As String = String.Empty
            ''' <summary>Gets or sets the data to field "gamosqlzeilennr" in key "idx00_key0"</summary>
            ''' <value>Data of field gamosqlzeilennr</value>
            ''' <returns>Data of field gamosqlzeilennr in key idx00_key0</returns>
            Public Property sgm01_gamosqlzeilennr() As Decimal = 0
        End Class
    End Class
    ''' <summary>
    ''' This is the fixed 102-byte record with pack 1 and no alignment gaps. Offsets are: code 0-7,
    ''' packed line number 8-10, null byte 11, motive 12-13, null byte 14, filler 15-101. With
    ''' CharSet.Ansi each Char takes one byte, so 8 + 3 + 1 + 2 + 1 + 87 = 102, the length every
    ''' data buffer in this class uses.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, pack:=1, Size:=102)> _
    Friend Structure FieldsClass_priv
        ' ######################################################################
        ' ######## This is machine generated
        ' ######################################################################

        ' Variables
        '
        ' ### Field: (pvLoByte: 0, BlockType: Cobol)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend _shortNameChars() As Char
        ' ### Field: (pvLoByte: 8, BlockType: Cobol)
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend _lineNumberBcd() As Byte
        ' ### Field: (pvLoByte: 11, BlockType: Cobol)
        Friend z_011_gamosqlmotiv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend _motiveChars() As Char
        ' ### Field: (pvLoByte: 14, BlockType: Cobol)
        Friend z_014_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=87)> _
        Friend _fillerChars() As Char

        Friend Sub initi()

            ' ReDim(2) creates the three BCD bytes that StructtoDB indexes; until this runs the
            ' array is Nothing. The char arrays are replaced by ToCharArray on every write, so
            ' they need no setup here.
            ReDim _lineNumberBcd(2)

        End Sub
    End Structure
    ''' <summary>Structure of all fields of database tblkagamosql</summary>
    ''' <value>The structure is given from class FieldsClass's structure. The fields of this structure
    ''' are publicly available</value>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldgamosqlkurz_priv As String = String.Empty
        Private fldgamosqlzeilennr_priv As Decimal = 0
        Private fldgamosqlmotiv_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty

        Public Event PropertyChanged(ByVal sender As Object, _
              ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
              Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


#Region "Properties"
        ''' <summary>Gets or sets the data to field "gamosqlkurz"</summary>
        ''' <value>Data of field gamosqlkurz</value>
        ''' <returns>Data of field gamosqlkurz</returns>
        Public Property fldgamosqlkurz() As String

            Get
                Return Me.fldgamosqlkurz_priv
            End Get
            Set(ByVal Value As String)
                ' PropertyChanged is raised only on a real change. VB "=" treats Nothing and "" as
                ' equal, so switching between them raises nothing and stores nothing.
                If Not Me.fldgamosqlkurz_priv = Value Then
                    Me.fldgamosqlkurz_priv = Value
                    OnPropertyChanged("fldgamosqlkurz")
                End If
            End Set
        End Property

        ''' <summary>Gets or sets the data to field "gamosqlzeilennr"</summary>
        ''' <value>Data of field gamosqlzeilennr</value>
        ''' <returns>Data of field gamosqlzeilennr</returns>
        Public Property fldgamosqlzeilennr() As Decimal
            Get
                Return Me.fldgamosqlzeilennr_priv
            End Get
            Set(ByVal Value As Decimal)
                ' Decimal equality ignores scale, so setting 1.00 over 1 raises no event.
                If Not Me.fldgamosqlzeilennr_priv = Value Then
                    Me.fldgamosqlzeilennr_priv = Value
                    OnPropertyChanged("fldgamosqlzeilennr")
                End If
            End Set
        End Property

        ''' <summary>Gets or sets the data to field "gamosqlmotiv"</summary>
        ''' <value>Data of field gamosqlmotiv</value>
        ''' <returns>Data of field gamosqlmotiv</returns>
        Public Property fldgamosqlmotiv() As String
            Get
                Return Me.fldgamosqlmotiv_priv
            End Get
            Set(ByVal Value As String)
                If Not Me.fldgamosqlmotiv_priv = Value Then
                    Me.fldgamosqlmotiv_priv = Value
                    OnPropertyChanged("fldgamosqlmotiv")
                End If
            End Set
        End Property

        ''' <summary>Gets or sets the data to field "filler"</summary>
        ''' <value>Data of field filler</value>
        ''' <returns>Data of field filler</returns>
        Public Property fldfiller() As String
            Get
                Return Me.fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If Not Me.fldfiller_priv = Value Then
                    Me.fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

#End Region

        Protected Friend Sub OnPropertyChanged _
            (ByVal pPropName As String)
            ' DBtoStruct assigns these properties field by field. A read therefore raises one
            ' PropertyChanged for each field that differs from the previous record.
            RaiseEvent PropertyChanged(Me, _
                New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region
#Region "Enum"
    ''' <summary> Determines the Open modes of the database
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = 0
        ''' <summary>
        ''' These values go straight into the key number of operation 0, so they must keep the
        ''' engine's open mode codes.
        ''' </summary>
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary> Currency state of the database
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        ''' <summary>
        ''' Passing -1 makes insert and update leave the current position unchanged, and Keys is
        ''' then not refreshed.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
    ''' <summary> Determines the Unlock modes of the database
    ''' </summary>
    Public Enum Unlock As Integer
        ''' <summary>
        ''' These values travel in the key number of operation 27.
        ''' </summary>
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary> Determines the Lockmode of the database
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        ''' <summary>
        ''' These are biases added to operation codes, not codes of their own. Get equal with 200
        ''' becomes operation 205.
        ''' </summary>
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
#End Region


End Class
