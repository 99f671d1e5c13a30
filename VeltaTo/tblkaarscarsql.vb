' Wraps one record file reached through the Btrieve API. Each public btr method allocates
' unmanaged data and key buffers, calls BTRCALL or BTRCALLID with an operation code and the shared
' 128-byte position block pvPB, decodes the result, and then frees the buffers. Records travel as
' the 230-byte image described by FieldsClass_priv: StructtoDB packs the public FieldsClass values
' into it before inserts and updates, and DBtoStruct unpacks it after each successful read. The
' two leading numeric fields are packed decimal, and KBtoVar copies them from a returned key
' buffer into Keys. btrOpen must succeed first, because every file-level call reuses pvPB, and
' positional calls continue from whichever record the previous call made current.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class tblkaarscarsql
    ''' <summary>
    ''' Position block passed to the engine on every file-level call. btrOpen fills it, and later
    ''' operations rely on it unchanged, so one instance tracks one open file for as long as that
    ''' file stays open.
    ''' </summary>
    Dim pvPB(127) As Byte                                                'Positie Block
    ''' <summary>
    ''' Size of every key buffer allocated here and the key length sent with it. btrGetDirectory
    ''' also receives its path into a buffer of this size.
    ''' </summary>
    Dim pbKBL As Short = 255                                             'Kleinste KeyBuffer Lengte
    Dim pvPtr, pvPtr2 As IntPtr
    Dim pvStBld As New StringBuilder                                     'LayIn
    Dim pvGC As GCHandle
    Dim pvaBt(100) As Byte                                               'Byte Array
    Dim pva16(0) As UInt16                                               'Integer Array
    Dim pva32(0) As UInt32                                               'Long Array
    Dim pva64(0) As UInt64                                               'Currency Array
    Dim pvaSng(0) As Single                                              'Single Array
    Dim pvaDbl(0) As Double                                              'Double Array
    ''' <summary>
    ''' Full path that btrOpen sends. The DataPath constructors keep only its file-name part and
    ''' join it to the folder they are given; the DataPath property can replace the whole path
    ''' before opening.
    ''' </summary>
    Dim pvDataPath As String = "k:\testkassemike\psql\kaarscarsql.mkd"  'Pad + Naam v/d data
    ''' <summary>
    ''' btrSetDirectory sends pvDirectory, and a successful btrGetDirectory refreshes it. btrOpen
    ''' sends pvOwnerName only when it holds more than whitespace.
    ''' </summary>
    Dim pvDirectory As String = String.Empty, pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Receives the decoded key-0 segments after successful key-returning calls. KeysStruct is a
    ''' class, so the Keys getter hands out the same object that KBtoVar writes into.
    ''' </summary>
    Dim pvKeys As New KeysStruct
    ''' <summary>
    ''' When set, DBtoStruct trims the string fields it reads. Writing is unaffected, because
    ''' StructtoDB pads every string to full width again.
    ''' </summary>
    Dim pvTrimStrings As Boolean '%%%%TrimStrings
    Dim pvFields As FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its length sizes that call's buffer, so it must be assigned
    ''' before an extended insert.
    ''' </summary>
    Dim pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte image of one record, shared by StructtoDB on the write side and DBtoStruct on the read
    ''' side. Every read replaces it completely.
    ''' </summary>
    Dim pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Set by btrInsertExtended from the first two bytes of its buffer after the call.
    ''' </summary>
    Dim pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled from the stat buffer by a successful btrGetStat. Otherwise it keeps its previous
    ''' values.
    ''' </summary>
    Dim pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Keeps the built-in default path and leaves trimming off.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        '%%%%TrimStrings
        pvTrimStrings = False
        pvFields = New FieldsClass()
        ' Sizes the two packed-number arrays. Structure arrays start as Nothing, so without this
        ' StructtoDB would throw on TransNrBytes(1) if an insert came before any read.
        pvFieldsIntern.initi()
    End Sub

    '%%%%TrimStrings
    Public Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvTrimStrings = False
        pvFields = New FieldsClass()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        MyBase.New()
        pvTrimStrings = False
        pvFields = New FieldsClass()
        ' Only the file-name part of the default path survives. Path.Combine adds a separator when
        ' the folder lacks one, and an empty folder argument leaves just the file name.
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    '%%%%TrimStrings
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        '%%%%TrimStrings
        pvTrimStrings = False
        pvFields = New FieldsClass()
        ' Same folder substitution as the single-argument DataPath constructor; afterwards the
        ' trimming flag from the argument replaces the default.
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        '%%%%TrimStrings
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

#Region "Public vars "
    ''' <summary>
    ''' Each of these properties forwards to the current pvFields object. It therefore reads the
    ''' last record DBtoStruct decoded and sets what StructtoDB writes next. Change notifications
    ''' come from FieldsClass, not from this class. This value packs into two bytes, which holds at
    ''' most three digits plus a sign.
    ''' </summary>
    Public Property fldarscartransnr As System.Decimal
        Get
            Return pvFields.fldarscartransnr
        End Get
        Set(ByVal value As System.Decimal)
            pvFields.fldarscartransnr = value
        End Set
    End Property

    ''' <summary>
    ''' Packed into the three CarNrBytes, which hold at most five digits plus a sign. Extra leading
    ''' digits are dropped on write.
    ''' </summary>
    Public Property fldarscarnr As System.Decimal
        Get
            Return pvFields.fldarscarnr
        End Get
        Set(ByVal value As System.Decimal)
            pvFields.fldarscarnr = value
        End Set
    End Property

    ''' <summary>
    ''' Written as exactly 20 characters, padded with spaces. A longer value does not fit the fixed
    ''' field.
    ''' </summary>
    Public Property fldarscarbez As String
        Get
            Return pvFields.fldarscarbez
        End Get
        Set(ByVal value As String)
            pvFields.fldarscarbez = value
        End Set
    End Property

    ''' <summary>
    ''' Written as exactly 50 characters, padded with spaces.
    ''' </summary>
    Public Property fldarscarerlaubtewsnr As String
        Get
            Return pvFields.fldarscarerlaubtewsnr
        End Get
        Set(ByVal value As String)
            pvFields.fldarscarerlaubtewsnr = value
        End Set
    End Property

    ''' <summary>
    ''' Written as exactly 50 characters, padded with spaces.
    ''' </summary>
    Public Property fldarscarerlaubtetigr As String
        Get
            Return pvFields.fldarscarerlaubtetigr
        End Get
        Set(ByVal value As String)
            pvFields.fldarscarerlaubtetigr = value
        End Set
    End Property

    ''' <summary>
    ''' Written as exactly 101 characters, padded with spaces.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' A change takes effect only at the next btrOpen. A file that is already open stays tied to
    ''' pvPB.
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
    ''' btrOpen sends this as a zero-terminated owner name. A blank or whitespace-only value sends
    ''' none.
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
    ''' Input to btrSetDirectory and output of a successful btrGetDirectory.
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
    ''' Assigning another KeysStruct redirects where KBtoVar writes later keys.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    '%%%%TrimStrings
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object moves all later reads and writes to it. PropertyChanged handlers
    ''' attached to the old object stop seeing changes.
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
    ''' Each element becomes one record of the next btrInsertExtended.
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
    ''' Holds AmountInserted from the most recent btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Holds what the latest successful btrGetStat copied out.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Decodes key 0 from an engine-returned key buffer into pvKeys; any other key number leaves
    ''' pvKeys untouched. The buffer holds the arscartransnr segment as two packed-decimal bytes at
    ''' offsets 0-1 and the arscarnr segment as three at offsets 2-4. Each digit sits in a nibble,
    ''' most significant first, and the low nibble of each segment's last byte holds the sign.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        If pKey <> 0 Then
            Exit Sub
        End If
        Dim lPrtChar, lFromNextByte As Integer
        Dim lSB As New StringBuilder(3)

        ' The high nibble of offset 4 is the lowest digit. It is read first because the string is
        ' built by inserting at the front. Masking with F0 leaves a multiple of 16, so dividing by
        ' 16 gives the digit exactly.
        lPrtChar = (Cmmn_ReadByte(pPtr4, 4) And &HF0) / 16
        lSB.Insert(0, lPrtChar)
        ' Offsets 3 and then 2 supply their low nibble before their high one, so each insert lands
        ' ahead of the digits already placed. Example: bytes 12 34 5C at offsets 2-4 build 5, 45,
        ' 345, 2345 and finally 12345.
        For lByteErlee As Integer = 2 To 3
            lFromNextByte = ReadByte(pPtr4, 5 - lByteErlee)
            lPrtChar = lFromNextByte And &HF
            lSB.Insert(0, lPrtChar)
            lPrtChar = (lFromNextByte And &HF0) / 16
            lSB.Insert(0, lPrtChar)
        Next lByteErlee
        ' Decimal.Parse accepts the leading zeros that unused high nibbles produce, so 00123
        ' becomes 123.
        pvKeys.idx00_key0.sgm01_arscarnr = _
        Decimal.Parse(lSB.ToString)
        ' StructtoDB writes sign nibble 13 (hex D) for negatives and 12 (hex C) otherwise. Any
        ' nibble other than 13 is read as positive.
        lPrtChar = Cmmn_ReadByte(pPtr4, 4) And &HF
        If lPrtChar = 13 Then
            pvKeys.idx00_key0.sgm01_arscarnr = -pvKeys.idx00_key0.sgm01_arscarnr
        End If

        ' The same decoding applies to the two-byte segment. Offset 1 holds the last digit and the
        ' sign, and offset 0 holds the two leading digits.
        lSB = New StringBuilder(2)
        lPrtChar = (Cmmn_ReadByte(pPtr4, 1) And &HF0) / 16
        lSB.Insert(0, lPrtChar)
        ' The loop runs only once, for offset 0.
        For lByteErlee As Integer = 2 To 2
            lFromNextByte = ReadByte(pPtr4, 2 - lByteErlee)
            lPrtChar = lFromNextByte And &HF
            lSB.Insert(0, lPrtChar)
            lPrtChar = (lFromNextByte And &HF0) / 16
            lSB.Insert(0, lPrtChar)
        Next lByteErlee
        pvKeys.idx00_key0.sgm00_arscartransnr = _
        Decimal.Parse(lSB.ToString)
        lPrtChar = Cmmn_ReadByte(pPtr4, 1) And &HF
        If lPrtChar = 13 Then
            pvKeys.idx00_key0.sgm00_arscartransnr = -pvKeys.idx00_key0.sgm00_arscartransnr
        End If

    End Sub

    ''' <summary>
    ''' Copies the 230-byte image at pPtr1 into pvFieldsIntern and spreads it over pvFields. The two
    ''' numbers are unpacked with the nibble scheme KBtoVar uses, and the four fixed-width character
    ''' arrays become strings. Each assignment goes through a FieldsClass setter, so PropertyChanged
    ''' fires for every field that differs from the previously held value.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim lSB As StringBuilder                                             'LayIn
        Dim lFromNextByte, lPrtChar, lByteErlee As Integer
        ' PtrToStructure creates fresh arrays of the declared sizes, replacing those from initi.
        ' Under the structure's Ansi CharSet it reads one byte per character.
        pvFieldsIntern = Marshal.PtrToStructure _
        (pPtr1, GetType(FieldsClass_priv))
        'init field fldarscartransnr_
        lSB = New StringBuilder(2)
        ' TransNrBytes(1) carries the last digit in its high nibble and the sign in its low
        ' nibble. Example: bytes 03 4C build 4, 34 and 034, which parses as 34.
        lPrtChar = (pvFieldsIntern.TransNrBytes(1) And &HF0) / 16
        lSB.Insert(0, lPrtChar)
        For lByteErlee = 2 To 2
            lFromNextByte = pvFieldsIntern.TransNrBytes(2 - lByteErlee)
            lPrtChar = lFromNextByte And &HF
            lSB.Insert(0, lPrtChar)
            lPrtChar = (lFromNextByte And &HF0) / 16
            lSB.Insert(0, lPrtChar)
        Next lByteErlee
        pvFields.fldarscartransnr = _
        Decimal.Parse(lSB.ToString)
        ' The sign nibble is tested after parsing. 13 negates the value; anything else leaves it
        ' positive.
        lPrtChar = (pvFieldsIntern.TransNrBytes(1) And &HF)
        If lPrtChar = 13 Then
            pvFields.fldarscartransnr = -pvFields.fldarscartransnr
        End If

        'init field fldarscarnr_
        lSB = New StringBuilder(3)
        ' CarNrBytes(2) carries the last digit and the sign, followed by indexes 1 and 0. Example:
        ' bytes 01 23 4C build 01234, which parses as 1234.
        lPrtChar = (pvFieldsIntern.CarNrBytes(2) And &HF0) / 16
        lSB.Insert(0, lPrtChar)
        For lByteErlee = 2 To 3
            lFromNextByte = pvFieldsIntern.CarNrBytes(3 - lByteErlee)
            lPrtChar = lFromNextByte And &HF
            lSB.Insert(0, lPrtChar)
            lPrtChar = (lFromNextByte And &HF0) / 16
            lSB.Insert(0, lPrtChar)
        Next lByteErlee
        pvFields.fldarscarnr = _
        Decimal.Parse(lSB.ToString)
        lPrtChar = (pvFieldsIntern.CarNrBytes(2) And &HF)
        If lPrtChar = 13 Then
            pvFields.fldarscarnr = -pvFields.fldarscarnr
        End If

        'init field fldarscarbez_
        '%%%%TrimStrings
        If pvTrimStrings Then
            pvFields.fldarscarbez = _
            New String(pvFieldsIntern.CarDescription).Trim
        Else
            pvFields.fldarscarbez = _
               New String(pvFieldsIntern.CarDescription)
        End If

        'init field fldarscarerlaubtewsnr_
        '%%%%TrimStrings
        If pvTrimStrings Then
            pvFields.fldarscarerlaubtewsnr = _
            New String(pvFieldsIntern.PermittedWsNr).Trim
        Else
            pvFields.fldarscarerlaubtewsnr = _
               New String(pvFieldsIntern.PermittedWsNr)
        End If

        'init field fldarscarerlaubtetigr_
        '%%%%TrimStrings
        If pvTrimStrings Then
            pvFields.fldarscarerlaubtetigr = _
            New String(pvFieldsIntern.PermittedTigr).Trim
        Else
            pvFields.fldarscarerlaubtetigr = _
               New String(pvFieldsIntern.PermittedTigr)
        End If

        'init field fldfiller_
        '%%%%TrimStrings
        If pvTrimStrings Then
            pvFields.fldfiller = _
            New String(pvFieldsIntern.Filler).Trim
        Else
            pvFields.fldfiller = _
               New String(pvFieldsIntern.Filler)
        End If
    End Sub

    ''' <summary>
    ''' Builds the 230-byte image at pPtr2 from pvFields. Each number is formatted as a whole-number
    ''' string and packed two digits per byte from the right, with the sign in the final low nibble.
    ''' Each text field is space-padded to its fixed width, and its indicator byte is cleared. One
    ''' StructureToPtr call then writes everything, so the caller must supply at least 230 bytes.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim lFromNextByte, lCharsOK, lSign, lCh, Indx As Integer
        Dim lSB As String

        ' Handle fldarscartransnr_
        lSB = pvFields.fldarscartransnr.ToString("F0")
        ' Sign nibble: 13 (hex D) for negative values, 12 (hex C) for zero and positive ones.
        If lSB(0) = "-" Then
            lSign = 13
        Else
            lSign = 12
        End If
        ' Walking from the end keeps indexes valid while characters are removed. This strips the
        ' minus sign so that only digits are packed.
        For Indx = lSB.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(lSB(Indx)) Then
                lSB = lSB.Remove(Indx, 1)
            End If
        Next Indx
        lCharsOK = 0
        ' The last digit shares the final byte with the sign. Example: for 345, TransNrBytes(1) =
        ' 5*16 + 12 = 92 (hex 5C).
        lCh = Cmmn_ChrToInt(lSB(lSB.Length - 1))
        pvFieldsIntern.TransNrBytes(1) = lSign + (lCh * 16)
        Indx = lSB.Length - 2
        ' Each pass packs the digits at Indx-1 and Indx into one byte and moves left. The loop
        ' stops when fewer than two digits remain or the array is full. For 12345 only 345 is
        ' stored (bytes 34 5C), and the leading 12 is lost.
        Do While Indx > 0 And lCharsOK >= 0
            lFromNextByte = Cmmn_ChrToInt(lSB(Indx))
            lCh = Cmmn_ChrToInt(lSB(Indx - 1))
            pvFieldsIntern.TransNrBytes(lCharsOK) = lFromNextByte + _
            (lCh * 16)
            lCharsOK = lCharsOK - 1
            Indx = Indx - 2
        Loop

        ' A single leftover digit goes into the low nibble of a byte whose high nibble is zero.
        ' This happens for an even number of digits.
        If Indx >= 0 And lCharsOK >= 0 Then
            pvFieldsIntern.TransNrBytes(lCharsOK) = _
            Cmmn_ChrToInt(lSB(Indx))
            lCharsOK = lCharsOK - 1
        End If
        ' Bytes still unfilled to the left become zero. Example: 7 gives 00 7C.
        For lCharsOK = lCharsOK To 0 Step -1
            pvFieldsIntern.TransNrBytes(lCharsOK) = 0
        Next lCharsOK
        ' Handle fldarscarnr_
        lSB = pvFields.fldarscarnr.ToString("F0")
        If lSB(0) = "-" Then
            lSign = 13
        Else
            lSign = 12
        End If
        For Indx = lSB.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(lSB(Indx)) Then
                lSB = lSB.Remove(Indx, 1)
            End If
        Next Indx
        ' Three bytes here, so pair packing starts at index 1, next to the sign byte at index 2.
        ' Examples: 12345 becomes 12 34 5C, 1234 becomes 01 23 4C, and 0 becomes 00 00 0C.
        lCharsOK = 1
        lCh = Cmmn_ChrToInt(lSB(lSB.Length - 1))
        pvFieldsIntern.CarNrBytes(2) = lSign + (lCh * 16)
        Indx = lSB.Length - 2
        Do While Indx > 0 And lCharsOK >= 0
            lFromNextByte = Cmmn_ChrToInt(lSB(Indx))
            lCh = Cmmn_ChrToInt(lSB(Indx - 1))
            pvFieldsIntern.CarNrBytes(lCharsOK) = lFromNextByte + _
            (lCh * 16)
            lCharsOK = lCharsOK - 1
            Indx = Indx - 2
        Loop

        If Indx >= 0 And lCharsOK >= 0 Then
            pvFieldsIntern.CarNrBytes(lCharsOK) = _
            Cmmn_ChrToInt(lSB(Indx))
            lCharsOK = lCharsOK - 1
        End If
        For lCharsOK = lCharsOK To 0 Step -1
            pvFieldsIntern.CarNrBytes(lCharsOK) = 0
        Next lCharsOK
        ' Handle fldarscarbez_
        pvFieldsIntern.z_005_arscarbez_nullable = 0
        ' The marshaller needs the array to be exactly SizeConst long. PadRight only lengthens, so
        ' the value must not exceed 20 characters, and a Nothing value fails at PadRight.
        pvFieldsIntern.CarDescription = _
        pvFields.fldarscarbez.PadRight(20).ToCharArray
        ' Handle fldarscarerlaubtewsnr_
        pvFieldsIntern.z_026_arscarerlaubtewsnr_nullable = 0
        ' Same rule with a width of 50.
        pvFieldsIntern.PermittedWsNr = _
        pvFields.fldarscarerlaubtewsnr.PadRight(50).ToCharArray
        ' Handle fldarscarerlaubtetigr_
        pvFieldsIntern.z_077_arscarerlaubtetigr_nullable = 0
        ' Same rule with a width of 50.
        pvFieldsIntern.PermittedTigr = _
        pvFields.fldarscarerlaubtetigr.PadRight(50).ToCharArray
        ' Handle fldfiller_
        pvFieldsIntern.z_128_filler_nullable = 0
        ' Same rule with a width of 101.
        pvFieldsIntern.Filler = _
        pvFields.fldfiller.PadRight(101).ToCharArray
        ' Writes the whole image into the caller's buffer in declaration order.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Byte-exact record image. Pack 1 removes padding and the Ansi CharSet makes each Char one
    ''' byte, so 2+3+1+20+1+50+1+50+1+101 = 230, matching Size and the 230-byte buffers. Offsets:
    ''' TransNrBytes 0-1, CarNrBytes 2-4, indicator 5, CarDescription 6-25, indicator 26,
    ''' PermittedWsNr 27-76, indicator 77, PermittedTigr 78-127, indicator 128, Filler 129-229.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1, Size:=230)> _
    Friend Structure FieldsClass_priv
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend TransNrBytes() As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend CarNrBytes() As Byte
        Friend z_005_arscarbez_nullable As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend CarDescription() As Char
        Friend z_026_arscarerlaubtewsnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend PermittedWsNr() As Char
        Friend z_077_arscarerlaubtetigr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend PermittedTigr() As Char
        Friend z_128_filler_nullable As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=101)> _
        Friend Filler() As Char

        ''' <summary>
        ''' Gives the packed-number arrays their two and three bytes so StructtoDB can index them.
        ''' The character arrays need no setup, because StructtoDB assigns whole new arrays to them.
        ''' </summary>
        Friend Sub initi()
            ReDim TransNrBytes(1)
            ReDim CarNrBytes(2)
        End Sub
    End Structure
#End Region

#Region "Public Variables. (Fields)"
    ''' <summary>
    ''' Holds one record's values. It raises PropertyChanged only on a real change, so bound views
    ''' follow each record that DBtoStruct loads.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldarscartransnr_priv As System.Decimal = Convert.ToDecimal(0)
        Private fldarscarnr_priv As System.Decimal = Convert.ToDecimal(0)
        Private fldarscarbez_priv As System.String = String.Empty
        Private fldarscarerlaubtewsnr_priv As System.String = String.Empty
        Private fldarscarerlaubtetigr_priv As System.String = String.Empty
        Private fldfiller_priv As System.String = String.Empty

        Public Property fldarscartransnr As System.Decimal
            Get
                Return fldarscartransnr_priv
            End Get
            Set(ByVal value As System.Decimal)
                ' Decimal.Compare ignores scale, so setting 5.00 over 5 stores nothing and raises
                ' no event.
                If (Decimal.Compare(Me.fldarscartransnr_priv, value) <> 0) Then
                    Me.fldarscartransnr_priv = value
                    Me.OnPropertyChanged("fldarscartransnr")
                End If
            End Set
        End Property

        Public Property fldarscarnr As System.Decimal
            Get
                Return fldarscarnr_priv
            End Get
            Set(ByVal value As System.Decimal)
                If (Decimal.Compare(Me.fldarscarnr_priv, value) <> 0) Then
                    Me.fldarscarnr_priv = value
                    Me.OnPropertyChanged("fldarscarnr")
                End If
            End Set
        End Property

        Public Property fldarscarbez As System.String
            Get
                Return fldarscarbez_priv
            End Get
            Set(ByVal value As System.String)
                ' VB string comparison treats Nothing as equal to an empty string. Setting Nothing
                ' over an empty value therefore stores nothing, while Nothing over a non-empty
                ' value is stored and later fails in StructtoDB.
                If (Me.fldarscarbez_priv <> value) Then
                    Me.fldarscarbez_priv = value
                    Me.OnPropertyChanged("fldarscarbez")
                End If
            End Set
        End Property

        Public Property fldarscarerlaubtewsnr As System.String
            Get
                Return fldarscarerlaubtewsnr_priv
            End Get
            Set(ByVal value As System.String)
                If (Me.fldarscarerlaubtewsnr_priv <> value) Then
                    Me.fldarscarerlaubtewsnr_priv = value
                    Me.OnPropertyChanged("fldarscarerlaubtewsnr")
                End If
            End Set
        End Property

        Public Property fldarscarerlaubtetigr As System.String
            Get
                Return fldarscarerlaubtetigr_priv
            End Get
            Set(ByVal value As System.String)
                If (Me.fldarscarerlaubtetigr_priv <> value) Then
                    Me.fldarscarerlaubtetigr_priv = value
                    Me.OnPropertyChanged("fldarscarerlaubtetigr")
                End If
            End Set
        End Property

        Public Property fldfiller As System.String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As System.String)
                If (Me.fldfiller_priv <> value) Then
                    Me.fldfiller_priv = value
                    Me.OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property


        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Passes itself and the property name, spelled as the public property, to every handler.
        ''' With no handlers attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))

        End Sub
    End Class

    ''' <summary>
    ''' A class despite its name, so Keys and KBtoVar share one instance by reference.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New Key0Segments
        Public Property idx00_key0 As Key0Segments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As Key0Segments)
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Segment 0 is arscartransnr and segment 1 is arscarnr, matching the order of their packed
        ''' bytes in the key buffer.
        ''' </summary>
        Public Class Key0Segments
            Private sgm00_arscartransnr_priv As System.Decimal = Convert.ToDecimal(0)
            Private sgm01_arscarnr_priv As System.Decimal = Convert.ToDecimal(0)

            Public Property sgm00_arscartransnr As System.Decimal
                Get
                    Return sgm00_arscartransnr_priv
                End Get
                Set(ByVal value As System.Decimal)
                    sgm00_arscartransnr_priv = value
                End Set
            End Property

            Public Property sgm01_arscarnr As System.Decimal
                Get
                    Return sgm01_arscarnr_priv
                End Get
                Set(ByVal value As System.Decimal)
                    sgm01_arscarnr_priv = value
                End Set
            End Property
        End Class
    End Class

#End Region

#Region "Btrieve ENUMS"
    ''' <summary>
    ''' Sent in the key-number slot of the open call. Normal is zero; all the others are negative.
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
    ''' Key number for keyed calls. Insert and update skip copying the key back when the number is
    ''' negative, and KBtoVar decodes only key0.
    ''' </summary>
    Public Enum KeyName
        key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Sent in the key-number slot of btrUnlock. OneRecordFromMultipleRecordLock also needs a
    ''' position.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Added to the base operation code. Example: btrGetEqual with Single_No_Wait_Record_Lock sends
    ''' 5 + 200 = 205. NoRecordLock adds nothing.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
#End Region

#Region " Run-Time Defined Subs - Open - Close "

    ''' <summary>
    ''' Builds ANSI copies of the path and, when present, the owner name in unmanaged memory. It
    ''' then opens the file into pvPB with Mode in the key-number slot and frees both buffers. The
    ''' status comes back unchanged, and pvPB refers to an open file only when it is zero.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim retval As Short
        Dim lOwnerStringPtr As IntPtr
        Dim lOwnerStringLen As Short
        ' The appended character is overwritten by the zero written below, so the engine receives
        ' pvDataPath ended by a zero byte.
        Dim lFilePathString As String = pvDataPath & Cmmn_GetChar(32)
        ' Example: a 10-byte path plus the appended character is 11 bytes, so 12 are allocated, 11
        ' are copied and the zero goes at index 10.
        Dim lFilePathStringLen As Short = Encoding.Default.GetByteCount(lFilePathString) + 1
        Dim lFilePtr As IntPtr = AllocHGlobal(lFilePathStringLen)
        ' A whitespace-only owner counts as none, so a null pointer and length 0 are sent.
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerStringLen = 0S
            lOwnerStringPtr = IntPtr.Zero
        Else
            ' The owner name is sent untrimmed, with its zero at the last index.
            lOwnerStringLen = pvOwnerName.Length + 1S
            lOwnerStringPtr = AllocHGlobal(lOwnerStringLen)
            Copy(Encoding.Default.GetBytes(pvOwnerName), 0, _
            lOwnerStringPtr, lOwnerStringLen - 1)
            Cmmn_WriteByte(lOwnerStringPtr, lOwnerStringLen - 1, 0)
        End If
        Copy(Encoding.Default.GetBytes(lFilePathString), 0, lFilePtr, lFilePathStringLen - 1)
        Cmmn_WriteByte(lFilePtr, lFilePathStringLen - 2, 0)
        ' The path travels in the key-buffer slot with key length 255, and Mode travels in the
        ' key-number slot.
        retval = _
        BTRCALLID(0S, pvPB, _
        lOwnerStringPtr, lOwnerStringLen, _
        lFilePtr, 255S, Mode, ClientId)
        ' Freed only when allocated, since a blank owner used a null pointer.
        If lOwnerStringLen > 0 Then
            FreeHGlobal(lOwnerStringPtr)
        End If
        FreeHGlobal(lFilePtr)

        btrOpen = retval
    End Function

    ''' <summary>
    ''' Same preparation as the ClientId overload, but the call goes through BTRCALL with no client
    ''' identity.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim retval As Short
        Dim lOwnerStringPtr As IntPtr
        Dim lOwnerStringLen As Short
        Dim lFilePathString As String = pvDataPath & Cmmn_GetChar(32)
        Dim lFilePathStringLen As Short = Encoding.Default.GetByteCount(lFilePathString) + 1
        Dim lFilePtr As IntPtr = AllocHGlobal(lFilePathStringLen)
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerStringLen = 0S
            lOwnerStringPtr = IntPtr.Zero
        Else
            lOwnerStringLen = pvOwnerName.Length + 1S
            lOwnerStringPtr = AllocHGlobal(lOwnerStringLen)
            Copy(Encoding.Default.GetBytes(pvOwnerName), 0, _
            lOwnerStringPtr, lOwnerStringLen - 1)
            Cmmn_WriteByte(lOwnerStringPtr, lOwnerStringLen - 1, 0)
        End If
        Copy(Encoding.Default.GetBytes(lFilePathString), 0, lFilePtr, lFilePathStringLen - 1)
        Cmmn_WriteByte(lFilePtr, lFilePathStringLen - 2, 0)
        retval = BTRCALL(0S, pvPB, _
        lOwnerStringPtr, lOwnerStringLen, lFilePtr, 255S, Mode)
        If lOwnerStringLen > 0 Then
            FreeHGlobal(lOwnerStringPtr)
        End If
        FreeHGlobal(lFilePtr)

        btrOpen = retval
    End Function

    ''' <summary>
    ''' Sends only pvPB. After a successful close, another btrOpen is needed before further file
    ''' calls on this instance.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = BTRCALLID(1S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S, ClientId)

    End Function

    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S)

    End Function
    ''' <summary>
    ''' Packs pvFields into a fresh 230-byte image and inserts it. On success, when the key number
    ''' is not negative, it decodes the key buffer the engine filled into pvKeys. The key buffer is
    ''' not prepared beforehand, because this call reads only the record.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        Dim retval As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        ' Finally frees both buffers even when StructtoDB throws, for example on a Nothing string.
        Try
            StructtoDB(lAnzNrToPtr)
            retval = BTRCALLID _
            (2S, pvPB, lAnzNrToPtr, _
            lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

            'Key valueís ophalen na bewerking
            If Key_nr >= 0 AndAlso retval = 0 _
            Then KBtoVar(lKeyBufPtr, Key_nr)

        Finally
            ' Free resources
            FreeHGlobal(lKeyBufPtr)
            FreeHGlobal(lAnzNrToPtr)
        End Try

        btrInsert = retval
    End Function

    ''' <summary>
    ''' Same flow as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        Dim retval As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Try
            StructtoDB(lAnzNrToPtr)
            retval = BTRCALL _
            (2S, pvPB, lAnzNrToPtr, _
            lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

            'Key valueís ophalen na bewerking
            If Key_nr >= 0 AndAlso retval = 0 _
            Then KBtoVar(lKeyBufPtr, Key_nr)

        Finally
            ' Free resources
            FreeHGlobal(lKeyBufPtr)
            FreeHGlobal(lAnzNrToPtr)
        End Try

        btrInsert = retval
    End Function

    ''' <summary>
    ''' Same flow as btrInsert with operation 3. It rewrites the record the previous read made
    ''' current, so a successful Get or Step call must come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        Dim retval As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Try
            StructtoDB(lAnzNrToPtr)
            retval = BTRCALLID _
            (3S, pvPB, lAnzNrToPtr, _
            lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

            'Key valueís ophalen na bewerking
            If Key_nr >= 0 AndAlso retval = 0 _
            Then KBtoVar(lKeyBufPtr, Key_nr)

        Finally
            ' Free resources
            FreeHGlobal(lKeyBufPtr)
            FreeHGlobal(lAnzNrToPtr)
        End Try

        btrUpdate = retval
    End Function

    ''' <summary>
    ''' Same flow as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        Dim retval As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Try
            StructtoDB(lAnzNrToPtr)
            retval = BTRCALL _
            (3S, pvPB, lAnzNrToPtr, _
            lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

            'Key valueís ophalen na bewerking
            If Key_nr >= 0 AndAlso retval = 0 _
            Then KBtoVar(lKeyBufPtr, Key_nr)

        Finally
            ' Free resources
            FreeHGlobal(lKeyBufPtr)
            FreeHGlobal(lAnzNrToPtr)
        End Try

        btrUpdate = retval
    End Function

    ''' <summary>
    ''' Removes the current record, so a preceding read must have set it. No buffers are sent, and
    ''' pvFields keeps the deleted record's values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = BTRCALLID(4S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Lock-free shortcut to the full overload.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = _
        btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = _
        btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up the record matching the key buffer that VartoKB prepares for Key_nr. On status zero
    ''' it unpacks the record into pvFields and the returned key into pvKeys; on any other status
    ''' both stay as they were.
    ''' </summary>
    Public Overridable Function btrGetEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        ' The engine reads the search value from this buffer, so it must be prepared before the
        ' call.
        VartoKB(lKeyBufPtr, Key_nr)
        btrGetEqual = _
        BTRCALLID((Lock_Bias + 5), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

        ' Decoding runs only on success, so a failed lookup leaves Fields and Keys holding the
        ' previous record.
        If btrGetEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        ' Buffers are freed only after decoding, because DBtoStruct and KBtoVar read from them.
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetEqual = _
        BTRCALL((Lock_Bias + 5), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

        If btrGetEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Moves to the record after the current one in Key_nr order, using operation 6 plus the lock
    ''' bias. VartoKB rebuilds the key buffer on every call; the ByRef KeyBuffer overloads instead
    ''' carry the same buffer from call to call.
    ''' </summary>
    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetNext = _
        BTRCALLID((Lock_Bias + 6), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

        If btrGetNext = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetNext = _
        BTRCALL((Lock_Bias + 6), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

        If btrGetNext = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The caller owns KeyBuffer. On a call with a zero pointer, a 255-byte buffer is allocated,
    ''' prepared by VartoKB and returned through the ByRef argument, whatever the status. Later
    ''' calls pass it back untouched, so the engine continues from the key it last wrote there. The
    ''' method never frees it and never updates pvKeys, so the caller must release it with
    ''' FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        ' A zero pointer marks the first call of a scan.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            btrGetNext = _
            BTRCALLID((Lock_Bias + 6), _
            pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        Else
            ' Reuse path: VartoKB is not called, and the buffer still holds the key from the
            ' previous call.
            btrGetNext = _
             BTRCALLID((Lock_Bias + 6), _
             pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        End If

        ' Free resources
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            btrGetNext = _
            BTRCALL((Lock_Bias + 6), _
            pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        Else
            btrGetNext = _
             BTRCALL((Lock_Bias + 6), _
             pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        End If

        ' Free resources
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Lock-free form of the caller-buffer overload.
    ''' </summary>
    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of btrGetNext using operation 7, so it moves backward in Key_nr order.
    ''' </summary>
    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetPrevious = _
        BTRCALLID((Lock_Bias + 7), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetPrevious = _
        BTRCALL((Lock_Bias + 7), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The caller-owned key buffer works as in btrGetNext: it is allocated and prepared on the
    ''' first call, reused afterwards and freed by the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            btrGetPrevious = _
            BTRCALLID((Lock_Bias + 7), _
            pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If

        Else
            btrGetPrevious = _
             BTRCALLID((Lock_Bias + 7), _
             pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        End If

        ' Free resources
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            btrGetPrevious = _
            BTRCALL((Lock_Bias + 7), _
            pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        Else
            btrGetPrevious = _
             BTRCALL((Lock_Bias + 7), _
             pvPB, lAnzNrToPtr, lAnzNr, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(lAnzNrToPtr, lAnzNr)
            End If
        End If

        ' Free resources
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, _
    ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious _
    (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreater _
    (ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias returns the first record whose key lies strictly above the
    ''' prepared search value.
    ''' </summary>
    Public Overridable Function btrGetGreater _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetGreater = _
        BTRCALLID((Lock_Bias + 8), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetGreater = _
        BTRCALL((Lock_Bias + 8), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual _
    (ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9: an exact match wins, otherwise the next higher key is returned.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetGreaterThanOrEqual = _
        BTRCALLID((Lock_Bias + 9), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetGreaterThanOrEqual = _
        BTRCALL((Lock_Bias + 9), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
        ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan _
    (ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 returns the nearest record whose key lies strictly below the search value.
    ''' </summary>
    Public Overridable Function btrGetLessThan _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetLessThan = _
        BTRCALLID((Lock_Bias + 10), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetLessThan = _
        BTRCALL((Lock_Bias + 10), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual _
    (ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11: an exact match if one exists, otherwise the nearest lower key.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetLessThanOrEqual = _
        BTRCALLID((Lock_Bias + 11), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrGetLessThanOrEqual = _
        BTRCALL((Lock_Bias + 11), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetFirst _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetFirst _
    (ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' VartoKB is not called here, because the engine needs no search value for the lowest key. It
    ''' writes the key it found into the buffer, and KBtoVar then decodes it.
    ''' </summary>
    Public Overridable Function btrGetFirst _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        btrGetFirst = _
        BTRCALLID((Lock_Bias + 12), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        btrGetFirst = _
        BTRCALL((Lock_Bias + 12), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrGetLast _
    (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast _
    (ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13, shaped like btrGetFirst, for the highest key.
    ''' </summary>
    Public Overridable Function btrGetLast _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        btrGetLast = _
        BTRCALLID((Lock_Bias + 13), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast _
    (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        btrGetLast = _
        BTRCALL((Lock_Bias + 13), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(lAnzNrToPtr, lAnzNr)
            KBtoVar(lKeyBufPtr, Key_nr)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Requests file statistics into the 230-byte buffer with key number -1. On success it copies
    ''' fixed offsets into pvStatInfo: RecordLength as an Int16 at 0, PageSize as an Int16 at 2,
    ''' NrOfIndexes from byte 4, FileVersion from byte 5 and RecordCount as an Int32 at 6. Only a
    ''' BTRCALL form exists.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        btrGetStat = _
        BTRCALL(15S, pvPB, _
        lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, -1S)


        ' Every copy sits behind the same status test, so a failure leaves all of pvStatInfo as it
        ' was.
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lAnzNrToPtr, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lAnzNrToPtr, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lAnzNrToPtr, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lAnzNrToPtr, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lAnzNrToPtr, 6)
        End If

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function
    ''' <summary>
    ''' Operation 17 sets the current directory from pvDirectory, sent with a closing zero. No
    ''' position block is needed.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' The extra byte makes room for the zero written after the ANSI bytes. An empty
        ' pvDirectory sends the zero alone.
        Dim lDIR_Ptr As IntPtr = AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Copy(Encoding.Default.GetBytes(pvDirectory), 0, lDIR_Ptr, _
        Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDIR_Ptr, Encoding.Default.GetByteCount(pvDirectory), 0)
        ' The directory string goes in the key-buffer slot with key length 0.
        btrSetDirectory = _
        BTRCALLID _
        (17S, Nothing, IntPtr.Zero, _
        0S, lDIR_Ptr, 0S, 0S, ClientId)

        FreeHGlobal(lDIR_Ptr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim lDIR_Ptr As IntPtr = AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Copy(Encoding.Default.GetBytes(pvDirectory), 0, lDIR_Ptr, _
        Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDIR_Ptr, Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = _
        BTRCALL _
        (17S, Nothing, IntPtr.Zero, 0S, _
        lDIR_Ptr, 0S, 0S)

        FreeHGlobal(lDIR_Ptr)

    End Function

    ''' <summary>
    ''' Reads the current directory for Disk_Drive_nr, passed in the key-number slot, into a
    ''' 255-byte buffer. Only on success does it store the text in pvDirectory, as an ANSI string
    ''' ending at the first zero.
    ''' </summary>
    Public Overridable Function btrGetDirectory _
    (ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim lDIR_Ptr As IntPtr = AllocHGlobal(pbKBL)
        btrGetDirectory = _
        BTRCALLID _
        (18S, Nothing, IntPtr.Zero, 0S, _
        lDIR_Ptr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then pvDirectory = PtrToStringAnsi(lDIR_Ptr)
        FreeHGlobal(lDIR_Ptr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim lDIR_Ptr As IntPtr = AllocHGlobal(pbKBL)

        btrGetDirectory = _
        BTRCALL _
        (18S, Nothing, IntPtr.Zero, 0S, _
        lDIR_Ptr, pbKBL, Disk_Drive_nr)

        If btrGetDirectory = 0 Then pvDirectory = PtrToStringAnsi(lDIR_Ptr)
        FreeHGlobal(lDIR_Ptr)

    End Function

    ''' <summary>
    ''' The engine writes the current record's 4-byte position into the memory at Position, so the
    ''' caller must supply at least 4 bytes of unmanaged memory. The pointer itself is never
    ''' reassigned.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, _
    ByVal ClientId() As Byte) As Short
        btrGetPosition = _
        BTRCALLID _
        (22S, pvPB, Position, 4S, _
        IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = _
        BTRCALL _
        (22S, pvPB, Position, 4S, _
        IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Lock-free form, taking a position such as one filled by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord _
    (ByVal Key_nr As KeyName, ByVal Position As IntPtr, _
    ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = _
        btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord _
    (ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = _
        btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4-byte position from Position into the start of the record buffer, where the
    ''' engine reads it before overwriting the buffer with the record. On success only pvFields is
    ''' refreshed; pvKeys is not decoded.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord _
    (ByVal Key_nr As KeyName, ByVal Position As IntPtr, _
    ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(lAnzNrToPtr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = _
        BTRCALLID((Lock_Bias + 23), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, _
        pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord _
    (ByVal Key_nr As KeyName, ByVal Position As IntPtr, _
    ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(lAnzNrToPtr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = _
        BTRCALL((Lock_Bias + 23), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)

        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Lock-free shortcut to the full overload.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = _
        btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = _
        btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step calls pass no key buffer and key number 0, so only record data comes back and pvKeys is
    ''' not refreshed. The lock bias is added to 24 and narrowed to Short.
    ''' </summary>
    Public Overridable Function btrStepNext _
    (ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepNext = _
        BTRCALLID _
        (CType((Lock_Bias + 24), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, _
        0S, 0S, ClientId)

        If btrStepNext = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext _
    (ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepNext = _
        BTRCALL _
        (CType((Lock_Bias + 24), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, 0S, 0S)

        If btrStepNext = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function


    ''' <summary>
    ''' A zero Position sends no data, which suits SingleRecordLock and AllMultipleRecordLocks. A
    ''' non-zero pointer sends 4 bytes: the position of the one record to release under
    ''' OneRecordFromMultipleRecordLock, usually taken from btrGetPosition.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
    ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim lAnzNr As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lAnzNr = 0S
        Else
            lAnzNr = 4S
        End If

        btrUnlock = _
        BTRCALLID _
        (27S, pvPB, Position, _
        lAnzNr, IntPtr.Zero, 0S, UnlockKey, ClientId)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
    ByVal Position As IntPtr) As Short
        Dim lAnzNr As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lAnzNr = 0S
        Else
            lAnzNr = 4S
        End If

        btrUnlock = _
        BTRCALL _
        (27S, pvPB, Position, _
        lAnzNr, IntPtr.Zero, 0S, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 acts on the file opened into pvPB and sends no buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner _
    (ByVal ClientId() As Byte) As Short
        btrClearOwner = _
        BTRCALLID _
        (30S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = _
        BTRCALL _
        (30S, pvPB, IntPtr.Zero, 0S, _
        IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Lock-free shortcut to the full overload.
    ''' </summary>
    Public Overridable Function btrStepFirst _
    (ByVal ClientId() As Byte) As Short
        btrStepFirst = _
        btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = _
        btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias returns the physically first record, without key data.
    ''' </summary>
    Public Overridable Function btrStepFirst _
    (ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepFirst = _
        BTRCALLID _
        (CType((Lock_Bias + 33), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, _
        0S, 0S, ClientId)

        If btrStepFirst = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst _
    (ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepFirst = _
        BTRCALL _
        (CType((Lock_Bias + 33), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, 0S, 0S)

        If btrStepFirst = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrStepLast _
    (ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias returns the physically last record, without key data.
    ''' </summary>
    Public Overridable Function btrStepLast _
    (ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepLast = _
        BTRCALLID _
        (CType((Lock_Bias + 34), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, _
        0S, 0S, ClientId)

        If btrStepLast = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast _
    (ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepLast = _
        BTRCALL _
        (CType((Lock_Bias + 34), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, 0S, 0S)

        If btrStepLast = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    Public Overridable Function btrStepPrevious _
    (ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias steps one record back in physical order from the current
    ''' one.
    ''' </summary>
    Public Overridable Function btrStepPrevious _
    (ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepPrevious = _
        BTRCALLID _
        (CType((Lock_Bias + 35), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, _
        0S, 0S, ClientId)

        If btrStepPrevious = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious _
    (ByVal Lock_Bias As RecordLocks) As Short
        Dim lAnzNrToPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)

        btrStepPrevious = _
        BTRCALL _
        (CType((Lock_Bias + 35), Short), _
        pvPB, lAnzNrToPtr, lAnzNr, IntPtr.Zero, 0S, 0S)

        If btrStepPrevious = 0 Then _
        DBtoStruct(lAnzNrToPtr, lAnzNr)
        FreeHGlobal(lAnzNrToPtr)

    End Function


    ''' <summary>
    ''' Sends every pvFieldsExtr record in one call, with VartoDB_ext filling the buffer. The buffer
    ''' is sized as 2 bytes plus 232 per record, so three records need 698 bytes. lAnzNr is a Short,
    ''' so 142 or more records overflow it (232*142+2 = 32946) and throw before allocation. An unset
    ''' Fields_ext also throws.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 232 * pvFieldsExtr.Length + 2
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoDB_ext(lAnzNrToPtr)
        btrInsertExtended = _
        BTRCALLID _
        (40S, pvPB, lAnzNrToPtr, _
        lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

        'Key valueís ophalen na bewerking
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 _
        Then KBtoVar(lKeyBufPtr, Key_nr)

        ' Read from the first two bytes of the buffer after the call, whatever the status.
        pvStatExt.AmountInserted = _
        Cmmn_ReadInt16(lAnzNrToPtr, 0)

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        'Nog dezelfde lengte toepassen als Btr v/h bestand
        lAnzNr = 232 * pvFieldsExtr.Length + 2
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoDB_ext(lAnzNrToPtr)
        btrInsertExtended = _
        BTRCALL _
        (40S, pvPB, lAnzNrToPtr, _
        lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

        'Key valueís ophalen na bewerking
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 _
        Then KBtoVar(lKeyBufPtr, Key_nr)

        pvStatExt.AmountInserted = _
        Cmmn_ReadInt16(lAnzNrToPtr, 0)

        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, _
    ByVal ClientId() As Byte) As Short
        btrGetByPercentage = _
        btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = _
        btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at the start of the record buffer for the engine to read. On
    ''' success it unpacks the record the engine returns in that same buffer. The key buffer is not
    ''' decoded, so pvKeys stays unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, _
                                                    ByVal Lock_Bias As RecordLocks, _
                                                    ByVal ClientId() As Byte) _
                                                    As Short

        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lAnzNrToPtr, 0, Percentage)
        btrGetByPercentage = _
        BTRCALLID((Lock_Bias + 44), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, _
        pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)

        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, _
                                                ByVal Lock_Bias As RecordLocks) _
                                                As Short

        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short
        lAnzNr = 230
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lAnzNrToPtr, 0, Percentage)
        btrGetByPercentage = _
        BTRCALL((Lock_Bias + 44), _
        pvPB, lAnzNrToPtr, lAnzNr, lKeyBufPtr, _
        pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then DBtoStruct(lAnzNrToPtr, lAnzNr)

        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)
    End Function

    ''' <summary>
    ''' Reverse of btrGetByPercentage. VartoKB supplies the key value, and on success the engine's
    ''' Int16 answer is read from the 4-byte data buffer into Percentage. On failure Percentage
    ''' keeps the caller's value, and pvFields is never touched.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, _
    ByVal ClientId() As Byte) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 4S
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrFindPercentage = _
        BTRCALLID(45S, pvPB, lAnzNrToPtr, _
        lAnzNr, lKeyBufPtr, pbKBL, Key_nr, ClientId)

        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(lAnzNrToPtr, 0)
        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim lAnzNrToPtr, lKeyBufPtr As IntPtr
        Dim lAnzNr As Short

        lAnzNr = 4S
        lAnzNrToPtr = AllocHGlobal(lAnzNr)
        lKeyBufPtr = AllocHGlobal(pbKBL)

        VartoKB(lKeyBufPtr, Key_nr)
        btrFindPercentage = _
        BTRCALL(45S, pvPB, lAnzNrToPtr, _
        lAnzNr, lKeyBufPtr, pbKBL, Key_nr)

        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(lAnzNrToPtr, 0)
        ' Free resources
        FreeHGlobal(lKeyBufPtr)
        FreeHGlobal(lAnzNrToPtr)

    End Function


#End Region

End Class
