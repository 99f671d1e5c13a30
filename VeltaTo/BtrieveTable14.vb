Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Partial Public Class BtrieveTable14

    ''' <summary>
    ''' Key numbers sent in the key-number slot. The insert, update and extended insert methods read
    ''' the key buffer back only for values 0 and up, so NoCurrencyChange (-1) skips that step.
    ''' </summary>
    Public Enum KeyName
        PrimaryIndex = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Sent as Short in the key-number slot of btrOpen.
    ''' </summary>
    Public Enum OpenModes
        Normal = 0
        Accelerated = CShort(-1)                        '0xFFFF
        Read_Only = CShort(-2)
        Verify = CShort(-3)
        Exclusive = CShort(-4)
        Single_Engine_File_Sharing = CShort(-32)        '0xFFE0
        Multi_Engine_File_Sharing = CShort(-64)         '0xFFC0
    End Enum

    ''' <summary>
    ''' Lock biases are added to the operation code, e.g. btrGetNext with
    ''' Multiple_No_Wait_Record_Lock sends 6 + 400 = 406. NoRecordLock adds nothing.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent in the key-number slot of btrUnlock; only OneRecordFromMultipleRecordLock comes with a
    ''' 4-byte position.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = CShort(-1)        '0xFFFF
        AllMultipleRecordLocks = CShort(-2)
    End Enum


#Region " Field-Deklarations-Bereich "

    ''' <summary>
    ''' Position block of the open file, filled by btrOpen and passed to every later operation. One
    ''' instance therefore serves one open file at a time.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key-buffer length sent with every keyed call; each key buffer this class allocates has this
    ''' size.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    Private pvaBt(50) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Record image of exactly 100 bytes. The layout uses the default ANSI char set, so each char
    ''' takes one byte. Byte offsets are ShortName 0–3, IndexBytes 4–6 and IndexSecondaryBytes 7–9.
    ''' After that, each field is preceded by a single ..._nullable byte at 10, 15, 36, 41, 43, 46
    ''' and 48, and FillerChars fills 49–99. Every record buffer in this class is allocated with the
    ''' same 100. A change to any SizeConst must keep the total at 100, or Size and every pvRBL must
    ''' change with it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=100)>
    Friend Structure FieldsClass_priv
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend ShortNameChars() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend IndexBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend IndexSecondaryBytes() As Byte
        Friend z_010_kakukurzbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend ShortDescriptionChars() As Char
        Friend z_015_kakubez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Friend DescriptionChars() As Char
        Friend z_036_kakubeil_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend AttachmentChars() As Char
        Friend z_041_kakupreisanzeigenppc_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend DisplayPriceBytes() As Byte
        Friend z_043_kakuzeile2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend Line2Bytes() As Byte
        Friend z_046_kakugesperrt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend BlockedBytes() As Byte
        Friend z_048_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=51)>
        Friend FillerChars() As Char

        ''' <summary>
        ''' Only the byte arrays are sized here. StructtoDB writes into them by index, so without
        ''' this a write before any read would find them Nothing. The char arrays need no sizing
        ''' because StructtoDB assigns fresh ones from the strings.
        ''' </summary>
        Friend Sub initi()
            ReDim IndexBytes(2)
            ReDim IndexSecondaryBytes(2)
            ReDim DisplayPriceBytes(0)
            ReDim Line2Bytes(1)
            ReDim BlockedBytes(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Segments of key 0 in the order ShortName, sgm01_kakuindex, sgm02_kakuindexug.
    ''' </summary>
    Public Class KeysStruct
        Public Property idx00_key0 As New PrimaryKeySegments

        Public Class PrimaryKeySegments
            Public Property ShortName As String = String.Empty
            Public Property sgm01_kakuindex As Decimal = CDec(0)
            Public Property sgm02_kakuindexug As Decimal = CDec(0)
        End Class
    End Class

    ''' <summary>
    ''' Managed view of one record that raises PropertyChanged for bindings. Each setter fires only
    ''' on an actual change, so assigning the same value twice raises one event. The names passed to
    ''' OnPropertyChanged must match the property names, or bound controls miss the update.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        <Browsable(False)>
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

        ''' <summary>
        ''' Starting at String.Empty keeps StructtoDB's PadRight from meeting Nothing on a fresh
        ''' record.
        ''' </summary>
        Private fldkakukurz_priv As String = String.Empty                               '-> .ShortNameChars
        Public Property ShortName As String
            Get
                Return fldkakukurz_priv
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and String.Empty as equal, so switching
                ' between them raises no event.
                If fldkakukurz_priv <> value Then
                    fldkakukurz_priv = value
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        Private fldkakuindex_priv As Decimal = CDec(0)                                  '-> .IndexBytes
        Public Property fldkakuindex As Decimal
            Get
                Return fldkakuindex_priv
            End Get
            Set(value As Decimal)
                If fldkakuindex_priv <> value Then
                    fldkakuindex_priv = value
                    OnPropertyChanged("fldkakuindex")
                End If
            End Set
        End Property

        Private fldkakuindexug_priv As Decimal = CDec(0)                                '-> .IndexSecondaryBytes
        Public Property fldkakuindexug As Decimal
            Get
                Return fldkakuindexug_priv
            End Get
            Set(value As Decimal)
                If fldkakuindexug_priv <> value Then
                    fldkakuindexug_priv = value
                    OnPropertyChanged("fldkakuindexug")
                End If
            End Set
        End Property

        Private fldkakukurzbez_priv As String = String.Empty                            '-> .ShortDescriptionChars
        Public Property ShortDescription As String
            Get
                Return fldkakukurzbez_priv
            End Get
            Set(value As String)
                If fldkakukurzbez_priv <> value Then
                    fldkakukurzbez_priv = value
                    OnPropertyChanged("ShortDescription")
                End If
            End Set
        End Property

        Private fldkakubez_priv As String = String.Empty                                '-> .DescriptionChars
        Public Property Description As String
            Get
                Return fldkakubez_priv
            End Get
            Set(value As String)
                If fldkakubez_priv <> value Then
                    fldkakubez_priv = value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Private fldkakubeil_priv As String = String.Empty                               '-> .AttachmentChars
        Public Property Attachment As String
            Get
                Return fldkakubeil_priv
            End Get
            Set(value As String)
                If fldkakubeil_priv <> value Then
                    fldkakubeil_priv = value
                    OnPropertyChanged("Attachment")
                End If
            End Set
        End Property

        Private fldkakupreisanzeigenppc_priv As Decimal = CDec(0)                       '-> .DisplayPriceBytes
        Public Property fldkakupreisanzeigenppc As Decimal
            Get
                Return fldkakupreisanzeigenppc_priv
            End Get
            Set(value As Decimal)
                If fldkakupreisanzeigenppc_priv <> value Then
                    fldkakupreisanzeigenppc_priv = value
                    OnPropertyChanged("fldkakupreisanzeigenppc")
                End If
            End Set
        End Property

        Private fldkakuzeile2_priv As Decimal = CDec(0)                                 '-> .Line2Bytes
        Public Property fldkakuzeile2 As Decimal
            Get
                Return fldkakuzeile2_priv
            End Get
            Set(value As Decimal)
                If fldkakuzeile2_priv <> value Then
                    fldkakuzeile2_priv = value
                    OnPropertyChanged("fldkakuzeile2")
                End If
            End Set
        End Property

        Private fldkakugesperrt_priv As Decimal = CDec(0)                               '-> .BlockedBytes
        Public Property fldkakugesperrt As Decimal
            Get
                Return fldkakugesperrt_priv
            End Get
            Set(value As Decimal)
                If fldkakugesperrt_priv <> value Then
                    fldkakugesperrt_priv = value
                    OnPropertyChanged("fldkakugesperrt")
                End If
            End Set
        End Property

        Private fldfiller_priv As String = String.Empty                                 '-> .FillerChars
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Default file used when no DataPath is given.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kakakusql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is set; btrInsertExtended reads its Length.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As StatExtended
    Private pvStatInfo As StatInfo

#End Region

#Region " Konstruktoren und Destruktoren "

    ''' <summary>
    ''' Every constructor calls initi so the byte arrays exist when a record is written without a
    ''' previous read.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only the folder changes; the file name comes from the default path. Example: DataPath "data"
    ''' gives "data\" followed by that file name.
    ''' </summary>
    Public Sub New(DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

#End Region

#Region " Property-Bereich "

    Public Property ShortName As String
        Get
            Return pvFields.ShortName
        End Get
        Set(value As String)
            pvFields.ShortName = value
        End Set
    End Property

    Public Property fldkakuindex As Decimal
        Get
            Return pvFields.fldkakuindex
        End Get
        Set(value As Decimal)
            pvFields.fldkakuindex = value
        End Set
    End Property

    Public Property fldkakuindexug As Decimal
        Get
            Return pvFields.fldkakuindexug
        End Get
        Set(value As Decimal)
            pvFields.fldkakuindexug = value
        End Set
    End Property

    Public Property ShortDescription As String
        Get
            Return pvFields.ShortDescription
        End Get
        Set(value As String)
            pvFields.ShortDescription = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return pvFields.Description
        End Get
        Set(value As String)
            pvFields.Description = value
        End Set
    End Property

    Public Property Attachment As String
        Get
            Return pvFields.Attachment
        End Get
        Set(value As String)
            pvFields.Attachment = value
        End Set
    End Property

    Public Property fldkakupreisanzeigenppc As Decimal
        Get
            Return pvFields.fldkakupreisanzeigenppc
        End Get
        Set(value As Decimal)
            pvFields.fldkakupreisanzeigenppc = value
        End Set
    End Property

    Public Property fldkakuzeile2 As Decimal
        Get
            Return pvFields.fldkakuzeile2
        End Get
        Set(value As Decimal)
            pvFields.fldkakuzeile2 = value
        End Set
    End Property

    Public Property fldkakugesperrt As Decimal
        Get
            Return pvFields.fldkakugesperrt
        End Get
        Set(value As Decimal)
            pvFields.fldkakugesperrt = value
        End Set
    End Property

    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Takes a full file path, unlike the DataPath constructors, which take a folder.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by btrOpen; a blank value opens without an owner name.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by btrGetDirectory on status 0.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing Keys swaps the object that VartoKB and KBtoVar are given through the key number.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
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
    ''' Replacing Fields swaps the object that reads fill and writes pack. Handlers attached to the
    ''' old object stop seeing changes.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property

    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Holds AmountInserted from the last btrInsertExtended, whatever that call returned.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Filled by btrGetStat, and only on status 0.
    ''' </summary>
    Public ReadOnly Property StatInformation As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

#End Region

#Region " Funktion DBtoStruct "

    ''' <summary>
    ''' Unpacks the 100-byte record at pPtr1 into pvFields. Char fields become strings, and the
    ''' packed decimal fields are read as digit nibbles followed by a sign nibble.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Short)

        ' Replaces pvFieldsIntern wholesale, so afterwards its arrays have exactly the SizeConst
        ' lengths. StructtoDB depends on that when it writes to them by index.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' With TrimStrings off, strings keep their padding, so a two-letter ShortName reads back
        ' as the two letters plus two spaces. With it on, Trim strips both ends. On write,
        ' PadRight restores only trailing spaces, so leading spaces are lost in a read-and-write
        ' cycle.
        If pvTrimStrings = True Then
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameChars).Trim
        Else
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameChars)
        End If
        'programminternen StringBuilder initialisieren
        Dim pvStBld As StringBuilder
        Dim pvByte1 As Integer
        Dim pvZ1, pvNib As Integer
        pvStBld = New StringBuilder(3)
        ' Three packed bytes give five digits. The high nibble of the last byte is the lowest
        ' digit and is inserted first. Each Insert(0, ...) then puts the next digit in front while
        ' walking the bytes backwards, low nibble before high. Example: 00 12 3C builds "00123",
        ' which parses to 123.
        pvNib = CInt((pvFieldsIntern.IndexBytes(2) And 240) / 16)
        pvStBld.Insert(0, pvNib)
        For pvZ1 = 2 To 3
            pvByte1 = pvFieldsIntern.IndexBytes(3 - pvZ1)
            pvNib = pvByte1 And 15
            pvStBld.Insert(0, pvNib)
            pvNib = CInt((pvByte1 And 240) / 16)
            pvStBld.Insert(0, pvNib)
        Next
        pvFields.fldkakuindex = Decimal.Parse(pvStBld.ToString)
        ' The low nibble of the last byte is the sign. Only 13 makes the value negative; 12 and
        ' every other nibble leave it positive. Example: 00 12 3D reads as -123.
        pvNib = pvFieldsIntern.IndexBytes(2) And 15
        If pvNib = 13 Then
            ' Vorzeichenbyte ist 13
            pvFields.fldkakuindex = Decimal.Negate(pvFields.fldkakuindex)
        End If
        pvStBld = New StringBuilder(3)
        ' The secondary index is unpacked with the same five-digit layout and sign rule as
        ' IndexBytes.
        pvNib = CInt((pvFieldsIntern.IndexSecondaryBytes(2) And 240) / 16)
        pvStBld.Insert(0, pvNib)
        For pvZ1 = 2 To 3
            pvByte1 = pvFieldsIntern.IndexSecondaryBytes(3 - pvZ1)
            pvNib = pvByte1 And 15
            pvStBld.Insert(0, pvNib)
            pvNib = CInt((pvByte1 And 240) / 16)
            pvStBld.Insert(0, pvNib)
        Next
        pvFields.fldkakuindexug = Decimal.Parse(pvStBld.ToString)
        pvNib = pvFieldsIntern.IndexSecondaryBytes(2) And 15
        If pvNib = 13 Then
            ' Vorzeichenbyte ist 13
            pvFields.fldkakuindexug = Decimal.Negate(pvFields.fldkakuindexug)
        End If
        'Kurzbezeich
        If pvTrimStrings = True Then
            pvFields.ShortDescription = New String(pvFieldsIntern.ShortDescriptionChars).Trim
        Else
            pvFields.ShortDescription = New String(pvFieldsIntern.ShortDescriptionChars)
        End If
        'Bezeichnung der Kalkulationsart
        If pvTrimStrings = True Then
            pvFields.Description = New String(pvFieldsIntern.DescriptionChars).Trim
        Else
            pvFields.Description = New String(pvFieldsIntern.DescriptionChars)
        End If
        'Exportfeld über kbeil_log
        If pvTrimStrings = True Then
            pvFields.Attachment = New String(pvFieldsIntern.AttachmentChars).Trim
        Else
            pvFields.Attachment = New String(pvFieldsIntern.AttachmentChars)
        End If
        'zusätzlicher Feldinhalt pp
        pvStBld = New StringBuilder(1)
        ' One byte holds one digit in its high nibble and the sign in its low nibble; the loop
        ' from 2 to 1 never runs. Examples: 0x1C reads as 1 and 0x1D as -1.
        pvNib = CInt((pvFieldsIntern.DisplayPriceBytes(0) And 240) / 16)
        pvStBld.Insert(0, pvNib)
        For pvZ1 = 2 To 1
            pvByte1 = pvFieldsIntern.DisplayPriceBytes(1 - pvZ1)
            pvNib = pvByte1 And 15
            pvStBld.Insert(0, pvNib)
            pvNib = CInt((pvByte1 And 240) / 16)
            pvStBld.Insert(0, pvNib)
        Next
        pvFields.fldkakupreisanzeigenppc = Decimal.Parse(pvStBld.ToString)
        pvNib = pvFieldsIntern.DisplayPriceBytes(0) And 15
        If pvNib = 13 Then
            ' Vorzeichenbyte ist 13
            pvFields.fldkakupreisanzeigenppc = Decimal.Negate(pvFields.fldkakupreisanzeigenppc)
        End If
        'Anzeigezeile
        pvStBld = New StringBuilder(2)
        ' Two bytes give three digits: the high nibble of byte 1, with byte 0's low then high
        ' nibble put in front. Example: 01 2C builds "012", which is 12.
        pvNib = CInt((pvFieldsIntern.Line2Bytes(1) And 240) / 16)
        pvStBld.Insert(0, pvNib)
        For pvZ1 = 2 To 2
            pvByte1 = pvFieldsIntern.Line2Bytes(2 - pvZ1)
            pvNib = pvByte1 And 15
            pvStBld.Insert(0, pvNib)
            pvNib = CInt((pvByte1 And 240) / 16)
            pvStBld.Insert(0, pvNib)
        Next
        pvFields.fldkakuzeile2 = Decimal.Parse(pvStBld.ToString)
        pvNib = pvFieldsIntern.Line2Bytes(1) And 15
        If pvNib = 13 Then
            ' Vorzeichenbyte ist 13
            pvFields.fldkakuzeile2 = Decimal.Negate(pvFields.fldkakuzeile2)
        End If
        'gesperrt
        pvStBld = New StringBuilder(1)
        ' Same one-digit layout as DisplayPriceBytes: 0x0C reads as 0 and 0x1C as 1.
        pvNib = CInt((pvFieldsIntern.BlockedBytes(0) And 240) / 16)
        pvStBld.Insert(0, pvNib)
        For pvZ1 = 2 To 1
            pvByte1 = pvFieldsIntern.BlockedBytes(1 - pvZ1)
            pvNib = pvByte1 And 15
            pvStBld.Insert(0, pvNib)
            pvNib = CInt((pvByte1 And 240) / 16)
            pvStBld.Insert(0, pvNib)
        Next
        pvFields.fldkakugesperrt = Decimal.Parse(pvStBld.ToString)
        pvNib = pvFieldsIntern.BlockedBytes(0) And 15
        If pvNib = 13 Then
            ' Vorzeichenbyte ist 13
            pvFields.fldkakugesperrt = Decimal.Negate(pvFields.fldkakugesperrt)
        End If
        'Reserve
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

#End Region

#Region " Funktion StructtoDB "

    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals all 100 bytes to pPtr2, which must point to
    ''' at least 100 writable bytes. Every ..._nullable byte is set to 0 on each call. DBtoStruct
    ''' never copies those bytes into pvFields, so a read followed by an update always stores 0
    ''' there.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        ' PadRight only lengthens, and StructureToPtr rejects an embedded array whose length
        ' differs from SizeConst. So ShortName may hold at most 4 chars and must not be Nothing.
        ' The same holds below for ShortDescription (4), Description (20), Attachment (4) and
        ' fldfiller (51).
        pvFieldsIntern.ShortNameChars = pvFields.ShortName.PadRight(4).ToCharArray                 '-> .ShortNameChars
        Dim pvStBld As String
        Dim pvZ1, pvByte1, pvNib2, pvNib1 As Integer
        ' F0 rounds to a whole number, so fractional parts are never stored. A leading minus
        ' selects sign nibble 13, anything else selects 12. The minus is then removed with the
        ' other non-digits, so only digits are packed.
        pvStBld = pvFields.fldkakuindex.ToString("F0")
        If pvStBld.Chars(0) = "-" Then
            pvNib2 = 13
        Else
            pvNib2 = 12
        End If
        ' Scanning from the end keeps the remaining indexes valid while chars are removed.
        For pvZ1 = pvStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvStBld.Chars(pvZ1)) = False Then
                pvStBld = pvStBld.Remove(pvZ1, 1)
            End If
        Next
        ' Packing runs from the right. The last digit goes into the high nibble of byte 2, beside
        ' the sign. Digit pairs before it fill byte 1, then byte 0. A single leftover digit goes
        ' into the low nibble of the next byte, and any byte not reached is cleared. Examples: 123
        ' becomes 00 12 3C, 1234 becomes 01 23 4C, 12345 becomes 12 34 5C, -5 becomes 00 00 5D,
        ' and 0 becomes 00 00 0C.
        pvByte1 = 1
        pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1))
        pvFieldsIntern.IndexBytes(2) = CByte(pvNib2 + (pvNib1 * 16))
        pvZ1 = pvStBld.Length - 2
        Do While pvZ1 > 0 And pvByte1 >= 0
            pvNib2 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1))
            pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1 - 1))
            pvFieldsIntern.IndexBytes(pvByte1) = CByte(pvNib2 + (pvNib1 * 16))
            pvByte1 = pvByte1 - 1
            pvZ1 = pvZ1 - 2
        Loop
        ' Reached when one digit is left after the pairs. It goes alone into the low nibble with a
        ' high nibble of 0, e.g. the 1 of 1234 gives byte 0 = 01.
        If pvZ1 >= 0 AndAlso pvByte1 >= 0 Then pvFieldsIntern.IndexBytes(pvByte1) = CByte(Cmmn_ChrToInt(pvStBld.Chars(pvZ1))) : pvByte1 = pvByte1 - 1
        ' Clears the leading bytes so that digits from an earlier record held in pvFieldsIntern do
        ' not survive into this one.
        For pvByte1 = pvByte1 To 0 Step -1
            pvFieldsIntern.IndexBytes(pvByte1) = 0
        Next
        ' The secondary index uses the same three-byte packing as IndexBytes, e.g. 45 becomes 00
        ' 04 5C.
        pvStBld = pvFields.fldkakuindexug.ToString("F0")
        If pvStBld.Chars(0) = "-" Then
            pvNib2 = 13
        Else
            pvNib2 = 12
        End If
        For pvZ1 = pvStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvStBld.Chars(pvZ1)) = False Then
                pvStBld = pvStBld.Remove(pvZ1, 1)
            End If
        Next
        pvByte1 = 1
        pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1))
        pvFieldsIntern.IndexSecondaryBytes(2) = CByte(pvNib2 + (pvNib1 * 16))
        pvZ1 = pvStBld.Length - 2
        Do While pvZ1 > 0 And pvByte1 >= 0
            pvNib2 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1))
            pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1 - 1))
            pvFieldsIntern.IndexSecondaryBytes(pvByte1) = CByte(pvNib2 + (pvNib1 * 16))
            pvByte1 = pvByte1 - 1
            pvZ1 = pvZ1 - 2
        Loop
        If pvZ1 >= 0 AndAlso pvByte1 >= 0 Then pvFieldsIntern.IndexSecondaryBytes(pvByte1) = CByte(Cmmn_ChrToInt(pvStBld.Chars(pvZ1))) : pvByte1 = pvByte1 - 1
        For pvByte1 = pvByte1 To 0 Step -1
            pvFieldsIntern.IndexSecondaryBytes(pvByte1) = 0
        Next
        'Ext.Info
        pvFieldsIntern.z_010_kakukurzbez_nullable = CByte(0)                                   '-> .z_010_kakukurzbez_nullable
        'Kurzbezeich
        pvFieldsIntern.ShortDescriptionChars = pvFields.ShortDescription.PadRight(4).ToCharArray   '-> .ShortDescriptionChars
        'Ext.Info
        pvFieldsIntern.z_015_kakubez_nullable = CByte(0)                                       '-> .z_015_kakubez_nullable
        'Bezeichnung der Kalkulationsart
        pvFieldsIntern.DescriptionChars = pvFields.Description.PadRight(20).ToCharArray        '-> .DescriptionChars
        'Ext.Info
        pvFieldsIntern.z_036_kakubeil_nullable = CByte(0)                                      '-> .z_036_kakubeil_nullable
        'Exportfeld über kbeil_log
        pvFieldsIntern.AttachmentChars = pvFields.Attachment.PadRight(4).ToCharArray           '-> .AttachmentChars
        'Ext.Info
        pvFieldsIntern.z_041_kakupreisanzeigenppc_nullable = CByte(0)                          '-> .z_041_kakupreisanzeigenppc_nullable
        'zusätzlicher Feldinhalt pp
        pvStBld = pvFields.fldkakupreisanzeigenppc.ToString("F0")
        If pvStBld.Chars(0) = "-" Then
            pvNib2 = 13
        Else
            pvNib2 = 12
        End If
        For pvZ1 = pvStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvStBld.Chars(pvZ1)) = False Then
                pvStBld = pvStBld.Remove(pvZ1, 1)
            End If
        Next
        ' The field is a single byte, so starting at -1 keeps the pair loop from running. The last
        ' digit and the sign fill the byte, e.g. 7 becomes 0x7C and -7 becomes 0x7D.
        pvByte1 = -1
        pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1))
        pvFieldsIntern.DisplayPriceBytes(0) = CByte(pvNib2 + (pvNib1 * 16))
        pvZ1 = pvStBld.Length - 2
        Do While pvZ1 > 0 And pvByte1 > 0
            pvNib2 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1))
            pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1 - 1))
            pvFieldsIntern.DisplayPriceBytes(pvByte1) = CByte(pvNib2 + (pvNib1 * 16))
            pvByte1 = pvByte1 - 1
            pvZ1 = pvZ1 - 2
        Loop
        If pvZ1 >= 0 AndAlso pvByte1 >= 0 Then pvFieldsIntern.DisplayPriceBytes(pvByte1) = CByte(Cmmn_ChrToInt(pvStBld.Chars(pvZ1))) : pvByte1 = pvByte1 - 1
        For pvByte1 = pvByte1 To 0 Step -1
            pvFieldsIntern.DisplayPriceBytes(pvByte1) = 0
        Next
        'Ext.Info
        pvFieldsIntern.z_043_kakuzeile2_nullable = CByte(0)                                    '-> .z_043_kakuzeile2_nullable
        'Anzeigezeile
        pvStBld = pvFields.fldkakuzeile2.ToString("F0")
        If pvStBld.Chars(0) = "-" Then
            pvNib2 = 13
        Else
            pvNib2 = 12
        End If
        For pvZ1 = pvStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvStBld.Chars(pvZ1)) = False Then
                pvStBld = pvStBld.Remove(pvZ1, 1)
            End If
        Next
        ' Byte 1 takes the last digit and the sign, and byte 0 takes the one or two digits before
        ' it. Examples: 123 becomes 12 3C, 12 becomes 01 2C and 5 becomes 00 5C.
        pvByte1 = 0
        pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1))
        pvFieldsIntern.Line2Bytes(1) = CByte(pvNib2 + (pvNib1 * 16))
        pvZ1 = pvStBld.Length - 2
        Do While pvZ1 > 0 And pvByte1 >= 0
            pvNib2 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1))
            pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1 - 1))
            pvFieldsIntern.Line2Bytes(pvByte1) = CByte(pvNib2 + (pvNib1 * 16))
            pvByte1 = pvByte1 - 1
            pvZ1 = pvZ1 - 2
        Loop
        If pvZ1 >= 0 AndAlso pvByte1 >= 0 Then pvFieldsIntern.Line2Bytes(pvByte1) = CByte(Cmmn_ChrToInt(pvStBld.Chars(pvZ1))) : pvByte1 = pvByte1 - 1
        For pvByte1 = pvByte1 To 0 Step -1
            pvFieldsIntern.Line2Bytes(pvByte1) = 0
        Next
        'Ext.Info
        pvFieldsIntern.z_046_kakugesperrt_nullable = CByte(0)                                  '-> .z_046_kakugesperrt_nullable
        'gesperrt
        pvStBld = pvFields.fldkakugesperrt.ToString("F0")
        If pvStBld.Chars(0) = "-" Then
            pvNib2 = 13
        Else
            pvNib2 = 12
        End If
        For pvZ1 = pvStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvStBld.Chars(pvZ1)) = False Then
                pvStBld = pvStBld.Remove(pvZ1, 1)
            End If
        Next
        ' Same one-byte layout as DisplayPriceBytes: 0 becomes 0x0C and 1 becomes 0x1C.
        pvByte1 = -1
        pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1))
        pvFieldsIntern.BlockedBytes(0) = CByte(pvNib2 + (pvNib1 * 16))
        pvZ1 = pvStBld.Length - 2
        Do While pvZ1 > 0 And pvByte1 > 0
            pvNib2 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1))
            pvNib1 = Cmmn_ChrToInt(pvStBld.Chars(pvZ1 - 1))
            pvFieldsIntern.BlockedBytes(pvByte1) = CByte(pvNib2 + (pvNib1 * 16))
            pvByte1 = pvByte1 - 1
            pvZ1 = pvZ1 - 2
        Loop
        If pvZ1 >= 0 AndAlso pvByte1 >= 0 Then pvFieldsIntern.BlockedBytes(pvByte1) = CByte(Cmmn_ChrToInt(pvStBld.Chars(pvZ1))) : pvByte1 = pvByte1 - 1
        For pvByte1 = pvByte1 To 0 Step -1
            pvFieldsIntern.BlockedBytes(pvByte1) = 0
        Next
        'Ext.Info
        pvFieldsIntern.z_048_filler_nullable = CByte(0)                                        '-> .z_048_filler_nullable
        'Reserve
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(51).ToCharArray               '-> .FillerChars
        ' Writes the whole structure, filler included, so the freshly allocated record buffer
        ' needs no clearing first.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

#End Region

#Region " Funktion btrOpen " '------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Öffnet eine Datei
    ''' </summary>
    ''' <param name="Mode"></param>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId As Byte()) As Short

        ' One char is appended, and the byte at pvKBL - 2 later overwrites it with 0, so the
        ' buffer holds the path followed by a terminator. Example: an 8-char path gives pvKBL 10,
        ' the path in bytes 0–7 and the 0 in byte 8; byte 9 is left unset.
        Dim pvPath As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvKBL As Short = CShort(System.Text.Encoding.Default.GetByteCount(pvPath) + 1)
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvKBL))
        'Owner
        Dim pvOwBL As Short
        Dim pOwnerBuffer As IntPtr
        ' A blank owner name sends no buffer and length 0. A non-blank name is sent untrimmed,
        ' followed by a 0, e.g. 5 chars give 6 bytes.
        If pvOwnerName.Trim.Length = 0 Then
            pvOwBL = CShort(0)
            pOwnerBuffer = IntPtr.Zero
        Else
            pvOwBL = CShort(pvOwnerName.Length + 1)
            pOwnerBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvOwBL))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerBuffer, pvOwBL - 1)
            Cmmn_WriteByte(pOwnerBuffer, pvOwBL - 1, CByte(0))
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPath), 0, pKeyBuffer, pvKBL - 1)
        Cmmn_WriteByte(pKeyBuffer, pvKBL - 2, CByte(0))
        ' Operation 0 with Mode in the key-number slot. The engine fills pvPB, and every later
        ' call on this file must pass it back.
        Dim pvStat As Short = BTRCALLID(0, pvPB, pOwnerBuffer, pvOwBL, pKeyBuffer, 255, CShort(Mode), ClientId)
        ' The owner buffer exists only when pvOwBL > 0, so it is freed only then.
        If pvOwBL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        btrOpen = pvStat

    End Function
    ''' <summary>
    ''' Öffnet eine Datei
    ''' </summary>
    ''' <param name="Mode"></param>
    Public Overridable Function btrOpen(Mode As OpenModes) As Short

        ' Same buffer layout as the ClientId overload; only the final call differs.
        Dim pvPath As String = pvDataPath & Lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvKBL As Short = CShort(System.Text.Encoding.Default.GetByteCount(pvPath) + 1)
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvKBL))
        'Owner
        Dim pvOwBL As Short
        Dim pOwnerBuffer As IntPtr
        If pvOwnerName.Trim.Length = 0 Then
            pvOwBL = CShort(0)
            pOwnerBuffer = IntPtr.Zero
        Else
            pvOwBL = CShort(pvOwnerName.Length + 1)
            pOwnerBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvOwBL))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerBuffer, pvOwBL - 1)
            Cmmn_WriteByte(pOwnerBuffer, pvOwBL - 1, CByte(0))
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPath), 0, pKeyBuffer, pvKBL - 1)
        Cmmn_WriteByte(pKeyBuffer, pvKBL - 2, CByte(0))
        Dim pvStat As Short = BTRCALL(0, pvPB, pOwnerBuffer, pvOwBL, pKeyBuffer, 255, CShort(Mode))
        If pvOwBL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        btrOpen = pvStat

    End Function


#End Region

#Region " Funktion btrClose " '------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Schließt eine geöffnete Datei.
    ''' </summary>
    Public Overridable Function btrClose(ClientId As Byte()) As Short
        ' Once the file is closed, pvPB no longer refers to an open file; btrOpen must run again
        ' before any other operation here.
        Return BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Schließt eine geöffnete Datei.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Return BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region " Funktion btrInsert (Einfügen) " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fügt einen Datensatz ein und benutzt einen RecordBuffer.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    ''' <returns></returns>
    ''' <remarks>Nach einem erfolgreichen Einfügen bekommt der KeyBuffer einen Wert.</remarks>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId As Byte()) As Short

        ' 100 equals the size of FieldsClass_priv, and StructtoDB writes all of it before the
        ' call.
        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(pvRecBuf)               'pvRBL -> RecLength
            btrInsert = BTRCALLID(2, pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            ' The key buffer is read back only on status 0 and only for key numbers 0 and up.
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrInsert = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function
    ''' <summary>
    ''' Fügt einen Datensatz ein und benutzt einen RecordBuffer.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <returns></returns>
    ''' <remarks>Nach einem erfolgreichen Einfügen bekommt der KeyBuffer einen Wert.</remarks>
    Public Overridable Function btrInsert(Key_nr As KeyName) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(pvRecBuf)               'pvRBL -> RecLength
            btrInsert = BTRCALL(2, pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrInsert = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function

#End Region

#Region " Funktion btrUpdate (Ändern) " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Ändert einen Datensatz und benutzt einen RecordBuffer.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    ''' <returns></returns>
    ''' <remarks>Nach einem erfolgreichen Update bekommt der KeyBuffer einen Wert.</remarks>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId As Byte()) As Short

        ' Operation 3 acts on the current record held in pvPB, so a successful Get or Step must
        ' come first. The record is packed from pvFields before the call.
        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(pvRecBuf)               'pvRBL -> RecLength
            btrUpdate = BTRCALLID(3, pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrUpdate = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function
    ''' <summary>
    ''' Ändert einen Datensatz und benutzt einen RecordBuffer.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <returns></returns>
    ''' <remarks>Nach einem erfolgreichen Update bekommt der KeyBuffer einen Wert.</remarks>
    Public Overridable Function btrUpdate(Key_nr As KeyName) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(pvRecBuf)               'pvRBL -> RecLength
            btrUpdate = BTRCALL(3, pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrUpdate = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function

#End Region

#Region " Funktion btrDelete (Löschen) " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Löscht den aktuellen Datensatz.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrDelete(ClientId As Byte()) As Short
        ' Operation 4 deletes the current record held in pvPB, so a successful Get or Step must
        ' come first.
        Return BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Löscht den aktuellen Datensatz.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Return BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region " Funktion btrGetEqual (Auswahl) " '-------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest einen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetEqual(Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' VartoKB fills the key buffer before the call. The operation code is 5 plus the lock
        ' bias, e.g. 5 + 100 = 105 with Single_Wait_Record_Lock.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetEqual = BTRCALLID(CShort(5 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        ' On a non-zero status neither DBtoStruct nor KBtoVar runs, so the properties still hold
        ' the previous record.
        If btrGetEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetEqual = BTRCALL(CShort(5 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetNext " '-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 6 plus the lock bias; the key buffer is rebuilt by VartoKB on every call.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetNext = BTRCALLID(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetNext = BTRCALL(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetNext = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' A zero KeyBuffer is allocated here with pbKBL bytes, filled by VartoKB and handed back
        ' through the ByRef parameter. From then on the caller owns it and must free it. A
        ' non-zero KeyBuffer is passed as it is. It must hold at least pbKBL (255) bytes, because
        ' that length is sent with the call. KBtoVar is never called in these overloads.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
            btrGetNext = BTRCALLID(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        Else
            ' On reuse the buffer is not refilled, so the engine gets whatever key it left there
            ' on the previous call.
            btrGetNext = BTRCALLID(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        'Das Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer) obliegt dem Anwender!

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Same ownership and size rules as the ClientId overload above.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
            btrGetNext = BTRCALL(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        Else
            btrGetNext = BTRCALL(CShort(6 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        'Das Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer) obliegt dem Anwender!

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region " Funktion btrGetPrevious " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorherigen Satz
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 7 plus the lock bias; fields change only on status 0.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetPrevious = BTRCALLID(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest einen Satz mit oder ohne Sperre.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetPrevious = BTRCALL(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetPrevious = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest einen Satz mit oder ohne Sperre.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest einen Satz mit oder ohne Sperre.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorherigen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Same buffer rules as btrGetNext with a KeyBuffer, but with operation 7 plus the lock
        ' bias.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
            btrGetPrevious = BTRCALLID(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        Else
            btrGetPrevious = BTRCALLID(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        'Das Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer) obliegt dem Anwender!

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorherigen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Same ownership and size rules as the ClientId overload above.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
            btrGetPrevious = BTRCALL(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        Else
            btrGetPrevious = BTRCALL(CShort(7 + Lock_Bias), pvPB, pvRecBuf, pvRBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(pvRecBuf, pvRBL)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        'Das Runtime.InteropServices.Marshal.FreeHGlobal(KeyBuffer) obliegt dem Anwender!

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorherigen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorherigen Satz.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="KeyBuffer">Der Pointer verweist auf einen Puffer, den Funktionen und 
    ''' Routinen in der Bibliothek setzen oder lesen. Wenn ein gesetzter Pointer auf den 
    ''' Wert NULL zeigt und der Puffer dem Inhalt des Feldes entspricht, das für den 
    ''' Schlüssel mit der Schlüsselnummer key_nr ausgewählt wurde, so werden ihm die Werte 
    ''' entsprechend der betroffenen Datensätze zugewiesen. </param>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function


#End Region

#Region " Funktion btrGetGreater " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Satz, dessen Schlüssel größer als der angegebene Schlüssel ist
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Satz, dessen Schlüssel größer als der angegebene Schlüssel ist
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetGreater(Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Satz, dessen Schlüssel größer als der angegebene Schlüssel ist
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 8 plus the lock bias; the key from VartoKB is the lower bound, and equal keys
        ' are skipped.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetGreater = BTRCALLID(CShort(8 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Satz, dessen Schlüssel größer als der angegebene Schlüssel ist
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetGreater = BTRCALL(CShort(8 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetGreater = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetGreaterThanOrEqual " '----------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel größer oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel größer oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel größer oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 9 plus the lock bias; an exact key match is returned when one exists.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetGreaterThanOrEqual = BTRCALLID(CShort(9 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel größer oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetGreaterThanOrEqual = BTRCALL(CShort(9 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetLessThan " '--------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz, dessen Schlüssel kleiner als der angegebene Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz, dessen Schlüssel kleiner als der angegebene Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz, dessen Schlüssel kleiner als der angegebene Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 10 plus the lock bias; equal keys are skipped.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetLessThan = BTRCALLID(CShort(10 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre einen Satz, dessen Schlüssel kleiner als der angegebene Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetLessThan = BTRCALL(CShort(10 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLessThan = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetLessThanOrEqual " '-------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel kleiner oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel kleiner oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel kleiner oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 11 plus the lock bias; an exact key match is returned when one exists.
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetLessThanOrEqual = BTRCALLID(CShort(11 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest einen Satz, dessen Schlüssel kleiner oder gleich dem angegebenen Schlüssel ist.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))                                                  'pKeyBuffer -> KeyBuffer
        btrGetLessThanOrEqual = BTRCALL(CShort(11 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetFirst " '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Es wird der erste Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Es wird der erste Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetFirst(Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Es wird der erste Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' VartoKB is not called because the key buffer is only an output for this operation.
        btrGetFirst = BTRCALLID(CShort(12 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Es wird der erste Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        btrGetFirst = BTRCALL(CShort(12 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetFirst = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetLast " '------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Es wird der letzte Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Es wird der letzte Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Es wird der letzte Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' As with btrGetFirst, the key buffer is only an output and is passed unfilled.
        btrGetLast = BTRCALLID(CShort(13 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Es wird der letzte Satz in einem Index gelesen.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        btrGetLast = BTRCALL(CShort(13 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetLast = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
            KBtoVar(pKeyBuffer, CShort(Key_nr))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrGetStat " '------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Holt logische Infos über die Struktur einer BTR-Datei.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Operation 15 with key number -1 in the key-number slot.
        btrGetStat = BTRCALL(CShort(15), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(-1))
        ' Returned values: record length as Int16 at 0, page size as Int16 at 2, index count as a
        ' byte at 4, file version as a byte at 5 and record count as Int32 at 6. On a non-zero
        ' status pvStatInfo keeps its old values.
        If btrGetStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pvRecBuf, 0)
        If btrGetStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pvRecBuf, 2)
        If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvRecBuf, 4)
        If btrGetStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pvRecBuf, 5)
        If btrGetStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pvRecBuf, 6)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrSetDirectory (Pfadangabe) " '---------------------------------------------------------------------------
    ''' <summary>
    ''' Wechselt das aktuell angemeldete Verzeichnis.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrSetDirectory(ClientId As Byte()) As Short

        ' The buffer holds the directory bytes plus a terminating 0, e.g. 10 chars give 11 bytes.
        ' An empty Directory sends only the 0.
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pKeyBuffer, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pKeyBuffer, Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        btrSetDirectory = BTRCALLID(17, CType(Nothing, Byte()), IntPtr.Zero, 0, pKeyBuffer, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)

    End Function
    ''' <summary>
    ''' Wechselt das aktuell angemeldete Verzeichnis.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        ' Same buffer layout as the ClientId overload.
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pKeyBuffer, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pKeyBuffer, Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        btrSetDirectory = BTRCALL(17, CType(Nothing, Byte()), IntPtr.Zero, 0, pKeyBuffer, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)

    End Function

#End Region

#Region " Funktion btrGetDirectory (Pfadangabe) " '--------------------------------------------------------------------------------
    ''' <summary>
    ''' Holt das aktuell angemeldete Verzeichnis.
    ''' </summary>
    ''' <param name="Disk_Drive_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId As Byte()) As Short

        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))

        ' Disk_Drive_nr goes in the key-number slot. The result is read as an ANSI string up to
        ' its first 0 byte, and Directory changes only on status 0.
        btrGetDirectory = BTRCALLID(18, CType(Nothing, Byte()), IntPtr.Zero, 0, pKeyBuffer, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)

    End Function
    ''' <summary>
    ''' Holt das aktuell angemeldete Verzeichnis.
    ''' </summary>
    ''' <param name="Disk_Drive_nr"></param>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short

        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))

        btrGetDirectory = BTRCALL(18, CType(Nothing, Byte()), IntPtr.Zero, 0, pKeyBuffer, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)

    End Function

#End Region

#Region " Funktion btrGetPosition " '-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest die physische Satzposition des aktuellen Satzes.
    ''' </summary>
    ''' <param name="Position">Eine 4 Byte lange physische Adresse.</param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId As Byte()) As Short
        ' Position must point to at least 4 writable bytes owned by the caller; the 4-byte
        ' position of the current record is written there. The same block can later go to
        ' btrGetDirectRecord or btrUnlock.
        Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Liest die physische Satzposition des aktuellen Satzes.
    ''' </summary>
    ''' <param name="Position">Eine 4 Byte lange physische Adresse.</param>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        ' Same 4-byte rule as the ClientId overload.
        Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region " Funktion btrGetDirectRecord " '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest direkt einen Satz an einer bestimmten Position.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Position"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest direkt einen Satz an einer bestimmten Position.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Position"></param>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest direkt einen Satz an einer bestimmten Position.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Position"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' The 4-byte position is copied to the start of the record buffer, and on success the
        ' record overwrites it. Position must point to at least 4 readable bytes, such as the
        ' block filled by btrGetPosition. The key buffer receives the key, but Keys is not read.
        Cmmn_WriteInt32(pvRecBuf, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALLID(CShort(23 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest direkt einen Satz an einer bestimmten Position.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Position"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' Same position handling as the ClientId overload.
        Cmmn_WriteInt32(pvRecBuf, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALL(CShort(23 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrStepNext " '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz der Datei.
    ''' </summary>
    Public Overridable Function btrStepNext(ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest den nächsten Satz der Datei.
    ''' </summary>
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den nächsten Satz der Datei.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Step operations pass no key buffer, so KBtoVar is not called and only pvFields changes.
        btrStepNext = BTRCALLID(CShort(24 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest den nächsten Satz der Datei mit oder ohne Sperre.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        btrStepNext = BTRCALL(CShort(24 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrUnlock " '-------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Hebt eine Datensatzsperre auf.
    ''' </summary>
    ''' <param name="UnlockKey">0 (null) bezieht sich auf eine einzelne gesperrte Datei.
    ''' -1 bezieht sich auf einen einzelnen Datensatz einer gesperrten Datei bei dem auch 
    ''' Mehrfachdatensatzsperren möglich sind.
    ''' -2 bezieht sich auf alle Mehrfachdatensatzsperren.</param>
    ''' <param name="Position"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId As Byte()) As Short

        Dim pvRBL As Short
        ' For a value type, Position = Nothing is the same test as IntPtr.Zero. Without a position
        ' the data length is 0; with one it is 4, the size of a record position.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvRBL = 0
        Else
            pvRBL = 4
        End If

        ' UnlockKey goes in the key-number slot: 0, -1 or -2 as in the Unlock enum.
        btrUnlock = BTRCALLID(CShort(27), pvPB, Position, pvRBL, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)

    End Function
    ''' <summary>
    ''' Hebt eine Datensatzsperre auf.
    ''' </summary>
    ''' <param name="UnlockKey">0 (null) bezieht sich auf eine einzelne gesperrte Datei.
    ''' -1 bezieht sich auf einen einzelnen Datensatz einer gesperrten Datei bei dem auch 
    ''' Mehrfachdatensatzsperren möglich sind.
    ''' -2 bezieht sich auf alle Mehrfachdatensatzsperren.</param>
    ''' <param name="Position"></param>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short

        Dim pvRBL As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvRBL = 0
        Else
            pvRBL = 4
        End If

        btrUnlock = BTRCALL(CShort(27), pvPB, Position, pvRBL, IntPtr.Zero, 0, CShort(UnlockKey))

    End Function

#End Region

#Region " Funktion btrClearOwner " '---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Entfernt den Eigentümernamen der Datei.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrClearOwner(ClientId As Byte()) As Short

        Return BTRCALLID(CShort(30), pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

    End Function
    ''' <summary>
    ''' Entfernt den Eigentümernamen der Datei.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short

        Return BTRCALL(CShort(30), pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

    End Function

#End Region

#Region " Funktion btrStepFirst " '----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Datensatz.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepFirst(ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Datensatz.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Datensatz.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Operation 33 plus the lock bias; no key buffer is used.
        btrStepFirst = BTRCALLID(CShort(33 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den ersten Datensatz.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        btrStepFirst = BTRCALL(CShort(33 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrStepLast " '-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest der letzte Datensatz einer Datei.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepLast(ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest der letzte Datensatz einer Datei.
    ''' </summary>
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den letzten Satz.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Operation 34 plus the lock bias; no key buffer is used.
        btrStepLast = BTRCALLID(CShort(34 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest der letzte Datensatz einer Datei.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        btrStepLast = BTRCALL(CShort(34 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrStepPrevious " '-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorhergehenden Datensatz zum aktuelle Datensatz.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepPrevious(ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorhergehenden Datensatz zum aktuelle Datensatz.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorhergehenden Datensatz zum aktuelle Datensatz.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        ' Operation 35 plus the lock bias; no key buffer is used.
        btrStepPrevious = BTRCALLID(CShort(35 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest mit oder ohne Sperre den vorhergehenden Datensatz zum aktuelle Datensatz.
    ''' </summary>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        btrStepPrevious = BTRCALL(CShort(35 + Lock_Bias), pvPB, pvRecBuf, pvRBL, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrInsertExtended " '-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fügt Datensätze vom angegebenen Puffer aus in eine Datei stapelweise ein.
    ''' Dies ist die schnellste Möglichkeit der Dateneingabe.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId As Byte()) As Short

        ' The buffer is a 2-byte prefix plus 102 bytes per entry of Fields_ext, two more than the
        ' 100-byte record. Example: 10 entries give 102 * 10 + 2 = 1022 bytes. Fields_ext must be
        ' set, since its Length is read here. CShort overflows above 321 entries (102 * 322 + 2 =
        ' 32846 > 32767), so larger batches need several calls.
        Dim pvRBL As Short = CShort(102 * pvFieldsExtr.Length + 2)
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pvRBL)
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            VartoDB_ext(pvRecBuf)
            btrInsertExtended = BTRCALLID(CShort(40), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrInsertExtended = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
            ' AmountInserted is read from offset 0 whatever the returned status, so check the status
            ' before relying on it.
            pvStatExt.AmountInserted = Cmmn_ReadInt16(pvRecBuf, 0)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function
    ''' <summary>
    ''' Fügt Datensätze vom angegebenen Puffer aus in eine Datei stapelweise ein.
    ''' Dies ist die schnellste Möglichkeit der Dateneingabe.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short

        ' Same size rule and entry limit as the ClientId overload.
        Dim pvRBL As Short = CShort(102 * pvFieldsExtr.Length + 2)
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pvRBL)
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            VartoDB_ext(pvRecBuf)
            btrInsertExtended = BTRCALL(CShort(40), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
            If Key_nr >= KeyName.PrimaryIndex AndAlso btrInsertExtended = 0 Then KBtoVar(pKeyBuffer, CShort(Key_nr))
            pvStatExt.AmountInserted = Cmmn_ReadInt16(pvRecBuf, 0)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)
        End Try

    End Function

#End Region

#Region " Funktion btrGetByPercentage " '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liest einen Satz entsprechend seiner ungefähren Position in der Datei.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Percentage"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Liest einen Satz entsprechend seiner ungefähren Position in der Datei.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Percentage"></param>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Liest einen Satz entsprechend seiner ungefähren Position in der Datei.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Percentage"></param>
    ''' <param name="Lock_Bias"></param>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId As Byte()) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        ' The percentage goes into the first 2 bytes of the record buffer, and a record read on
        ' success overwrites it. The key buffer receives the key.
        Cmmn_WriteInt16(pvRecBuf, 0, Percentage)

        btrGetByPercentage = BTRCALLID(CShort(44 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Liest einen Satz entsprechend seiner ungefähren Position in der Datei.
    ''' </summary>
    ''' <param name="Key_nr"></param>
    ''' <param name="Percentage"></param>
    ''' <param name="Lock_Bias"></param>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short

        Dim pvRBL As Short = 100
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        Cmmn_WriteInt16(pvRecBuf, 0, Percentage)

        btrGetByPercentage = BTRCALL(CShort(44 + Lock_Bias), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrGetByPercentage = 0 Then
            DBtoStruct(pvRecBuf, pvRBL)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

#Region " Funktion btrFindPercentage " '-----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Prüft, wo der aktuelle Satz in der Datei liegt.
    ''' </summary>
    ''' <param name="ClientId"></param>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId As Byte()) As Short

        ' A 4-byte buffer is enough for the answer, which is read as Int16 from offset 0. On a
        ' non-zero status Percentage keeps the value the caller passed in.
        Dim pvRBL As Short = 4
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrFindPercentage = BTRCALLID(CShort(45), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pvRecBuf, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function
    ''' <summary>
    ''' Prüft, wo der aktuelle Satz in der Datei liegt.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim pvRBL As Short = 4
        Dim pvRecBuf As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvRBL))
        Dim pKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(pKeyBuffer, CShort(Key_nr))
        btrFindPercentage = BTRCALL(CShort(45), pvPB, pvRecBuf, pvRBL, pKeyBuffer, pbKBL, CShort(Key_nr))
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pvRecBuf, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvRecBuf)

    End Function

#End Region

End Class
