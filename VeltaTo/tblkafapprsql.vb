' Maps one 60-byte record file, reached through the BTRCALL and BTRCALLID engine calls, onto typed
' .NET properties. Writes go from Fields through StructtoDB, which packs each value into the byte
' image pvFieldsIntern and marshals it into an unmanaged buffer. Reads go the other way: the
' engine fills a buffer, DBtoStruct unpacks it into Fields, and KBtoVar decodes the returned key
' buffer into Keys. Every operation passes the same position block pvPB, so btrOpen has to succeed
' before any other call. Each public operation returns the engine status, and buffers are decoded
' only when that status is 0.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports lyBtrCom
Imports System.Text

Partial Public Class tblkafapprsql

    ''' <summary>
    ''' Position block handed to every engine call on this instance. The engine keeps its state for
    ''' the open file in it between calls, so this array must stay the same object while the file is
    ''' open. A second file would need a second instance.
    ''' </summary>
    Private pvPB(0 To 128 - 1) As Byte
    ''' <summary>
    ''' Length of each key buffer allocated here, and the key length passed with it. It also bounds
    ''' the directory text btrGetDirectory can receive, and it is the key length btrOpen sends along
    ''' with the path.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As StringBuilder = New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(0 To 20) As Byte
    Private pva16(0 To 0) As UInt16
    Private pva32(0 To 0) As UInt32
    Private pva64(0 To 0) As UInt64
    Private pvaSng(0 To 0) As Single
    Private pvaDbl(0 To 0) As Double
    ''' <summary>
    ''' Full path that btrOpen sends to the engine. The constructors taking DataPath keep only this
    ''' file name and place it in the given folder. The DataPath property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafapprsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    '-----------
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False '*** Kann von einer anderen Klasse aufgehoben werden !!!
    ''' <summary>
    ''' Public, change-notifying record values. StructtoDB reads them for inserts and updates, and
    ''' DBtoStruct overwrites all thirteen of them after each successful read.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Byte-level image of the 60-byte record. Because it is a structure held in a field, initi and
    ''' StructtoDB change it in place. Each read replaces it with the new copy returned by
    ''' PtrToStructure.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Records for btrInsertExtended. Their count sets that method's buffer size, so this array
    ''' must be assigned before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Filled by btrInsertExtended with the count the engine reports back.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Filled by btrGetStat from the first ten bytes of the returned statistics.
    ''' </summary>
    Private pvStatInfo As StatInfo


    ''' <summary>
    ''' Each constructor ends by calling initi, which allocates the fixed-size byte arrays of
    ''' pvFieldsIntern. StructtoDB writes into those arrays one element at a time, so an instance
    ''' whose arrays were never allocated would fail on its first insert or update.
    ''' </summary>
    Public Sub New()
        Call pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Trim_Strings decides whether text fields lose their padding spaces when a record is read.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only the folder changes: the file name of the default path is appended to DataPath. So a
    ''' folder argument moves the file while keeping its name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Call pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder handling of the DataPath constructor with the trimming choice of the
    ''' Trim_Strings constructor.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' The record properties forward to pvFields, so they always act on whichever FieldsClass
    ''' instance Fields currently holds. Setting one raises that instance's PropertyChanged when the
    ''' value differs. This field is stored in two packed bytes, which hold three digits and a sign.
    ''' </summary>
    Public Property ApprovalWsNumber As Decimal
        Get
            Return pvFields.ApprovalWsNumber
        End Get
        Set(value As Decimal)
            pvFields.ApprovalWsNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in three packed bytes, so five digits plus a sign survive a write. For example, 2345
    ''' round-trips, while larger values keep only their lowest five digits.
    ''' </summary>
    Public Property fldfapprzeilennr As Decimal
        Get
            Return pvFields.fldfapprzeilennr
        End Get
        Set(value As Decimal)
            pvFields.fldfapprzeilennr = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in four packed bytes: seven digits and a sign. A byte ahead of it in the record is
    ''' cleared on every write.
    ''' </summary>
    Public Property fldfapprdatv As Decimal
        Get
            Return pvFields.fldfapprdatv
        End Get
        Set(value As Decimal)
            pvFields.fldfapprdatv = value
        End Set
    End Property

    ''' <summary>
    ''' Same four-byte, seven-digit packed layout as fldfapprdatv, with its own cleared byte in
    ''' front.
    ''' </summary>
    Public Property fldfapprdatb As Decimal
        Get
            Return pvFields.fldfapprdatb
        End Get
        Set(value As Decimal)
            pvFields.fldfapprdatb = value
        End Set
    End Property

    ''' <summary>
    ''' Three packed bytes, five digits and a sign. Fractions are rounded away by the F0 format
    ''' before packing, so 1230.6 is stored as 1231.
    ''' </summary>
    Public Property ApprovalTimeFrom As Decimal
        Get
            Return pvFields.ApprovalTimeFrom
        End Get
        Set(value As Decimal)
            pvFields.ApprovalTimeFrom = value
        End Set
    End Property

    ''' <summary>
    ''' Same three-byte, five-digit packed layout as ApprovalTimeFrom.
    ''' </summary>
    Public Property ApprovalTimeTo As Decimal
        Get
            Return pvFields.ApprovalTimeTo
        End Get
        Set(value As Decimal)
            pvFields.ApprovalTimeTo = value
        End Set
    End Property

    ''' <summary>
    ''' One packed byte holds a single digit and a sign, so only -9 to 9 round-trip. On a write, 45
    ''' keeps just the 5.
    ''' </summary>
    Public Property fldfapprprebene As Decimal
        Get
            Return pvFields.fldfapprprebene
        End Get
        Set(value As Decimal)
            pvFields.fldfapprprebene = value
        End Set
    End Property

    ''' <summary>
    ''' One packed byte, so a single digit from -9 to 9 is kept.
    ''' </summary>
    Public Property fldfapprwotag As Decimal
        Get
            Return pvFields.fldfapprwotag
        End Get
        Set(value As Decimal)
            pvFields.fldfapprwotag = value
        End Set
    End Property

    ''' <summary>
    ''' Four ANSI characters in the record. Shorter values are padded with spaces on write, and
    ''' reads trim them only when TrimStrings is set.
    ''' </summary>
    Public Property fldfapprarxdiv As String
        Get
            Return pvFields.fldfapprarxdiv
        End Get
        Set(value As String)
            pvFields.fldfapprarxdiv = value
        End Set
    End Property

    ''' <summary>
    ''' One packed byte: a single digit and a sign.
    ''' </summary>
    Public Property fldfapprprioritaetwsnr As Decimal
        Get
            Return pvFields.fldfapprprioritaetwsnr
        End Get
        Set(value As Decimal)
            pvFields.fldfapprprioritaetwsnr = value
        End Set
    End Property

    ''' <summary>
    ''' One packed byte: a single digit and a sign.
    ''' </summary>
    Public Property fldfapprprioritaetbd As Decimal
        Get
            Return pvFields.fldfapprprioritaetbd
        End Get
        Set(value As Decimal)
            pvFields.fldfapprprioritaetbd = value
        End Set
    End Property

    ''' <summary>
    ''' One packed byte: a single digit and a sign.
    ''' </summary>
    Public Property fldfapprprioritaetar As Decimal
        Get
            Return pvFields.fldfapprprioritaetar
        End Get
        Set(value As Decimal)
            pvFields.fldfapprprioritaetar = value
        End Set
    End Property

    ''' <summary>
    ''' Twenty-one characters at the end of the record, padded with spaces on write. Reads trim it
    ''' only when TrimStrings is set.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructors, the setter takes a complete path including the file name. It is
    ''' used by the next btrOpen.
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
    ''' Sent by btrOpen. An empty or whitespace-only value means no owner name is passed: the
    ''' pointer is zero and the length is 0.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by btrGetDirectory after a successful call.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a new KeysStruct redirects where KBtoVar writes. The old instance keeps its last
    ''' values.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Checked inside DBtoStruct, so a change affects only records read afterwards. Values already
    ''' in Fields stay as they are.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the instance also moves the forwarding properties above to it. Handlers attached
    ''' to PropertyChanged on the old instance stop receiving events.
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
    ''' Only AmountInserted is written, by btrInsertExtended. It is read from the buffer whatever
    ''' status that call returned.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Valid after btrGetStat returned 0. A failed call leaves the previous values.
    ''' </summary>
    Public ReadOnly Property StatInformation As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Decodes the key buffer returned by the engine into Keys, but only for key 0; any other key
    ''' number leaves Keys unchanged. Bytes 0 and 1 hold the packed ws number and bytes 2 to 4 the
    ''' packed line number, in the record's own packing. Example: bytes 0x01 0x5C 0x00 0x12 0x3C
    ''' give WsNumberSegment 15 and line number 123. In each case the sign nibble C means positive.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        '** C0010188/fapprwsnr - packed Decimal
        '** C0010188/fapprzeilennr - packed Decimal
        If pKey = 0 Then
            Dim i, j As Integer
            Dim pInt As New StringBuilder(3)
            Dim pInt2 As Integer
            '** C0010188/fapprzeilennr
            pInt2 = CInt((Cmmn_ReadByte(pPtr4, 4) And 240) / 16)
            pInt.Insert(0, pInt2)
            ' Digits are inserted at the front, so reading byte 3 and then byte 2 right to left
            ' builds the number in normal order. Each byte contributes its low nibble first, then
            ' its high nibble.
            For i = 2 To 3
                j = Marshal.ReadByte(pPtr4, 5 - i)
                pInt2 = j And 15
                pInt.Insert(0, pInt2)
                pInt2 = CInt((j And 240) / 16)
                pInt.Insert(0, pInt2)
            Next
            pvKeys.idx00_key0.sgm01_fapprzeilennr = Decimal.Parse(pInt.ToString)
            '** Negativ check
            pInt2 = Cmmn_ReadByte(pPtr4, 4) And 15
            ' The low nibble of the last byte is the sign. 13 (hex D) makes the parsed value
            ' negative; any other nibble, such as C, leaves it positive.
            If pInt2 = 13 Then
                pvKeys.idx00_key0.sgm01_fapprzeilennr = Decimal.Negate(pvKeys.idx00_key0.sgm01_fapprzeilennr)
            End If
            '** C0010188/fapprwsnr
            pInt = New StringBuilder(2)
            ' The ws number occupies the first two bytes of the key: the high nibble of byte 1,
            ' then both nibbles of byte 0.
            pInt2 = CInt((Cmmn_ReadByte(pPtr4, 1) And 240) / 16)
            pInt.Insert(0, pInt2)
            For i = 2 To 2
                j = Marshal.ReadByte(pPtr4, 2 - i)
                pInt2 = j And 15
                pInt.Insert(0, pInt2)
                pInt2 = CInt((j And 240) / 16)
                pInt.Insert(0, pInt2)
            Next
            pvKeys.idx00_key0.WsNumberSegment = Decimal.Parse(pInt.ToString)
            '** Negativ check
            pInt2 = Cmmn_ReadByte(pPtr4, 1) And 15
            If pInt2 = 13 Then
                pvKeys.idx00_key0.WsNumberSegment = Decimal.Negate(pvKeys.idx00_key0.WsNumberSegment)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the 60-byte data buffer into pvFieldsIntern and decodes every field into pvFields.
    ''' Each packed field yields 2n-1 digits for n bytes. The low nibble of its last byte is the
    ''' sign, and 13 makes the value negative. Because the values go through the FieldsClass
    ''' setters, only fields whose value changed raise PropertyChanged. Text fields are copied as
    ''' read, or trimmed when pvTrimStrings is set.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure returns a new structure with its own arrays sized by the SizeConst
        ' attributes. This replaces whatever initi or StructtoDB left in pvFieldsIntern.
        Me.pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        '** C0010188/fapprwsnr - packed Decimal
        '** C0010188/fapprzeilennr - packed Decimal

        Dim pInt, xIndex As Integer
        Dim sbPacked_Decimals As StringBuilder
        Dim pInt2 As Integer

        '** C0010188/fapprwsnr
        sbPacked_Decimals = New StringBuilder(2)
        ' Two bytes give three digits. For example, 0x12 0x3C gives the high nibble 3 of byte 1,
        ' then 2 and 1 from byte 0 inserted in front, so "123" parses to 123.
        pInt2 = CInt((Me.pvFieldsIntern._wsNumberBytes(1) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 2
            pInt = Me.pvFieldsIntern._wsNumberBytes(2 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.ApprovalWsNumber = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._wsNumberBytes(1) And 15
        If pInt2 = 13 Then
            pvFields.ApprovalWsNumber = Decimal.Negate(pvFields.ApprovalWsNumber)
        End If

        '** C0010188/fapprzeilennr
        sbPacked_Decimals = New StringBuilder(3)
        ' Three bytes give five digits. For example, 0x02 0x34 0x5C builds "02345", which
        ' Decimal.Parse turns into 2345; the leading zero disappears.
        pInt2 = CInt((Me.pvFieldsIntern._lineNumberBytes(2) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 3
            pInt = Me.pvFieldsIntern._lineNumberBytes(3 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprzeilennr = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._lineNumberBytes(2) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprzeilennr = Decimal.Negate(pvFields.fldfapprzeilennr)
        End If

        '** C0010188/fapprdatv
        sbPacked_Decimals = New StringBuilder(4)
        ' Four bytes give seven digits. For example, 0x12 0x34 0x56 0x7C builds "1234567".
        pInt2 = CInt((Me.pvFieldsIntern._dateFromBytes(3) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 4
            pInt = Me.pvFieldsIntern._dateFromBytes(4 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprdatv = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._dateFromBytes(3) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprdatv = Decimal.Negate(pvFields.fldfapprdatv)
        End If

        '** C0010188/fapprdatb
        sbPacked_Decimals = New StringBuilder(4)
        pInt2 = CInt((Me.pvFieldsIntern._dateToBytes(3) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 4
            pInt = Me.pvFieldsIntern._dateToBytes(4 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprdatb = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._dateToBytes(3) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprdatb = Decimal.Negate(pvFields.fldfapprdatb)
        End If

        '** C0010188/fappruhrzv
        sbPacked_Decimals = New StringBuilder(3)
        ' Same three-byte decoding as the line number, applied to the start time.
        pInt2 = CInt((Me.pvFieldsIntern._timeFromBytes(2) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 3
            pInt = Me.pvFieldsIntern._timeFromBytes(3 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.ApprovalTimeFrom = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._timeFromBytes(2) And 15
        If pInt2 = 13 Then
            pvFields.ApprovalTimeFrom = Decimal.Negate(pvFields.ApprovalTimeFrom)
        End If

        '** C0010188/fappruhrzb
        sbPacked_Decimals = New StringBuilder(3)
        pInt2 = CInt((Me.pvFieldsIntern._timeToBytes(2) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 3
            pInt = Me.pvFieldsIntern._timeToBytes(3 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.ApprovalTimeTo = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._timeToBytes(2) And 15
        If pInt2 = 13 Then
            pvFields.ApprovalTimeTo = Decimal.Negate(pvFields.ApprovalTimeTo)
        End If

        '** C0010188/fapprprebene
        sbPacked_Decimals = New StringBuilder(1)
        ' In VB a For loop from 2 to 1 with a positive step runs zero times. So one-byte fields
        ' yield only the high-nibble digit: 0x7C reads as 7, and 0x3D as -3.
        pInt2 = CInt((Me.pvFieldsIntern._preLevelBytes(0) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 1
            pInt = Me.pvFieldsIntern._preLevelBytes(1 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprprebene = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._preLevelBytes(0) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprprebene = Decimal.Negate(pvFields.fldfapprprebene)
        End If

        '** C0010188/fapprwotag
        sbPacked_Decimals = New StringBuilder(1)
        pInt2 = CInt((Me.pvFieldsIntern._weekdayBytes(0) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 1
            pInt = Me.pvFieldsIntern._weekdayBytes(1 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprwotag = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._weekdayBytes(0) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprwotag = Decimal.Negate(pvFields.fldfapprwotag)
        End If

        ' The character array always has four elements, so without trimming the value keeps any
        ' padding spaces the record holds.
        If Me.pvTrimStrings Then
            pvFields.fldfapprarxdiv = New String(Me.pvFieldsIntern._archiveChars).Trim
        Else
            pvFields.fldfapprarxdiv = New String(Me.pvFieldsIntern._archiveChars)
        End If

        '** C0010188/fapprprioritaetwsnr
        sbPacked_Decimals = New StringBuilder(1)
        pInt2 = CInt((Me.pvFieldsIntern._priorityWsBytes(0) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 1
            pInt = Me.pvFieldsIntern._priorityWsBytes(1 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprprioritaetwsnr = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._priorityWsBytes(0) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprprioritaetwsnr = Decimal.Negate(pvFields.fldfapprprioritaetwsnr)
        End If

        '** C0010188/fapprprioritaetbd
        sbPacked_Decimals = New StringBuilder(1)
        pInt2 = CInt((Me.pvFieldsIntern._priorityBdBytes(0) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 1
            pInt = Me.pvFieldsIntern._priorityBdBytes(1 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprprioritaetbd = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._priorityBdBytes(0) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprprioritaetbd = Decimal.Negate(pvFields.fldfapprprioritaetbd)
        End If

        '** C0010188/fapprprioritaetar
        sbPacked_Decimals = New StringBuilder(1)
        pInt2 = CInt((Me.pvFieldsIntern._priorityArBytes(0) And 240) / 16)
        sbPacked_Decimals.Insert(0, pInt2)
        For xIndex = 2 To 1
            pInt = Me.pvFieldsIntern._priorityArBytes(1 - xIndex)
            pInt2 = pInt And 15
            sbPacked_Decimals.Insert(0, pInt2)
            pInt2 = CInt((pInt And 240) / 16)
            sbPacked_Decimals.Insert(0, pInt2)
        Next
        pvFields.fldfapprprioritaetar = Decimal.Parse(sbPacked_Decimals.ToString)
        '** Negativ check
        pInt2 = Me.pvFieldsIntern._priorityArBytes(0) And 15
        If pInt2 = 13 Then
            pvFields.fldfapprprioritaetar = Decimal.Negate(pvFields.fldfapprprioritaetar)
        End If

        ' The filler is handled like the archive text: 21 characters, trimmed only on request.
        If Me.pvTrimStrings Then
            pvFields.fldfiller = New String(Me.pvFieldsIntern._fillerChars).Trim
        Else
            pvFields.fldfiller = New String(Me.pvFieldsIntern._fillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Packs every pvFields value into pvFieldsIntern and marshals the 60-byte image to pPtr2. Each
    ''' numeric value is formatted with F0 and its sign is noted. Its last digit goes into the high
    ''' nibble of the final byte, beside a sign nibble of 12 or 13. The remaining digits fill whole
    ''' bytes from right to left, and any bytes left over on the left are zeroed. Digits beyond a
    ''' field's capacity are not written.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        '** C0010188/fapprwsnr
        Dim index, pIndex As Integer
        ' F0 yields an integer string with no fraction. A negative value starts with "-", which
        ' decides the sign nibble before all non-digits are stripped.
        Dim pString = pvFields.ApprovalWsNumber.ToString("F0")
        Dim a, b, pInt2 As Integer
        ' 13 is written for negative values and 12 for all others, including zero. DBtoStruct
        ' treats only 13 as negative.
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        ' Walking backwards lets Remove delete characters without shifting the positions still to
        ' be checked. After this loop only the characters Cmmn_IsDigit accepts remain.
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = 0
        ' The final digit shares the last byte with the sign: 123 puts 0x3C in byte 1.
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._wsNumberBytes(1) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        ' Fills whole bytes from right to left, with the earlier digit in the high nibble. For
        ' this two-byte field index starts at 0, so the body runs at most once, for byte 0, and
        ' otherwise the leftover step below handles the remaining digit.
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._wsNumberBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        ' A single digit left over after the pairs goes into the low nibble of the next byte with
        ' a zero high nibble. For example, 45 gives 0x04 0x5C.
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._wsNumberBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        ' Clears the bytes the digits did not reach, so a short value replaces a longer one
        ' completely. For example, 7 gives 0x00 0x7C.
        For index = index To 0 Step -1
            Me.pvFieldsIntern._wsNumberBytes(index) = CByte(0)
        Next

        '** C0010188/fapprzeilennr
        pString = Me.pvFields.fldfapprzeilennr.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        ' Three-byte field: index starts at byte 1, so the pair loop fills byte 1 and byte 0, or
        ' the leftover step reaches byte 0. For 2345 the bytes are 0x02 0x34 0x5C.
        index = 1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._lineNumberBytes(2) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._lineNumberBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._lineNumberBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._lineNumberBytes(index) = CByte(0)
        Next

        '** C0010188/fapprdatv
        Me.pvFieldsIntern.z_005_fapprdatv_nullable = CByte(0)
        pString = Me.pvFields.fldfapprdatv.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        ' Four-byte field, so pairs start at byte 2 and the packing yields seven digits. For
        ' example, 1234567 becomes 0x12 0x34 0x56 0x7C.
        index = 2
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._dateFromBytes(3) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._dateFromBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._dateFromBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._dateFromBytes(index) = CByte(0)
        Next

        '** C0010188/fapprdatb
        Me.pvFieldsIntern.z_010_fapprdatb_nullable = CByte(0)
        pString = Me.pvFields.fldfapprdatb.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = 2
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._dateToBytes(3) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._dateToBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._dateToBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._dateToBytes(index) = CByte(0)
        Next

        '** C0010188/fappruhrzv
        Me.pvFieldsIntern.z_015_fappruhrzv_nullable = CByte(0)
        pString = Me.pvFields.ApprovalTimeFrom.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        ' Same three-byte packing as the line number.
        index = 1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._timeFromBytes(2) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._timeFromBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._timeFromBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._timeFromBytes(index) = CByte(0)
        Next

        '** C0010188/fappruhrzb
        Me.pvFieldsIntern.z_019_fappruhrzb_nullable = CByte(0)
        pString = Me.pvFields.ApprovalTimeTo.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = 1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._timeToBytes(2) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._timeToBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._timeToBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._timeToBytes(index) = CByte(0)
        Next

        '** C0010188/fapprprebene
        Me.pvFieldsIntern.z_023_fapprprebene_nullable = CByte(0)
        pString = Me.pvFields.fldfapprprebene.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        ' With index at -1 neither the pair loop nor the leftover step runs. Only the last digit
        ' and the sign reach the single byte, so 45 is written as 0x5C.
        index = -1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._preLevelBytes(0) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._preLevelBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._preLevelBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._preLevelBytes(index) = CByte(0)
        Next

        '** C0010188/fapprwotag
        Me.pvFieldsIntern.z_025_fapprwotag_nullable = CByte(0)
        pString = Me.pvFields.fldfapprwotag.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = -1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._weekdayBytes(0) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._weekdayBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._weekdayBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._weekdayBytes(index) = CByte(0)
        Next

        '** C0010188/fapprarxdiv
        Me.pvFieldsIntern.z_027_fapprarxdiv_nullable = CByte(0)
        ' PadRight fills short values with spaces up to four characters. The array replaces the
        ' one PtrToStructure or an earlier write left here.
        Me.pvFieldsIntern._archiveChars = Me.pvFields.fldfapprarxdiv.PadRight(4).ToCharArray

        '** C0010188/fapprprioritaetwsnr
        Me.pvFieldsIntern.z_032_fapprprioritaetwsnr_nullable = CByte(0)
        pString = Me.pvFields.fldfapprprioritaetwsnr.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = -1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._priorityWsBytes(0) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._priorityWsBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._priorityWsBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._priorityWsBytes(index) = CByte(0)
        Next

        '** C0010188/fapprprioritaetbd
        Me.pvFieldsIntern.z_034_fapprprioritaetbd_nullable = CByte(0)
        pString = Me.pvFields.fldfapprprioritaetbd.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = -1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._priorityBdBytes(0) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._priorityBdBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._priorityBdBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._priorityBdBytes(index) = CByte(0)
        Next

        '** C0010188/fapprprioritaetar
        Me.pvFieldsIntern.z_036_fapprprioritaetar_nullable = CByte(0)
        pString = Me.pvFields.fldfapprprioritaetar.ToString("F0")
        If pString(0) = "-" Then
            pInt2 = 13
        Else
            pInt2 = 12
        End If
        For pIndex = pString.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pString(pIndex)) = False Then
                pString = pString.Remove(pIndex, 1)
            End If
        Next
        index = -1
        a = Cmmn_ChrToInt(pString(pString.Length - 1))
        Me.pvFieldsIntern._priorityArBytes(0) = CByte(pInt2 + (a * 16))
        pIndex = pString.Length - 2
        Do While pIndex > 0 And index >= 0
            b = Cmmn_ChrToInt(pString(pIndex))
            a = Cmmn_ChrToInt(pString(pIndex - 1))
            Me.pvFieldsIntern._priorityArBytes(index) = CByte(b + (a * 16))
            index -= 1
            pIndex -= 2
        Loop
        If pIndex >= 0 And index >= 0 Then
            Me.pvFieldsIntern._priorityArBytes(index) = CByte(Cmmn_ChrToInt(pString(pIndex)))
            index -= 1
        End If
        For index = index To 0 Step -1
            Me.pvFieldsIntern._priorityArBytes(index) = CByte(0)
        Next

        '** C0010188/filler
        Me.pvFieldsIntern.z_038_filler_nullable = CByte(0)
        ' Pads the filler to 21 characters to match the SizeConst of _fillerChars.
        Me.pvFieldsIntern._fillerChars = Me.pvFields.fldfiller.PadRight(21).ToCharArray

        ' Marshals the finished image into the caller's 60-byte buffer according to the
        ' Sequential, Pack 1 layout of FieldsClass_priv.
        Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub

    ' *** btrOpen ***

    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' Builds the open call. The owner name travels in the data buffer and the zero-terminated
        ' file path in the key buffer. Mode goes in the key-number slot, for example -2 for
        ' Read_Only. Both unmanaged strings are freed before returning, whatever status the engine
        ' gives.
        Dim pPFileSpec As String = pvDataPath & Cmmn_GetChar(32) 'pvDrv indem pvDataPath schon der Laufwerksbuchstabe inkludiert ist
        Dim pPFileSpecLl As Short = System.Text.Encoding.Default.GetByteCount(pPFileSpec) + 1
        Dim pPFileSpecPt As IntPtr = Marshal.AllocHGlobal(pPFileSpecLl)
        Dim pPOwnerNameLl As Short
        Dim pPOwnerNamePt As IntPtr
        ' A name made only of spaces counts as none, so the engine gets a zero pointer with length
        ' 0.
        If pvOwnerName.Trim.Length = 0 Then
            pPOwnerNameLl = 0
            pPOwnerNamePt = IntPtr.Zero '*** kann nicht null sein, also Empty
        Else
            ' The terminator is written into the last of the Length + 1 bytes allocated.
            pPOwnerNameLl = pvOwnerName.Length + 1
            pPOwnerNamePt = Marshal.AllocHGlobal(pPOwnerNameLl)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pPOwnerNamePt, pPOwnerNameLl - 1)
            Cmmn_WriteByte(pPOwnerNamePt, (pPOwnerNameLl - 1), 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pPFileSpec), 0, pPFileSpecPt, pPFileSpecLl - 1)
        ' Writes the terminator over the character appended to the path. The
        ' engine therefore receives the path followed by one zero byte.
        Cmmn_WriteByte(pPFileSpecPt, (pPFileSpecLl - 2), 0)
        ' Operation 0 opens the file. On success the engine fills pvPB, which every later call on
        ' this instance passes back. Key length 255 is sent whatever the actual path length.
        Dim pStatus = BTRCALLID(0, pvPB, pPOwnerNamePt, pPOwnerNameLl, pPFileSpecPt, 255, Mode, ClientId)
        ' The owner buffer is freed only when it was allocated, that is, when its length is above
        ' 0.
        If pPOwnerNameLl > 0 Then Marshal.FreeHGlobal(pPOwnerNamePt)
        Marshal.FreeHGlobal(pPFileSpecPt)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, using BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pPFileSpec As String = pvDataPath & Cmmn_GetChar(32) 'pvDrv indem pvDataPath schon der Laufwerksbuchstabe inkludiert ist
        Dim pPFileSpecLl As Short = System.Text.Encoding.Default.GetByteCount(pPFileSpec) + 1
        Dim pPFileSpecPt As IntPtr = Marshal.AllocHGlobal(pPFileSpecLl)
        Dim pPOwnerNameLl As Short
        Dim pPOwnerNamePt As IntPtr
        If pvOwnerName.Trim.Length = 0 Then
            pPOwnerNameLl = 0
            pPOwnerNamePt = IntPtr.Zero '*** kann nicht null sein, also Empty
        Else
            pPOwnerNameLl = pvOwnerName.Length + 1
            pPOwnerNamePt = Marshal.AllocHGlobal(pPOwnerNameLl)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pPOwnerNamePt, pPOwnerNameLl - 1)
            Cmmn_WriteByte(pPOwnerNamePt, (pPOwnerNameLl - 1), 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pPFileSpec), 0, pPFileSpecPt, pPFileSpecLl - 1)
        Cmmn_WriteByte(pPFileSpecPt, (pPFileSpecLl - 2), 0)
        Dim pStatus = BTRCALL(0, pvPB, pPOwnerNamePt, pPOwnerNameLl, pPFileSpecPt, 255, Mode)
        If pPOwnerNameLl > 0 Then Marshal.FreeHGlobal(pPOwnerNamePt)
        Marshal.FreeHGlobal(pPFileSpecPt)
        Return pStatus
    End Function

    ' *** btrClose ***

    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        ' Arrays are reference types, so pDBP is the same array as pvPB. Any change the engine
        ' makes to it lands in the position block.
        Dim pDBP = pvPB
        Dim pDBD As IntPtr
        Dim pDBDL As Short = 0
        ' Operation 1 closes the file; it needs no data and no key, so both lengths are 0.
        Return BTRCALLID(1, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        Dim pDBP = pvPB
        Dim pDBD As IntPtr
        Dim pDBDL As Short = 0
        Return BTRCALL(1, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0)
    End Function

    ' *** btrInsert ***

    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Inserts the current Fields as a new record. The buffers are freed in Finally even if
        ' StructtoDB or the call throws.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pDBD)
            ' Operation 2. On success with key 0, the engine's key buffer is decoded, so Keys then
            ' holds the new record's ws number and line number. A negative Key_nr such as
            ' NoCurrencyChange skips that step.
            Dim pStatus = BTRCALLID(2, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
            '*** Only if valid Key
            If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
            Return pStatus
        Finally
            Marshal.FreeHGlobal(pKBP)
            Marshal.FreeHGlobal(pDBD)
        End Try
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pDBD)
            Dim pStatus = BTRCALL(2, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
            '*** Only if valid Key
            If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
            Return pStatus
        Finally
            Marshal.FreeHGlobal(pKBP)
            Marshal.FreeHGlobal(pDBD)
        End Try
    End Function

    ' *** btrUpdate ***

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Writes the current Fields over the record the engine is positioned on, using operation
        ' 3. As with insert, a success with key 0 also refreshes Keys.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pDBD)
            Dim pStatus = BTRCALLID(3, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
            '*** Only if valid Key
            If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
            Return pStatus
        Finally
            Marshal.FreeHGlobal(pKBP)
            Marshal.FreeHGlobal(pDBD)
        End Try
    End Function

    ''' <summary>
    ''' Same update through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pDBD)
            Dim pStatus = BTRCALL(3, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
            '*** Only if valid Key
            If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
            Return pStatus
        Finally
            Marshal.FreeHGlobal(pKBP)
            Marshal.FreeHGlobal(pDBD)
        End Try
    End Function

    ' *** btrDelete ***

    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        ' Operation 4 deletes the record the position block currently points at; no record data is
        ' sent.
        Dim pDBP = pvPB
        Dim pDBD As IntPtr
        Dim pDBDL As Short = 0
        Return BTRCALLID(4, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same delete through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Dim pDBP = pvPB
        Dim pDBD As IntPtr
        Dim pDBDL As Short = 0
        Return BTRCALL(4, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0)
    End Function

    ' *** btrGetEqual ***

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' The short overloads pass NoRecordLock, which is 0, so the plain operation code is used.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads by exact key. The lock bias is added to the operation code, so
    ''' Single_No_Wait_Record_Lock turns 5 into 205. The key buffer is first prepared by VartoKB, so
    ''' the lookup uses what it writes there. On status 0, the record goes to Fields and the found
    ''' key to Keys. On failure, both keep their old values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        ' The key buffer is not cleared beforehand, so its contents come from VartoKB alone.
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 5, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        btrGetEqual = pStatus
    End Function

    ''' <summary>
    ''' Same lookup through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 5, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetNext ***

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Operation 6 plus the lock bias; for example, Multiple_Wait_Record_Lock gives 306. The
        ' key buffer is prepared by VartoKB as for btrGetEqual, and a success updates Fields and
        ' Keys.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 6, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 6, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    '** Using KeyBuffer

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' The caller keeps the key buffer across calls. When KeyBuffer is zero, a 255-byte buffer
        ' is allocated, filled by VartoKB, and handed back through the ByRef parameter. Later
        ' calls pass it unchanged so the engine continues from its own last key. The method never
        ' frees it, so the caller owns it and releases it with Marshal.FreeHGlobal. Keys is not
        ' updated here.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pvStatus As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
            VartoKB(KeyBuffer, Key_nr)
            pvStatus = BTRCALLID(Lock_Bias + 6, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Else
            ' With an existing buffer, VartoKB is skipped, so whatever the previous call left in
            ' it is sent as is.
            pvStatus = BTRCALLID(Lock_Bias + 6, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        End If
        Marshal.FreeHGlobal(pDBD)
        Return pvStatus
    End Function

    ''' <summary>
    ''' Same buffer ownership rules, through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pvStatus As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
            VartoKB(KeyBuffer, Key_nr)
            pvStatus = BTRCALL(Lock_Bias + 6, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Else
            pvStatus = BTRCALL(Lock_Bias + 6, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        End If
        Marshal.FreeHGlobal(pDBD)
        Return pvStatus
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ' *** btrGetPrevious ***

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Operation 7 plus the lock bias moves one entry back in the order of Key_nr. A success
        ' updates Fields and Keys.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 7, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 7, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    '** Using KeyBuffer

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Backward counterpart of the caller-owned key buffer overload. A zero KeyBuffer gets a
        ' new 255-byte buffer that the caller must free.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pvStatus As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
            VartoKB(KeyBuffer, Key_nr)
            pvStatus = BTRCALLID(Lock_Bias + 7, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Else
            pvStatus = BTRCALLID(Lock_Bias + 7, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        End If
        Marshal.FreeHGlobal(pDBD)
        Return pvStatus
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pvStatus As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
            VartoKB(KeyBuffer, Key_nr)
            pvStatus = BTRCALL(Lock_Bias + 7, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Else
            pvStatus = BTRCALL(Lock_Bias + 7, pvPB, pDBD, pDBL, KeyBuffer, pbKBL, Key_nr)
            If pvStatus = 0 Then DBtoStruct(pDBD, pDBL)
        End If
        Marshal.FreeHGlobal(pDBD)
        Return pvStatus
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ' *** btrGetGreater ***

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias: the first entry after the key VartoKB writes. A success
    ''' updates Fields and Keys.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 8, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 8, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetGreaterThanOrEqual ***

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias: like btrGetGreater, but an entry equal to the key also
    ''' matches.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 9, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 9, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetLessThan ***

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias: the nearest entry below the prepared key.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 10, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 10, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetLessThanOrEqual ***

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias: like btrGetLessThan, but an equal entry also matches.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(Lock_Bias + 11, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(Lock_Bias + 11, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetFirst ***

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. Unlike the other keyed reads, nothing is written into the
    ''' key buffer before the call. It is only read back by KBtoVar after a success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 12, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        Dim pStatus = BTRCALL(Lock_Bias + 12, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetLast ***

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias, the counterpart of btrGetFirst at the other end of the key
    ''' order; again no key is prepared.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 13, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        Dim pStatus = BTRCALL(Lock_Bias + 13, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then
            DBtoStruct(pDBD, pDBL)
            KBtoVar(pKBP, Key_nr)
        End If
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetStat ***

    Public Overridable Function btrGetStat() As Short

        ' Operation 15 with key number -1. The data buffer returns file statistics at fixed
        ' offsets: Int16 at 0 and 2, single bytes at 4 and 5, and an Int32 at 6. Each value is
        ' copied only on status 0, so a failure leaves StatInformation unchanged.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        Dim pStatus = BTRCALL(15, pvPB, pDBD, pDBL, pKBP, pbKBL, -1)
        If pStatus = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pDBD, 0)
        If pStatus = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pDBD, 2)
        If pStatus = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pDBD, 4)
        If pStatus = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pDBD, 5)
        If pStatus = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pDBD, 6)

        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrSetDirectory ***

    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' Operation 17 needs no position block. The path goes out as a zero-terminated string in
        ' the key buffer; an empty Directory sends a single zero byte.
        Dim lpStrPath As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' Only the encoded bytes are copied; the extra allocated byte then receives the zero
        ' terminator.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lpStrPath, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lpStrPath, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim pVal As Short
        Dim pLnr As Short
        pVal = 17
        pLnr = 0
        Dim pDBP As Byte() = Nothing
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        ' Nothing for the position block and zero lengths go with the path pointer. pLnr supplies
        ' both the key length and the key number.
        Dim pRst As Short = BTRCALLID(pVal, pDBP, pDBD, pDBDL, lpStrPath, pLnr, pLnr, ClientId)
        Marshal.FreeHGlobal(lpStrPath)

        btrSetDirectory = pRst
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim lpStrPath As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lpStrPath, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lpStrPath, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim pVal As Short
        Dim pLnr As Short
        pVal = 17
        pLnr = 0
        Dim pDBP As Byte() = Nothing
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        Dim pRst As Short = BTRCALL(pVal, pDBP, pDBD, pDBDL, lpStrPath, pLnr, pLnr)
        Marshal.FreeHGlobal(lpStrPath)

        btrSetDirectory = pRst
    End Function

    ' *** btrGetDirectory ***

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        ' Operation 18. Disk_Drive_nr goes in the key-number slot, and the engine returns the
        ' directory in the 255-byte key buffer. On status 0, PtrToStringAnsi reads it up to the
        ' first zero byte into Directory. Otherwise Directory is left as it was.
        Dim lpPDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pVal As Short
        pVal = 18
        Dim pDBP As Byte() = Nothing
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        Dim pRst As Short = BTRCALLID(pVal, pDBP, pDBD, pDBDL, lpPDir, pbKBL, Disk_Drive_nr, ClientId)

        If pRst = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lpPDir)

        Marshal.FreeHGlobal(lpPDir)
        btrGetDirectory = pRst
    End Function

    ''' <summary>
    ''' Same query through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim lpPDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pVal As Short
        pVal = 18
        Dim pDBP As Byte() = Nothing
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        Dim pRst As Short = BTRCALL(pVal, pDBP, pDBD, pDBDL, lpPDir, pbKBL, Disk_Drive_nr)

        If pRst = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lpPDir)

        Marshal.FreeHGlobal(lpPDir)
        btrGetDirectory = pRst
    End Function

    ' *** btrGetPosition ***

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' Operation 22. The data buffer is the memory Position points to, declared as four bytes,
        ' so the caller must supply at least four bytes of unmanaged memory. Position itself is
        ' not reassigned; the result is the content of those bytes, which btrGetDirectRecord can
        ' use later.
        Dim pDBP = pvPB
        Dim pDBD = Position
        Dim pDBDL As Short = 4
        Return BTRCALLID(22, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim pDBP = pvPB
        Dim pDBD = Position
        Dim pDBDL As Short = 4
        Return BTRCALL(22, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0)
    End Function

    ' *** btrGetDirectRecord ***

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' The short overloads read without a lock.
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Operation 23: the 4-byte position is copied to the start of the data buffer, which the
        ' engine then overwrites with the record. The key buffer receives the key, but Keys keeps its old
        ' value.
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt32(pDBD, 0, Cmmn_ReadInt32(Position, 0))
        Dim pStatus = BTRCALLID(Lock_Bias + 23, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same direct read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt32(pDBD, 0, Cmmn_ReadInt32(Position, 0))
        Dim pStatus = BTRCALL(Lock_Bias + 23, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrStepNext ***

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias steps through records without a key, so no key buffer is
    ''' passed and Keys is not touched. Only Fields changes on success.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 24, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALL(Lock_Bias + 24, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrUnlock ***

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                          ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' For an IntPtr, Nothing is IntPtr.Zero, so both tests check the same thing. With a
        ' position, four data bytes are sent; without one, the length is 0. UnlockKey goes in the
        ' key-number slot: 0, -1 or -2 from the Unlock enum.
        Dim pDBDL As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pDBDL = 0
        Else
            pDBDL = 4
        End If
        ' Operation 27 releases locks taken by reads with a lock bias.
        btrUnlock = BTRCALLID(27, pvPB, Position, pDBDL, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                          ByVal Position As IntPtr) As Short
        Dim pDBDL As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pDBDL = 0
        Else
            pDBDL = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, pDBDL, IntPtr.Zero, 0, UnlockKey)
    End Function

    ' *** btrClearOwner ***

    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        ' Operation 30 with empty buffers; the position block identifies the file.
        Dim pDBP = pvPB
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        Return BTRCALLID(30, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        Dim pDBP = pvPB
        Dim pDBD As IntPtr = IntPtr.Zero
        Dim pDBDL As Short = 0
        Return BTRCALL(30, pDBP, pDBD, pDBDL, IntPtr.Zero, 0, 0)
    End Function

    ' *** btrStepFirst ***

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias, keyless like btrStepNext. Only Fields changes on success.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 33, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALL(Lock_Bias + 33, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrStepLast ***

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias, keyless, starting from the other end of the file from
    ''' btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 34, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALL(Lock_Bias + 34, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrStepPrevious ***

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, the keyless backward step. Keys stays untouched.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALLID(Lock_Bias + 35, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pStatus = BTRCALL(Lock_Bias + 35, pvPB, pDBD, pDBL, IntPtr.Zero, 0, 0)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrInsertExtended ***

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Buffer size is two bytes plus 62 per entry of Fields_ext; for three entries that is 188
        ' bytes. VartoDB_ext fills it before operation 40. Fields_ext must hold at least one
        ' element, or Length cannot be read. The count read afterwards from offset 0 is stored
        ' whatever status came back.
        Dim pDBL As Short = 62 * pvFieldsExtr.Length + 2   'DatensatzLaenge - Set Record Length
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoDB_ext(pDBD)
        Dim pStatus = BTRCALLID(40, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        '*** Only if valid Key
        If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBD, 0)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same extended insert through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pDBL As Short = 62 * pvFieldsExtr.Length + 2   'DatensatzLaenge - Set Record Length
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoDB_ext(pDBD)
        Dim pStatus = BTRCALL(40, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        '*** Only if valid Key
        If Key_nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKBP, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBD, 0)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrGetByPercentage ***

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The percentage is written as an Int16 at the start of the data buffer before operation 44
    ''' plus the lock bias. The engine then returns the record there, which DBtoStruct decodes on
    ''' success. Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt16(pDBD, 0, Percentage)
        Dim pStatus = BTRCALLID(Lock_Bias + 44, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same positioning through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim pDBL As Short = 60 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call Cmmn_WriteInt16(pDBD, 0, Percentage)
        Dim pStatus = BTRCALL(Lock_Bias + 44, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then DBtoStruct(pDBD, pDBL)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ' *** btrFindPercentage ***

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        ' Operation 45 uses a four-byte data buffer and a key prepared by VartoKB. On status 0,
        ' the Int16 at offset 0 is written to Percentage. Otherwise the caller's value stays
        ' untouched.
        Dim pDBL As Short = 4 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALLID(45, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr, ClientId)
        If pStatus = 0 Then Percentage = Cmmn_ReadInt16(pDBD, 0)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function

    ''' <summary>
    ''' Same query through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim pDBL As Short = 4 'DatensatzLaenge
        Dim pDBD As IntPtr = Marshal.AllocHGlobal(pDBL) 'DatensatzPointer
        Dim pKBP As IntPtr = Marshal.AllocHGlobal(pbKBL) 'KeyBufferPointer
        VartoKB(pKBP, Key_nr)
        Dim pStatus = BTRCALL(45, pvPB, pDBD, pDBL, pKBP, pbKBL, Key_nr)
        If pStatus = 0 Then Percentage = Cmmn_ReadInt16(pDBD, 0)
        Marshal.FreeHGlobal(pKBP)
        Marshal.FreeHGlobal(pDBD)
        Return pStatus
    End Function


#Region "Keys Structure"

    ''' <summary>
    ''' Holds the decoded key segments for each key the file defines here; only key 0 exists.
    ''' Despite its name it is a class, so Keys hands out a shared reference rather than a copy.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeyZeroSegments

        Public Property idx00_key0 As KeyZeroSegments
            Get
                Return Me.idx00_key0_priv
            End Get
            Set(value As KeyZeroSegments)
                Me.idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Segment 0 is the ws number and segment 1 the line number, in the order KBtoVar reads
        ''' them from bytes 0 to 1 and 2 to 4 of the key buffer. Both start at 0.
        ''' </summary>
        Public Class KeyZeroSegments
            Private sgm00_fapprwsnr_priv As Decimal = Convert.ToDecimal(0)
            Private sgm01_fapprzeilennr_priv As Decimal = Convert.ToDecimal(0)

            Public Property WsNumberSegment As Decimal
                Get
                    Return Me.sgm00_fapprwsnr_priv
                End Get
                Set(value As Decimal)
                    Me.sgm00_fapprwsnr_priv = value
                End Set
            End Property

            Public Property sgm01_fapprzeilennr As Decimal
                Get
                    Return Me.sgm01_fapprzeilennr_priv
                End Get
                Set(value As Decimal)
                    Me.sgm01_fapprzeilennr_priv = value
                End Set
            End Property

        End Class

    End Class

#End Region 'Keys Structure 

#Region "Fields Structure (privat)"

    ''' <summary>
    ''' Byte-exact image of the record: Pack 1 removes padding, and the sizes add up to 60, the
    ''' length every read and write passes. The number in each z_ byte's name equals its offset in
    ''' the record; for example, z_005 follows the two-byte and three-byte packed fields. The Ansi
    ''' char set marshals each Char as one byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=60)>
    Friend Structure FieldsClass_priv
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend _wsNumberBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend _lineNumberBytes() As Byte
        Friend z_005_fapprdatv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend _dateFromBytes() As Byte
        Friend z_010_fapprdatb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend _dateToBytes() As Byte
        Friend z_015_fappruhrzv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend _timeFromBytes() As Byte
        Friend z_019_fappruhrzb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend _timeToBytes() As Byte
        Friend z_023_fapprprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend _preLevelBytes() As Byte
        Friend z_025_fapprwotag_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend _weekdayBytes() As Byte
        Friend z_027_fapprarxdiv_nullable As Byte
        ''' <summary>
        ''' The Char arrays are not allocated by initi. StructtoDB assigns them whole from PadRight,
        ''' and PtrToStructure creates them on read.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend _archiveChars() As Char
        Friend z_032_fapprprioritaetwsnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend _priorityWsBytes() As Byte
        Friend z_034_fapprprioritaetbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend _priorityBdBytes() As Byte
        Friend z_036_fapprprioritaetar_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend _priorityArBytes() As Byte
        Friend z_038_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=21)>
        Friend _fillerChars() As Char

        ''' <summary>
        ''' Allocates every packed byte array at its SizeConst length, because StructtoDB writes
        ''' into them by index. It must run before the first StructtoDB, which all four constructors
        ''' ensure.
        ''' </summary>
        Friend Sub initi()
            ReDim _wsNumberBytes(0 To 2 - 1)
            ReDim _lineNumberBytes(0 To 3 - 1)
            ReDim _dateFromBytes(0 To 4 - 1)
            ReDim _dateToBytes(0 To 4 - 1)
            ReDim _timeFromBytes(0 To 3 - 1)
            ReDim _timeToBytes(0 To 3 - 1)
            ReDim _preLevelBytes(0 To 1 - 1)
            ReDim _weekdayBytes(0 To 1 - 1)
            ReDim _priorityWsBytes(0 To 1 - 1)
            ReDim _priorityBdBytes(0 To 1 - 1)
            ReDim _priorityArBytes(0 To 1 - 1)
        End Sub

    End Structure

#End Region ' Fields Structure

#Region "Fields Class (public)"

    ''' <summary>
    ''' Public record values with change notification. Each setter stores and raises PropertyChanged
    ''' only when the new value differs, so rereading an unchanged record raises no events.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldfapprwsnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprdatv_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprdatb_priv As Decimal = Convert.ToDecimal(0)
        Private fldfappruhrzv_priv As Decimal = Convert.ToDecimal(0)
        Private fldfappruhrzb_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprprebene_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprwotag_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprarxdiv_priv As String = String.Empty
        Private fldfapprprioritaetwsnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprprioritaetbd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapprprioritaetar_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property ApprovalWsNumber As Decimal
            Get
                Return Me.fldfapprwsnr_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprwsnr_priv <> value Then
                    Me.fldfapprwsnr_priv = value
                    Me.OnPropertyChanged("ApprovalWsNumber")
                End If
            End Set
        End Property

        Public Property fldfapprzeilennr As Decimal
            Get
                Return Me.fldfapprzeilennr_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprzeilennr_priv <> value Then
                    Me.fldfapprzeilennr_priv = value
                    Me.OnPropertyChanged("fldfapprzeilennr")
                End If
            End Set
        End Property

        Public Property fldfapprdatv As Decimal
            Get
                Return Me.fldfapprdatv_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprdatv_priv <> value Then
                    Me.fldfapprdatv_priv = value
                    Me.OnPropertyChanged("fldfapprdatv")
                End If
            End Set
        End Property

        Public Property fldfapprdatb As Decimal
            Get
                Return Me.fldfapprdatb_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprdatb_priv <> value Then
                    Me.fldfapprdatb_priv = value
                    Me.OnPropertyChanged("fldfapprdatb")
                End If
            End Set
        End Property

        Public Property ApprovalTimeFrom As Decimal
            Get
                Return Me.fldfappruhrzv_priv
            End Get
            Set(value As Decimal)
                If Me.fldfappruhrzv_priv <> value Then
                    Me.fldfappruhrzv_priv = value
                    Me.OnPropertyChanged("ApprovalTimeFrom")
                End If
            End Set
        End Property

        Public Property ApprovalTimeTo As Decimal
            Get
                Return Me.fldfappruhrzb_priv
            End Get
            Set(value As Decimal)
                If Me.fldfappruhrzb_priv <> value Then
                    Me.fldfappruhrzb_priv = value
                    Me.OnPropertyChanged("ApprovalTimeTo")
                End If
            End Set
        End Property

        Public Property fldfapprprebene As Decimal
            Get
                Return Me.fldfapprprebene_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprprebene_priv <> value Then
                    Me.fldfapprprebene_priv = value
                    Me.OnPropertyChanged("fldfapprprebene")
                End If
            End Set
        End Property

        Public Property fldfapprwotag As Decimal
            Get
                Return Me.fldfapprwotag_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprwotag_priv <> value Then
                    Me.fldfapprwotag_priv = value
                    Me.OnPropertyChanged("fldfapprwotag")
                End If
            End Set
        End Property

        Public Property fldfapprarxdiv As String
            Get
                Return Me.fldfapprarxdiv_priv
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and String.Empty as equal. So assigning
                ' Nothing while the field is empty counts as no change, and the field keeps
                ' String.Empty.
                If Me.fldfapprarxdiv_priv <> value Then
                    Me.fldfapprarxdiv_priv = value
                    Me.OnPropertyChanged("fldfapprarxdiv")
                End If
            End Set
        End Property

        Public Property fldfapprprioritaetwsnr As Decimal
            Get
                Return Me.fldfapprprioritaetwsnr_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprprioritaetwsnr_priv <> value Then
                    Me.fldfapprprioritaetwsnr_priv = value
                    Me.OnPropertyChanged("fldfapprprioritaetwsnr")
                End If
            End Set
        End Property

        Public Property fldfapprprioritaetbd As Decimal
            Get
                Return Me.fldfapprprioritaetbd_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprprioritaetbd_priv <> value Then
                    Me.fldfapprprioritaetbd_priv = value
                    Me.OnPropertyChanged("fldfapprprioritaetbd")
                End If
            End Set
        End Property

        Public Property fldfapprprioritaetar As Decimal
            Get
                Return Me.fldfapprprioritaetar_priv
            End Get
            Set(value As Decimal)
                If Me.fldfapprprioritaetar_priv <> value Then
                    Me.fldfapprprioritaetar_priv = value
                    Me.OnPropertyChanged("fldfapprprioritaetar")
                End If
            End Set
        End Property

        Public Property fldfiller As String
            Get
                Return Me.fldfiller_priv
            End Get
            Set(value As String)
                ' Same comparison rule as fldfapprarxdiv, so Nothing and an empty string count as
                ' equal here.
                If Me.fldfiller_priv <> value Then
                    Me.fldfiller_priv = value
                    Me.OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Protected Friend lets code in this assembly and in derived classes raise the event with
        ''' any property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

#End Region ' Fields Class

#Region "Enums"

    ''' <summary>
    ''' Values go in the key-number slot of each call. Only key 0 exists in this file.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        ''' <summary>
        ''' A negative key number makes btrInsert, btrUpdate and btrInsertExtended skip decoding the
        ''' key buffer, because they require Key_nr &gt;= 0.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' btrOpen passes these values in the key-number slot of operation 0; all except Normal are
    ''' negative.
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
    ''' Added to the operation code of reads and steps. For example, Single_Wait_Record_Lock with
    ''' btrGetFirst sends 112, and btrStepNext sends 124.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed as the key number of operation 27. Only OneRecordFromMultipleRecordLock needs the
    ''' Position buffer to pick the record.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region ' Enums

 End Class
