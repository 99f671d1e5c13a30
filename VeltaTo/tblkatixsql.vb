Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class tblkatixsql

    ''' <summary>
    ''' This is the Btrieve position block, which the engine requires to be 128 bytes. It holds the
    ''' open file and its cursor, so one instance serves one open file, and every other call needs a
    ''' successful btrOpen first.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' This is the key buffer length passed on each call, matching Btrieve's 255-byte maximum key.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(8) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    Private pvDataPath As String = "k:\testkassedemo\psql\katixsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False
    Private pvFields As New FieldsClass
    Private pvFieldsExtr() As FieldsClass
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        ' Only the file name of the default path is kept and placed under DataPath. For example, a
        ' directory argument yields that directory plus "katixsql.mkd".
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Property ShortDescription() As String
        Get
            Return pvFields.ShortDescription
        End Get
        Set(ByVal value As String)
            pvFields.ShortDescription = value
        End Set
    End Property

    Public Property fldtixtinr() As Decimal
        Get
            Return pvFields.fldtixtinr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtixtinr = value
        End Set
    End Property

    Public Property fldtixpos() As Decimal
        Get
            Return pvFields.fldtixpos
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtixpos = value
        End Set
    End Property

    Public Property fldtixzeilennr() As Decimal
        Get
            Return pvFields.fldtixzeilennr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtixzeilennr = value
        End Set
    End Property

    Public Property GoodsGroupNumber() As Decimal
        Get
            Return pvFields.GoodsGroupNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.GoodsGroupNumber = value
        End Set
    End Property

    Public Property fldtixpauprozent() As Decimal
        Get
            Return pvFields.fldtixpauprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtixpauprozent = value
        End Set
    End Property

    Public Property FlatRateVatCode() As Decimal
        Get
            Return pvFields.FlatRateVatCode
        End Get
        Set(ByVal value As Decimal)
            pvFields.FlatRateVatCode = value
        End Set
    End Property

    Public Property fldtixpaumwpr() As Decimal
        Get
            Return pvFields.fldtixpaumwpr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtixpaumwpr = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the primary key segment values. VartoKB reads them before keyed calls and KBtoVar
    ''' refreshes them after successful ones.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New PrimaryKeySegments

        Public Property idx00_key0() As PrimaryKeySegments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As PrimaryKeySegments)
                idx00_key0_priv = value
            End Set
        End Property

        Public Class PrimaryKeySegments ' segments of the primary key
            Private sgm00_tixbdkurz_priv As String = String.Empty
            Private sgm01_tixtinr_priv As Decimal = Convert.ToDecimal(0)
            Private sgm02_tixpos_priv As Decimal = Convert.ToDecimal(0)
            Private sgm03_tixzeilennr_priv As Decimal = Convert.ToDecimal(0)

            Public Property ShortDescription() As String
                Get
                    Return sgm00_tixbdkurz_priv
                End Get
                Set(ByVal value As String)
                    sgm00_tixbdkurz_priv = value
                End Set
            End Property

            Public Property sgm01_tixtinr() As Decimal
                Get
                    Return sgm01_tixtinr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_tixtinr_priv = value
                End Set
            End Property

            Public Property sgm02_tixpos() As Decimal
                Get
                    Return sgm02_tixpos_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm02_tixpos_priv = value
                End Set
            End Property

            Public Property sgm03_tixzeilennr() As Decimal
                Get
                    Return sgm03_tixzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm03_tixzeilennr_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' The record is exactly 31 bytes with no padding. Offsets are 0 for the description, 2 for the
    ''' amount, 11 for the position, 14 for the line number, 17 for the null byte, 18 for the goods
    ''' group, 20 for the null byte, 21 for the percent, 25 for the null byte, 26 for the code, 27
    ''' for the null byte and 28 for the price. Every record buffer in this class is allocated at 31
    ''' bytes to match, so a field size change must be reflected in both places.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=31)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Under the default ANSI character set each Char marshals as one byte, which keeps the
        ''' description at two bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShortCodeChars() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AmountBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PositionBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LineNumberBytes() As Byte
        Friend z_017_tixpauwgnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GoodsGroupBytes() As Byte
        Friend z_020_tixpauprozent_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FlatRatePercentBytes() As Byte
        Friend z_025_tixpaumwkz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FlatRateVatCodeBytes() As Byte
        Friend z_027_tixpaumwpr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FlatRateVatPriceBytes() As Byte

        ''' <summary>
        ''' StructtoDB writes into these arrays by index, so they must exist before the first insert
        ''' or update. The constructors call this. ShortCodeChars is left out because StructtoDB
        ''' replaces it on every write.
        ''' </summary>
        Friend Sub initi()
            AmountBytes = New Byte(8) {}
            PositionBytes = New Byte(2) {}
            LineNumberBytes = New Byte(2) {}
            GoodsGroupBytes = New Byte(1) {}
            FlatRatePercentBytes = New Byte(3) {}
            FlatRateVatCodeBytes = New Byte(0) {}
            FlatRateVatPriceBytes = New Byte(2) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the .NET view of one record. Each setter raises PropertyChanged only when the value
    ''' really changes, so re-reading an identical record raises nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldtixbdkurz_priv As String = String.Empty
        Private fldtixtinr_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixpos_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixpauwgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixpauprozent_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixpaumwkz_priv As Decimal = Convert.ToDecimal(0)
        Private fldtixpaumwpr_priv As Decimal = Convert.ToDecimal(0)

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property ShortDescription() As String
            Get
                Return fldtixbdkurz_priv
            End Get
            Set(ByVal value As String)
                If fldtixbdkurz_priv <> value Then
                    fldtixbdkurz_priv = value
                    OnPropertyChanged("ShortDescription")
                End If
            End Set
        End Property

        Public Property fldtixtinr() As Decimal
            Get
                Return fldtixtinr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixtinr_priv <> value Then
                    fldtixtinr_priv = value
                    OnPropertyChanged("fldtixtinr")
                End If
            End Set
        End Property

        Public Property fldtixpos() As Decimal
            Get
                Return fldtixpos_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixpos_priv <> value Then
                    fldtixpos_priv = value
                    OnPropertyChanged("fldtixpos")
                End If
            End Set
        End Property

        Public Property fldtixzeilennr() As Decimal
            Get
                Return fldtixzeilennr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixzeilennr_priv <> value Then
                    fldtixzeilennr_priv = value
                    OnPropertyChanged("fldtixzeilennr")
                End If
            End Set
        End Property

        Public Property GoodsGroupNumber() As Decimal
            Get
                Return fldtixpauwgnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixpauwgnr_priv <> value Then
                    fldtixpauwgnr_priv = value
                    OnPropertyChanged("GoodsGroupNumber")
                End If
            End Set
        End Property

        Public Property fldtixpauprozent() As Decimal
            Get
                Return fldtixpauprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixpauprozent_priv <> value Then
                    fldtixpauprozent_priv = value
                    OnPropertyChanged("fldtixpauprozent")
                End If
            End Set
        End Property

        Public Property FlatRateVatCode() As Decimal
            Get
                Return fldtixpaumwkz_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixpaumwkz_priv <> value Then
                    fldtixpaumwkz_priv = value
                    OnPropertyChanged("FlatRateVatCode")
                End If
            End Set
        End Property

        Public Property fldtixpaumwpr() As Decimal
            Get
                Return fldtixpaumwpr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldtixpaumwpr_priv <> value Then
                    fldtixpaumwpr_priv = value
                    OnPropertyChanged("fldtixpaumwpr")
                End If
            End Set
        End Property

        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class


    ''' <summary>
    ''' Unlike the constructors, this setter replaces the whole path, file name included.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live instance, so changes made through it feed the next VartoKB.
    ''' </summary>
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
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing Fields means listeners attached to the old instance stop receiving
    ''' PropertyChanged.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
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
    ''' Decodes the 31-byte record at pPtr1 into Fields, reading each packed-decimal field back to
    ''' front. The high nibble of the final byte is the last digit and its low nibble is the sign.
    ''' Earlier bytes are prepended two digits at a time. Values are assigned through the Fields
    ''' properties, so PropertyChanged fires for each field that differs.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim A1 As Integer
        Dim A2 As Integer
        Dim sBuilder1 As System.Text.StringBuilder
        Dim digit As Integer
        pvFieldsIntern = CType(Marshal.PtrToStructure(CType(pPtr1, System.IntPtr), GetType(FieldsClass_priv)), FieldsClass_priv)
        ' Trimming applies only when reading. StructtoDB pads back to two characters.
        If pvTrimStrings Then pvFields.ShortDescription = (New String(pvFieldsIntern.ShortCodeChars)).Trim Else pvFields.ShortDescription = New String(pvFieldsIntern.ShortCodeChars)
        sBuilder1 = New System.Text.StringBuilder(9)
        ' And 240 leaves a multiple of 16, so the division is exact even though "/" yields a
        ' Double.
        digit = (pvFieldsIntern.AmountBytes(8) And 240) / 16
        sBuilder1.Insert(0, digit)
        For A2 = 2 To 9
            A1 = pvFieldsIntern.AmountBytes(9 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        ' Nine bytes give 17 digits. The separator inserted after 15 of them makes two implied
        ' decimals. Worked example: bytes ending 12 34 5C give "000000000000123.45", which is
        ' 123.45. The separator comes from the current culture, the same culture Decimal.Parse
        ' uses.
        pvFields.fldtixtinr = Decimal.Parse(sBuilder1.Insert(15, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        digit = pvFieldsIntern.AmountBytes(8) And 15
        ' Only sign nibble 13 makes the value negative; 12, 15 or any other nibble reads as
        ' positive. A negative value is stored positive first and then negated, so listeners see
        ' two changes.
        If digit = 13 Then pvFields.fldtixtinr = -pvFields.fldtixtinr
        sBuilder1 = New System.Text.StringBuilder(3)
        digit = (pvFieldsIntern.PositionBytes(2) And 240) / 16
        sBuilder1.Insert(0, digit)
        For A2 = 2 To 3
            A1 = pvFieldsIntern.PositionBytes(3 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        ' Three bytes give five digits with no decimals.
        pvFields.fldtixpos = Decimal.Parse(sBuilder1.ToString)
        digit = pvFieldsIntern.PositionBytes(2) And 15
        If digit = 13 Then pvFields.fldtixpos = -pvFields.fldtixpos
        sBuilder1 = New System.Text.StringBuilder(3)
        digit = (pvFieldsIntern.LineNumberBytes(2) And 240) / 16
        sBuilder1.Insert(0, digit)
        For A2 = 2 To 3
            A1 = pvFieldsIntern.LineNumberBytes(3 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        pvFields.fldtixzeilennr = Decimal.Parse(sBuilder1.ToString)
        digit = pvFieldsIntern.LineNumberBytes(2) And 15
        If digit = 13 Then pvFields.fldtixzeilennr = -pvFields.fldtixzeilennr
        sBuilder1 = New System.Text.StringBuilder(2)
        digit = (pvFieldsIntern.GoodsGroupBytes(1) And 240) / 16
        sBuilder1.Insert(0, digit)
        ' The loop runs once, for byte 0, so the goods group reads as three digits.
        For A2 = 2 To 2
            A1 = pvFieldsIntern.GoodsGroupBytes(2 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        pvFields.GoodsGroupNumber = Decimal.Parse(sBuilder1.ToString)
        digit = pvFieldsIntern.GoodsGroupBytes(1) And 15
        If digit = 13 Then pvFields.GoodsGroupNumber = -pvFields.GoodsGroupNumber
        sBuilder1 = New System.Text.StringBuilder(4)
        digit = (pvFieldsIntern.FlatRatePercentBytes(3) And 240) / 16
        sBuilder1.Insert(0, digit)
        For A2 = 2 To 4
            A1 = pvFieldsIntern.FlatRatePercentBytes(4 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        ' Four bytes give seven digits, with the separator after four, leaving three decimals.
        ' Worked example: 00 19 00 0C gives "0019.000", which is 19.
        pvFields.fldtixpauprozent = Decimal.Parse(sBuilder1.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        digit = pvFieldsIntern.FlatRatePercentBytes(3) And 15
        If digit = 13 Then pvFields.fldtixpauprozent = -pvFields.fldtixpauprozent
        sBuilder1 = New System.Text.StringBuilder(1)
        digit = (pvFieldsIntern.FlatRateVatCodeBytes(0) And 240) / 16
        sBuilder1.Insert(0, digit)
        ' The field is one byte, so this loop never runs and the code is the single high-nibble
        ' digit.
        For A2 = 2 To 1
            A1 = pvFieldsIntern.FlatRateVatCodeBytes(1 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        pvFields.FlatRateVatCode = Decimal.Parse(sBuilder1.ToString)
        digit = pvFieldsIntern.FlatRateVatCodeBytes(0) And 15
        If digit = 13 Then pvFields.FlatRateVatCode = -pvFields.FlatRateVatCode
        sBuilder1 = New System.Text.StringBuilder(3)
        digit = (pvFieldsIntern.FlatRateVatPriceBytes(2) And 240) / 16
        sBuilder1.Insert(0, digit)
        For A2 = 2 To 3
            A1 = pvFieldsIntern.FlatRateVatPriceBytes(3 - A2)
            digit = A1 And 15
            sBuilder1.Insert(0, digit)
            digit = (A1 And 240) / 16
            sBuilder1.Insert(0, digit)
        Next
        ' Three bytes give five digits, with the separator after three, leaving two decimals.
        pvFields.fldtixpaumwpr = Decimal.Parse(sBuilder1.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        digit = pvFieldsIntern.FlatRateVatPriceBytes(2) And 15
        If digit = 13 Then pvFields.fldtixpaumwpr = -pvFields.fldtixpaumwpr
    End Sub

    ''' <summary>
    ''' Encodes Fields into the 31-byte record at pPtr2 as packed decimal. Each number is formatted
    ''' with a fixed count of decimals, and everything that is not a digit is removed. The last
    ''' digit goes in the high nibble of the final byte, with the sign in its low nibble. The
    ''' remaining digits are packed two per byte from the end toward byte 0, and unused leading
    ''' bytes are zeroed.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim A1 As Integer
        Dim temp1 As String
        Dim x As Integer, negvz As Integer, digit2 As Integer, digit1 As Integer
        ' PadRight fills a short or empty description with spaces so the array has the two
        ' elements the layout declares. The description must not be longer than two characters.
        pvFieldsIntern.ShortCodeChars = pvFields.ShortDescription.PadRight(2).ToCharArray()
        ' F2 fixes the two implied decimals, so 123.456 is rounded to two places. The separator
        ' and minus sign are then stripped. Only digits reach the file, so the stored bytes do not
        ' depend on the culture that formatted them.
        temp1 = pvFields.fldtixtinr.ToString("F2")
        ' The sign nibble is 13 for a negative value and 12 otherwise. Negativity is taken from a
        ' leading "-" in the formatted text.
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        ' A1 is the last byte the pair loop may fill: the field size minus two. Worked example:
        ' 123.45 becomes "12345". Byte 8 is 5*16+12 = 0x5C, byte 7 is 0x34, byte 6 is 0x12, and
        ' bytes 5 to 0 are zeroed.
        A1 = 7
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.AmountBytes(8) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        ' The loop runs down to byte 0, because the condition is A1 >= 0. The amount therefore
        ' stores at most 17 digits, so it round-trips up to 15 integer digits. Leading digits
        ' beyond that are not written.
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.AmountBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        ' With an odd number of digits left, the lone leading digit takes the low nibble of the
        ' next byte, whose high nibble stays 0, if the loop left a byte free.
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.AmountBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        ' Clears every byte before the leading digits. The buffer from AllocHGlobal is not zeroed,
        ' so each byte has to be set here.
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.AmountBytes(A1) = 0
        Next
        ' Position has three bytes and no decimals, and F0 rounds any fraction away. Byte 2 takes
        ' one digit and bytes 1 and 0 a pair each, so positions round-trip up to 99999, the five
        ' digits reading back yields.
        temp1 = pvFields.fldtixpos.ToString("F0")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = 1
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.PositionBytes(2) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.PositionBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.PositionBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.PositionBytes(A1) = 0
        Next
        ' Same three-byte layout as the position, so line numbers round-trip up to 99999.
        temp1 = pvFields.fldtixzeilennr.ToString("F0")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = 1
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.LineNumberBytes(2) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.LineNumberBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.LineNumberBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.LineNumberBytes(A1) = 0
        Next
        ' A 0 in the null-indicator byte before a nullable field means the field holds a value, so
        ' every write stores the field as not null. DBtoStruct never reads these bytes.
        pvFieldsIntern.z_017_tixpauwgnr_nullable = 0
        ' The goods group has two bytes and A1 starts at 0, so the pair loop runs at most once,
        ' for byte 0. Groups round-trip up to 999. For 123, byte 1 is 0x3C and byte 0 is 0x12.
        temp1 = pvFields.GoodsGroupNumber.ToString("F0")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = 0
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.GoodsGroupBytes(1) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.GoodsGroupBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.GoodsGroupBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.GoodsGroupBytes(A1) = 0
        Next
        pvFieldsIntern.z_020_tixpauprozent_nullable = 0
        ' F3 gives three implied decimals in four bytes. Seven digits are stored, so the rate
        ' round-trips up to 9999.999. Worked example: 19 becomes "19000", stored as 00 19 00 0C.
        temp1 = pvFields.fldtixpauprozent.ToString("F3")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = 2
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.FlatRatePercentBytes(3) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.FlatRatePercentBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.FlatRatePercentBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.FlatRatePercentBytes(A1) = 0
        Next
        pvFieldsIntern.z_025_tixpaumwkz_nullable = 0
        ' A1 starts at -1 and the field is a single byte, which holds one digit plus the sign.
        ' Only codes 0 to 9, or their negatives, fit.
        temp1 = pvFields.FlatRateVatCode.ToString("F0")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = -1
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.FlatRateVatCodeBytes(0) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.FlatRateVatCodeBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.FlatRateVatCodeBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.FlatRateVatCodeBytes(A1) = 0
        Next
        pvFieldsIntern.z_027_tixpaumwpr_nullable = 0
        ' Two implied decimals in three bytes, so five digits are stored and the price round-trips
        ' up to 999.99.
        temp1 = pvFields.fldtixpaumwpr.ToString("F2")
        If temp1.Chars(0) = "-" Then negvz = 13 Else negvz = 12
        For x = temp1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(temp1.Chars(x)) Then temp1 = temp1.Remove(x, 1)
        Next
        A1 = 1
        digit1 = Cmmn_ChrToInt(temp1.Chars(temp1.Length - 1))
        pvFieldsIntern.FlatRateVatPriceBytes(2) = negvz + (digit1 * 16)
        x = temp1.Length - 2
        Do While x > 0 And A1 >= 0
            digit2 = Cmmn_ChrToInt(temp1.Chars(x))
            digit1 = Cmmn_ChrToInt(temp1.Chars(x - 1))
            pvFieldsIntern.FlatRateVatPriceBytes(A1) = digit2 + (digit1 * 16)
            A1 -= 1
            x -= 2
        Loop
        If x >= 0 And A1 >= 0 Then pvFieldsIntern.FlatRateVatPriceBytes(A1) = Cmmn_ChrToInt(temp1.Chars(x)) : A1 -= 1
        For A1 = A1 To 0 Step -1
            pvFieldsIntern.FlatRateVatPriceBytes(A1) = 0
        Next
        ' Copies the whole 31-byte structure into the unmanaged data buffer that the insert or
        ' update call sends.
        Marshal.StructureToPtr(CType(pvFieldsIntern, Object), pPtr2, True)
    End Sub

    ''' <summary>
    ''' These are Btrieve open mode values, passed to the engine in the key number.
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
    ''' NoCurrencyChange (-1) asks the engine not to change currency, so no key comes back.
    ''' </summary>
    Public Enum KeyName
        PrimaryIndex = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' These biases are added to the operation code of Get and Step calls.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' These values go in the key number of the Unlock call.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Opens the file at DataPath with BTRCALLID, so the handle belongs to the given client. The
    ''' path goes in the key buffer and the open mode in the key number.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim pOwnerName As IntPtr
        Dim wOwnerNameLength As Int16
        ' One character is appended, and the terminator written below lands on it. The buffer is
        ' one byte longer than the string.
        Dim pFileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim pFileNamePtr As IntPtr
        Dim wFileNameLength As Int16 = System.Text.Encoding.Default.GetByteCount(pFileName) + 1
        Dim indx As Int16
        pFileNamePtr = Marshal.AllocHGlobal(CType(wFileNameLength, Int32))
        ' A blank owner name is sent as a null pointer with length 0, not as an empty string.
        If pvOwnerName.Trim.Length = 0 Then
            wOwnerNameLength = 0
            pOwnerName = IntPtr.Zero
        Else
            wOwnerNameLength = pvOwnerName.Length + 1
            pOwnerName = Marshal.AllocHGlobal(CType(wOwnerNameLength, Int32))
            ' Lengths are counted in characters, so the owner name must encode to one
            ' byte per character in the system ANSI code page.
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, wOwnerNameLength - 1)
            Cmmn_WriteByte(pOwnerName, wOwnerNameLength - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFileName), 0, pFileNamePtr, wFileNameLength - 1)
        ' Terminates the path where the appended character was, so the engine reads the path
        ' followed directly by the zero.
        Cmmn_WriteByte(pFileNamePtr, wFileNameLength - 2, 0)
        indx = BTRCALLID(0, pvPB, pOwnerName, wOwnerNameLength, pFileNamePtr, 255, CType(Mode, Int16), ClientId)
        ' The buffers are only needed for the call and are freed whatever the status.
        If wOwnerNameLength > 0 Then Marshal.FreeHGlobal(pOwnerName)
        Marshal.FreeHGlobal(pFileNamePtr)
        btrOpen = indx
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but on the default client through BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim pOwnerName As IntPtr
        Dim wOwnerNameLength As Int16
        Dim pFileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim pFileNamePtr As IntPtr
        Dim wFileNameLength As Int16 = System.Text.Encoding.Default.GetByteCount(pFileName) + 1
        Dim indx As Int16
        pFileNamePtr = Marshal.AllocHGlobal(CType(wFileNameLength, Int32))
        If pvOwnerName.Trim.Length = 0 Then
            wOwnerNameLength = 0
            pOwnerName = IntPtr.Zero
        Else
            wOwnerNameLength = pvOwnerName.Length + 1
            pOwnerName = Marshal.AllocHGlobal(CType(wOwnerNameLength, Int32))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, wOwnerNameLength - 1)
            Cmmn_WriteByte(pOwnerName, wOwnerNameLength - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFileName), 0, pFileNamePtr, wFileNameLength - 1)
        Cmmn_WriteByte(pFileNamePtr, wFileNameLength - 2, 0)
        indx = BTRCALL(0, pvPB, pOwnerName, wOwnerNameLength, pFileNamePtr, 255, CType(Mode, Int16))
        If wOwnerNameLength > 0 Then Marshal.FreeHGlobal(pOwnerName)
        Marshal.FreeHGlobal(pFileNamePtr)
        btrOpen = indx
    End Function

    ''' <summary>
    ''' Closes the file held in the position block. Further calls on this instance need a new
    ''' btrOpen.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Dim d1 As Int16
        d1 = 0
        btrClose = BTRCALLID(1, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Int16
        Dim d1 As Int16
        d1 = 0
        btrClose = BTRCALL(1, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Inserts the record built from Fields. The returned key is copied into Keys only when the
    ''' call succeeds and a real index is given. With NoCurrencyChange (-1) no key is returned, so
    ''' the buffer is left alone.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            StructtoDB(pData2)
            btrInsert = BTRCALLID(2, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
            If CType(Key_nr, Int16) >= 0 Then
                If btrInsert = 0 Then
                    KBtoVar(pKeyBuf, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData2)
        End Try
    End Function

    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            StructtoDB(pData2)
            btrInsert = BTRCALL(2, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
            If CType(Key_nr, Int16) >= 0 Then
                If btrInsert = 0 Then
                    KBtoVar(pKeyBuf, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData2)
        End Try
    End Function

    ''' <summary>
    ''' Writes Fields over the current record, which a previous Get or Step must have established.
    ''' The rule for updating Keys is the same as for insert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            StructtoDB(pData2)
            btrUpdate = BTRCALLID(3, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
            If CType(Key_nr, Int16) >= 0 Then
                If btrUpdate = 0 Then
                    KBtoVar(pKeyBuf, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData2)
        End Try
    End Function

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Try
            StructtoDB(pData2)
            btrUpdate = BTRCALL(3, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
            If CType(Key_nr, Int16) >= 0 Then
                If btrUpdate = 0 Then
                    KBtoVar(pKeyBuf, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData2)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the current record. The data and key buffers are not used, so both are passed empty
    ''' with length 0.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Dim d1 As Int16
        d1 = 0
        btrDelete = BTRCALLID(4, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Int16
        Dim d1 As Int16
        d1 = 0
        btrDelete = BTRCALL(4, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        ' Reads without a record lock.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' The key buffer is built from Keys before the call. On status 0 the record goes into
        ' Fields and the returned key into Keys. On any other status both keep their previous
        ' values.
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        ' The lock bias is added to the operation code. Get Equal is 5, so a single-wait lock
        ' sends 105 and no lock sends 5.
        btrGetEqual = BTRCALLID(CType(CType(Lock_Bias, Int16) + 5, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetEqual = BTRCALL(CType(CType(Lock_Bias, Int16) + 5, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function


    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetNext = BTRCALLID(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetNext = BTRCALL(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetNext = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller carry one key buffer across successive Get Next calls, so the engine sees
    ''' the buffer the previous Get left behind. When KeyBuffer is zero, a buffer is allocated,
    ''' filled from Keys and handed back. The caller owns it and must free it with
    ''' Marshal.FreeHGlobal, even after a failed call. Keys is never updated here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim retval As Int16
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            retval = BTRCALLID(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        Else
            retval = BTRCALLID(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        End If
        Marshal.FreeHGlobal(pData2)
        btrGetNext = retval
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, on the default client.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim retval As Int16
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            retval = BTRCALL(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        Else
            retval = BTRCALL(CType(CType(Lock_Bias, Int16) + 6, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        End If
        Marshal.FreeHGlobal(pData2)
        btrGetNext = retval
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetPrevious = BTRCALLID(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetPrevious = BTRCALL(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetPrevious = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same pattern as the Get Next overload that takes a KeyBuffer, but with Get Previous (7). The
    ''' caller owns and frees any buffer this allocates.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim retval As Int16
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            retval = BTRCALLID(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        Else
            retval = BTRCALLID(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        End If
        Marshal.FreeHGlobal(pData2)
        btrGetPrevious = retval
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim retval As Int16
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Int32))
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            retval = BTRCALL(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        Else
            retval = BTRCALL(CType(CType(Lock_Bias, Int16) + 7, Int16), pvPB, pData2, pDBL, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If retval = 0 Then DBtoStruct(pData2, pDBL)
        End If
        Marshal.FreeHGlobal(pData2)
        btrGetPrevious = retval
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

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetGreater = BTRCALLID(CType(CType(Lock_Bias, Int16) + 8, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetGreater = BTRCALL(CType(CType(Lock_Bias, Int16) + 8, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetGreater = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetGreaterThanOrEqual = BTRCALLID(CType(CType(Lock_Bias, Int16) + 9, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetGreaterThanOrEqual = BTRCALL(CType(CType(Lock_Bias, Int16) + 9, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetLessThan = BTRCALLID(CType(CType(Lock_Bias, Int16) + 10, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetLessThan = BTRCALL(CType(CType(Lock_Bias, Int16) + 10, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetLessThan = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetLessThanOrEqual = BTRCALLID(CType(CType(Lock_Bias, Int16) + 11, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrGetLessThanOrEqual = BTRCALL(CType(CType(Lock_Bias, Int16) + 11, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function


    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' Get First needs no key input, so VartoKB is skipped and the uninitialised key buffer is
        ' only written by the engine.
        btrGetFirst = BTRCALLID(CType(CType(Lock_Bias, Int16) + 12, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        btrGetFirst = BTRCALL(CType(CType(Lock_Bias, Int16) + 12, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetFirst = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function


    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' Get Last, like Get First, takes no key input.
        btrGetLast = BTRCALLID(CType(CType(Lock_Bias, Int16) + 13, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        btrGetLast = BTRCALL(CType(CType(Lock_Bias, Int16) + 13, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetLast = 0 Then
            DBtoStruct(pData2, pDBL)
            KBtoVar(pKeyBuf, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    ''' <summary>
    ''' Stat fills the data buffer with the file specification. Record length is read from offset 0,
    ''' page size from 2, index count from 4, file version from 5 and record count from 6.
    ''' StatInformation changes only on status 0.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = Short.MaxValue
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        btrGetStat = BTRCALL(15, pvPB, pData2, pDBL, pKeyBuf, pbKBL, -1)
        If btrGetStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pData2, 0)
        If btrGetStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pData2, 2)
        If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pData2, 4)
        If btrGetStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pData2, 5)
        If btrGetStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pData2, 6)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    ''' <summary>
    ''' Sets the engine's current directory from Directory, passed as a zero-terminated ANSI string
    ''' in the key buffer with no position block.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim d2 As IntPtr
        d2 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, d2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(d2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, d2, 0, 0, ClientId)
        Marshal.FreeHGlobal(d2)
    End Function

    Public Overridable Function btrSetDirectory() As Int16
        Dim d2 As IntPtr
        d2 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, d2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(d2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, d2, 0, 0)
        Marshal.FreeHGlobal(d2)
    End Function

    ''' <summary>
    ''' Disk_Drive_nr is passed as the key number. On success, Directory receives the
    ''' zero-terminated path the engine wrote into the 255-byte buffer.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim d2 As IntPtr
        d2 = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, d2, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(d2)
        Marshal.FreeHGlobal(d2)
    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim d2 As IntPtr
        d2 = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, d2, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(d2)
        Marshal.FreeHGlobal(d2)
    End Function

    ''' <summary>
    ''' Position must point to at least four bytes of caller-owned memory. The engine writes the
    ''' current record's four-byte position there.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim p1 As Int16
        p1 = 4
        btrGetPosition = BTRCALLID(22, pvPB, Position, p1, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Dim p1 As Int16
        p1 = 4
        btrGetPosition = BTRCALL(22, pvPB, Position, p1, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Takes a position from btrGetPosition and makes that record current.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        Dim pKeyBuf As IntPtr
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' Get Direct reads the four-byte position from the start of the data buffer, so it is
        ' copied in before the call. The engine then overwrites the buffer with the record. Keys
        ' is not updated.
        Cmmn_WriteInt32(pData2, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALLID(CType(CType(Lock_Bias, Int16) + 23, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetDirectRecord = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        Dim pKeyBuf As IntPtr
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Cmmn_WriteInt32(pData2, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALL(CType(CType(Lock_Bias, Int16) + 23, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetDirectRecord = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        ' Step operations move in physical order and return no key, so Keys keeps its old values
        ' and only Fields changes.
        btrStepNext = BTRCALLID(CType(CType(Lock_Bias, Int16) + 24, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepNext = BTRCALL(CType(CType(Lock_Bias, Int16) + 24, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim p1 As Int16
        ' A zero Position sends data length 0, which suits single-lock and unlock-all requests. A
        ' real pointer sends the four-byte position that identifies one record of a multiple lock.
        If Position = Nothing OrElse Position = IntPtr.Zero Then p1 = 0 Else p1 = 4
        btrUnlock = BTRCALLID(27, pvPB, Position, p1, IntPtr.Zero, 0, CType(UnlockKey, Int16), ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim p1 As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then p1 = 0 Else p1 = 4
        btrUnlock = BTRCALL(27, pvPB, Position, p1, IntPtr.Zero, 0, CType(UnlockKey, Int16))
    End Function

    ''' <summary>
    ''' Clears the owner name on the open file. It needs no buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Dim d1 As Int16
        d1 = 0
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Int16
        Dim d1 As Int16
        d1 = 0
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, d1, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        ' Step First is 33 plus the lock bias. As with the other steps, only Fields is refreshed.
        btrStepFirst = BTRCALLID(CType(CType(Lock_Bias, Int16) + 33, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepFirst = BTRCALL(CType(CType(Lock_Bias, Int16) + 33, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepLast = BTRCALLID(CType(CType(Lock_Bias, Int16) + 34, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepLast = BTRCALL(CType(CType(Lock_Bias, Int16) + 34, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepPrevious = BTRCALLID(CType(CType(Lock_Bias, Int16) + 35, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        btrStepPrevious = BTRCALL(CType(CType(Lock_Bias, Int16) + 35, Int16), pvPB, pData2, pDBL, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        ' The Insert Extended buffer holds a two-byte record count, then a two-byte length and the
        ' 31-byte record for each entry. Worked example: 10 records need 33*10+2 = 332 bytes.
        ' Fields_ext must be set. Because pDBL is Int16, at most 992 records fit in one call.
        pDBL = 33 * pvFieldsExtr.Length + 2
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoDB_ext(pData2)
        btrInsertExtended = BTRCALLID(40, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If CType(Key_nr, Int16) >= 0 Then
            If btrInsertExtended = 0 Then
                KBtoVar(pKeyBuf, CType(Key_nr, Int16))
            End If
        End If
        ' The engine returns the number of records inserted in the first two bytes. The count is
        ' read whatever the status, so it also shows how many records went in before a failure.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData2, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 33 * pvFieldsExtr.Length + 2
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoDB_ext(pData2)
        btrInsertExtended = BTRCALL(40, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If CType(Key_nr, Int16) >= 0 Then
            If btrInsertExtended = 0 Then
                KBtoVar(pKeyBuf, CType(Key_nr, Int16))
            End If
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData2, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        Dim pKeyBuf As IntPtr
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        ' Btrieve expects the percentage in hundredths, from 0 to 10000, so 5000 positions halfway
        ' through the chosen index.
        Cmmn_WriteInt16(pData2, 0, Percentage)
        btrGetByPercentage = BTRCALLID(CType(CType(Lock_Bias, Int16) + 44, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrGetByPercentage = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        pDBL = 31
        pData2 = Marshal.AllocHGlobal(pDBL)
        Dim pKeyBuf As IntPtr
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        Cmmn_WriteInt16(pData2, 0, Percentage)
        btrGetByPercentage = BTRCALL(CType(CType(Lock_Bias, Int16) + 44, Int16), pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrGetByPercentage = 0 Then DBtoStruct(pData2, pDBL)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function
    ''' <summary>
    ''' Gives the current key position as a percentage in hundredths, returned in the first two
    ''' bytes of the data buffer. Percentage is set only on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 4
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrFindPercentage = BTRCALLID(45, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16), ClientId)
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pData2, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pDBL As Int16
        Dim pData2 As IntPtr
        Dim pKeyBuf As IntPtr
        pDBL = 4
        pData2 = Marshal.AllocHGlobal(pDBL)
        pKeyBuf = Marshal.AllocHGlobal(CType(pbKBL, Int32))
        VartoKB(pKeyBuf, CType(Key_nr, Int16))
        btrFindPercentage = BTRCALL(45, pvPB, pData2, pDBL, pKeyBuf, pbKBL, CType(Key_nr, Int16))
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pData2, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData2)
    End Function
End Class
