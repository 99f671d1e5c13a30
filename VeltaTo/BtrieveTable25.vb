' Reads and writes one Btrieve file of 60-byte records through BTRCALL and BTRCALLID, keeping the
' file's position block in pvPB between calls, so btrOpen must succeed before any record operation
' and btrClose ends the session. Values flow from the public properties into Fields, StructtoDB
' packs them into an unmanaged buffer for insert and update, and DBtoStruct unpacks returned
' records back into Fields. When the engine returns key 0 in the key buffer, KBtoVar unpacks it
' into Keys. Numbers travel as packed decimal with a sign nibble, and every operation returns the
' engine status unchanged.
Option Compare Binary
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports System.ComponentModel

Public Partial Class BtrieveTable25


#Region "  Members  "
    ''' <summary>
    ''' Position block handed to every file-level call; it must live as long as the file is open, so
    ''' one instance serves one open file and is not shared between opens.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer allocated here and the size passed to the engine for key and
    ''' directory buffers.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As System.IntPtr

    Private pvStBld As System.Text.StringBuilder = New System.Text.StringBuilder
    Private pvPtr2 As System.IntPtr
    Private pvGC As GCHandle

    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Besides being the default target, this value supplies the file name kept by the constructors
    ''' that take a directory.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kawgxsql.mkd"
    Private pvDirectory As String = System.String.Empty
    Private pvOwnerName As String = System.String.Empty
    ''' <summary>
    ''' Receives the key values unpacked by KBtoVar after a successful operation.
    ''' </summary>
    Private pvKeys As New BtrieveTable25.KeysStruct
    ''' <summary>
    ''' Key numbers passed to the engine; the numeric value goes straight through as the key number
    ''' argument.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        ''' <summary>
        ''' With this value the insert and update methods skip KBtoVar, because they only unpack
        ''' keys for key numbers of 0 or more.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' When set, DBtoStruct trims the filler text it reads; writing always pads it back to 50
    ''' characters.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Managed copy of the current record; the read methods overwrite it and insert and update pack
    ''' it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Batch of records for btrInsertExtended; it must be assigned before that call, since its
    ''' Length sizes the buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass ' Fields_ext
    ''' <summary>
    ''' Sequential layout with pack 1 makes the fields sit back to back: bytes 0-1 record number,
    ''' 2-4 line number, 5 a zero byte, 6-8 occupancy, 9 a zero byte, 10-59 filler, 60 in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1, size:=60, CharSet:=CharSet.Ansi)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Packed decimal holding three digits plus a sign nibble in the low half of byte 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend _recordNumberBytes() As Byte 'wgxnr
        ''' <summary>
        ''' Packed decimal holding five digits plus a sign nibble in the low half of byte 2.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _lineNumberBytes() As Byte 'wgxzeilennr
        ''' <summary>
        ''' Written as 0 by StructtoDB and never read back into Fields.
        ''' </summary>
        Friend z_005_wgxbedproz_nullable As Byte 'wgxbedproz
        ''' <summary>
        ''' Same packing as the line number, but the last two of its five digits are read as
        ''' decimals, so the range is up to 999.99.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _occupancyBytes() As Byte 'wgxbedproz
        Friend z_009_filler_nullable As Byte 'filler
        ''' <summary>
        ''' With the Ansi charset each character marshals as one byte, which keeps the filler at 50
        ''' bytes of the 60.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend _fillerChars() As Char
        ''' <summary>
        ''' Sizes the packed arrays so StructtoDB can index them before any record has been read;
        ''' without it the first insert would hit unallocated arrays.
        ''' </summary>
        Friend Sub initi()
            ReDim Me._recordNumberBytes(1) 'wgxnr
            ReDim Me._lineNumberBytes(2) 'wgxzeilennr
            ReDim Me._occupancyBytes(2) 'wgxbedproz
        End Sub
    End Structure
    ''' <summary>
    ''' Raw record image shared by DBtoStruct and StructtoDB; PtrToStructure replaces it wholesale
    ''' on every read.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Passed to the open call in the key number position, so the negative values travel as they
    ''' are.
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
    ''' These values are added to the operation code, so a single wait lock on Get Equal turns code
    ''' 5 into 105.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed to the unlock call as the key number.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Filled by btrInsertExtended with the count the engine reports back.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled by btrGetStat only when the stat call returns 0; otherwise earlier values stay.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo
#End Region


    ''' <summary>
    ''' Every constructor calls initi so the packed arrays exist before any write.
    ''' </summary>
    Public Sub New()
        Call pvFieldsIntern.initi()
    End Sub
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only the directory changes: the default's file name is combined with DataPath, so a
    ''' directory d:\data yields d:\data followed by that same file name.
    ''' </summary>
    Public Sub New(DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Call pvFieldsIntern.initi()
    End Sub

    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub

#Region "  Properties  "
    ''' <summary>
    ''' Writes here reach the file only on the next insert or update; StructtoDB keeps at most three
    ''' digits of it.
    ''' </summary>
    Public Property RecordNumber As Decimal
        Get
            Return Me.pvFields.RecordNumber
        End Get
        Set(value As Decimal)
            Me.pvFields.RecordNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Stored with up to five digits when packed by StructtoDB.
    ''' </summary>
    Public Property LineNumber As Decimal
        Get
            Return Me.pvFields.LineNumber
        End Get
        Set(value As Decimal)
            Me.pvFields.LineNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Packed with two decimals; values beyond 999.99 lose their leading digits on write.
    ''' </summary>
    Public Property OccupancyPercent As Decimal
        Get
            Return Me.pvFields.OccupancyPercent
        End Get
        Set(value As Decimal)
            Me.pvFields.OccupancyPercent = value
        End Set
    End Property
    ''' <summary>
    ''' Padded to 50 characters on write; longer text is not cut here.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return Me.pvFields.fldfiller
        End Get
        Set(value As String)
            Me.pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Read only by btrOpen, so changing it affects the next open, not an open file.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return Me.pvDataPath
        End Get
        Set(value As String)
            Me.pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' An empty or whitespace-only owner makes btrOpen send no owner name at all.
    ''' </summary>
    Public Property Owner As String
        Get
            Return Me.pvOwnerName
        End Get
        Set(value As String)
            Me.pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory As String
        Get
            Return Me.pvDirectory
        End Get
        Set(value As String)
            Me.pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects where KBtoVar writes later key values.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return Me.pvKeys
        End Get
        Set(value As KeysStruct)
            Me.pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Applies to the next read; it does not alter the text already in Fields.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return Me.pvTrimStrings
        End Get
        Set(value As Boolean)
            Me.pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object means handlers attached to the old instance no longer see changes made
    ''' by reads.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return Me.pvFields
        End Get
        Set(value As FieldsClass)
            Me.pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the batch array itself, so changes made by the caller are what btrInsertExtended
    ''' sends.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return Me.pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            Me.pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the count from the latest btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            Return Me.pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds the values from the latest successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation As StatInfo
        Get
            Return Me.pvStatInfo
        End Get
    End Property
#End Region

#Region "  Marshal - KBtoVar DBtoStruct StructtoDB  "

    ''' <summary>
    ''' Unpacks the key buffer returned by the engine into Keys; only key 0 is handled, and any
    ''' other key number leaves Keys as it was.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, pKey As Int16)                 'IpTo01Key0, ...
        '   moves Keybuffer to Key-Variable(s)
        ' <key0> wgxnr,wgxzeilennr
        If pKey = 0 Then ' Key-index        0 
            Dim lbi As Int32
            Dim lbj As Int32
            Dim pvUnpackNumber As System.Text.StringBuilder = New System.Text.StringBuilder(3)
            ' The line number segment starts at key offset 2; its last byte, offset 4, holds the
            ' lowest digit in the high nibble and the sign in the low nibble.
            Dim rbk As Integer = (Cmmn_ReadByte(pPtr4, 4) And &HF0) / 16
            '<sgm01_wgxzeilennr>
            'nonunique, alternate ascending, number, fixed, 3 Bytes(0 .. 2), 
            'Key buffer offset: 2 length: 3
            pvUnpackNumber.Insert(0, rbk)
            ' Digits are inserted at the front, walking back from offset 3 to offset 2, so the
            ' string ends up in reading order.
            For lbj = 2 To 3
                lbi = Marshal.ReadByte(pPtr4, 5 - lbj)
                rbk = (lbi And &HF)
                pvUnpackNumber.Insert(0, rbk)
                rbk = (lbi And &HF0) / 16
                pvUnpackNumber.Insert(0, rbk)
            Next
            ' Example: key bytes 01 23 4C at offsets 2 to 4 build the string 01234, giving 1234.
            pvKeys.idx00_key0.LineNumberKey = Decimal.Parse(pvUnpackNumber.ToString)
            '   <sgm01_wgxzeilennr>
            rbk = CInt(Cmmn_ReadByte(pPtr4, 4) And &HF)
            ' A sign nibble of 13 marks a negative value; any other sign nibble leaves it
            ' positive.
            If rbk = 13 Then pvKeys.idx00_key0.LineNumberKey = Decimal.Negate(pvKeys.idx00_key0.LineNumberKey)
            '<sgm00_wgxnr>
            'nonunique, alternate ascending, number, fixed, 2 Bytes(0 .. 1), 
            'Key buffer offset: 0 length: 2
            pvUnpackNumber = New System.Text.StringBuilder(2)
            ' The record number segment is offsets 0 and 1; the high nibble of offset 1 is its
            ' lowest digit.
            rbk = (Cmmn_ReadByte(pPtr4, 1) And &HF0) / 16
            pvUnpackNumber.Insert(0, rbk)
            For lbj = 2 To 2
                lbi = Marshal.ReadByte(pPtr4, 2 - lbj)
                rbk = (lbi And &HF)
                pvUnpackNumber.Insert(0, rbk)
                rbk = (lbi And &HF0) / 16
                pvUnpackNumber.Insert(0, rbk)
            Next
            ' Example: bytes 12 3C give the string 123, so RecordNumberKey becomes 123; with 3D
            ' instead it becomes -123.
            pvKeys.idx00_key0.RecordNumberKey = Decimal.Parse(pvUnpackNumber.ToString)
            '   <sgm00_wgxnr>
            rbk = CInt(Cmmn_ReadByte(pPtr4, 1) And &HF)
            If rbk = 13 Then pvKeys.idx00_key0.RecordNumberKey = Decimal.Negate(pvKeys.idx00_key0.RecordNumberKey)
        End If
    End Sub

    ''' <summary>
    ''' Copies the 60-byte record at pPtr1 into pvFieldsIntern and unpacks each packed field into
    ''' Fields, whose setters raise PropertyChanged only for values that differ.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Int16) ' IpTo00Struct
        'moves database fields to FieldVariables.
        Me.pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        'BCD-Read: Field.Name="wgxnr - Kontogruppe"; Field.Type="Decimal"; Field.Length=2.0; Field.IntPortion=2.0; Field.Cnt=1.0; Field.HasDecimal=False
        'BCD-Read: Field.Name="wgxzeilennr - WGX-Zeilennummer"; Field.Type="Decimal"; Field.Length=4.0; Field.IntPortion=4.0; Field.Cnt=1.0; Field.HasDecimal=False
        Dim rbk As Integer
        Dim lbj As Int32
        Dim lbi As Int32
        Dim pvUnpackNumber As System.Text.StringBuilder = New System.Text.StringBuilder(2)
        ' Same three-digit layout as the key: high nibble of byte 1, then both nibbles of byte 0
        ' in front.
        rbk = (Me.pvFieldsIntern._recordNumberBytes(1) And &HF0) / 16
        pvUnpackNumber.Insert(0, rbk)
        For lbj = 2 To 2
            lbi = Me.pvFieldsIntern._recordNumberBytes(2 - lbj)
            rbk = CInt(lbi And &HF)
            pvUnpackNumber.Insert(0, rbk)
            rbk = (lbi And &HF0) / 16
            pvUnpackNumber.Insert(0, rbk)
        Next
        ' Example: bytes 00 7C give 007, so RecordNumber is 7.
        pvFields.RecordNumber = Decimal.Parse(pvUnpackNumber.ToString)
        rbk = CInt(pvFieldsIntern._recordNumberBytes(1) And &HF)
        If rbk = 13 Then Me.pvFields.RecordNumber = Decimal.Negate(Me.pvFields.RecordNumber)

        ' Five digits are built from byte 2's high nibble and both nibbles of bytes 1 and 0.
        pvUnpackNumber = New System.Text.StringBuilder(3)
        rbk = (Me.pvFieldsIntern._lineNumberBytes(2) And &HF0) / 16
        pvUnpackNumber.Insert(0, rbk)
        For lbj = 2 To 3
            lbi = Me.pvFieldsIntern._lineNumberBytes(3 - lbj)
            rbk = CInt(lbi And &HF)
            pvUnpackNumber.Insert(0, rbk)
            rbk = (lbi And &HF0) / 16
            pvUnpackNumber.Insert(0, rbk)
        Next
        ' Example: bytes 01 23 4C give 01234, so LineNumber is 1234.
        pvFields.LineNumber = Decimal.Parse(pvUnpackNumber.ToString)
        rbk = CInt(pvFieldsIntern._lineNumberBytes(2) And &HF)
        If rbk = 13 Then Me.pvFields.LineNumber = Decimal.Negate(Me.pvFields.LineNumber)

        'Decimal.Parse Zahl in Feld: {0 : 0.00}
        pvUnpackNumber = New System.Text.StringBuilder(3)
        ' Occupancy uses the same five-digit layout; the decimal point is added afterwards.
        rbk = (Me.pvFieldsIntern._occupancyBytes(2) And &HF0) / 16
        pvUnpackNumber.Insert(0, rbk)
        For lbj = 2 To 3
            lbi = Me.pvFieldsIntern._occupancyBytes(3 - lbj)
            rbk = CInt(lbi And &HF)
            pvUnpackNumber.Insert(0, rbk)
            rbk = (lbi And &HF0) / 16
            pvUnpackNumber.Insert(0, rbk)
        Next
        ' The current culture's separator goes after the third digit so Decimal.Parse reads it:
        ' bytes 01 25 0C give 01250, then 012.50, so 12.50.
        pvFields.OccupancyPercent = Decimal.Parse(pvUnpackNumber.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        rbk = CInt(pvFieldsIntern._occupancyBytes(2) And &HF)
        If rbk = 13 Then Me.pvFields.OccupancyPercent = Decimal.Negate(Me.pvFields.OccupancyPercent)

        'BCD-Read: Field.Name="filler - filler"; Field.Type="String"; Field.Length=50.0;
        If pvTrimStrings = True Then
            ' Trim removes leading and trailing white space from the 50 characters.
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Packs Fields into pvFieldsIntern and marshals the whole 60-byte record to pPtr2; insert and
    ''' update call it before handing the buffer to the engine.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)       'IpTo00DB
        'moves Variable(s) to database field(s).
        Dim lbj As Int32
        ' Formatted without decimals, so any fraction never reaches the packed field.
        Dim UPN1 As String = pvFields.RecordNumber.ToString("F0")
        Dim lbl1 As Int32
        Dim lbl2 As Int32
        Dim lbs1 As Int32
        ' The sign is taken from the formatted text before the minus is stripped, giving 13 for
        ' negative and 12 otherwise.
        If CStr(UPN1.Chars(0)) = "-" Then ' Kennzeichnung für Pack-Nummernfeld mit gerader Zahl der Ziffern
            lbs1 = 13
        Else
            lbs1 = 12
        End If
        ' Walking from the end lets Remove shorten the string without shifting the digits still to
        ' be checked.
        For lbj = (UPN1.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(UPN1.Chars(lbj)) = False Then ' NICHT-Ziffer entfernen, z.B. Punkt
                UPN1 = UPN1.Remove(lbj, 1)
            End If
        Next
        lbl1 = 0
        ' The last digit goes into the high nibble of byte 1 with the sign in the low nibble; for
        ' 123 that byte becomes 3C.
        lbl2 = Cmmn_ChrToInt(UPN1.Chars(UPN1.Length - 1))
        pvFieldsIntern._recordNumberBytes(1) = CByte(lbs1 + (lbl2 * 16))
        lbj = (UPN1.Length - 2)
        ' Remaining digits are taken in pairs from the right into lower bytes; for 123 byte 0
        ' becomes 12, and for 1234 the loop stops with the leading 1 dropped, storing 234.
        Do While (lbj > 0) And (lbl1 >= 0)
            lbl2 = Cmmn_ChrToInt(UPN1.Chars(lbj))
            lbs1 = Cmmn_ChrToInt(UPN1.Chars(lbj - 1))
            pvFieldsIntern._recordNumberBytes(lbl1) = CByte((lbl2) + (lbs1 * 16))
            lbl1 -= 1
            lbj -= 2
        Loop
        ' With an odd number of digits left over, the single digit fills the low nibble of the
        ' next byte: 45 gives 04 5C.
        If (lbj >= 0) And (lbl1 >= 0) Then
            pvFieldsIntern._recordNumberBytes(lbl1) = CByte(Cmmn_ChrToInt(UPN1.Chars(lbj)))
            lbl1 -= 1
        End If
        ' Bytes that received no digits are zeroed, so 5 packs to 00 5C rather than keeping old
        ' contents.
        For lbl1 = lbl1 To 0 Step -1
            pvFieldsIntern._recordNumberBytes(lbl1) = 0
        Next
        'parzellierte Numerik: FIELD="NFDGL010-wgxnr" TYPE="32" LEN="2" EDTMSK="" EDTW=""

        UPN1 = pvFields.LineNumber.ToString("F0")
        If CStr(UPN1.Chars(0)) = "-" Then ' Kennzeichnung für Pack-Nummernfeld mit gerader Zahl der Ziffern
            lbs1 = 13
        Else
            lbs1 = 12
        End If
        For lbj = (UPN1.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(UPN1.Chars(lbj)) = False Then ' NICHT-Ziffer entfernen, z.B. Punkt
                UPN1 = UPN1.Remove(lbj, 1)
            End If
        Next
        ' The pairs start at byte 1 because byte 2 takes the last digit and sign: 1234 packs to 01
        ' 23 4C.
        lbl1 = 1
        lbl2 = Cmmn_ChrToInt(UPN1.Chars(UPN1.Length - 1))
        pvFieldsIntern._lineNumberBytes(2) = CByte(lbs1 + (lbl2 * 16))
        lbj = (UPN1.Length - 2)
        Do While (lbj > 0) And (lbl1 >= 0)
            lbl2 = Cmmn_ChrToInt(UPN1.Chars(lbj))
            lbs1 = Cmmn_ChrToInt(UPN1.Chars(lbj - 1))
            pvFieldsIntern._lineNumberBytes(lbl1) = CByte((lbl2) + (lbs1 * 16))
            lbl1 -= 1
            lbj -= 2
        Loop
        If (lbj >= 0) And (lbl1 >= 0) Then
            pvFieldsIntern._lineNumberBytes(lbl1) = CByte(Cmmn_ChrToInt(UPN1.Chars(lbj)))
            lbl1 -= 1
        End If
        For lbl1 = lbl1 To 0 Step -1
            pvFieldsIntern._lineNumberBytes(lbl1) = 0
        Next
        'parzellierte Numerik: FIELD="NFDGL020-wgxzeilennr" TYPE="32" LEN="4" EDTMSK="" EDTW=""

        'm_save_as_special_copy
        pvFieldsIntern.z_005_wgxbedproz_nullable = CByte(0)         'wgxbedproz
        ' Two decimals are kept and the separator is stripped below, so 12.5 becomes 12.50 and
        ' then 1250, packing to 01 25 0C.
        UPN1 = pvFields.OccupancyPercent.ToString("F2")
        If CStr(UPN1.Chars(0)) = "-" Then ' Kennzeichnung für Pack-Nummernfeld mit gerader Zahl der Ziffern
            lbs1 = 13
        Else
            lbs1 = 12
        End If
        For lbj = (UPN1.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(UPN1.Chars(lbj)) = False Then ' NICHT-Ziffer entfernen, z.B. Punkt
                UPN1 = UPN1.Remove(lbj, 1)
            End If
        Next
        ' Same five-digit packing as the line number; a value of 1000 or more loses its leading
        ' digit.
        lbl1 = 1
        lbl2 = Cmmn_ChrToInt(UPN1.Chars(UPN1.Length - 1))
        pvFieldsIntern._occupancyBytes(2) = CByte(lbs1 + (lbl2 * 16))
        lbj = (UPN1.Length - 2)
        Do While (lbj > 0) And (lbl1 >= 0)
            lbl2 = Cmmn_ChrToInt(UPN1.Chars(lbj))
            lbs1 = Cmmn_ChrToInt(UPN1.Chars(lbj - 1))
            pvFieldsIntern._occupancyBytes(lbl1) = CByte((lbl2) + (lbs1 * 16))
            lbl1 -= 1
            lbj -= 2
        Loop
        If (lbj >= 0) And (lbl1 >= 0) Then
            pvFieldsIntern._occupancyBytes(lbl1) = CByte(Cmmn_ChrToInt(UPN1.Chars(lbj)))
            lbl1 -= 1
        End If
        For lbl1 = lbl1 To 0 Step -1
            pvFieldsIntern._occupancyBytes(lbl1) = 0
        Next
        'parzellierte Numerik: FIELD="AWGX030-wgxbedproz" TYPE="32" LEN="3" EDTMSK="" EDTW="ZZ9,99"
        pvFieldsIntern.z_009_filler_nullable = CByte(0)         'filler
        ' Padding keeps the array at least 50 characters long for the fixed-size filler.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(50).ToCharArray ' if leader is removed, too few chars in array for package assignment
        ' The packed record now replaces the 60 bytes at pPtr2, including both zero bytes set
        ' above.
        Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub

#End Region

#Region "  Btrieve Operations  "

    ''' <summary>
    ''' Opens pvDataPath with the given mode, passing ClientId through BTRCALLID; the position block
    ''' pvPB stays bound to this file until btrClose.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId As Byte()) As Int16
        Dim lbOwnerPtr As IntPtr
        Dim lbOwnerLen As Int16
        Dim lbPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lbPathPtr As IntPtr
        ' One byte more than the encoded path, the byte count of the string with its appended
        ' character.
        Dim lbPathLen As Int16 = CShort(Encoding.Default.GetByteCount(lbPath) + 1)
        lbPathPtr = Marshal.AllocHGlobal(lbPathLen)
        ' A blank owner sends a null pointer with length 0.
        If pvOwnerName.Trim.Length = 0 Then
            lbOwnerLen = 0
            lbOwnerPtr = IntPtr.Zero
        Else
            ' Sized by character count plus one terminator byte; the owner text is copied as
            ' encoded bytes followed by a 0.
            lbOwnerLen = CShort(pvOwnerName.Length + 1)
            lbOwnerPtr = Marshal.AllocHGlobal(lbOwnerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, lbOwnerPtr, lbOwnerLen - 1)
            Cmmn_WriteByte(lbOwnerPtr, lbOwnerLen - 1, 0)
        End If
        ' The byte at lbPathLen - 2 is where the appended character sits, so the terminator takes
        ' its place.
        Marshal.Copy(Encoding.Default.GetBytes(lbPath), 0, lbPathPtr, lbPathLen - 1)
        Cmmn_WriteByte(lbPathPtr, lbPathLen - 2, 0)
        ' Operation 0 with the open mode in the key number position; the position block receives
        ' the file's state.
        Dim lbStatus As Int16 = BTRCALLID(0, pvPB, lbOwnerPtr, lbOwnerLen, lbPathPtr, 255, CShort(Mode), ClientId)
        ' Only the owner buffer that was actually allocated is freed.
        If lbOwnerLen > 0 Then
            Marshal.FreeHGlobal(lbOwnerPtr)
        End If
        Marshal.FreeHGlobal(lbPathPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes) As Int16
        Dim lbOwnerPtr As IntPtr
        Dim lbOwnerLen As Int16
        Dim lbPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lbPathPtr As IntPtr
        Dim lbPathLen As Int16 = CShort(Encoding.Default.GetByteCount(lbPath) + 1)
        lbPathPtr = Marshal.AllocHGlobal(lbPathLen)
        If pvOwnerName.Trim.Length = 0 Then
            lbOwnerLen = 0
            lbOwnerPtr = IntPtr.Zero
        Else
            lbOwnerLen = CShort(pvOwnerName.Length + 1)
            lbOwnerPtr = Marshal.AllocHGlobal(lbOwnerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, lbOwnerPtr, lbOwnerLen - 1)
            Cmmn_WriteByte(lbOwnerPtr, lbOwnerLen - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(lbPath), 0, lbPathPtr, lbPathLen - 1)
        Cmmn_WriteByte(lbPathPtr, lbPathLen - 2, 0)
        Dim lbStatus As Int16 = BTRCALL(0, pvPB, lbOwnerPtr, lbOwnerLen, lbPathPtr, 255, CShort(Mode))
        If lbOwnerLen > 0 Then
            Marshal.FreeHGlobal(lbOwnerPtr)
        End If
        Marshal.FreeHGlobal(lbPathPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Operation 1 releases the file bound to pvPB; the instance can then be opened again.
    ''' </summary>
    Public Overridable Function btrClose(ClientId As Byte()) As Int16
        Return BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Int16
        Return BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Packs Fields, inserts it with operation 2 and, for key numbers of 0 or more, reads the new
    ''' record's key back into Keys.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId As Byte()) As Int16
        ' Matches the 60-byte record layout of FieldsClass_priv.
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            ' Packing must precede the call, since the engine reads the record from this buffer.
            Call StructtoDB(lbDataPtr)
            Dim lbStatus As Int16 = BTRCALLID(2, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
            ' A failed insert leaves Keys untouched, as does the NoCurrencyChange key number.
            If Key_nr >= 0 AndAlso lbStatus = 0 Then
                Call KBtoVar(lbKeyPtr, CShort(Key_nr))
            End If
            Return lbStatus
        Finally
            Marshal.FreeHGlobal(lbKeyPtr)
            Marshal.FreeHGlobal(lbDataPtr)
        End Try
    End Function

    Public Overridable Function btrInsert(Key_nr As KeyName) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(lbDataPtr)
            Dim lbStatus As Int16 = BTRCALL(2, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso lbStatus = 0 Then
                Call KBtoVar(lbKeyPtr, CShort(Key_nr))
            End If
            Return lbStatus
        Finally
            Marshal.FreeHGlobal(lbKeyPtr)
            Marshal.FreeHGlobal(lbDataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as btrInsert with operation 3; the record changed is the one the last read
    ''' positioned on.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(lbDataPtr)
            Dim lbStatus As Int16 = BTRCALLID(3, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso lbStatus = 0 Then
                Call KBtoVar(lbKeyPtr, CShort(Key_nr))
            End If
            Return lbStatus
        Finally
            Marshal.FreeHGlobal(lbKeyPtr)
            Marshal.FreeHGlobal(lbDataPtr)
        End Try
    End Function

    Public Overridable Function btrUpdate(Key_nr As KeyName) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            Call StructtoDB(lbDataPtr)
            Dim lbStatus As Int16 = BTRCALL(3, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso lbStatus = 0 Then
                Call KBtoVar(lbKeyPtr, CShort(Key_nr))
            End If
            Return lbStatus
        Finally
            Marshal.FreeHGlobal(lbKeyPtr)
            Marshal.FreeHGlobal(lbDataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 removes the current record; no data or key buffer is sent.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId As Byte()) As Int16
        Return BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Int16
        Return BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience form with no record lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up the record whose key equals the values in Keys, using operation 5 plus the lock
    ''' bias.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key buffer is prepared from the current key values before the engine reads it.
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 5), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        ' On success both the record and the returned key are copied back; on any other status
        ' Fields and Keys keep their previous values.
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 5), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Reads the record after the current one in key order, operation 6 plus the lock bias,
    ''' starting from a key built by VartoKB.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key-buffer variant for walking records: the caller keeps KeyBuffer between calls, and Keys
    ''' is never updated here, only Fields.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16
        ' A zero pointer means the first call: the buffer is allocated, prepared by VartoKB and
        ' handed back, and the caller must release it with Marshal.FreeHGlobal.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            lbStatus = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        Else
            ' Later calls pass the engine's own returned key straight back, so the walk continues
            ' without a round trip through Keys.
            lbStatus = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Same as the ClientId overload through BTRCALL, with the same ownership of KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            lbStatus = BTRCALL(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        Else
            lbStatus = BTRCALL(CShort(Lock_Bias + 6), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record before the current one in key order, operation 7 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Backward counterpart of the KeyBuffer form of btrGetNext, with the same ownership rules.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            lbStatus = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        Else
            lbStatus = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            lbStatus = BTRCALL(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        Else
            lbStatus = BTRCALL(CShort(Lock_Bias + 7), pvPB, lbDataPtr, lbDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If lbStatus = 0 Then
                Call DBtoStruct(lbDataPtr, lbDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the first record whose key is strictly greater than Keys, operation 8 plus the lock
    ''' bias.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 8), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 8), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the first record whose key is greater than or equal to Keys, operation 9 plus the lock
    ''' bias.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 9), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 9), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the last record whose key is strictly less than Keys, operation 10 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 10), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 10), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the last record whose key is less than or equal to Keys, operation 11 plus the lock
    ''' bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 11), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 11), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the first record in key order with operation 12; the key buffer is not prepared, since
    ''' only its returned content is used.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 12), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 12), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId As Byte()) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the last record in key order with operation 13; as with btrGetFirst, only the returned
    ''' key is used.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 13), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 13), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Runs operation 15 with key number -1 and copies the header values into StatInformation;
    ''' there is no ClientId form.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALL(15, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, -1)
        If lbStatus = 0 Then
            ' The returned buffer holds record length at offset 0, page size at 2, index count at
            ' 4, file version at 5 and record count as 4 bytes at 6.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lbDataPtr, 0)
        End If
        If lbStatus = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lbDataPtr, 2)
        End If
        If lbStatus = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lbDataPtr, 4)
        End If
        If lbStatus = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lbDataPtr, 5)
        End If
        If lbStatus = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lbDataPtr, 6)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Sends Directory as a zero-terminated ANSI string in the key buffer with operation 17; no
    ''' position block is used.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId As Byte()) As Int16
        ' One extra byte holds the terminator written just below.
        Dim lbDirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, lbDirPtr, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lbDirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim lbStatus As Int16 = BTRCALLID(17, Nothing, IntPtr.Zero, 0, lbDirPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(lbDirPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrSetDirectory() As Int16
        Dim lbDirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, lbDirPtr, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lbDirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim lbStatus As Int16 = BTRCALL(17, Nothing, IntPtr.Zero, 0, lbDirPtr, 0, 0)
        Marshal.FreeHGlobal(lbDirPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Asks with operation 18 for the current directory of the drive given as the key number, and
    ''' on success stores it in Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Int16, ClientId As Byte()) As Int16
        Dim lbDirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALLID(18, Nothing, IntPtr.Zero, 0, lbDirPtr, pbKBL, Disk_Drive_nr, ClientId)
        If lbStatus = 0 Then
            ' The text is read up to the first zero byte of the 255-byte buffer.
            pvDirectory = Marshal.PtrToStringAnsi(lbDirPtr)
        End If
        Marshal.FreeHGlobal(lbDirPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Int16) As Int16
        Dim lbDirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lbStatus As Int16 = BTRCALL(18, Nothing, IntPtr.Zero, 0, lbDirPtr, pbKBL, Disk_Drive_nr)
        If lbStatus = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lbDirPtr)
        End If
        Marshal.FreeHGlobal(lbDirPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Operation 22 writes the 4-byte position of the current record into the memory Position
    ''' points to; the caller supplies and frees at least 4 bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId As Byte()) As Int16
        Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' A position obtained from btrGetPosition can be passed here to return to that record.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId As Byte()) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The 4-byte position is copied into the start of the data buffer, where Get Direct reads it
    ''' before the buffer is overwritten with the record. The key buffer receives the key, but Keys
    ''' is left as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lbDataPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 23), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lbDataPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 23), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Reads the next record in physical order with operation 24; no key buffer is sent, so Keys is
    ''' left alone.
    ''' </summary>
    Public Overridable Function btrStepNext(ClientId As Byte()) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 24), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0, ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 24), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Releases locks with operation 27; the Unlock value goes in the key number position.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As System.IntPtr, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16
        ' A zero pointer sends a data length of 0, any other pointer sends the 4-byte position it
        ' points to.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lbDataLen = 0
        Else
            lbDataLen = 4
        End If
        Return BTRCALLID(27, pvPB, Position, lbDataLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function

    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As System.IntPtr) As Int16
        Dim lbDataLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lbDataLen = 0
        Else
            lbDataLen = 4
        End If
        Return BTRCALL(27, pvPB, Position, lbDataLen, IntPtr.Zero, 0, CShort(UnlockKey))
    End Function

    ''' <summary>
    ''' Operation 30 removes the owner name from the open file.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId As Byte()) As Int16
        Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Int16
        Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Reads the first record in physical order, operation 33 plus the lock bias, without touching
    ''' Keys.
    ''' </summary>
    Public Overridable Function btrStepFirst(ClientId As Byte()) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 33), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0, ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 33), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Reads the last record in physical order, operation 34 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrStepLast(ClientId As Byte()) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 34), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0, ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 34), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Reads the record before the current one in physical order, operation 35 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ClientId As Byte()) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 35), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0, ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 35), pvPB, lbDataPtr, lbDataLen, IntPtr.Zero, 0, 0)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Inserts every record in Fields_ext with a single operation 40 call, the buffer being filled
    ''' by VartoDB_ext first.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId As Byte()) As Int16
        ' Two bytes plus 62 per record: three records need 188 bytes, and more than 528 records
        ' overflow CShort and throw before anything is allocated.
        Dim lbDataLen As Int16 = CShort(62 * pvFieldsExtr.Length + 2)
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(lbDataPtr)
        Dim lbStatus As Int16 = BTRCALLID(40, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso lbStatus = 0 Then
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        ' The first two bytes are read back into ExtendedStatInfo whatever the status was.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lbDataPtr, 0)
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Int16
        Dim lbDataLen As Int16 = CShort(62 * pvFieldsExtr.Length + 2)
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(lbDataPtr)
        Dim lbStatus As Int16 = BTRCALL(40, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso lbStatus = 0 Then
            Call KBtoVar(lbKeyPtr, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lbDataPtr, 0)
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Convenience form with no record lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, ClientId As Byte()) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The percentage travels in the first 2 bytes of the data buffer, and the record then
    ''' overwrites it. The key buffer receives the key, but Keys is left as it was.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, Lock_Bias As RecordLocks, ClientId As Byte()) As Int16
        ' Operation 44 plus the lock bias reads the record at the given percentage position of the
        ' key.
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(lbDataPtr, 0, Percentage)
        Dim lbStatus As Int16 = BTRCALLID(CShort(Lock_Bias + 44), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, Lock_Bias As RecordLocks) As Int16
        Dim lbDataLen As Int16 = 60
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(lbDataPtr, 0, Percentage)
        Dim lbStatus As Int16 = BTRCALL(CShort(Lock_Bias + 44), pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Call DBtoStruct(lbDataPtr, lbDataLen)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    ''' <summary>
    ''' Asks with operation 45 where the key built by VartoKB lies within the key range, returned as
    ''' a 2-byte value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Int16, ClientId As Byte()) As Int16
        Dim lbDataLen As Int16 = 4
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALLID(45, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If lbStatus = 0 Then
            ' Percentage keeps its incoming value when the status is not 0.
            Percentage = Cmmn_ReadInt16(lbDataPtr, 0)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim lbDataLen As Int16 = 4
        Dim lbDataPtr As IntPtr = Marshal.AllocHGlobal(lbDataLen)
        Dim lbKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(lbKeyPtr, CShort(Key_nr))
        Dim lbStatus As Int16 = BTRCALL(45, pvPB, lbDataPtr, lbDataLen, lbKeyPtr, pbKBL, CShort(Key_nr))
        If lbStatus = 0 Then
            Percentage = Cmmn_ReadInt16(lbDataPtr, 0)
        End If
        Marshal.FreeHGlobal(lbKeyPtr)
        Marshal.FreeHGlobal(lbDataPtr)
        Return lbStatus
    End Function

#End Region

#Region "  Keys and Fields  "

    ''' <summary>
    ''' Container for the key values; only key 0 exists, with two segments.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As BtrieveTable25.KeysStruct.KeyZeroValues = New BtrieveTable25.KeysStruct.KeyZeroValues

        Public Property idx00_key0 As BtrieveTable25.KeysStruct.KeyZeroValues
            Get
                Return idx00_key0_priv
            End Get
            Set(value As BtrieveTable25.KeysStruct.KeyZeroValues)
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Segment values of key 0: record number at key offset 0 and line number at offset 2, as
        ''' unpacked by KBtoVar.
        ''' </summary>
        Public Class KeyZeroValues
            Private sgm00_wgxnr_priv As Decimal = System.Convert.ToDecimal(0)
            Private sgm01_wgxzeilennr_priv As Decimal = System.Convert.ToDecimal(0)

            Public Property RecordNumberKey As Decimal
                Get
                    Return sgm00_wgxnr_priv
                End Get
                Set(value As Decimal)
                    sgm00_wgxnr_priv = value
                End Set
            End Property
            Public Property LineNumberKey As Decimal
                Get
                    Return sgm01_wgxzeilennr_priv
                End Get
                Set(value As Decimal)
                    sgm01_wgxzeilennr_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Managed record with change notification; the table class reads and writes it, while bound
    ''' views can watch PropertyChanged.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldwgxnr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldwgxzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldwgxbedproz_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        Public Property RecordNumber As Decimal
            Get
                Return fldwgxnr_priv
            End Get
            Set(value As Decimal)
                ' Notification fires only on a real change, so reading the same record again
                ' raises no events.
                If fldwgxnr_priv <> value Then
                    fldwgxnr_priv = value
                    OnPropertyChanged("RecordNumber")
                End If
            End Set
        End Property
        Public Property LineNumber As Decimal
            Get
                Return fldwgxzeilennr_priv
            End Get
            Set(value As Decimal)
                If fldwgxzeilennr_priv <> value Then
                    fldwgxzeilennr_priv = value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property
        Public Property OccupancyPercent As Decimal
            Get
                Return fldwgxbedproz_priv
            End Get
            Set(value As Decimal)
                If fldwgxbedproz_priv <> value Then
                    fldwgxbedproz_priv = value
                    OnPropertyChanged("OccupancyPercent")
                End If
            End Set
        End Property
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                ' With Option Compare Binary this comparison is case sensitive, so a change of
                ' letter case alone raises the event.
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised from this class's setters; Protected Friend also lets other code in the assembly
        ''' raise it.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#End Region

End Class
