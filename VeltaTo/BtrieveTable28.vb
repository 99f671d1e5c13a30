Option Explicit On 
Option Compare Binary

Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class BtrieveTable28

    ''' <summary>
    ''' Position block for the open file, 128 bytes. The engine keeps the file's position and state
    ''' in it, so every call for this file passes the same array, and one instance stands for one
    ''' open file.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Every key buffer allocated here is 255 bytes, the largest key length the engine accepts.
    ''' </summary>
    Private pbKBL As Int16 = 255I
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(35) As Byte
    Private pva16(0) As UShort
    Private pva32(0) As UInt32
    Private pva64(0) As ULong
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Default file. The DataPath constructors keep only its file name and place it in the
    ''' directory they are given.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kawzsql.mkd"
    Private pvDirectory As String = String.Empty                
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Byte image of one record: 180 bytes with no padding (Pack 1). With CharSet.Ansi each Char
    ''' takes one byte, so every array occupies exactly its SizeConst bytes. The number in each z_
    ''' name is the offset of that indicator byte. The first seven fields fill bytes 0 to 20, z_021
    ''' is byte 21, LinameChars covers bytes 22 to 46, and GuidChars ends the record at byte 179.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=180, CharSet:=CharSet.Ansi)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Offsets 0 and 1. Every byte array in this structure holds packed decimal digits in the
        ''' form StructtoDB writes, with a sign nibble in its last byte. Only the Char arrays hold
        ''' text, and with CharSet.Ansi each of their characters passes through the ANSI code page
        ''' as one byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BenrBytes() As Byte        'array of unsigned char/byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatumBytes() As Byte        'array of unsigned char/byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ArtChars() As Char        'char array
        ''' <summary>
        ''' Offsets 7 to 12: six bytes that hold eleven digits. Together with Benr1Bytes at 13 to
        ''' 14, LinrBytes at 15 to 16 and Datum1Bytes at 17 to 20, this completes the 21 leading
        ''' bytes that have no null-indicator byte in front of them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BelegnrBytes() As Byte        'array of unsigned char/byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Benr1Bytes() As Byte        'array of unsigned char/byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LinrBytes() As Byte        'array of unsigned char/byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Datum1Bytes() As Byte        'array of unsigned char/byte
        Friend z_021_wzliname_nullable As Byte
        ''' <summary>
        ''' Offsets 22 to 46. StructtoDB fills the Char arrays from strings padded with spaces, not
        ''' from zero-terminated strings, so a stored value runs to the full width of its field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend LinameChars() As Char        'char array
        Friend z_047_wzrenr_nullable As Byte
        ''' <summary>
        ''' Offsets 48 to 53. Six bytes with eleven whole digits, the same width as BelegnrBytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RenrBytes() As Byte        'array of unsigned char/byte
        Friend z_054_wztext_nullable As Byte
        ''' <summary>
        ''' Offsets 55 to 84: thirty characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TextChars() As Char        'char array
        Friend z_085_wzzart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ZartChars() As Char        'char array
        Friend z_088_wzfaelligkeitsdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FaelligkeitBytes() As Byte        'array of unsigned char/byte
        Friend z_093_wzzahlungsdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZahlungBytes() As Byte        'array of unsigned char/byte
        Friend z_098_wznetto_nullable As Byte
        ''' <summary>
        ''' NettoBytes, SteuerBytes and BruttoBytes start at offsets 99, 106 and 113 and are six
        ''' bytes each. They are the only fields that DBtoStruct and StructtoDB treat as having
        ''' three decimals.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NettoBytes() As Byte        'array of unsigned char/byte
        Friend z_105_wzsteuer_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SteuerBytes() As Byte        'array of unsigned char/byte
        Friend z_112_wzbrutto_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BruttoBytes() As Byte        'array of unsigned char/byte
        Friend z_119_wzbezahlt_nullable As Byte
        ''' <summary>
        ''' Offset 120. One byte holds a single digit in its high nibble and the sign in its low
        ''' nibble. GedrucktBytes at offset 142 has the same form.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BezahltBytes() As Byte        'array of unsigned char/byte
        Friend z_121_wzkassendatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend KassendatumBytes() As Byte        'array of unsigned char/byte
        Friend z_126_wzlaumbuvonbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LaumbuvonBytes() As Byte        'array of unsigned char/byte
        Friend z_129_wzlaumbuaufbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LaumbuaufBytes() As Byte        'array of unsigned char/byte
        Friend z_132_wzlanrx_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LanrxChars() As Char        'char array
        Friend z_135_wzwsnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WsnrBytes() As Byte        'array of unsigned char/byte
        Friend z_138_wzumgebuchtaufbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UmgebuchtBytes() As Byte        'array of unsigned char/byte
        Friend z_141_wzbereitsgedruckt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend GedrucktBytes() As Byte        'array of unsigned char/byte
        Friend z_143_wzguid_nullable As Byte
        ''' <summary>
        ''' Offsets 144 to 179, the last 36 bytes of the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend GuidChars() As Char        'char array
        ''' <summary>
        ''' Gives every byte array its SizeConst length. StructtoDB writes into these arrays by
        ''' index, so they must exist before the first insert or update, even when nothing has been
        ''' read yet. The char arrays stay Nothing here because StructtoDB replaces them whole.
        ''' </summary>
        Friend Sub initi()
            ' ReDim takes the upper bound, so (1) creates two elements. Each bound here is the
            ' SizeConst of the matching field minus one. The indexed writes in StructtoDB reach up
            ' to that last index, for example BenrBytes(1) for the sign byte.
            ReDim BenrBytes(1)
            ReDim DatumBytes(3)
            ReDim BelegnrBytes(5)
            ReDim Benr1Bytes(1)
            ReDim LinrBytes(1)
            ReDim Datum1Bytes(3)
            ReDim RenrBytes(5)
            ReDim FaelligkeitBytes(3)
            ReDim ZahlungBytes(3)
            ReDim NettoBytes(5)
            ReDim SteuerBytes(5)
            ReDim BruttoBytes(5)
            ReDim BezahltBytes(0)
            ReDim KassendatumBytes(3)
            ReDim LaumbuvonBytes(1)
            ReDim LaumbuaufBytes(1)
            ReDim WsnrBytes(1)
            ReDim UmgebuchtBytes(1)
            ReDim GedrucktBytes(0)
        End Sub
    End Structure              'Main-Datenbankstruktur

    ''' <summary>
    ''' Current record as callers see it. The public field properties forward to this object, so
    ''' replacing Fields also changes what they read and write.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; this must be set before that call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' DBtoStruct and StructtoDB share this image. A read replaces it whole through PtrToStructure,
    ''' and a write changes it field by field and then copies all of it out. As a structure it is
    ''' copied by value, but its arrays are references, so any copy of it shares the same arrays.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' False by default, so reads return text fields at their full stored width, with the padding
    ''' included.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' pvStatExt is set by btrInsertExtended and pvStatInfo by btrGetStat. No other call resets
    ''' them.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    Public Sub New()
        ' Every constructor calls initi, so the byte arrays exist before the first write.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Trim_Strings becomes the first value of TrimStrings. The default file path is kept
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)

        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    Public Sub New(ByVal DataPath As String)

        ' Only the directory changes: New("d:\data") opens kawzsql.mkd in d:\data.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

        ' Path.Combine throws ArgumentNullException when DataPath is Nothing, so a missing
        ' directory fails during construction, not at btrOpen.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' These properties forward to pvFields unchanged. Setting one changes only the managed copy,
    ''' until btrInsert or btrUpdate writes the record.
    ''' </summary>
    Public Property DocumentNumber() As Decimal
        Get
            ' DocumentNumber is stored in BenrBytes as three packed whole digits with a sign.
            ' StructtoDB formats it with F0, so only values from -999 to 999 come back unchanged
            ' after a write and a read.
            Return pvFields.DocumentNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.DocumentNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in DatumBytes as seven whole digits with a sign, so the range is -9999999 to 9999999.
    ''' A fractional part is rounded away when the record is written.
    ''' </summary>
    Public Property DocumentDate() As Decimal
        Get
            Return pvFields.DocumentDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.DocumentDate = value
        End Set
    End Property

    ''' <summary>
    ''' One character wide in the record. After an empty value has been written, it reads back as a
    ''' single space unless TrimStrings is set.
    ''' </summary>
    Public Property fldwzart() As String
        Get
            Return pvFields.fldwzart
        End Get
        Set(ByVal value As String)
            pvFields.fldwzart = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in BelegnrBytes: six packed bytes that hold eleven whole digits and a sign nibble.
    ''' StructtoDB formats the value with F0, so 12.5 is written as 13 and every read returns a
    ''' whole number.
    ''' </summary>
    Public Property VoucherNumber() As Decimal
        Get
            Return pvFields.VoucherNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.VoucherNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in Benr1Bytes, stored the same way as DocumentNumber. Range -999 to 999.
    ''' </summary>
    Public Property DocumentNumber2() As Decimal
        Get
            Return pvFields.DocumentNumber2
        End Get
        Set(ByVal value As Decimal)
            pvFields.DocumentNumber2 = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in LinrBytes. Range -999 to 999.
    ''' </summary>
    Public Property LineNumber() As Decimal
        Get
            Return pvFields.LineNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Seven whole digits in Datum1Bytes, stored the same way as DocumentDate.
    ''' </summary>
    Public Property DocumentDate2() As Decimal
        Get
            Return pvFields.DocumentDate2
        End Get
        Set(ByVal value As Decimal)
            pvFields.DocumentDate2 = value
        End Set
    End Property

    ''' <summary>
    ''' Twenty-five characters in LinameChars. Writes pad the value with spaces to that width.
    ''' </summary>
    Public Property fldwzliname() As String
        Get
            Return pvFields.fldwzliname
        End Get
        Set(ByVal value As String)
            pvFields.fldwzliname = value
        End Set
    End Property

    ''' <summary>
    ''' Eleven whole digits in RenrBytes, stored the same way as VoucherNumber.
    ''' </summary>
    Public Property InvoiceNumber() As Decimal
        Get
            Return pvFields.InvoiceNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.InvoiceNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Thirty characters in TextChars, padded with spaces when written.
    ''' </summary>
    Public Property Text() As String
        Get
            Return pvFields.Text
        End Get
        Set(ByVal value As String)
            pvFields.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Two characters in ZartChars.
    ''' </summary>
    Public Property fldwzzart() As String
        Get
            Return pvFields.fldwzzart
        End Get
        Set(ByVal value As String)
            pvFields.fldwzzart = value
        End Set
    End Property

    ''' <summary>
    ''' Seven whole digits in FaelligkeitBytes.
    ''' </summary>
    Public Property DueDate() As Decimal
        Get
            Return pvFields.DueDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.DueDate = value
        End Set
    End Property

    ''' <summary>
    ''' Seven whole digits in ZahlungBytes.
    ''' </summary>
    Public Property PaymentDate() As Decimal
        Get
            Return pvFields.PaymentDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.PaymentDate = value
        End Set
    End Property

    ''' <summary>
    ''' Eleven digits in NettoBytes, the last three of them decimals. A write rounds the value to
    ''' thousandths through the F3 format. A read inserts the separator after the eighth digit, so
    ''' the value comes back with three decimal places.
    ''' </summary>
    Public Property NetAmount() As Decimal
        Get
            Return pvFields.NetAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.NetAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in SteuerBytes in the same three-decimal form as NetAmount.
    ''' </summary>
    Public Property TaxAmount() As Decimal
        Get
            Return pvFields.TaxAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.TaxAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in BruttoBytes in the same three-decimal form as NetAmount.
    ''' </summary>
    Public Property GrossAmount() As Decimal
        Get
            Return pvFields.GrossAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.GrossAmount = value
        End Set
    End Property

    ''' <summary>
    ''' One packed digit plus a sign in BezahltBytes. Whole numbers from -9 to 9 are the only values
    ''' this field holds.
    ''' </summary>
    Public Property PaidAmount() As Decimal
        Get
            Return pvFields.PaidAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.PaidAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Seven whole digits in KassendatumBytes.
    ''' </summary>
    Public Property fldwzkassendatum() As Decimal
        Get
            Return pvFields.fldwzkassendatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzkassendatum = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in LaumbuvonBytes.
    ''' </summary>
    Public Property fldwzlaumbuvonbetr() As Decimal
        Get
            Return pvFields.fldwzlaumbuvonbetr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzlaumbuvonbetr = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in LaumbuaufBytes.
    ''' </summary>
    Public Property TransferToAmount() As Decimal
        Get
            Return pvFields.TransferToAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferToAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Two characters in LanrxChars.
    ''' </summary>
    Public Property LanRef() As String
        Get
            Return pvFields.LanRef
        End Get
        Set(ByVal value As String)
            pvFields.LanRef = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in WsnrBytes.
    ''' </summary>
    Public Property WsNumber() As Decimal
        Get
            Return pvFields.WsNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.WsNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Three whole digits in UmgebuchtBytes.
    ''' </summary>
    Public Property RebookAmount() As Decimal
        Get
            Return pvFields.RebookAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.RebookAmount = value
        End Set
    End Property

    ''' <summary>
    ''' One digit plus a sign in GedrucktBytes, the same form as PaidAmount.
    ''' </summary>
    Public Property fldwzbereitsgedruckt() As Decimal
        Get
            Return pvFields.fldwzbereitsgedruckt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzbereitsgedruckt = value
        End Set
    End Property

    ''' <summary>
    ''' Thirty-six characters in GuidChars, the length of a GUID in its common hyphenated text form.
    ''' </summary>
    Public Property Guid() As String
        Get
            Return pvFields.Guid
        End Get
        Set(ByVal value As String)
            pvFields.Guid = value
        End Set
    End Property

    ''' <summary>
    ''' Setting DataPath replaces the whole path, unlike the constructors. It takes effect at the
    ''' next btrOpen.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            ' The value is stored without any check. btrOpen is the only method that reads it.
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Sent with btrOpen. A blank value means no owner.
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
    ''' Used by btrSetDirectory and filled by btrGetDirectory.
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
    ''' KeysStruct is a class, so the getter returns the live object, not a copy.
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
    ''' Checked on every read. It affects reading only; writes always pad to the full width.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            ' Example: "ABC" stored in the 25-character name field reads back with TrimStrings off
            ' as ABC followed by 22 spaces, and with it on as ABC. A change here affects only
            ' later reads, not values already in Fields.
            pvTrimStrings = value
        End Set
    End Property

    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            ' DBtoStruct and StructtoDB work on whatever object pvFields holds at the time of the
            ' call. PropertyChanged handlers must therefore be attached to the new object after a
            ' replacement. Assigning Nothing makes the next read or write throw a
            ' NullReferenceException.
            pvFields = value
        End Set
    End Property

    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            ' The Length of this array sizes the btrInsertExtended buffer at 182 bytes per record
            ' plus 2. An empty array gives a 2-byte buffer with room for the count only.
            pvFieldsExtr = value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Unpacks the 180-byte record at pPtr1 into pvFields. Each packed field is read from its sign
    ''' byte back to byte 0, and each digit is prepended, so the text ends up in normal order. A
    ''' field of n bytes yields 2n - 1 digits. Values are assigned through the FieldsClass setters,
    ''' so a read raises PropertyChanged for every field that differs from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim I32 As Int32
        Dim Q32 As Integer
        Dim SBuild As StringBuilder
        ' SLen holds the value of one nibble at a time, 0 to 15.
        Dim SLen As Integer
        Dim p1 As Integer

        ' The raw bytes stay in pvFieldsIntern, and StructtoDB later overwrites them field by
        ' field. The null-indicator bytes are not looked at here: each field comes back with
        ' whatever its data bytes hold.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' The capacity is only a starting size. The builder grows past it as digits are prepended.
        SBuild = New StringBuilder(2)
        ' The high nibble of the last byte is the lowest digit. Its low nibble is the sign, which
        ' is applied after parsing.
        SLen = CInt((pvFieldsIntern.BenrBytes(1) And 240) / 16)
        ' Insert with an Integer adds its decimal text, which is a single character for a nibble
        ' from 0 to 9.
        SBuild.Insert(0, SLen)
        ' For a two-byte field this loop runs once, for byte 0. Example: 04 2C gives 2, then 42,
        ' then 042, which parses as 42.
        For I32 = 2 To 2
            ' p1 walks from the byte just before the sign byte down to byte 0.
            p1 = 2 - I32
            Q32 = pvFieldsIntern.BenrBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            ' The masked value is a multiple of 16, so the floating division is exact and CInt
            ' gives the high nibble as a whole number from 0 to 15.
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        ' The builder holds only digits, so Decimal.Parse meets no sign or separator in any
        ' culture, and leading zeros disappear.
        pvFields.DocumentNumber = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.BenrBytes(1) And 15
        ' Only 13 means negative. Any other sign nibble, including 12 and 15, reads as positive.
        If (SLen = 13) Then pvFields.DocumentNumber = Decimal.Negate(pvFields.DocumentNumber)

        ' In DatumBytes the sign byte is byte 3. The loop below reads the three bytes in front of
        ' it.
        SBuild = New StringBuilder(4)
        ' Four bytes give seven digits: 01 23 45 6C reads as 0123456, which is 123456.
        SLen = CInt((pvFieldsIntern.DatumBytes(3) And 240) / 16)
        SBuild.Insert(0, SLen)
        ' p1 runs 2, 1, 0. Each byte's low nibble is prepended before its high nibble, so the high
        ' nibble ends up in front and the digits come out in their stored order.
        For I32 = 2 To 4
            p1 = 4 - I32
            Q32 = pvFieldsIntern.DatumBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.DocumentDate = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.DatumBytes(3) And 15
        If (SLen = 13) Then pvFields.DocumentDate = Decimal.Negate(pvFields.DocumentDate)

        ' Without TrimStrings the fixed-width padding is returned as stored. Trim removes leading
        ' spaces as well.
        If pvTrimStrings Then
            pvFields.fldwzart = New String(pvFieldsIntern.ArtChars).Trim
        Else
            pvFields.fldwzart = New String(pvFieldsIntern.ArtChars)
        End If

        ' Example for VoucherNumber: 00 00 12 34 56 7C gives 7, then 567, 34567 and 1234567. The
        ' two zero bytes then give 00001234567, which parses as 1234567.
        SBuild = New StringBuilder(6)
        SLen = CInt((pvFieldsIntern.BelegnrBytes(5) And 240) / 16)
        SBuild.Insert(0, SLen)
        ' Six bytes give eleven digits.
        For I32 = 2 To 6
            ' p1 runs 4, 3, 2, 1, 0: five bytes of two digits each, in front of the sign byte.
            p1 = 6 - I32
            Q32 = pvFieldsIntern.BelegnrBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.VoucherNumber = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.BelegnrBytes(5) And 15
        If (SLen = 13) Then pvFields.VoucherNumber = Decimal.Negate(pvFields.VoucherNumber)

        ' Decoded the same way as DocumentNumber. For 12 3D the sign byte gives 3, byte 0 then
        ' gives 23 and 123, and the sign nibble 13 makes the value -123.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.Benr1Bytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.Benr1Bytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.DocumentNumber2 = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.Benr1Bytes(1) And 15
        If (SLen = 13) Then pvFields.DocumentNumber2 = Decimal.Negate(pvFields.DocumentNumber2)

        ' Example: 00 7C gives 7, then 07, then 007, which parses as 7.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.LinrBytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.LinrBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.LineNumber = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.LinrBytes(1) And 15
        If (SLen = 13) Then pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)

        ' Example: 00 00 01 0C gives 0, then 010, 00010 and 0000010, which parses as 10.
        SBuild = New StringBuilder(4)
        SLen = CInt((pvFieldsIntern.Datum1Bytes(3) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 4
            p1 = 4 - I32
            Q32 = pvFieldsIntern.Datum1Bytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.DocumentDate2 = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.Datum1Bytes(3) And 15
        If (SLen = 13) Then pvFields.DocumentDate2 = Decimal.Negate(pvFields.DocumentDate2)

        ' The 25-character name field is trimmed or kept at full width by the same rule.
        If pvTrimStrings Then
            pvFields.fldwzliname = New String(pvFieldsIntern.LinameChars).Trim
        Else
            pvFields.fldwzliname = New String(pvFieldsIntern.LinameChars)
        End If

        ' Example: 00 00 00 00 00 1D gives 1, and the ten zero digits in front of it make
        ' 00000000001. That parses as 1, and the sign nibble 13 turns it into -1.
        SBuild = New StringBuilder(6)
        SLen = CInt((pvFieldsIntern.RenrBytes(5) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 6
            p1 = 6 - I32
            Q32 = pvFieldsIntern.RenrBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.InvoiceNumber = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.RenrBytes(5) And 15
        If (SLen = 13) Then pvFields.InvoiceNumber = Decimal.Negate(pvFields.InvoiceNumber)

        ' Text, with thirty characters, and fldwzzart below, with two, follow the same trimming
        ' rule.
        If pvTrimStrings Then
            pvFields.Text = New String(pvFieldsIntern.TextChars).Trim
        Else
            pvFields.Text = New String(pvFieldsIntern.TextChars)
        End If

        If pvTrimStrings Then
            pvFields.fldwzzart = New String(pvFieldsIntern.ZartChars).Trim
        Else
            pvFields.fldwzzart = New String(pvFieldsIntern.ZartChars)
        End If

        ' Example: 98 76 54 3C gives 3, then 543, 76543 and 9876543. All seven digits are used, so
        ' no leading zero is left.
        SBuild = New StringBuilder(4)
        SLen = CInt((pvFieldsIntern.FaelligkeitBytes(3) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 4
            p1 = 4 - I32
            Q32 = pvFieldsIntern.FaelligkeitBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.DueDate = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.FaelligkeitBytes(3) And 15
        If (SLen = 13) Then pvFields.DueDate = Decimal.Negate(pvFields.DueDate)

        ' Example: 00 12 34 5C gives 5, then 345, 12345 and 0012345, which parses as 12345.
        SBuild = New StringBuilder(4)
        SLen = CInt((pvFieldsIntern.ZahlungBytes(3) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 4
            p1 = 4 - I32
            Q32 = pvFieldsIntern.ZahlungBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.PaymentDate = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.ZahlungBytes(3) And 15
        If (SLen = 13) Then pvFields.PaymentDate = Decimal.Negate(pvFields.PaymentDate)

        ' The digits are read the same way as VoucherNumber. Only the separator inserted below
        ' turns them into an amount with three decimals.
        SBuild = New StringBuilder(6)
        SLen = CInt((pvFieldsIntern.NettoBytes(5) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 6
            p1 = 6 - I32
            Q32 = pvFieldsIntern.NettoBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        ' The current culture's decimal separator is inserted after the eighth of the eleven
        ' digits. Decimal.Parse expects that same separator, so this works in any culture. For
        ' example, 00 01 23 45 67 8C reads as 00012345678, which becomes 00012345.678 and then
        ' 12345.678.
        pvFields.NetAmount = Decimal.Parse(SBuild.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        SLen = pvFieldsIntern.NettoBytes(5) And 15
        ' Decimal.Negate keeps the scale, so a negative amount still comes back with three decimal
        ' places.
        If (SLen = 13) Then pvFields.NetAmount = Decimal.Negate(pvFields.NetAmount)

        ' Example: 00 00 00 01 90 0C gives the digits 00000001900, then 00000001.900, which parses
        ' as 1.900.
        SBuild = New StringBuilder(6)
        SLen = CInt((pvFieldsIntern.SteuerBytes(5) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 6
            p1 = 6 - I32
            Q32 = pvFieldsIntern.SteuerBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.TaxAmount = Decimal.Parse(SBuild.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        SLen = pvFieldsIntern.SteuerBytes(5) And 15
        If (SLen = 13) Then pvFields.TaxAmount = Decimal.Negate(pvFields.TaxAmount)

        ' Example: 00 00 00 12 34 5D gives 00000012345 and then 00000012.345. The sign nibble 13
        ' turns 12.345 into -12.345.
        SBuild = New StringBuilder(6)
        SLen = CInt((pvFieldsIntern.BruttoBytes(5) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 6
            p1 = 6 - I32
            Q32 = pvFieldsIntern.BruttoBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.GrossAmount = Decimal.Parse(SBuild.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        SLen = pvFieldsIntern.BruttoBytes(5) And 15
        If (SLen = 13) Then pvFields.GrossAmount = Decimal.Negate(pvFields.GrossAmount)

        ' One byte gives one digit. The loop (2 To 1) never runs, so only the high nibble is read.
        SBuild = New StringBuilder(1)
        ' Examples: 5C reads as 5, and 3D reads as 3 and is then negated to -3.
        SLen = CInt((pvFieldsIntern.BezahltBytes(0) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 1
            p1 = 1 - I32
            Q32 = pvFieldsIntern.BezahltBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.PaidAmount = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.BezahltBytes(0) And 15
        If (SLen = 13) Then pvFields.PaidAmount = Decimal.Negate(pvFields.PaidAmount)

        ' Example: 00 01 23 4C gives 4, then 234, 01234 and 0001234, which parses as 1234.
        SBuild = New StringBuilder(4)
        SLen = CInt((pvFieldsIntern.KassendatumBytes(3) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 4
            p1 = 4 - I32
            Q32 = pvFieldsIntern.KassendatumBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.fldwzkassendatum = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.KassendatumBytes(3) And 15
        If (SLen = 13) Then pvFields.fldwzkassendatum = Decimal.Negate(pvFields.fldwzkassendatum)

        ' Example: 00 0C gives 000, which parses as 0. The sign nibble 12 leaves it positive.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.LaumbuvonBytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.LaumbuvonBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.fldwzlaumbuvonbetr = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.LaumbuvonBytes(1) And 15
        If (SLen = 13) Then pvFields.fldwzlaumbuvonbetr = Decimal.Negate(pvFields.fldwzlaumbuvonbetr)

        ' Example: 99 9D gives 999, and the sign nibble 13 makes it -999, the lowest value a
        ' three-digit field holds.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.LaumbuaufBytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.LaumbuaufBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.TransferToAmount = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.LaumbuaufBytes(1) And 15
        If (SLen = 13) Then pvFields.TransferToAmount = Decimal.Negate(pvFields.TransferToAmount)

        ' Two characters, trimmed or kept at full width as with the other text fields.
        If pvTrimStrings Then
            pvFields.LanRef = New String(pvFieldsIntern.LanrxChars).Trim
        Else
            pvFields.LanRef = New String(pvFieldsIntern.LanrxChars)
        End If

        ' Example: 01 5C gives 5, then 15, then 015, which parses as 15.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.WsnrBytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.WsnrBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.WsNumber = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.WsnrBytes(1) And 15
        If (SLen = 13) Then pvFields.WsNumber = Decimal.Negate(pvFields.WsNumber)

        ' Example: 00 5D gives 005, which parses as 5 and is negated to -5.
        SBuild = New StringBuilder(2)
        SLen = CInt((pvFieldsIntern.UmgebuchtBytes(1) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 2
            p1 = 2 - I32
            Q32 = pvFieldsIntern.UmgebuchtBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.RebookAmount = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.UmgebuchtBytes(1) And 15
        If (SLen = 13) Then pvFields.RebookAmount = Decimal.Negate(pvFields.RebookAmount)

        ' One digit, as for PaidAmount.
        SBuild = New StringBuilder(1)
        ' Examples: 1C reads as 1 and 0C as 0.
        SLen = CInt((pvFieldsIntern.GedrucktBytes(0) And 240) / 16)
        SBuild.Insert(0, SLen)
        For I32 = 2 To 1
            p1 = 1 - I32
            Q32 = pvFieldsIntern.GedrucktBytes(p1)
            SLen = Q32 And 15
            SBuild.Insert(0, SLen)
            SLen = CInt((Q32 And 240) / 16)
            SBuild.Insert(0, SLen)
        Next
        pvFields.fldwzbereitsgedruckt = Decimal.Parse(SBuild.ToString)
        SLen = pvFieldsIntern.GedrucktBytes(0) And 15
        If (SLen = 13) Then pvFields.fldwzbereitsgedruckt = Decimal.Negate(pvFields.fldwzbereitsgedruckt)

        ' Thirty-six characters. With TrimStrings off, a shorter stored value keeps its trailing
        ' spaces.
        If pvTrimStrings Then
            pvFields.Guid = New String(pvFieldsIntern.GuidChars).Trim
        Else
            pvFields.Guid = New String(pvFieldsIntern.GuidChars)
        End If
    End Sub

    ''' <summary>
    ''' Packs pvFields into the 180-byte record at pPtr2, in the layout of FieldsClass_priv. Numbers
    ''' are stored as packed decimal. Each byte holds two digits. The last byte holds the lowest
    ''' digit in its high nibble and the sign in its low nibble: 12 for plus, 13 for minus. Every
    ''' field that has a null-indicator byte gets that byte set to 0 before its data is written.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim I64 As Integer
        Dim Q64 As Integer
        ' TChar takes the later, low digit of each pair and TQ the earlier, high one. Before the
        ' pair loop, TQ holds the lowest digit for the sign byte.
        Dim TChar As Integer
        Dim TQ As Integer
        Dim P1 As Integer
        Dim p2 As Integer
        Dim SCast As String

        ' F0 rounds away any fractional part, so this field stores whole numbers only. The string
        ' always contains at least one digit, so reading its last character below never meets an
        ' empty string.
        SCast = pvFields.DocumentNumber.ToString("F0")
        ' The sign is taken here, before the strip loop removes the minus character.
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        ' Walking backwards lets Remove delete a character without shifting the ones still to be
        ' visited. Afterwards only characters that pass Cmmn_IsDigit remain.
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' p2 is the next byte to fill, counting down from the byte before the sign byte. For a
        ' two-byte field it starts at 0. The pair loop therefore fills at most byte 0, which
        ' otherwise receives a single digit in its low nibble. The field holds three digits: 42
        ' becomes 04 2C, -42 becomes 04 2D and 123 becomes 12 3C. A fourth digit is not written,
        ' so values must lie within -999 to 999.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        ' The sign byte is written first: the lowest digit goes in the high nibble and P1 in the
        ' low nibble.
        pvFieldsIntern.BenrBytes(1) = CByte(P1 + (TQ * 16))
        ' Each pass packs two digits, the later digit low and the earlier one high. The p2 check
        ' stops the loop once byte 0 is filled.
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.BenrBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        ' If digits are left after the pair loop, one more digit goes into the low nibble of byte
        ' p2, and that byte's high nibble stays zero. After a normal exit I64 is 0 or -1, which
        ' decides whether that digit exists.
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.BenrBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        ' Clears the leading bytes the value did not reach. pvFieldsIntern still holds the bytes
        ' of the last record read or written, so without this a short value would keep the high
        ' digits of an earlier one.
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.BenrBytes(I64) = 0
        Next

        ' F0 rounds to a whole number before packing, so 123456.7 is formatted as 123457.
        SCast = pvFields.DocumentDate.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Four-byte field. Bytes 2 to 0 get digit pairs, seven digits in all. 123456 becomes
        ' 01 23 45 6C. An eighth, higher digit is not written, so values must lie within -9999999
        ' to 9999999.
        p2 = 2
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.DatumBytes(3) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.DatumBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        ' Example: for 1234 the pair loop writes 23 into byte 2 and stops with I64 at 0, so this
        ' branch writes 01 into byte 1. The clearing loop then zeroes byte 0, which gives 00 01 23
        ' 4C.
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.DatumBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.DatumBytes(I64) = 0
        Next

        ' PadRight gives the one-character field at least one character, so an empty value is
        ' stored as a space.
        pvFieldsIntern.ArtChars = pvFields.fldwzart.PadRight(1).ToCharArray

        ' Example with seven digits: 1234567 puts 7C into byte 5, and the pair loop writes 56, 34
        ' and 12 into bytes 4, 3 and 2. It ends with I64 at -1, so the branch is skipped, and the
        ' clearing loop zeroes bytes 1 and 0, which gives 00 00 12 34 56 7C.
        SCast = pvFields.VoucherNumber.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Six-byte field. Bytes 4 to 0 get pairs, eleven digits in all.
        ' Higher digits are not written.
        p2 = 4
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.BelegnrBytes(5) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.BelegnrBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.BelegnrBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.BelegnrBytes(I64) = 0
        Next

        ' Same three-digit layout as DocumentNumber: -999 to 999.
        SCast = pvFields.DocumentNumber2.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 0 is formatted as "0", so byte 1 becomes 0C. The pair loop does not run and
        ' leaves I64 at -1, so the branch is skipped, and the clearing loop sets byte 0 to 00.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.Benr1Bytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.Benr1Bytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.Benr1Bytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.Benr1Bytes(I64) = 0
        Next

        ' Same three-digit layout: -999 to 999.
        SCast = pvFields.LineNumber.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: -7 gives P1 13 and the single digit 7, so byte 1 becomes 7D. I64 ends at -1, so
        ' the branch is skipped, and byte 0 is cleared, which gives 00 7D.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.LinrBytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.LinrBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.LinrBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.LinrBytes(I64) = 0
        Next

        ' Same seven-digit layout as DocumentDate.
        SCast = pvFields.DocumentDate2.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 9876543 fills every byte. Byte 3 gets 3C, and the pair loop writes 54, 76 and
        ' 98 into bytes 2, 1 and 0. p2 ends at -1, so neither the branch nor the clearing loop
        ' writes anything.
        p2 = 2
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.Datum1Bytes(3) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.Datum1Bytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.Datum1Bytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.Datum1Bytes(I64) = 0
        Next

        ' Each field from here on has a null-indicator byte in front of it, and every write sets
        ' that byte to 0. The fields above have no such byte. They are exactly the segments of
        ' Key0 and Key1.
        pvFieldsIntern.z_021_wzliname_nullable = 0
        ' Text fields are padded with spaces to their fixed width. On reading, the padding comes
        ' back unless TrimStrings is set.
        pvFieldsIntern.LinameChars = pvFields.fldwzliname.PadRight(25).ToCharArray

        ' Example: -1 gives 1D in byte 5. Neither the pair loop nor the branch runs, and the
        ' clearing loop zeroes bytes 4 to 0, which gives 00 00 00 00 00 1D.
        pvFieldsIntern.z_047_wzrenr_nullable = 0
        ' Same eleven-digit layout as VoucherNumber.
        SCast = pvFields.InvoiceNumber.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        p2 = 4
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.RenrBytes(5) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.RenrBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.RenrBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.RenrBytes(I64) = 0
        Next

        pvFieldsIntern.z_054_wztext_nullable = 0
        ' PadRight is called on the stored string. If Text holds Nothing, the write ends with a
        ' NullReferenceException before StructureToPtr runs. Setting Nothing over an empty value
        ' leaves String.Empty in place, because the setter treats the two as equal.
        pvFieldsIntern.TextChars = pvFields.Text.PadRight(30).ToCharArray

        pvFieldsIntern.z_085_wzzart_nullable = 0
        pvFieldsIntern.ZartChars = pvFields.fldwzzart.PadRight(2).ToCharArray

        pvFieldsIntern.z_088_wzfaelligkeitsdatum_nullable = 0
        ' Same seven-digit layout as DocumentDate.
        SCast = pvFields.DueDate.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 7 puts 7C into byte 3. No pair and no single digit are left, so the clearing
        ' loop zeroes bytes 2, 1 and 0, which gives 00 00 00 7C.
        p2 = 2
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.FaelligkeitBytes(3) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.FaelligkeitBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.FaelligkeitBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.FaelligkeitBytes(I64) = 0
        Next

        pvFieldsIntern.z_093_wzzahlungsdatum_nullable = 0
        SCast = pvFields.PaymentDate.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 12345 puts 5C into byte 3, and the pair loop writes 34 and 12 into bytes 2 and
        ' 1. I64 ends at -1, and byte 0 is cleared, which gives 00 12 34 5C.
        p2 = 2
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.ZahlungBytes(3) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.ZahlungBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.ZahlungBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.ZahlungBytes(I64) = 0
        Next

        pvFieldsIntern.z_098_wznetto_nullable = 0
        ' Amounts are formatted with three decimals. The separator drops out in the strip loop, so
        ' the value is stored as a whole number of thousandths. For example, 12345.678 gives the
        ' digits 12345678 and the bytes 00 01 23 45 67 8C. Eleven digits are kept, so amounts must
        ' lie within -99999999.999 to 99999999.999.
        SCast = pvFields.NetAmount.ToString("F3")
        ' A negative amount keeps its sign in the last nibble: -0.5 gives the digits 0500 and the
        ' bytes 00 00 00 00 50 0D.
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example with 12345678: 8C goes into byte 5 and the pair loop writes 67, 45 and 23 into
        ' bytes 4, 3 and 2. It stops with I64 at 0, so the branch writes 01 into byte 1, and byte
        ' 0 is cleared.
        p2 = 4
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.NettoBytes(5) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.NettoBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.NettoBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.NettoBytes(I64) = 0
        Next

        pvFieldsIntern.z_105_wzsteuer_nullable = 0
        ' Same three-decimal layout as NetAmount.
        SCast = pvFields.TaxAmount.ToString("F3")
        ' Example: 1.9 is formatted as 1.900 and stripped to 1900. It is positive, so P1 is 12.
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' For 1900, byte 5 gets 0C and the pair loop writes 90 into byte 4. The loop stops with
        ' I64 at 0, so the branch writes 01 into byte 3, and bytes 2 to 0 are cleared, which gives
        ' 00 00 00 01 90 0C.
        p2 = 4
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.SteuerBytes(5) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.SteuerBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.SteuerBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.SteuerBytes(I64) = 0
        Next

        pvFieldsIntern.z_112_wzbrutto_nullable = 0
        ' Same three-decimal layout as NetAmount.
        SCast = pvFields.GrossAmount.ToString("F3")
        ' Example: -12.345 is formatted as -12.345, stripped to 12345, and takes P1 13 from the
        ' minus sign.
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' For 12345, byte 5 gets 5D and the pair loop writes 34 and 12 into bytes 4 and 3. It ends
        ' with I64 at -1, and bytes 2 to 0 are cleared, which gives 00 00 00 12 34 5D.
        p2 = 4
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.BruttoBytes(5) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.BruttoBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.BruttoBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.BruttoBytes(I64) = 0
        Next

        pvFieldsIntern.z_119_wzbezahlt_nullable = 0
        ' One-byte field. Only one digit and the sign fit, so the value must lie between -9 and 9.
        SCast = pvFields.PaidAmount.ToString("F0")
        ' Examples: 5 is stored as 5C, and -3 takes P1 13 and is stored as 3D.
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' There is no byte in front of the sign byte. p2 therefore starts at -1, byte 0 holds the
        ' only digit, and the clearing loop below does nothing.
        p2 = -1
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.BezahltBytes(0) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.BezahltBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.BezahltBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.BezahltBytes(I64) = 0
        Next

        pvFieldsIntern.z_121_wzkassendatum_nullable = 0
        ' Same seven-digit layout as DocumentDate.
        SCast = pvFields.fldwzkassendatum.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 120 puts 0C into byte 3, and the pair loop writes 12 into byte 2. I64 ends at
        ' -1, and bytes 1 and 0 are cleared, which gives 00 00 12 0C.
        p2 = 2
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.KassendatumBytes(3) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.KassendatumBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.KassendatumBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.KassendatumBytes(I64) = 0
        Next

        pvFieldsIntern.z_126_wzlaumbuvonbetr_nullable = 0
        ' Same three-digit layout: -999 to 999.
        SCast = pvFields.fldwzlaumbuvonbetr.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 0 gives 00 0C, as traced for DocumentNumber2.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.LaumbuvonBytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.LaumbuvonBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.LaumbuvonBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.LaumbuvonBytes(I64) = 0
        Next

        pvFieldsIntern.z_129_wzlaumbuaufbetr_nullable = 0
        ' Same three-digit layout: -999 to 999.
        SCast = pvFields.TransferToAmount.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: -999 puts 9D into byte 1 and 99 into byte 0, which fills the field: 99 9D.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.LaumbuaufBytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.LaumbuaufBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.LaumbuaufBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.LaumbuaufBytes(I64) = 0
        Next

        pvFieldsIntern.z_132_wzlanrx_nullable = 0
        ' Two characters, padded with spaces like the other text fields.
        pvFieldsIntern.LanrxChars = pvFields.LanRef.PadRight(2).ToCharArray

        pvFieldsIntern.z_135_wzwsnr_nullable = 0
        ' Same three-digit layout: -999 to 999.
        SCast = pvFields.WsNumber.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: 15 puts 5C into byte 1. The pair loop does not run and leaves I64 at 0, so the
        ' branch writes 01 into byte 0, which gives 01 5C.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.WsnrBytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.WsnrBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.WsnrBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.WsnrBytes(I64) = 0
        Next

        pvFieldsIntern.z_138_wzumgebuchtaufbetr_nullable = 0
        ' Same three-digit layout: -999 to 999.
        SCast = pvFields.RebookAmount.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Example: -5 puts 5D into byte 1, and byte 0 is cleared, which gives 00 5D.
        p2 = 0
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.UmgebuchtBytes(1) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.UmgebuchtBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.UmgebuchtBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.UmgebuchtBytes(I64) = 0
        Next

        pvFieldsIntern.z_141_wzbereitsgedruckt_nullable = 0
        ' One-byte field like PaidAmount: -9 to 9.
        SCast = pvFields.fldwzbereitsgedruckt.ToString("F0")
        If SCast(0) = "-"c Then P1 = 13 Else P1 = 12
        p2 = SCast.Length - 1
        For I64 = p2 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(SCast(I64))) Then SCast = SCast.Remove(I64, 1)
        Next
        ' Examples: 1 gives 1C and 0 gives 0C.
        p2 = -1
        TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(SCast.Length - 1))
        pvFieldsIntern.GedrucktBytes(0) = CByte(P1 + (TQ * 16))
        For I64 = SCast.Length - 2 To 1 Step -2
            If p2 < 0 Then Exit For
            TChar = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64))
            TQ = lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64 - 1))
            pvFieldsIntern.GedrucktBytes(p2) = CByte(TChar + (TQ * 16))
            p2 -= 1
        Next
        If I64 >= 0 AndAlso p2 >= 0 Then
            pvFieldsIntern.GedrucktBytes(p2) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(SCast(I64)))
            p2 -= 1
        End If
        For I64 = p2 To 0 Step -1
            pvFieldsIntern.GedrucktBytes(I64) = 0
        Next

        pvFieldsIntern.z_143_wzguid_nullable = 0
        ' A GUID in its 36-character hyphenated text form fills the field exactly. A shorter value
        ' is padded with spaces.
        pvFieldsIntern.GuidChars = pvFields.Guid.PadRight(36).ToCharArray
        ' Copies the whole structure into the unmanaged buffer. All members are inline arrays or
        ' bytes, so the 180 bytes at pPtr2 form a complete record image.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    'Public SubClasses ****************************************

    Public Class KeysStruct

        ''' <summary>
        ''' Both segment objects exist from construction, so a caller can set their properties
        ''' before the first keyed call.
        ''' </summary>
        Private idx01_key1_priv As New Key1Segments
        Private idx00_key0_priv As New Key0Segments

        Public Property idx01_key1() As Key1Segments
            Get
                Return idx01_key1_priv
            End Get
            Set(ByVal value As Key1Segments)
                idx01_key1_priv = value
            End Set
        End Property

        Public Property idx00_key0() As Key0Segments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As Key0Segments)
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Mirrors the first four record fields in segment order: DocumentNumber, DocumentDate,
        ''' wzart and VoucherNumber.
        ''' </summary>
        Public Class Key0Segments

            ''' <summary>
            ''' Segment values start at 0 or String.Empty until they are set.
            ''' </summary>
            Private sgm00_wzbenr_priv As Decimal = Convert.ToDecimal(0)

            Public Property DocumentNumber() As Decimal
                Get
                    Return sgm00_wzbenr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_wzbenr_priv = value
                End Set
            End Property

            Private sgm01_wzdatum_priv As Decimal = Convert.ToDecimal(0)

            Public Property DocumentDate() As Decimal
                Get
                    Return sgm01_wzdatum_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_wzdatum_priv = value
                End Set
            End Property

            Private sgm02_wzart_priv As String = String.Empty

            Public Property sgm02_wzart() As String
                Get
                    Return sgm02_wzart_priv
                End Get
                Set(ByVal value As String)
                    sgm02_wzart_priv = value
                End Set
            End Property

            Private sgm03_wzbelegnr_priv As Decimal = Convert.ToDecimal(0)

            Public Property VoucherNumber() As Decimal
                Get
                    Return sgm03_wzbelegnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm03_wzbelegnr_priv = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Mirrors the three fields that follow: DocumentNumber2, LineNumber and DocumentDate2.
        ''' </summary>
        Public Class Key1Segments

            ''' <summary>
            ''' Starts at 0, like the Key0 segments.
            ''' </summary>
            Private sgm00_wzbenr1_priv As Decimal = Convert.ToDecimal(0)

            Public Property DocumentNumber2() As Decimal
                Get
                    Return sgm00_wzbenr1_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_wzbenr1_priv = value
                End Set
            End Property

            Private sgm01_wzlinr_priv As Decimal = Convert.ToDecimal(0)

            Public Property LineNumber() As Decimal
                Get
                    Return sgm01_wzlinr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_wzlinr_priv = value
                End Set
            End Property

            Private sgm02_wzdatum1_priv As Decimal = Convert.ToDecimal(0)

            Public Property DocumentDate2() As Decimal
                Get
                    Return sgm02_wzdatum1_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm02_wzdatum1_priv = value
                End Set
            End Property
        End Class

    End Class

    ''' <summary>
    ''' Managed copy of one record. Each setter stores the value and raises PropertyChanged only
    ''' when it differs. Decimals compare by value, so 1.0 and 1.00 count as equal and raise
    ''' nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Every numeric field starts at 0 and every text field at String.Empty. A new record can
        ''' therefore go through StructtoDB, which calls PadRight on each text field, before
        ''' anything has been read.
        ''' </summary>
        Private fldwzbenr_priv As Decimal = Convert.ToDecimal(0)

        Public Property DocumentNumber() As Decimal
            Get
                Return fldwzbenr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbenr_priv <> value) Then
                    fldwzbenr_priv = value
                    OnPropertyChanged("DocumentNumber")
                End If
            End Set
        End Property

        Private fldwzdatum_priv As Decimal = Convert.ToDecimal(0)

        Public Property DocumentDate() As Decimal
            Get
                Return fldwzdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzdatum_priv <> value) Then
                    fldwzdatum_priv = value
                    OnPropertyChanged("DocumentDate")
                End If
            End Set
        End Property

        Private fldwzart_priv As String = String.Empty

        Public Property fldwzart() As String
            Get
                Return fldwzart_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to an empty string. Assigning
                ' Nothing over an empty value therefore changes nothing and raises no event.
                ' Option Compare Binary makes the comparison case-sensitive.
                If (fldwzart_priv <> value) Then
                    fldwzart_priv = value
                    OnPropertyChanged("fldwzart")
                End If
            End Set
        End Property

        Private fldwzbelegnr_priv As Decimal = Convert.ToDecimal(0)

        Public Property VoucherNumber() As Decimal
            Get
                Return fldwzbelegnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbelegnr_priv <> value) Then
                    fldwzbelegnr_priv = value
                    OnPropertyChanged("VoucherNumber")
                End If
            End Set
        End Property

        Private fldwzbenr1_priv As Decimal = Convert.ToDecimal(0)

        Public Property DocumentNumber2() As Decimal
            Get
                Return fldwzbenr1_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbenr1_priv <> value) Then
                    fldwzbenr1_priv = value
                    OnPropertyChanged("DocumentNumber2")
                End If
            End Set
        End Property

        Private fldwzlinr_priv As Decimal = Convert.ToDecimal(0)

        Public Property LineNumber() As Decimal
            Get
                Return fldwzlinr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzlinr_priv <> value) Then
                    fldwzlinr_priv = value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property

        Private fldwzdatum1_priv As Decimal = Convert.ToDecimal(0)

        Public Property DocumentDate2() As Decimal
            Get
                Return fldwzdatum1_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzdatum1_priv <> value) Then
                    fldwzdatum1_priv = value
                    OnPropertyChanged("DocumentDate2")
                End If
            End Set
        End Property

        Private fldwzliname_priv As String = String.Empty

        Public Property fldwzliname() As String
            Get
                Return fldwzliname_priv
            End Get
            Set(ByVal value As String)
                If (fldwzliname_priv <> value) Then
                    fldwzliname_priv = value
                    OnPropertyChanged("fldwzliname")
                End If
            End Set
        End Property

        Private fldwzrenr_priv As Decimal = Convert.ToDecimal(0)

        Public Property InvoiceNumber() As Decimal
            Get
                Return fldwzrenr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzrenr_priv <> value) Then
                    fldwzrenr_priv = value
                    OnPropertyChanged("InvoiceNumber")
                End If
            End Set
        End Property

        Private fldwztext_priv As String = String.Empty

        Public Property Text() As String
            Get
                Return fldwztext_priv
            End Get
            Set(ByVal value As String)
                If (fldwztext_priv <> value) Then
                    fldwztext_priv = value
                    OnPropertyChanged("Text")
                End If
            End Set
        End Property

        Private fldwzzart_priv As String = String.Empty

        Public Property fldwzzart() As String
            Get
                Return fldwzzart_priv
            End Get
            Set(ByVal value As String)
                If (fldwzzart_priv <> value) Then
                    fldwzzart_priv = value
                    OnPropertyChanged("fldwzzart")
                End If
            End Set
        End Property

        Private fldwzfaelligkeitsdatum_priv As Decimal = Convert.ToDecimal(0)

        Public Property DueDate() As Decimal
            Get
                Return fldwzfaelligkeitsdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzfaelligkeitsdatum_priv <> value) Then
                    fldwzfaelligkeitsdatum_priv = value
                    OnPropertyChanged("DueDate")
                End If
            End Set
        End Property

        Private fldwzzahlungsdatum_priv As Decimal = Convert.ToDecimal(0)

        Public Property PaymentDate() As Decimal
            Get
                Return fldwzzahlungsdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzzahlungsdatum_priv <> value) Then
                    fldwzzahlungsdatum_priv = value
                    OnPropertyChanged("PaymentDate")
                End If
            End Set
        End Property

        Private fldwznetto_priv As Decimal = Convert.ToDecimal(0)

        Public Property NetAmount() As Decimal
            Get
                Return fldwznetto_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwznetto_priv <> value) Then
                    fldwznetto_priv = value
                    OnPropertyChanged("NetAmount")
                End If
            End Set
        End Property

        Private fldwzsteuer_priv As Decimal = Convert.ToDecimal(0)

        Public Property TaxAmount() As Decimal
            Get
                Return fldwzsteuer_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzsteuer_priv <> value) Then
                    fldwzsteuer_priv = value
                    OnPropertyChanged("TaxAmount")
                End If
            End Set
        End Property

        Private fldwzbrutto_priv As Decimal = Convert.ToDecimal(0)

        Public Property GrossAmount() As Decimal
            Get
                Return fldwzbrutto_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbrutto_priv <> value) Then
                    fldwzbrutto_priv = value
                    OnPropertyChanged("GrossAmount")
                End If
            End Set
        End Property

        Private fldwzbezahlt_priv As Decimal = Convert.ToDecimal(0)

        Public Property PaidAmount() As Decimal
            Get
                Return fldwzbezahlt_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbezahlt_priv <> value) Then
                    fldwzbezahlt_priv = value
                    OnPropertyChanged("PaidAmount")
                End If
            End Set
        End Property

        Private fldwzkassendatum_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldwzkassendatum() As Decimal
            Get
                Return fldwzkassendatum_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzkassendatum_priv <> value) Then
                    fldwzkassendatum_priv = value
                    OnPropertyChanged("fldwzkassendatum")
                End If
            End Set
        End Property

        Private fldwzlaumbuvonbetr_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldwzlaumbuvonbetr() As Decimal
            Get
                Return fldwzlaumbuvonbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzlaumbuvonbetr_priv <> value) Then
                    fldwzlaumbuvonbetr_priv = value
                    OnPropertyChanged("fldwzlaumbuvonbetr")
                End If
            End Set
        End Property

        Private fldwzlaumbuaufbetr_priv As Decimal = Convert.ToDecimal(0)

        Public Property TransferToAmount() As Decimal
            Get
                Return fldwzlaumbuaufbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzlaumbuaufbetr_priv <> value) Then
                    fldwzlaumbuaufbetr_priv = value
                    OnPropertyChanged("TransferToAmount")
                End If
            End Set
        End Property

        Private fldwzlanrx_priv As String = String.Empty

        Public Property LanRef() As String
            Get
                Return fldwzlanrx_priv
            End Get
            Set(ByVal value As String)
                If (fldwzlanrx_priv <> value) Then
                    fldwzlanrx_priv = value
                    OnPropertyChanged("LanRef")
                End If
            End Set
        End Property

        Private fldwzwsnr_priv As Decimal = Convert.ToDecimal(0)

        Public Property WsNumber() As Decimal
            Get
                Return fldwzwsnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzwsnr_priv <> value) Then
                    fldwzwsnr_priv = value
                    OnPropertyChanged("WsNumber")
                End If
            End Set
        End Property

        Private fldwzumgebuchtaufbetr_priv As Decimal = Convert.ToDecimal(0)

        Public Property RebookAmount() As Decimal
            Get
                Return fldwzumgebuchtaufbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzumgebuchtaufbetr_priv <> value) Then
                    fldwzumgebuchtaufbetr_priv = value
                    OnPropertyChanged("RebookAmount")
                End If
            End Set
        End Property

        Private fldwzbereitsgedruckt_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldwzbereitsgedruckt() As Decimal
            Get
                Return fldwzbereitsgedruckt_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldwzbereitsgedruckt_priv <> value) Then
                    fldwzbereitsgedruckt_priv = value
                    OnPropertyChanged("fldwzbereitsgedruckt")
                End If
            End Set
        End Property

        Private fldwzguid_priv As String = String.Empty

        Public Property Guid() As String
            Get
                Return fldwzguid_priv
            End Get
            Set(ByVal value As String)
                If (fldwzguid_priv <> value) Then
                    fldwzguid_priv = value
                    OnPropertyChanged("Guid")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers receive this FieldsClass instance as sender and the property name passed to
        ''' OnPropertyChanged. That name always equals the name of the property that changed, for
        ''' example "NetAmount".
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raised synchronously on the thread that set the property, including inside every read
        ''' call through DBtoStruct.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' RaiseEvent does nothing when no handler is attached, so reads and writes work
            ' without any subscriber.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

    ''' <summary>
    ''' Passed as the key number of the open call.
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
    ''' Added to the operation code of a read: GetEqual (5) with Single_No_Wait_Record_Lock becomes
    ''' 205. NoRecordLock leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        ''' <summary>
        ''' Every bias is a multiple of 100, so adding it to an operation code below 100 keeps both
        ''' parts visible. For example, 105 is Get Equal with a single wait lock.
        ''' </summary>
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed as the key number of operation 27. OneRecordFromMultipleRecordLock needs the record's
    ''' 4-byte position in the data buffer; the other two values take none.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Key number for keyed calls. Insert, update and insert extended call KBtoVar only when the
    ''' key number is 0 or more, so NoCurrencyChange never reads the key buffer back.
    ''' </summary>
    Public Enum KeyName
        Key1 = 1
        Key0 = 0
        ''' <summary>
        ''' Passing -1 still sends -1 as the key number to the engine. Only the read-back through
        ''' KBtoVar is skipped.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    'Public Functions
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16

        Dim pDataPath As String
        Dim pData As Int16
        Dim pPtr1 As IntPtr
        Dim pOwner As IntPtr
        Dim pOwnlen As Int16

        ' The path is passed in the key buffer with a space appended. The byte written at pData -
        ' 2 then turns that space into the terminating zero. For a five-character path, six bytes
        ' are copied and byte 5 becomes 0.
        pDataPath = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32I)
        ' Example: c:\a.mkd has 8 characters, so pDataPath has 9 and pData is 10. Nine bytes are
        ' copied, and byte 8, the appended space, becomes the terminating zero.
        pData = CShort(System.Text.Encoding.Default.GetByteCount(pDataPath) + 1I)
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)

        ' An owner name made only of spaces counts as none: a null pointer and length 0 are
        ' passed. A non-blank owner is sent untrimmed and zero-terminated.
        If pvOwnerName.Trim.Length = 0 Then
            pOwnlen = 0I
            pOwner = IntPtr.Zero
        Else
            ' Example: an owner of abc gives pOwnlen 4. Three bytes are copied and byte 3 is set
            ' to 0, and the length passed to the engine counts that zero.
            pOwnlen = CShort(pvOwnerName.Length + 1I)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnlen)
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, pOwnlen - 1I)
            lybtrcom.Translate.Cmmn_WriteByte(pOwner, pOwnlen - 1I, 0I)
        End If

        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath), 0, pPtr1, pData - 1I)
        lybtrcom.Translate.Cmmn_WriteByte(pPtr1, pData - 2I, 0I)
        ' Operation 0 opens the file into pvPB. The open mode travels in the key-number parameter.
        btrOpen = lybtrcom.Func.BTRCALLID(0I, pvPB, pOwner, pOwnlen, pPtr1, 255I, CShort(Mode), ClientId)
        ' Frees only what was allocated: the owner buffer exists only when pOwnlen is positive.
        If pOwnlen > 0I Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16

        Dim pDataPath As String
        Dim pData As Int16
        Dim pPtr1 As IntPtr
        Dim pOwner As IntPtr
        Dim pOwnlen As Int16

        ' Same path and owner handling as the ClientId overload.
        pDataPath = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32I)
        pData = CShort(System.Text.Encoding.Default.GetByteCount(pDataPath) + 1I)
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)

        If pvOwnerName.Trim.Length = 0 Then
            pOwnlen = 0I
            pOwner = IntPtr.Zero
        Else
            pOwnlen = CShort(pvOwnerName.Length + 1I)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnlen)
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, pOwnlen - 1I)
            lybtrcom.Translate.Cmmn_WriteByte(pOwner, pOwnlen - 1I, 0I)
        End If

        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath), 0, pPtr1, pData - 1I)
        lybtrcom.Translate.Cmmn_WriteByte(pPtr1, pData - 2I, 0I)
        ' This call is the only difference from the ClientId overload: BTRCALL takes no ClientId
        ' argument.
        btrOpen = lybtrcom.Func.BTRCALL(0I, pvPB, pOwner, pOwnlen, pPtr1, 255I, CShort(Mode))
        If pOwnlen > 0I Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    ''' <summary>
    ''' Most operations come as a pair of overloads. The one that takes ClientId passes it to
    ''' BTRCALLID as the last argument, and the other calls BTRCALL without it. Apart from that, the
    ''' two bodies match.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        ' Operation 1 releases the file held in pvPB. The file must be opened again before any
        ' further call.
        btrClose = lybtrcom.Func.BTRCALLID(1I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I, ClientId)
    End Function

    Public Overridable Function btrClose() As Int16
        btrClose = lybtrcom.Func.BTRCALL(1I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I)
    End Function

    ''' <summary>
    ''' Writes Fields as a new record. On status 0 with a key number of 0 or more, KBtoVar reads
    ''' back the key buffer the engine returned for that index.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        ' The data length is always the full 180-byte record image that StructtoDB builds.
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr


        ' Both buffers are allocated before the Try. The Finally frees them whether StructtoDB
        ' throws, for example on a text field that holds Nothing, or the engine returns an error.
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            ' Operation 2 inserts the image StructtoDB builds from Fields. On success the key buffer
            ' is read back for Key_nr.
            StructtoDB(pPtr1)
            btrInsert = lybtrcom.Func.BTRCALLID(2I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr


        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr1)
            btrInsert = lybtrcom.Func.BTRCALL(2I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the current record from Fields. As in btrInsert, KBtoVar runs only on status 0 with
    ''' a key number of 0 or more.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            ' Operation 3 rewrites the record at the current position, so a read, step or insert must
            ' have set that position first.
            StructtoDB(pPtr1)
            btrUpdate = lybtrcom.Func.BTRCALLID(3I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pPtr1)
            btrUpdate = lybtrcom.Func.BTRCALL(3I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        End Try

    End Function

    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        ' Operation 4 deletes the record at the current position. No buffers are passed.
        btrDelete = lybtrcom.Func.BTRCALLID(4I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I, ClientId)
    End Function

    Public Overridable Function btrDelete() As Int16
        btrDelete = lybtrcom.Func.BTRCALL(4I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I)
    End Function

    ''' <summary>
    ''' The shorter overloads of each read that takes a lock bias pass NoRecordLock, so the
    ''' operation code stays at its base value.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' VartoKB fills the key buffer for the search. On any non-zero status neither Fields nor
        ' Keys is touched, so both still describe the previous record.
        VartoKB(pPtr2, CShort(Key_nr))
        ' CShort(Key_nr) sends the enum's value as the key number: 0 for Key0, 1 for Key1 and -1
        ' for NoCurrencyChange.
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 5I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            ' DBtoStruct runs before KBtoVar, so PropertyChanged handlers raised during the unpack
            ' run before the returned key buffer has been read back.
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        ' The status is returned as it is, and no status is turned into an exception here, so
        ' callers must test for 0 themselves.
        btrGetEqual = tRet

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 5I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetEqual = tRet

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The engine expects the key buffer for Get Next to hold what the previous call returned.
        ' Here a fresh buffer is filled by VartoKB on every call, so between the calls of one
        ' scan, what VartoKB writes must match what KBtoVar read back.
        VartoKB(pPtr2, CShort(Key_nr))
        ' Operation 6 plus the lock bias. For example, Get Next with Multiple_Wait_Record_Lock is
        ' sent as 306.
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetNext = tRet

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetNext = tRet

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' This variant keeps the key buffer across calls. Pass IntPtr.Zero the first time: a 255-byte
    ''' buffer is allocated, filled by VartoKB and handed back through KeyBuffer. Pass it back
    ''' unchanged on later calls, so the engine sees the key it returned last time. This method
    ''' never frees the buffer; the caller frees it with Marshal.FreeHGlobal. Keys is not updated
    ''' here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pPtr1 As IntPtr
        Dim pData As Int16
        Dim tRet As Int16

        pData = 180I
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        ' The first call allocates and fills KeyBuffer before the engine is called. Even a failed
        ' first call therefore hands back a live buffer that the caller must free.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        Else
            ' Later calls pass the buffer unchanged, so it still holds what the engine wrote into
            ' it on the previous call.
            tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetNext = tRet

    End Function

    ''' <summary>
    ''' Same buffer rules as the variant with ClientId: zero on the first call, the returned pointer
    ''' afterwards, freed by the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pPtr1 As IntPtr
        Dim pData As Int16
        Dim tRet As Int16

        pData = 180I
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr))
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        Else
            tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr))
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetNext = tRet

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7, with the same buffer handling as the matching btrGetNext overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetPrevious = tRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetPrevious = tRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same key-buffer ownership as btrGetNext with KeyBuffer: allocated on a zero pointer, reused
    ''' after that, freed by the caller. Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pPtr1 As IntPtr
        Dim pData As Int16
        Dim tRet As Int16

        pData = 180I
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        ' The same first-call rule as in btrGetNext applies: after this call the buffer exists
        ' whatever the status.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        Else
            tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetPrevious = tRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pPtr1 As IntPtr
        Dim pData As Int16
        Dim tRet As Int16

        pData = 180I
        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr))
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        Else
            tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7I), pvPB, pPtr1, pData, KeyBuffer, pbKBL, CShort(Key_nr))
            If tRet = 0I Then DBtoStruct(pPtr1, pData)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetPrevious = tRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 finds the first record whose key is greater than the key VartoKB writes. On
    ''' status 0, Fields and the key read-back move to that record.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 8I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetGreater = tRet

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 8I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetGreater = tRet

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 works like btrGetGreater but also accepts an equal key. When there is no exact
    ''' match, it finds the next higher key.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 9I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetGreaterThanOrEqual = tRet

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 9I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetGreaterThanOrEqual = tRet

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 finds the last record whose key is lower than the key VartoKB writes.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 10I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLessThan = tRet

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 10I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLessThan = tRet

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 finds an equal key if one exists, and otherwise the next lower one.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 11I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLessThanOrEqual = tRet

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 11I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLessThanOrEqual = tRet

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Get First (12) and Get Last (13) take no key input, so VartoKB is not called. The key
        ' buffer only receives the key of the record found.
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 12I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetFirst = tRet

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 12I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetFirst = tRet

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 finds the record with the highest value of the chosen key. Like Get First, it
    ''' takes no key input.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        tRet = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 13I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLast = tRet

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        tRet = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 13I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then
            DBtoStruct(pPtr1, pData)
            KBtoVar(pPtr2, CShort(Key_nr))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetLast = tRet

    End Function

    Public Overridable Function btrGetStat() As Int16

        Dim tRet As Int16
        ' The reply is read from the first 10 bytes of the 180-byte data buffer, and nothing after
        ' them is kept.
        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Operation 15. The reply starts with the record length (2 bytes), page size (2), number
        ' of indexes (1), file version (1) and record count (4), and only these values are kept.
        ' Each is read only on status 0, so a failed call leaves pvStatInfo as it was.
        tRet = lybtrcom.Func.BTRCALL(15I, pvPB, pPtr1, pData, pPtr2, pbKBL, -1S)
        ' Each of the five fields is assigned under its own status test. On status 0 all five
        ' change together, and on any other status none of them changes.
        If tRet = 0I Then pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0I)
        If tRet = 0I Then pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 2I)
        If tRet = 0I Then pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pPtr1, 4I)
        If tRet = 0I Then pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pPtr1, 5I)
        If tRet = 0I Then pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pPtr1, 6I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrGetStat = tRet

    End Function

    ''' <summary>
    ''' Example: d:\data is 7 bytes, so an 8-byte buffer is allocated, 7 bytes are copied and byte 7
    ''' is set to 0.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16

        Dim pRet As Int16
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        ' Operation 17 takes the zero-terminated directory in the key buffer and no position
        ' block.
        pRet = lybtrcom.Func.BTRCALLID(17I, Nothing, IntPtr.Zero, 0I, pDir, 0I, 0I, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrSetDirectory = pRet

    End Function

    Public Overridable Function btrSetDirectory() As Int16

        Dim pRet As Int16
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(pDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        pRet = lybtrcom.Func.BTRCALL(17I, Nothing, IntPtr.Zero, 0I, pDir, 0I, 0I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrSetDirectory = pRet

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16

        Dim pRet As Int16
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Operation 18 takes the drive number in the key-number slot and returns the directory
        ' zero-terminated in the 255-byte key buffer. pvDirectory changes only on success.
        pRet = lybtrcom.Func.BTRCALLID(18I, Nothing, IntPtr.Zero, 0I, pDir, pbKBL, Disk_Drive_nr, ClientId)
        ' PtrToStringAnsi reads up to the first zero byte, so only the directory text reaches
        ' Directory, not the rest of the buffer.
        If pRet = 0I Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pDir)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrGetDirectory = pRet

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16

        Dim pRet As Int16
        Dim pDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        pRet = lybtrcom.Func.BTRCALL(18I, Nothing, IntPtr.Zero, 0I, pDir, pbKBL, Disk_Drive_nr)
        If pRet = 0I Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pDir)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDir)
        btrGetDirectory = pRet

    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        ' Operation 22 writes the current record's 4-byte position to Position. Position must
        ' point at no fewer than 4 writable bytes owned by the caller.
        btrGetPosition = lybtrcom.Func.BTRCALLID(22I, pvPB, Position, 4I, IntPtr.Zero, 0I, 0I, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = lybtrcom.Func.BTRCALL(22I, pvPB, Position, 4I, IntPtr.Zero, 0I, 0I)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        Dim pPtr2 As IntPtr
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The position is copied into the first four bytes of the data buffer, where operation 23
        ' expects it. The engine then overwrites the buffer with the record. Position must point
        ' at a 4-byte value like the one btrGetPosition fills.
        lybtrcom.Translate.Cmmn_WriteInt32(pPtr1, 0I, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0I))
        btrGetDirectRecord = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 23I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        ' Only the record is unpacked. Key_nr and a key buffer are passed, but KBtoVar is not
        ' called, so the key read-back does not happen.
        If btrGetDirectRecord = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        Dim pPtr2 As IntPtr
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pPtr1, 0I, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0I))
        btrGetDirectRecord = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 23I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If btrGetDirectRecord = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        ' Step operations (24 next, 33 first, 34 last, 35 previous) go by physical order, use no
        ' key and leave Keys untouched.
        btrStepNext = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 24I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I, ClientId)
        ' The record is unpacked only on status 0. At the end of the file, or on any error, Fields
        ' keeps the last record.
        If btrStepNext = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepNext = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 24I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I)
        If btrStepNext = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16

        Dim pLen As Int16
        Dim pPtr1 As New IntPtr

        ' A 4-byte data buffer is sent only when a position is given, as needed to release one
        ' record of a multiple lock. Otherwise the data length is zero.
        If Position = pPtr1 OrElse Position = IntPtr.Zero Then pLen = 0I Else pLen = 4I
        ' The unlock kind travels in the key-number slot, for example -2 for
        ' AllMultipleRecordLocks.
        btrUnlock = lybtrcom.Func.BTRCALLID(27I, pvPB, Position, pLen, IntPtr.Zero, 0I, CShort(UnlockKey), ClientId)

    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16

        Dim pLen As Int16
        Dim pPtr1 As New IntPtr

        If Position = pPtr1 OrElse Position = IntPtr.Zero Then pLen = 0I Else pLen = 4I
        btrUnlock = lybtrcom.Func.BTRCALL(27I, pvPB, Position, pLen, IntPtr.Zero, 0I, CShort(UnlockKey))

    End Function

    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        ' Operation 30 removes the owner name from the file.
        btrClearOwner = lybtrcom.Func.BTRCALLID(30I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = lybtrcom.Func.BTRCALL(30I, pvPB, IntPtr.Zero, 0I, IntPtr.Zero, 0I, 0I)
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepFirst = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 33I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I, ClientId)
        If btrStepFirst = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepFirst = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 33I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I)
        If btrStepFirst = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepLast = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 34I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I, ClientId)
        If btrStepLast = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepLast = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 34I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I)
        If btrStepLast = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepPrevious = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 35I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I, ClientId)
        If btrStepPrevious = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        btrStepPrevious = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 35I), pvPB, pPtr1, pData, IntPtr.Zero, 0I, 0I)
        If btrStepPrevious = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

        ' The buffer holds a 2-byte record count, then each record preceded by a 2-byte length:
        ' 182 bytes per record plus 2. Ten records need 1822 bytes. CShort caps one call at 180
        ' records (32762 bytes). 181 records would need 32944 bytes, and CShort throws an
        ' OverflowException. pvFieldsExtr must be set beforehand; if it is Nothing, this line
        ' throws before anything is allocated.
        Dim pData As Int16 = CShort(182I * pvFieldsExtr.Length + 2I)
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' VartoDB_ext fills the buffer from pvFieldsExtr before the call. pData was computed from
        ' the same array, so the buffer has room for every record in it.
        VartoDB_ext(pPtr1)
        btrInsertExtended = lybtrcom.Func.BTRCALLID(40I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        ' As in btrInsert, the key buffer is read back only on status 0 with a key number of 0 or
        ' more.
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        ' The first two bytes are read back whatever the status. On return they hold the count of
        ' records inserted, which a failed call can also leave behind.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16

        ' Same sizing as above: at most 180 records per call.
        Dim pData As Int16 = CShort(182I * pvFieldsExtr.Length + 2I)
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPtr1)
        btrInsertExtended = lybtrcom.Func.BTRCALL(40I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0I Then KBtoVar(pPtr2, CShort(Key_nr))
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        Dim pPtr2 As IntPtr
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The percentage goes into the first two bytes of the data buffer, which operation 44 then
        ' overwrites with the record found.
        lybtrcom.Translate.Cmmn_WriteInt16(pPtr1, 0I, Percentage)
        btrGetByPercentage = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 44I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        ' Only Fields is refreshed here, because KBtoVar is not called, as in btrGetDirectRecord.
        If btrGetByPercentage = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16

        Dim pData As Int16 = 180I
        Dim pPtr1 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        Dim pPtr2 As IntPtr
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pPtr1, 0I, Percentage)
        btrGetByPercentage = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 44I), pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If btrGetByPercentage = 0I Then DBtoStruct(pPtr1, pData)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16

        Dim tRet As Int16
        ' Four bytes are enough because the reply is a 2-byte percentage and no record comes back.
        Dim pData As Int16 = 4I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Operation 45 uses the key built by VartoKB and returns the position as a percentage in
        ' the first two bytes of the 4-byte data buffer. Percentage changes only on status 0.
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALLID(45I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr), ClientId)
        If tRet = 0I Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrFindPercentage = tRet

    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16

        Dim tRet As Int16
        Dim pData As Int16 = 4I
        Dim pPtr1 As IntPtr
        Dim pPtr2 As IntPtr

        pPtr1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pData)
        pPtr2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, CShort(Key_nr))
        tRet = lybtrcom.Func.BTRCALL(45I, pvPB, pPtr1, pData, pPtr2, pbKBL, CShort(Key_nr))
        If tRet = 0I Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pPtr1, 0I)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)
        btrFindPercentage = tRet

    End Function

End Class
