' Maps one 263-byte record of the Btrieve table account to .NET values and wraps the Btrieve
' operations that read, write and position it. Numeric columns are stored as packed decimal, two
' digits per byte, with the sign in the low nibble of the last byte. Text columns are stored as
' fixed-width character runs. StructtoDB encodes the FieldsClass values into the FieldsClass_priv
' image and marshals it to an unmanaged buffer before inserts and updates, and DBtoStruct runs the
' reverse after every successful read. The record calls share the position block pvPB, so btrOpen
' must succeed first and btrClose ends the session. Each call frees the buffers it allocates for
' itself before returning the engine status, where 0 means success and only then are Fields and,
' for key 0, Keys refreshed.
Option Explicit On

Imports System.Runtime.InteropServices
Imports lybtrcom.Func
Imports lybtrcom.Globals
Imports lybtrcom.Translate

Partial Public Class BtrieveTable22
    ''' <summary>
    ''' Btrieve position block. The engine keeps the open file's cursor and lock state in these 128
    ''' bytes, so the same array goes to every record call from btrOpen to btrClose and must not be
    ''' replaced or cleared while the file is open.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length, 255 bytes. It is both the size each call allocates for its key buffer and
    ''' the length passed to the engine. btrGetDirectory also uses it as the size of the buffer that
    ''' receives the path.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(119) As Byte 'workarray for buildung Integers
    Private pva16(0) As UInt16 'workarray for buildung Integers
    Private pva32(0) As UInt32 'workarray for buildung Integers
    Private pva64(0) As UInt64 'workarray for buildung Integers
    Private pvaSng(0) As Single 'workarray for buildung Integers
    Private pvaDbl(0) As Double 'workarray for buildung Integers
    ''' <summary>
    ''' Default table path. The DataPath constructors keep only its file name and put it under the
    ''' folder they are given.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\karzxsql.mkd"
    ''' <summary>
    ''' Folder that btrSetDirectory sends to the engine and that a successful btrGetDirectory
    ''' overwrites.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. If it is empty or only blanks, the file is opened without an
    ''' owner name: a null pointer with length 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Segments of key 0, decoded from the returned key buffer by KBtoVar after each successful
    ''' keyed read or insert/update.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims every text column it reads. StructtoDB pads with spaces either
    ''' way, so untrimmed values written back come out byte for byte the same.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The current record as .NET values. Successful reads overwrite it, and inserts and updates
    ''' encode it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its length fixes the size of the extended-insert buffer, so
    ''' it must be assigned before that call.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()

    ''' <summary>
    ''' Holds the decoded key-0 segments. The Keys property hands out this object itself, so a
    ''' caller holding it sees the values change after each keyed read.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New PrimaryKeySegments

        ''' <summary>
        ''' KBtoVar writes into whatever object this property returns at the time of the call. After
        ''' the setter replaces it, an earlier reference no longer changes.
        ''' </summary>
        Public Property idx00_key0() As PrimaryKeySegments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As PrimaryKeySegments)
                idx00_key0_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' Segments of key 0 in key-buffer order: Datum in bytes 0-3, RenNr in bytes 4-9 and LineNr
        ''' in bytes 10-12, all packed decimal without decimals. Unlike FieldsClass, these setters
        ''' raise no change events.
        ''' </summary>
        Public Class PrimaryKeySegments
            ''' <summary>
            ''' The trailing braces give each segment's byte length. 4, 6 and 3 bytes hold 7, 11 and
            ''' 5 digits, because the last byte of each shares one digit with the sign nibble.
            ''' </summary>
            Private sgm00_rzxdatum_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxdatum(00) {4}
            Private sgm01_rzxrenr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxrenr(00) {6}
            Private sgm02_rzxzeilennr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxzeilennr(00) {3}

            ''' <summary>
            ''' Filled only by KBtoVar from key bytes 0-3. For example, bytes 12 34 56 7C give
            ''' 1234567.
            ''' </summary>
            Public Property Datum() As Decimal
                Get
                    Return sgm00_rzxdatum_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_rzxdatum_priv = Value
                End Set
            End Property

            Public Property RenNr() As Decimal
                Get
                    Return sgm01_rzxrenr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm01_rzxrenr_priv = Value
                End Set
            End Property

            Public Property LineNr() As Decimal
                Get
                    Return sgm02_rzxzeilennr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm02_rzxzeilennr_priv = Value
                End Set
            End Property
        End Class
    End Class

    'Fields
    <StructLayout(LayoutKind.Sequential, pack:=1, Size:=263)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Byte image of one record. It is sequential with pack 1 and size 263, so each member sits
        ''' at the offset in its trailing comment, and the last text run ends at 223 + 40 = 263.
        ''' initi sizes the packed-decimal arrays. StructtoDB writes into them element by element,
        ''' so they must exist first, either from initi or from PtrToStructure in DBtoStruct. The
        ''' text arrays are not created here because StructtoDB assigns them whole.
        ''' </summary>
        Friend Sub initi()
            ReDim _datumBytes(3)
            ReDim _renrBytes(5)
            ReDim _lineNrBytes(2)
            ReDim _nettoBytes(4)
            ReDim _vatPercentBytes(2)
            ReDim _vatAmountBytes(4)
            ReDim _quotaAmountBytes(4)
            ReDim _foreignRateBytes(3)
            ReDim _discountCodeBytes(1)
            ReDim _currencyAmountBytes(4)
        End Sub

        ''' <summary>
        ''' Packed decimal, 4 bytes = 7 digits. Bytes 0-2 hold two digits each, high nibble first.
        ''' Byte 3 holds the last digit in its high nibble and the sign in its low nibble, &amp;HC
        ''' for plus and &amp;HD for minus.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend _datumBytes() As Byte '1.1 account.rzxdatum(00) {4} Binary | 0000 | 4
        ''' <summary>
        ''' 6 bytes = 11 digits, integer. The key columns Datum, RenNr and LineNr have no null
        ''' indicator byte before them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend _renrBytes() As Byte '1.1 account.rzxrenr(00) {6} Binary | 0004 | 6
        ''' <summary>
        ''' 3 bytes = 5 digits, integer, so LineNr values run up to 99999 in magnitude.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _lineNrBytes() As Byte '1.1 account.rzxzeilennr(00) {3} Binary | 0010 | 3
        ''' <summary>
        ''' Null indicator byte in front of a nullable column. StructtoDB always writes 0 to it and
        ''' DBtoStruct never reads it, so a stored null loads as whatever bytes the column holds.
        ''' </summary>
        Friend z_013_rzxnetto_nullable As Byte '0013 Boolean Value is Null
        ''' <summary>
        ''' 5 bytes = 9 digits, and DBtoStruct treats the last two as decimals.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend _nettoBytes() As Byte '1.1 account.rzxnetto(00) {5} Binary | 0014 | 5
        Friend z_019_rzxmwpr_nullable As Byte '0019 Boolean Value is Null
        ''' <summary>
        ''' 3 bytes = 5 digits: three integer digits and two decimals, so at most 999.99.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _vatPercentBytes() As Byte '1.1 account.rzxmwpr(00) {3} Binary | 0020 | 3
        Friend z_023_rzxmwst_nullable As Byte '0023 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend _vatAmountBytes() As Byte '1.1 account.rzxmwst(00) {5} Binary | 0024 | 5
        Friend z_029_rzxqubetr_nullable As Byte '0029 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend _quotaAmountBytes() As Byte '1.1 account.rzxqubetr(00) {5} Binary | 0030 | 5
        Friend z_035_rzxquzabez_nullable As Byte '0035 Boolean Value is Null
        ''' <summary>
        ''' Text is held as a fixed count of chars. The offsets show one byte per char on the
        ''' record, so these 40 chars fill bytes 36 to 75.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend _discountDescChars() As Char '1.1 account.rzxquzabez(00) {40} String | 0036 | 40
        Friend z_076_rzxquzakurz_nullable As Byte '0076 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend _discountShortChars() As Char '1.1 account.rzxquzakurz(00) {2} String | 0077 | 2
        Friend z_079_rzxqufwkurz_nullable As Byte '0079 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _foreignCurrShortChars() As Char '1.1 account.rzxqufwkurz(00) {3} String | 0080 | 3
        Friend z_083_rzxqufwkurs_nullable As Byte '0083 Boolean Value is Null
        ''' <summary>
        ''' 4 bytes = 7 digits: four integer digits and three decimals.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend _foreignRateBytes() As Byte '1.1 account.rzxqufwkurs(00) {4} Binary | 0084 | 4
        Friend z_088_rzxquzacode_nullable As Byte '0088 Boolean Value is Null
        ''' <summary>
        ''' 2 bytes = 3 digits, integer, so 0 to 999 in magnitude.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend _discountCodeBytes() As Byte '1.1 account.rzxquzacode(00) {2} Binary | 0089 | 2
        Friend z_091_rzxwaerebetr_nullable As Byte '0091 Boolean Value is Null
        ''' <summary>
        ''' 5 bytes = 9 digits with two decimals, like the other amount columns.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend _currencyAmountBytes() As Byte '1.1 account.rzxwaerebetr(00) {5} Binary | 0092 | 5
        Friend z_097_rzxwaekurz_nullable As Byte '0097 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend _currencyShortChars() As Char '1.1 account.rzxwaekurz(00) {3} String | 0098 | 3
        Friend z_101_rzxbem_nullable As Byte '0101 Boolean Value is Null
        ''' <summary>
        ''' Largest text run, 120 bytes from offset 102.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=120)> Friend _remarksChars() As Char '1.1 account.rzxbem(00) {120} String | 0102 | 120
        Friend z_222_rzxtextdiv_nullable As Byte '0222 Boolean Value is Null
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend _textDivChars() As Char '1.1 account.rzxtextdiv(00) {40} String | 0223 | 40
    End Structure '1.1 account
    ''' <summary>
    ''' Scratch image shared by DBtoStruct and StructtoDB. A read replaces it entirely, and a write
    ''' overwrites every member before marshaling, so no member carries stale bytes into the buffer.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' The record as Decimal and String values. PropertyChanged is raised for a property only when
    ''' its setter receives a different value, so after each read a bound client sees one event per
    ''' column that changed from the previous record.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing values. The 0 defaults encode as a packed zero with a plus sign, for example 00
        ''' 00 00 0C for the 4-byte Datum.
        ''' </summary>
        Private fldrzxdatum_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxdatum(00) {4}
        Private fldrzxrenr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxrenr(00) {6}
        Private fldrzxzeilennr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxzeilennr(00) {3}
        Private fldrzxnetto_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxnetto(00) {5}
        Private fldrzxmwpr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxmwpr(00) {3}
        Private fldrzxmwst_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxmwst(00) {5}
        Private fldrzxqubetr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxqubetr(00) {5}
        Private fldrzxquzabez_priv As String = String.Empty '1.1 account.rzxquzabez(00) {40}
        Private fldrzxquzakurz_priv As String = String.Empty '1.1 account.rzxquzakurz(00) {2}
        Private fldrzxqufwkurz_priv As String = String.Empty '1.1 account.rzxqufwkurz(00) {3}
        Private fldrzxqufwkurs_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxqufwkurs(00) {4}
        Private fldrzxquzacode_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxquzacode(00) {2}
        Private fldrzxwaerebetr_priv As Decimal = Convert.ToDecimal(0) '1.1 account.rzxwaerebetr(00) {5}
        Private fldrzxwaekurz_priv As String = String.Empty '1.1 account.rzxwaekurz(00) {3}
        Private fldrzxbem_priv As String = String.Empty '1.1 account.rzxbem(00) {120}
        Private fldrzxtextdiv_priv As String = String.Empty '1.1 account.rzxtextdiv(00) {40}

        ''' <summary>
        ''' Integer column of 7 digits. StructtoDB formats it with F0, so a fraction assigned here
        ''' is rounded away when written.
        ''' </summary>
        Public Property Datum() As Decimal '1.1 account.rzxdatum(00) {4}
            Get
                Return fldrzxdatum_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                ' The inequality test keeps repeated assignments from raising PropertyChanged, for
                ' example a read that returns the same value again.
                If Not (fldrzxdatum_priv = p_NewVal) Then
                    fldrzxdatum_priv = p_NewVal
                    OnPropertyChanged("Datum")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer column of 11 digits. When written, a longer value loses its leading digits, as
        ''' StructtoDB shows.
        ''' </summary>
        Public Property RenNr() As Decimal '1.1 account.rzxrenr(00) {6}
            Get
                Return fldrzxrenr_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxrenr_priv = p_NewVal) Then
                    fldrzxrenr_priv = p_NewVal
                    OnPropertyChanged("RenNr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer column of 5 digits, up to 99999 in magnitude.
        ''' </summary>
        Public Property LineNr() As Decimal '1.1 account.rzxzeilennr(00) {3}
            Get
                Return fldrzxzeilennr_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxzeilennr_priv = p_NewVal) Then
                    fldrzxzeilennr_priv = p_NewVal
                    OnPropertyChanged("LineNr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amount with two decimals: 7 integer digits and 2 fractional. For example, 12345678.90
        ''' loses its leading 1 when written and reads back as 2345678.90.
        ''' </summary>
        Public Property Netto() As Decimal '1.1 account.rzxnetto(00) {5}
            Get
                Return fldrzxnetto_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxnetto_priv = p_NewVal) Then
                    fldrzxnetto_priv = p_NewVal
                    OnPropertyChanged("Netto")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Percentage with two decimals, at most 999.99. For example, 19 is written as the bytes 01
        ''' 90 0C.
        ''' </summary>
        Public Property VatPercent() As Decimal '1.1 account.rzxmwpr(00) {3}
            Get
                Return fldrzxmwpr_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxmwpr_priv = p_NewVal) Then
                    fldrzxmwpr_priv = p_NewVal
                    OnPropertyChanged("VatPercent")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amount with the same 7 + 2 digit split as Netto.
        ''' </summary>
        Public Property VatAmount() As Decimal '1.1 account.rzxmwst(00) {5}
            Get
                Return fldrzxmwst_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxmwst_priv = p_NewVal) Then
                    fldrzxmwst_priv = p_NewVal
                    OnPropertyChanged("VatAmount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amount with the same 7 + 2 digit split as Netto.
        ''' </summary>
        Public Property QuotaAmount() As Decimal '1.1 account.rzxqubetr(00) {5}
            Get
                Return fldrzxqubetr_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxqubetr_priv = p_NewVal) Then
                    fldrzxqubetr_priv = p_NewVal
                    OnPropertyChanged("QuotaAmount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written padded with spaces to 40 chars. PadRight never shortens, so a value must fit in
        ''' 40 characters to give an array of the declared length.
        ''' </summary>
        Public Property DiscountDescription() As String '1.1 account.rzxquzabez(00) {40}
            Get
                Return fldrzxquzabez_priv
            End Get
            Set(ByVal p_NewVal As String)
                ' VB string = treats Nothing and an empty string as equal. Assigning Nothing over
                ' an empty value therefore changes nothing and raises no event.
                If Not (fldrzxquzabez_priv = p_NewVal) Then
                    fldrzxquzabez_priv = p_NewVal
                    OnPropertyChanged("DiscountDescription")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Two-character text column. Shorter values are space-padded when written.
        ''' </summary>
        Public Property DiscountShort() As String '1.1 account.rzxquzakurz(00) {2}
            Get
                Return fldrzxquzakurz_priv
            End Get
            Set(ByVal p_NewVal As String)
                If Not (fldrzxquzakurz_priv = p_NewVal) Then
                    fldrzxquzakurz_priv = p_NewVal
                    OnPropertyChanged("DiscountShort")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Three-character text column. Shorter values are space-padded when written.
        ''' </summary>
        Public Property ForeignCurrencyShort() As String '1.1 account.rzxqufwkurz(00) {3}
            Get
                Return fldrzxqufwkurz_priv
            End Get
            Set(ByVal p_NewVal As String)
                If Not (fldrzxqufwkurz_priv = p_NewVal) Then
                    fldrzxqufwkurz_priv = p_NewVal
                    OnPropertyChanged("ForeignCurrencyShort")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rate with three decimals, encoded with F3: four integer digits, so values up to
        ''' 9999.999.
        ''' </summary>
        Public Property ForeignRate() As Decimal '1.1 account.rzxqufwkurs(00) {4}
            Get
                Return fldrzxqufwkurs_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxqufwkurs_priv = p_NewVal) Then
                    fldrzxqufwkurs_priv = p_NewVal
                    OnPropertyChanged("ForeignRate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer column of 3 digits. A value of 1234 loses its leading 1 and is stored as 234.
        ''' </summary>
        Public Property DiscountCode() As Decimal '1.1 account.rzxquzacode(00) {2}
            Get
                Return fldrzxquzacode_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxquzacode_priv = p_NewVal) Then
                    fldrzxquzacode_priv = p_NewVal
                    OnPropertyChanged("DiscountCode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Amount with the same 7 + 2 digit split as Netto.
        ''' </summary>
        Public Property CurrencyAmount() As Decimal '1.1 account.rzxwaerebetr(00) {5}
            Get
                Return fldrzxwaerebetr_priv
            End Get
            Set(ByVal p_NewVal As Decimal)
                If Not (fldrzxwaerebetr_priv = p_NewVal) Then
                    fldrzxwaerebetr_priv = p_NewVal
                    OnPropertyChanged("CurrencyAmount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Three-character text column, padded like the other text columns.
        ''' </summary>
        Public Property CurrencyShort() As String '1.1 account.rzxwaekurz(00) {3}
            Get
                Return fldrzxwaekurz_priv
            End Get
            Set(ByVal p_NewVal As String)
                If Not (fldrzxwaekurz_priv = p_NewVal) Then
                    fldrzxwaekurz_priv = p_NewVal
                    OnPropertyChanged("CurrencyShort")
                End If
            End Set
        End Property

        ''' <summary>
        ''' 120-character text column. Longer values do not fit the declared array length.
        ''' </summary>
        Public Property Remarks() As String '1.1 account.rzxbem(00) {120}
            Get
                Return fldrzxbem_priv
            End Get
            Set(ByVal p_NewVal As String)
                If Not (fldrzxbem_priv = p_NewVal) Then
                    fldrzxbem_priv = p_NewVal
                    OnPropertyChanged("Remarks")
                End If
            End Set
        End Property

        ''' <summary>
        ''' 40-character text column, the last member of the record image.
        ''' </summary>
        Public Property TextDivision() As String '1.1 account.rzxtextdiv(00) {40}
            Get
                Return fldrzxtextdiv_priv
            End Get
            Set(ByVal p_NewVal As String)
                If Not (fldrzxtextdiv_priv = p_NewVal) Then
                    fldrzxtextdiv_priv = p_NewVal
                    OnPropertyChanged("TextDivision")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised by OnPropertyChanged with the name of the property whose value changed.
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so code elsewhere in the assembly can raise the event with any
        ''' property name it passes.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' These shortcuts reach through pvFields. After Fields is replaced, they read and write the
    ''' new object, and change events come from whichever FieldsClass is current at the time.
    ''' </summary>
    Public Property Datum() As Decimal
        Get
            Return pvFields.Datum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Datum = Value
        End Set
    End Property

    Public Property RenNr() As Decimal
        Get
            Return pvFields.RenNr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.RenNr = Value
        End Set
    End Property

    Public Property LineNr() As Decimal
        Get
            Return pvFields.LineNr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.LineNr = Value
        End Set
    End Property

    Public Property Netto() As Decimal
        Get
            Return pvFields.Netto
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Netto = Value
        End Set
    End Property

    Public Property VatPercent() As Decimal
        Get
            Return pvFields.VatPercent
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatPercent = Value
        End Set
    End Property

    Public Property VatAmount() As Decimal
        Get
            Return pvFields.VatAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatAmount = Value
        End Set
    End Property

    Public Property QuotaAmount() As Decimal
        Get
            Return pvFields.QuotaAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.QuotaAmount = Value
        End Set
    End Property

    Public Property DiscountDescription() As String
        Get
            Return pvFields.DiscountDescription
        End Get
        Set(ByVal Value As String)
            pvFields.DiscountDescription = Value
        End Set
    End Property

    Public Property DiscountShort() As String
        Get
            Return pvFields.DiscountShort
        End Get
        Set(ByVal Value As String)
            pvFields.DiscountShort = Value
        End Set
    End Property

    Public Property ForeignCurrencyShort() As String
        Get
            Return pvFields.ForeignCurrencyShort
        End Get
        Set(ByVal Value As String)
            pvFields.ForeignCurrencyShort = Value
        End Set
    End Property

    Public Property ForeignRate() As Decimal
        Get
            Return pvFields.ForeignRate
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ForeignRate = Value
        End Set
    End Property

    Public Property DiscountCode() As Decimal
        Get
            Return pvFields.DiscountCode
        End Get
        Set(ByVal Value As Decimal)
            pvFields.DiscountCode = Value
        End Set
    End Property

    Public Property CurrencyAmount() As Decimal
        Get
            Return pvFields.CurrencyAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.CurrencyAmount = Value
        End Set
    End Property

    Public Property CurrencyShort() As String
        Get
            Return pvFields.CurrencyShort
        End Get
        Set(ByVal Value As String)
            pvFields.CurrencyShort = Value
        End Set
    End Property

    Public Property Remarks() As String
        Get
            Return pvFields.Remarks
        End Get
        Set(ByVal Value As String)
            pvFields.Remarks = Value
        End Set
    End Property

    Public Property TextDivision() As String
        Get
            Return pvFields.TextDivision
        End Get
        Set(ByVal Value As String)
            pvFields.TextDivision = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing Fields swaps the object that reads fill and writes encode. Handlers attached to
    ''' the old instance's PropertyChanged stop receiving events.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Array consumed by btrInsertExtended. Its element count sets the size of the extended-insert
    ''' buffer.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Key numbers passed to the engine. On insert and update, -1 keeps the current position
    ''' unchanged, and the wrappers then skip decoding the key buffer. KBtoVar decodes only key 0.
    ''' </summary>
    Public Enum KeyName
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' btrOpen passes the chosen mode to the engine in the key-number argument of the Open call.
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
    ''' Lock biases are added to the operation code. For example, GetEqual plus 200 asks for a
    ''' single no-wait record lock together with the read, and NoRecordLock adds nothing.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number of the Unlock call. The one-of-multiple form needs the record's
    ''' 4-byte position as the data buffer in btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Decodes the key buffer the engine returned into pvKeys, and does so only for key 0; any
    ''' other key number leaves pvKeys as it was. Each segment is read from its last byte backwards.
    ''' The high nibble of that last byte is the final digit, then each earlier byte puts its low
    ''' and then its high nibble at the front of the string. For example, bytes 12 34 56 7C at
    ''' offsets 0-3 give Datum 1234567.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        If pKey = 0 Then
            Dim vLop As Int32
            Dim vSBld As New Text.StringBuilder(6)
            ' RenNr occupies key bytes 4-9. Byte 9 supplies the last digit in its high nibble and
            ' the sign in its low nibble.
            Dim vByte As Int32 = CInt((Cmmn_ReadByte(pPtr4, 9) And &HF0) / 16)

            vSBld.Insert(0, vByte)
            vLop = 2
            ' vLop 2 to 6 reads bytes 8 down to 4, two digits each, so the 11-digit string is
            ' built from right to left.
            While vLop <= 6
                vByte = Marshal.ReadByte(pPtr4, 10 - vLop)
                vSBld.Insert(0, vByte And &HF)
                vSBld.Insert(0, CInt((vByte And &HF0) / 16))
                vLop += 1
            End While
            pvKeys.idx00_key0.RenNr = Decimal.Parse(vSBld.ToString())
            ' Only a sign nibble of &HD makes the value negative. &HC and any other nibble leave
            ' it positive.
            If (Cmmn_ReadByte(pPtr4, 9) And &HF) = &HD Then
                pvKeys.idx00_key0.RenNr = Decimal.Negate(pvKeys.idx00_key0.RenNr)
            End If
            vSBld = New Text.StringBuilder(3)
            ' LineNr occupies bytes 10-12. The loop reads bytes 11 and 10 after the sign byte 12,
            ' for 5 digits.
            vByte = CInt((Cmmn_ReadByte(pPtr4, 12) And &HF0) / 16)

            vSBld.Insert(0, vByte)
            vLop = 2
            While vLop <= 3
                vByte = Marshal.ReadByte(pPtr4, 13 - vLop)
                vSBld.Insert(0, vByte And &HF)
                vSBld.Insert(0, CInt((vByte And &HF0) / 16))
                vLop += 1
            End While
            pvKeys.idx00_key0.LineNr = Decimal.Parse(vSBld.ToString())
            If (Cmmn_ReadByte(pPtr4, 12) And &HF) = &HD Then
                pvKeys.idx00_key0.LineNr = Decimal.Negate(pvKeys.idx00_key0.LineNr)
            End If
            vSBld = New Text.StringBuilder(4)
            ' Datum occupies bytes 0-3. The loop reads bytes 2, 1 and 0 after the sign byte 3, for
            ' 7 digits.
            vByte = CInt((Cmmn_ReadByte(pPtr4, 3) And &HF0) / 16)

            vSBld.Insert(0, vByte)
            vLop = 2
            While vLop <= 4
                vByte = Marshal.ReadByte(pPtr4, 4 - vLop)
                vSBld.Insert(0, vByte And &HF)
                vSBld.Insert(0, CInt((vByte And &HF0) / 16))
                vLop += 1
            End While
            ' Decimal.Parse accepts the leading zeros the packed form carries. For example,
            ' "0000042" gives 42.
            pvKeys.idx00_key0.Datum = Decimal.Parse(vSBld.ToString())
            If (Cmmn_ReadByte(pPtr4, 3) And &HF) = &HD Then
                pvKeys.idx00_key0.Datum = Decimal.Negate(pvKeys.idx00_key0.Datum)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies a fetched record from the unmanaged buffer into pvFieldsIntern, then decodes each
    ''' column into pvFields through its property setters, so PropertyChanged fires for each column
    ''' that differs from the previous record. Packed columns are decoded as in KBtoVar. Then the
    ''' current culture's decimal separator is inserted at the column's fixed position, and
    ''' Decimal.Parse reads the string in that same culture. The buffer must hold at least 263
    ''' bytes.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim vLop As Int32
        Dim vSBld As Text.StringBuilder
        Dim vByte As Int32

        ' PtrToStructure allocates fresh arrays of the declared sizes and reads all 263 bytes,
        ' including the null indicator bytes that are not looked at afterwards.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        vSBld = New Text.StringBuilder(4)
        vByte = CInt((pvFieldsIntern._datumBytes(3) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 4
            vByte = pvFieldsIntern._datumBytes(4 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        pvFields.Datum = Decimal.Parse(vSBld.ToString())
        If (pvFieldsIntern._datumBytes(3) And &HF) = &HD Then
            pvFields.Datum = Decimal.Negate(pvFields.Datum)
        End If
        ' RenNr: byte 5 holds the last digit and sign, and bytes 4 to 0 add two digits each, 11 in
        ' all.
        vSBld = New Text.StringBuilder(6)
        vByte = CInt((pvFieldsIntern._renrBytes(5) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 6
            vByte = pvFieldsIntern._renrBytes(6 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        pvFields.RenNr = Decimal.Parse(vSBld.ToString())
        If (pvFieldsIntern._renrBytes(5) And &HF) = &HD Then
            pvFields.RenNr = Decimal.Negate(pvFields.RenNr)
        End If
        ' LineNr: byte 2 holds the last digit and sign, and bytes 1 and 0 add four more digits.
        vSBld = New Text.StringBuilder(3)
        vByte = CInt((pvFieldsIntern._lineNrBytes(2) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 3
            vByte = pvFieldsIntern._lineNrBytes(3 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        pvFields.LineNr = Decimal.Parse(vSBld.ToString())
        If (pvFieldsIntern._lineNrBytes(2) And &HF) = &HD Then
            pvFields.LineNr = Decimal.Negate(pvFields.LineNr)
        End If
        ' Netto: 9 digits from byte 4 back to byte 0.
        vSBld = New Text.StringBuilder(5)
        vByte = CInt((pvFieldsIntern._nettoBytes(4) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 5
            vByte = pvFieldsIntern._nettoBytes(5 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' Inserting the separator after 7 digits splits the 9 digits into 7 integer and 2
        ' fractional. For example, bytes 00 00 12 34 5C give "000012345", then "0000123.45" in a
        ' culture with a dot, and finally 123.45.
        pvFields.Netto = Decimal.Parse(vSBld.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._nettoBytes(4) And &HF) = &HD Then
            pvFields.Netto = Decimal.Negate(pvFields.Netto)
        End If
        ' VatPercent: 5 digits from byte 2 back to byte 0.
        vSBld = New Text.StringBuilder(3)
        vByte = CInt((pvFieldsIntern._vatPercentBytes(2) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 3
            vByte = pvFieldsIntern._vatPercentBytes(3 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' 3 integer digits and 2 decimals. For example, bytes 01 90 0C give "01900", then
        ' "019.00", and finally 19.
        pvFields.VatPercent = Decimal.Parse(vSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._vatPercentBytes(2) And &HF) = &HD Then
            pvFields.VatPercent = Decimal.Negate(pvFields.VatPercent)
        End If
        vSBld = New Text.StringBuilder(5)
        vByte = CInt((pvFieldsIntern._vatAmountBytes(4) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 5
            vByte = pvFieldsIntern._vatAmountBytes(5 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' Same 7 + 2 split as Netto.
        pvFields.VatAmount = Decimal.Parse(vSBld.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._vatAmountBytes(4) And &HF) = &HD Then
            pvFields.VatAmount = Decimal.Negate(pvFields.VatAmount)
        End If
        vSBld = New Text.StringBuilder(5)
        vByte = CInt((pvFieldsIntern._quotaAmountBytes(4) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 5
            vByte = pvFieldsIntern._quotaAmountBytes(5 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' Same 7 + 2 split as Netto.
        pvFields.QuotaAmount = Decimal.Parse(vSBld.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._quotaAmountBytes(4) And &HF) = &HD Then
            pvFields.QuotaAmount = Decimal.Negate(pvFields.QuotaAmount)
        End If
        ' Text is taken as stored, space padding included, unless TrimStrings is set. Trim also
        ' removes leading white space, but zero characters are not white space and stay in the
        ' string.
        If pvTrimStrings Then
            pvFields.DiscountDescription = New String(pvFieldsIntern._discountDescChars).Trim()
        Else
            pvFields.DiscountDescription = New String(pvFieldsIntern._discountDescChars)
        End If
        If pvTrimStrings Then
            pvFields.DiscountShort = New String(pvFieldsIntern._discountShortChars).Trim()
        Else
            pvFields.DiscountShort = New String(pvFieldsIntern._discountShortChars)
        End If
        If pvTrimStrings Then
            pvFields.ForeignCurrencyShort = New String(pvFieldsIntern._foreignCurrShortChars).Trim()
        Else
            pvFields.ForeignCurrencyShort = New String(pvFieldsIntern._foreignCurrShortChars)
        End If
        ' ForeignRate: 7 digits from byte 3 back to byte 0.
        vSBld = New Text.StringBuilder(4)
        vByte = CInt((pvFieldsIntern._foreignRateBytes(3) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 4
            vByte = pvFieldsIntern._foreignRateBytes(4 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' 4 integer digits and 3 decimals. For example, bytes 00 01 25 0C give "0001250", then
        ' "0001.250", and finally 1.25.
        pvFields.ForeignRate = Decimal.Parse(vSBld.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._foreignRateBytes(3) And &HF) = &HD Then
            pvFields.ForeignRate = Decimal.Negate(pvFields.ForeignRate)
        End If
        ' DiscountCode: the loop runs once, for byte 0, giving 3 digits in all with the high
        ' nibble of byte 1.
        vSBld = New Text.StringBuilder(2)
        vByte = CInt((pvFieldsIntern._discountCodeBytes(1) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 2
            vByte = pvFieldsIntern._discountCodeBytes(2 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' No separator is inserted, because this column has no decimals.
        pvFields.DiscountCode = Decimal.Parse(vSBld.ToString())
        If (pvFieldsIntern._discountCodeBytes(1) And &HF) = &HD Then
            pvFields.DiscountCode = Decimal.Negate(pvFields.DiscountCode)
        End If
        vSBld = New Text.StringBuilder(5)
        vByte = CInt((pvFieldsIntern._currencyAmountBytes(4) And &HF0) / 16)
        vSBld.Insert(0, vByte)
        vLop = 2
        While vLop <= 5
            vByte = pvFieldsIntern._currencyAmountBytes(5 - vLop)
            vSBld.Insert(0, vByte And &HF)
            vSBld.Insert(0, CInt((vByte And &HF0) / 16))
            vLop += 1
        End While
        ' Same 7 + 2 split as Netto.
        pvFields.CurrencyAmount = Decimal.Parse(vSBld.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        If (pvFieldsIntern._currencyAmountBytes(4) And &HF) = &HD Then
            pvFields.CurrencyAmount = Decimal.Negate(pvFields.CurrencyAmount)
        End If
        ' Same trimming rule for the three-character column.
        If pvTrimStrings Then
            pvFields.CurrencyShort = New String(pvFieldsIntern._currencyShortChars).Trim()
        Else
            pvFields.CurrencyShort = New String(pvFieldsIntern._currencyShortChars)
        End If
        ' Same trimming rule for the 120-character column.
        If pvTrimStrings Then
            pvFields.Remarks = New String(pvFieldsIntern._remarksChars).Trim()
        Else
            pvFields.Remarks = New String(pvFieldsIntern._remarksChars)
        End If
        ' Same trimming rule for the last text column.
        If pvTrimStrings Then
            pvFields.TextDivision = New String(pvFieldsIntern._textDivChars).Trim()
        Else
            pvFields.TextDivision = New String(pvFieldsIntern._textDivChars)
        End If
    End Sub
    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and marshals it into pPtr2, which must point to at
    ''' least 263 writable bytes. For each packed column, the value is formatted with the column's
    ''' scale (F0, F2 or F3 in the current culture) and the sign is taken from a leading minus.
    ''' Characters that Cmmn_IsDigit rejects are then removed, and the digits are packed from the
    ''' right. The last digit shares the last byte with the sign, earlier digits fill the bytes
    ''' before it two at a time, and bytes they do not reach become 0. Digits that do not fit are
    ''' dropped from the front without an error.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim vLop As Int32
        Dim vStr As String
        Dim vPos As Int32
        Dim vHSgnChr, vLSgnChr As Integer

        ' F0 rounds any fraction away, so Datum is stored as a whole number.
        vStr = pvFields.Datum.ToString("F0")
        ' The sign nibble is chosen before the minus is stripped: &HD for negative, &HC otherwise.
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        ' The loop walks right to left, so Remove never shifts characters that are still to be
        ' checked.
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' vPos starts one byte before the sign byte, so Datum's digit pairs go to bytes 2, 1 and
        ' 0.
        vPos = 2
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        ' For 1234567, the last digit 7 and the sign &HC give &H7C here. The pairs 56, 34 and 12
        ' then fill bytes 2, 1 and 0.
        pvFieldsIntern._datumBytes(3) = vHSgnChr + vLSgnChr * &H10
        ' vLop points at the second-to-last digit. With 8 digits such as 12345678, the pairs fill
        ' bytes 2 to 0 and vPos goes below 0 with the leading 1 unread, so 2345678 is stored.
        vLop = vStr.Length - 2
        ' Pairs of digits fill bytes vPos down to 0, right to left, with the later digit in the
        ' low nibble. The loop ends after byte 0 or when fewer than two digits remain.
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._datumBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        ' A single digit left over goes alone into the low nibble of the next byte. For example,
        ' 42 is packed as 00 00 04 2C.
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._datumBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        ' Bytes the digits did not reach are zeroed. This matters because pvFieldsIntern still
        ' holds the previous record's bytes.
        While vPos >= 0
            pvFieldsIntern._datumBytes(vPos) = &H0
            vPos -= 1
        End While

        ' RenNr uses the same packing into 6 bytes, up to 11 digits.
        vStr = pvFields.RenNr.ToString("F0")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' Pairs fill bytes 4 down to 0 after the sign byte 5.
        vPos = 4
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._renrBytes(5) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._renrBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._renrBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._renrBytes(vPos) = &H0
            vPos -= 1
        End While

        ' LineNr uses the same packing into 3 bytes, up to 5 digits.
        vStr = pvFields.LineNr.ToString("F0")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' Pairs fill bytes 1 and 0 after the sign byte 2.
        vPos = 1
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._lineNrBytes(2) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._lineNrBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._lineNrBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._lineNrBytes(vPos) = &H0
            vPos -= 1
        End While

        ' The column is marked non-null on every write, whatever its value.
        pvFieldsIntern.z_013_rzxnetto_nullable = &H0
        ' F2 rounds to two decimals. With the sign and separator gone, 123.45 leaves the digits
        ' 12345, which pack as 00 00 12 34 5C.
        vStr = pvFields.Netto.ToString("F2")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' Pairs fill bytes 3 down to 0 after the sign byte 4, so 9 digits fit.
        vPos = 3
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._nettoBytes(4) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._nettoBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._nettoBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._nettoBytes(vPos) = &H0
            vPos -= 1
        End While

        ' The column is marked non-null. For example, 19 becomes "19.00", leaving the digits 1900,
        ' which pack as 01 90 0C.
        pvFieldsIntern.z_019_rzxmwpr_nullable = &H0
        vStr = pvFields.VatPercent.ToString("F2")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' Pairs fill bytes 1 and 0 after the sign byte 2, so 5 digits fit.
        vPos = 1
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._vatPercentBytes(2) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._vatPercentBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._vatPercentBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._vatPercentBytes(vPos) = &H0
            vPos -= 1
        End While

        ' VatAmount is packed like Netto: 5 bytes, two decimals.
        pvFieldsIntern.z_023_rzxmwst_nullable = &H0
        vStr = pvFields.VatAmount.ToString("F2")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        vPos = 3
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._vatAmountBytes(4) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._vatAmountBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._vatAmountBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._vatAmountBytes(vPos) = &H0
            vPos -= 1
        End While

        ' QuotaAmount is packed like Netto: 5 bytes, two decimals.
        pvFieldsIntern.z_029_rzxqubetr_nullable = &H0
        vStr = pvFields.QuotaAmount.ToString("F2")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        vPos = 3
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._quotaAmountBytes(4) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._quotaAmountBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._quotaAmountBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._quotaAmountBytes(vPos) = &H0
            vPos -= 1
        End While

        ' Each text column is marked non-null and padded with spaces to its full width. A Nothing
        ' value makes PadRight throw NullReferenceException.
        pvFieldsIntern.z_035_rzxquzabez_nullable = &H0
        ' The resulting array replaces the old one, so stale characters from a previous record
        ' cannot remain.
        pvFieldsIntern._discountDescChars = pvFields.DiscountDescription.PadRight(40).ToCharArray

        pvFieldsIntern.z_076_rzxquzakurz_nullable = &H0
        ' Padded to 2 chars. A longer string gives a longer array than the layout declares.
        pvFieldsIntern._discountShortChars = pvFields.DiscountShort.PadRight(2).ToCharArray

        pvFieldsIntern.z_079_rzxqufwkurz_nullable = &H0
        ' Padded to 3 chars, under the same length rule.
        pvFieldsIntern._foreignCurrShortChars = pvFields.ForeignCurrencyShort.PadRight(3).ToCharArray

        ' The column is marked non-null. F3 keeps three decimals: 1.25 becomes "1.250", leaving
        ' the digits 1250, which pack as 00 01 25 0C.
        pvFieldsIntern.z_083_rzxqufwkurs_nullable = &H0
        vStr = pvFields.ForeignRate.ToString("F3")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' Pairs fill bytes 2 down to 0 after the sign byte 3, so 7 digits fit.
        vPos = 2
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._foreignRateBytes(3) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._foreignRateBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._foreignRateBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._foreignRateBytes(vPos) = &H0
            vPos -= 1
        End While

        ' DiscountCode is an integer column. Values above 999 in magnitude lose their leading
        ' digits.
        pvFieldsIntern.z_088_rzxquzacode_nullable = &H0
        vStr = pvFields.DiscountCode.ToString("F0")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        ' vPos starts at 0, so the pair loop can fill only byte 0. One digit goes to the high
        ' nibble of the last byte and at most two more to byte 0. Example: 12 packs as 01 2C.
        vPos = 0
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._discountCodeBytes(1) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._discountCodeBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._discountCodeBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._discountCodeBytes(vPos) = &H0
            vPos -= 1
        End While

        ' CurrencyAmount is packed like Netto: 5 bytes, two decimals.
        pvFieldsIntern.z_091_rzxwaerebetr_nullable = &H0
        vStr = pvFields.CurrencyAmount.ToString("F2")
        If vStr(0) = "-" Then
            vHSgnChr = &HD
        Else
            vHSgnChr = &HC
        End If
        vLop = vStr.Length - 1
        While vLop >= 0
            If Cmmn_IsDigit(vStr(vLop)) = False Then
                vStr = vStr.Remove(vLop, 1)
            End If
            vLop -= 1
        End While
        vPos = 3
        vLSgnChr = Cmmn_ChrToInt(vStr(vStr.Length - 1))
        pvFieldsIntern._currencyAmountBytes(4) = vHSgnChr + vLSgnChr * &H10
        vLop = vStr.Length - 2
        While vLop > 0 And vPos >= 0
            vHSgnChr = Cmmn_ChrToInt(vStr(vLop))
            vLSgnChr = Cmmn_ChrToInt(vStr(vLop - 1))
            pvFieldsIntern._currencyAmountBytes(vPos) = vHSgnChr + vLSgnChr * &H10
            vPos -= 1
            vLop -= 2
        End While
        If vLop >= 0 And vPos >= 0 Then
            pvFieldsIntern._currencyAmountBytes(vPos) = Cmmn_ChrToInt(vStr(vLop))
            vPos -= 1
        End If
        While vPos >= 0
            pvFieldsIntern._currencyAmountBytes(vPos) = &H0
            vPos -= 1
        End While

        ' The column is marked non-null and padded to 3 chars.
        pvFieldsIntern.z_097_rzxwaekurz_nullable = &H0
        pvFieldsIntern._currencyShortChars = pvFields.CurrencyShort.PadRight(3).ToCharArray

        pvFieldsIntern.z_101_rzxbem_nullable = &H0
        ' Padded to 120 chars.
        pvFieldsIntern._remarksChars = pvFields.Remarks.PadRight(120).ToCharArray

        pvFieldsIntern.z_222_rzxtextdiv_nullable = &H0
        ' Padded to 40 chars, the last run of the 263-byte image.
        pvFieldsIntern._textDivChars = pvFields.TextDivision.PadRight(40).ToCharArray

        ' Copies the whole image into the caller's buffer in layout order. Every member was set
        ' above, so all 263 bytes are defined.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' The path btrOpen sends. A change takes effect only at the next open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrOpen. A change takes effect only at the next open.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live pvKeys. Assigning a new KeysStruct makes later reads decode into that
    ''' object.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by DBtoStruct, so a change applies from the next read.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Every constructor calls initi, so StructtoDB finds the packed arrays allocated even before
    ''' the first read.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Also sets trimming for all later reads.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the default file name and replaces only its folder: Path.Combine joins the given
    ''' folder with GetFileName of the default path.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Sets the folder the same way and also sets trimming.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Opens the table with a client ID. The path and the optional owner name are built as
    ''' zero-terminated strings in unmanaged memory, using the system default code page. The owner
    ''' name goes in the data buffer, the path in the key buffer, and Mode as the key number. Both
    ''' buffers are freed after the call, whatever the status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim vResult As Int16
        Dim vOwnName As IntPtr
        Dim vOwnerNameL As Int16
        Dim vDatenPfad As String
        Dim vDatenPfadB As IntPtr
        Dim vDatenPfadL As Int16

        vDatenPfad = pvDataPath & Cmmn_GetChar(32) ' btrv Path must be blankpadded !!!
        ' The size is the path's byte count in the default code page plus one byte.
        vDatenPfadL = CShort(Text.Encoding.Default.GetByteCount(vDatenPfad) + 1)
        vDatenPfadB = Marshal.AllocHGlobal(vDatenPfadL)
        ' A blank owner name is sent as a null pointer with length 0. Otherwise the buffer holds
        ' the name followed by a zero byte.
        If pvOwnerName.Trim().Length() = 0 Then
            vOwnerNameL = 0
            vOwnName = IntPtr.Zero
        Else
            vOwnerNameL = CShort(pvOwnerName.Length + 1)
            vOwnName = Marshal.AllocHGlobal(vOwnerNameL)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, vOwnName, vOwnerNameL - 1)
            Cmmn_WriteByte(vOwnName, vOwnerNameL - 1, 0)
        End If
        ' The copy uses the same encoding as the byte count above, so the copy length matches the
        ' bytes produced.
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(vDatenPfad), 0, vDatenPfadB, vDatenPfadL - 1)
        Cmmn_WriteByte(vDatenPfadB, vDatenPfadL - 2, 0)

        ' BTRCALLID carries ClientId, so the engine can keep this caller's session apart from
        ' others.
        vResult = BTRCALLID(Operation.Open, pvPB, vOwnName, vOwnerNameL, vDatenPfadB, 255, Mode, ClientId)

        ' vOwnerNameL also records whether an owner buffer was allocated, so only an allocated one
        ' is freed.
        If vOwnerNameL > 0 Then
            Marshal.FreeHGlobal(vOwnName)
        End If
        Marshal.FreeHGlobal(vDatenPfadB)
        Return vResult
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim vResult As Int16
        Dim vOwnName As IntPtr
        Dim vOwnerNameL As Int16
        Dim vDatenPfad As String
        Dim vDatenPfadB As IntPtr
        Dim vDatenPfadL As Int16

        vDatenPfad = pvDataPath + Cmmn_GetChar(32) ' btrv Path must be blankpadded !!!
        vDatenPfadL = CShort(Text.Encoding.Default.GetByteCount(vDatenPfad) + 1)
        vDatenPfadB = Marshal.AllocHGlobal(vDatenPfadL)
        If pvOwnerName.Trim().Length() = 0 Then
            vOwnerNameL = 0
            vOwnName = IntPtr.Zero
        Else
            vOwnerNameL = CShort(pvOwnerName.Length + 1)
            vOwnName = Marshal.AllocHGlobal(vOwnerNameL)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, vOwnName, vOwnerNameL - 1)
            Cmmn_WriteByte(vOwnName, vOwnerNameL - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(vDatenPfad), 0, vDatenPfadB, vDatenPfadL - 1)
        Cmmn_WriteByte(vDatenPfadB, vDatenPfadL - 2, 0)

        vResult = BTRCALL(Operation.Open, pvPB, vOwnName, vOwnerNameL, vDatenPfadB, 255, Mode)

        If vOwnerNameL > 0 Then
            Marshal.FreeHGlobal(vOwnName)
        End If
        Marshal.FreeHGlobal(vDatenPfadB)
        Return vResult
    End Function

    ''' <summary>
    ''' Closes the file held in pvPB. The call needs no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Return BTRCALLID(Operation.Close, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same close without a client ID.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        Return BTRCALL(Operation.Close, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Encodes Fields into a 263-byte data buffer and inserts it. For a non-negative key number, it
    ''' then reads the new record's key back into Keys.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' StructtoDB must run before the call, because the engine takes the record from vPtr2.
        StructtoDB(vPtr2)
        vBtrRes = BTRCALLID(Operation.Insert, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr, ClientId)

        ' With NoCurrencyChange (-1) or a non-zero status, the key buffer is not decoded and Keys
        ' keeps its earlier values.
        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same insert without a client ID.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        StructtoDB(vPtr2)
        vBtrRes = BTRCALL(Operation.Insert, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr)

        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Rewrites the record at the position held in pvPB with the current Fields. A successful
    ''' positioning call on this object must therefore come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The whole record is encoded, so every column is written, not only those that changed.
        StructtoDB(vPtr2)
        vBtrRes = BTRCALLID(Operation.Update, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr, ClientId)

        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same update without a client ID.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        StructtoDB(vPtr2)
        vBtrRes = BTRCALL(Operation.Update, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr)

        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Deletes the record at the current position in pvPB. Fields and Keys keep the deleted
    ''' record's values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Return BTRCALLID(Operation.Delete, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same delete without a client ID.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        Return BTRCALL(Operation.Delete, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overloads for GetEqual that request no lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record whose Key_nr value equals the key in the key buffer. On status 0, the
    ''' returned record replaces Fields and the returned key replaces Keys. On any other status,
    ''' both keep their old values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The key buffer is handed to VartoKB with Key_nr before the engine reads it.
        VartoKB(vPtrKey, Key_nr)
        ' Adding Lock_Bias to the operation code requests the lock as part of the read.
        vBtrRes = BTRCALLID(Operation.GetEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        ' DBtoStruct runs before KBtoVar. Both read buffers the engine filled in this one call.
        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        ' Both buffers are freed on every path, failures included.
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same read without a client ID.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Moves to the next record along Key_nr from the position in pvPB. The key buffer is prepared
    ''' afresh through VartoKB on each call instead of carrying over the buffer the engine returned
    ''' last time.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The key buffer is prepared before the call, as in btrGetEqual.
        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same step without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetNext that request no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a series of calls. When KeyBuffer is zero, a
    ''' pbKBL-byte buffer is allocated, passed to VartoKB and handed back through ByRef. Later calls
    ''' pass it unchanged, so the engine sees the key it returned last time. The caller owns that
    ''' buffer and must free it with Marshal.FreeHGlobal, because this method frees only the data
    ''' buffer. Keys is not updated by these overloads.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 

        ' Only on this first call does the buffer get prepared by VartoKB. After that, its
        ' contents come solely from the engine.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vBtrRes = BTRCALLID(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr, ClientId)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        Else
            ' An existing buffer is passed as it is, holding the key from the previous call.
            vBtrRes = BTRCALLID(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr, ClientId)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        End If

        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same caller-owned key buffer handling without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vBtrRes = BTRCALL(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        Else
            vBtrRes = BTRCALL(Operation.GetNext + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        End If


        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Caller-owned key buffer, no lock, with a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of btrGetNext that moves to the previous record along Key_nr. On success it refreshes
    ''' both Fields and Keys.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same step without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant of btrGetPrevious. A zero KeyBuffer is allocated and
    ''' prepared, and is then left for the caller to free.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vBtrRes = BTRCALLID(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr, ClientId)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        Else
            vBtrRes = BTRCALLID(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr, ClientId)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        End If

        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same caller-owned key buffer handling without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1 

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vBtrRes = BTRCALL(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        Else
            vBtrRes = BTRCALL(Operation.GetPrevious + Lock_Bias, pvPB, vPtr1, vPtr1L, KeyBuffer, pbKBL, Key_nr)
            If vBtrRes = 0 Then
                DBtoStruct(vPtr1, vPtr1L)
            End If
        End If

        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Convenience overloads for GetGreater that request no lock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Positions on the first record whose Key_nr value is greater than the key in the prepared key
    ''' buffer, then refreshes Fields and Keys on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetGreater + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same search without a client ID.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetGreater + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetGreaterThanOrEqual that request no lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like btrGetGreater, but a record with an equal key also qualifies.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetGreaterThanOrEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetGreaterThanOrEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetLessThan that request no lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Positions on the last record whose Key_nr value is less than the prepared key, then
    ''' refreshes Fields and Keys on status 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetLessThan + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetLessThan + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetLessThanOrEqual that request no lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like btrGetLessThan, but a record with an equal key also qualifies.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.GetLessThanOrEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.GetLessThanOrEqual + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetFirst that request no lock.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' No key is prepared here. The key buffer is only an output, which the engine fills with the
    ''' first record's key along Key_nr and KBtoVar then decodes.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The key buffer starts with whatever the fresh allocation holds, because the engine does
        ' not read it for this operation.
        vBtrRes = BTRCALLID(Operation.GetFirst + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        vBtrRes = BTRCALL(Operation.GetFirst + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetLast that request no lock.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' As btrGetFirst, but for the last record along Key_nr. The key buffer again serves only as
    ''' output.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        vBtrRes = BTRCALLID(Operation.GetLast + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par1
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        vBtrRes = BTRCALL(Operation.GetLast + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
            KBtoVar(vPtrKey, Key_nr)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Requests file statistics into a 263-byte data buffer, with key number -1. On success it
    ''' copies the header values into StatInformation: record length and page size as 16-bit values
    ''' at offsets 0 and 2, index count and file version as bytes at 4 and 5, and the record count
    ''' as a 32-bit value at 6. On failure, StatInformation keeps its earlier contents.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The position block is passed, so the file must be open.
        vBtrRes = BTRCALL(Operation.Stat, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, -1)

        If vBtrRes = 0 Then
            ' Each value is read only on status 0, because the buffer otherwise holds no
            ' statistics.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(vPtr2, 0) 'Read Int16 from Position 0
        End If
        If vBtrRes = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(vPtr2, 2) 'Read Int16 from Position 2
        End If
        If vBtrRes = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(vPtr2, 4) 'Read Byte from Position 4
        End If
        If vBtrRes = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(vPtr2, 5) 'Read Byte from Position 5
        End If
        If vBtrRes = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(vPtr2, 6) 'Read Int32 from Position 6
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Holds the result of the last successful btrGetStat.
    ''' </summary>
    Dim pvStatInfo As StatInfo
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Its AmountInserted is set by every btrInsertExtended, whatever that call's status.
    ''' </summary>
    Dim pvStatExt As StatExtended
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated string in the key buffer, with a key length of 0. No
    ''' position block is passed, so no file needs to be open.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim StringLen As Int32
        Dim pointer2 As IntPtr
        StringLen = Text.Encoding.Default.GetByteCount(pvDirectory)
        pointer2 = Marshal.AllocHGlobal(StringLen + 1)
        Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pointer2, StringLen)
        Cmmn_WriteByte(pointer2, StringLen, 0)
        ' The byte count and the copy both use the system default code page, so the zero byte
        ' lands right after the last encoded byte.
        vBtrRes = BTRCALLID(Operation.SetDir, Nothing, IntPtr.Zero, 0, pointer2, 0, 0, ClientId)
        Marshal.FreeHGlobal(pointer2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same directory change without a client ID.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim vBtrRes As Int16
        Dim StringLen As Int32
        Dim pointer2 As IntPtr
        StringLen = Text.Encoding.Default.GetByteCount(pvDirectory)
        pointer2 = Marshal.AllocHGlobal(StringLen + 1)
        Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, pointer2, StringLen)
        Cmmn_WriteByte(pointer2, StringLen, 0)
        vBtrRes = BTRCALL(Operation.SetDir, Nothing, IntPtr.Zero, 0, pointer2, 0, 0)
        Marshal.FreeHGlobal(pointer2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' The engine writes the current directory for Disk_Drive_nr, passed as the key number, into a
    ''' 255-byte key buffer. On success, pvDirectory takes the text up to the first zero byte.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim lenn As Int16
        Dim Pointer2 As IntPtr
        lenn = pbKBL
        Pointer2 = Marshal.AllocHGlobal(lenn)
        vBtrRes = BTRCALLID(Operation.GetDir, Nothing, IntPtr.Zero, 0, Pointer2, lenn, Disk_Drive_nr, ClientId)
        If vBtrRes = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so the rest of the 255 bytes is
            ' ignored.
            pvDirectory = Marshal.PtrToStringAnsi(Pointer2)
        End If
        Marshal.FreeHGlobal(Pointer2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same query without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim vBtrRes As Int16
        Dim lenn As Int16
        Dim Pointer2 As IntPtr
        lenn = pbKBL
        Pointer2 = Marshal.AllocHGlobal(lenn)
        vBtrRes = BTRCALL(Operation.GetDir, Nothing, IntPtr.Zero, 0, Pointer2, lenn, Disk_Drive_nr)
        If vBtrRes = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(Pointer2)
        End If
        Marshal.FreeHGlobal(Pointer2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Position must point to at least 4 writable bytes, which receive the current record's 4-byte
    ''' position. The pointer itself is not changed, although it is ByRef.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Return BTRCALLID(Operation.GetPos, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same position query without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Return BTRCALL(Operation.GetPos, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overloads for GetDirectRecord that request no lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Puts the 4-byte position from Position at the start of the data buffer and receives the
    ''' record at that position into the same buffer. Only Fields is refreshed here, not Keys.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L)
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' Position must point to 4 readable bytes, such as those btrGetPosition filled.
        Cmmn_WriteInt32(vPtr1, 0, Cmmn_ReadInt32(Position, 0)) 'pos in item to put to DB /or read to var
        vBtrRes = BTRCALLID(Operation.GetDirectRecord + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same direct read without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 263
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L)
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(vPtr1, 0, Cmmn_ReadInt32(Position, 0)) 'pos in item to put to DB /or read to var
        vBtrRes = BTRCALL(Operation.GetDirectRecord + Lock_Bias, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr1, vPtr1L)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for StepNext that request no lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step operations move in physical order, so no key buffer is passed, the key number is 0, and
    ''' only Fields is refreshed.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        ' The data buffer is the only buffer, and on success it receives the next physical record.
        vBtrRes = BTRCALLID(Operation.StepNext + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALL(Operation.StepNext + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Position is sent as a 4-byte data buffer when non-zero and as a zero-length one otherwise,
    ''' and UnlockKey goes as the key number. For example, SingleRecordLock with IntPtr.Zero sends
    ''' length 0, and OneRecordFromMultipleRecordLock with a position buffer sends length 4.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim vPtr1L As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            vPtr1L = 0
        Else
            vPtr1L = 4
        End If
        ' No key buffer is needed, because the lock is identified by the position block and, where
        ' given, the position.
        Return BTRCALLID(Operation.Unlock, pvPB, Position, vPtr1L, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function

    ''' <summary>
    ''' Same unlock without a client ID.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim vPtr1L As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            vPtr1L = 0
        Else
            vPtr1L = 4
        End If
        Return BTRCALL(Operation.Unlock, pvPB, Position, vPtr1L, IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Clears the owner name of the open file. Only the position block is passed.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Return BTRCALLID(Operation.ClearOwn, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        Return BTRCALL(Operation.ClearOwn, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overloads for StepFirst that request no lock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the first record in physical order into Fields. Keys is left unchanged.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALLID(Operation.StepFirst + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALL(Operation.StepFirst + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for StepLast that request no lock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the last record in physical order into Fields. Keys is left unchanged.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALLID(Operation.StepLast + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALL(Operation.StepLast + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0)
        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for StepPrevious that request no lock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the physically preceding record into Fields. Keys is left unchanged.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALLID(Operation.StepPrev + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Same step without a client ID.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2

        vBtrRes = BTRCALL(Operation.StepPrev + Lock_Bias, pvPB, vPtr2, vPtr2L, IntPtr.Zero, 0, 0)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Inserts the records of Fields_ext in one call after VartoDB_ext has been given the buffer.
    ''' For a non-negative key number and status 0, the returned key is decoded into Keys. The count
    ''' at the start of the buffer is then stored in ExtendedStatInfo.AmountInserted.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        ' The size is 2 bytes plus 265 per record, that is 263 bytes and two more each, so 10
        ' records take 2652 bytes. CShort throws OverflowException from 124 records (32862 bytes),
        ' and a Nothing array throws at Length.
        Dim vPtr2L As Int16 = CShort((265 * pvFieldsExtr.Length()) + 2)
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(vPtr2)
        vBtrRes = BTRCALLID(Operation.InsertExtended, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr, ClientId)

        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If

        ' Read before the buffer is freed, and read even on a non-zero status, so the value then
        ' is whatever the first two bytes hold.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(vPtr2, 0) 'Read Int16 from Position 0
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same extended insert without a client ID.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = CShort((265 * pvFieldsExtr.Length()) + 2)
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(vPtr2)
        vBtrRes = BTRCALL(Operation.InsertExtended, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr)

        If CInt(Key_nr) >= 0 AndAlso vBtrRes = 0 Then
            KBtoVar(vPtrKey, Key_nr)
        End If

        pvStatExt.AmountInserted = Cmmn_ReadInt16(vPtr2, 0) 'Read Int16 from Position 0
        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Convenience overloads for GetByPercentage that request no lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Percentage goes in the first 2 bytes of the data buffer, which then receives the record
    ''' found at that point of the key path. The key buffer receives the key, but pvKeys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr2L As Int16 = 263
        Dim vPtr2 As IntPtr = Marshal.AllocHGlobal(vPtr2L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        ' The percentage must be in the data buffer before the call. The engine then overwrites
        ' the buffer with the record.
        Cmmn_WriteInt16(vPtr2, 0, Percentage) '<-- percentage
        vBtrRes = BTRCALLID(Operation.Percent + Lock_Bias, pvPB, vPtr2, vPtr2L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr2, vPtr2L)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr2)
        Return vBtrRes
    End Function
    ''' <summary>
    ''' Same percentage read without a client ID. As in the overload above, Keys keeps its earlier
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim vBtrRes As Int16
        Dim vPtrL As Int16 = 263
        Dim vPtr As IntPtr = Marshal.AllocHGlobal(vPtrL) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(vPtr, 0, Percentage) '<-- percentage
        vBtrRes = BTRCALL(Operation.Percent + Lock_Bias, pvPB, vPtr, vPtrL, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            DBtoStruct(vPtr, vPtrL)
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Reverse of btrGetByPercentage. After VartoKB prepares the key buffer, the engine returns
    ''' where that key lies along Key_nr as a 16-bit percentage in the first 2 bytes of a 4-byte
    ''' data buffer. Percentage is set only on status 0 and otherwise keeps its value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 4
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALLID(Operation.FindPercent, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr, ClientId)

        If vBtrRes = 0 Then
            Percentage = Cmmn_ReadInt16(vPtr1, 0) 'Read Int16 from Position 0
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

    ''' <summary>
    ''' Same lookup without a client ID. Neither Fields nor Keys is touched by either overload.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim vBtrRes As Int16
        Dim vPtr1L As Int16 = 4
        Dim vPtr1 As IntPtr = Marshal.AllocHGlobal(vPtr1L) 'Par2
        Dim vPtrKey As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(vPtrKey, Key_nr)
        vBtrRes = BTRCALL(Operation.FindPercent, pvPB, vPtr1, vPtr1L, vPtrKey, pbKBL, Key_nr)

        If vBtrRes = 0 Then
            Percentage = Cmmn_ReadInt16(vPtr1, 0) 'Read Int16 from Position 0
        End If

        Marshal.FreeHGlobal(vPtrKey)
        Marshal.FreeHGlobal(vPtr1)
        Return vBtrRes
    End Function

End Class
