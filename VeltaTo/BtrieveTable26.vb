' Maps one Btrieve file of 107-byte records onto typed .NET properties. Most operations allocate
' unmanaged record and key buffers, call BTRCALL (or BTRCALLID when a client ID is given) with a
' Btrieve operation code plus any lock bias, and free the buffers afterwards. Writes flow from
' pvFields through StructtoDB into pvFieldsIntern and then the record buffer, and successful reads
' take the reverse path through DBtoStruct. Keys holds the key values that VartoKB and KBtoVar
' exchange with the key buffer. pvPB carries the engine's state for the open file, so btrOpen must
' succeed before any record call.
#Region "Imports"

Imports lybtrcom.Translate
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports System.Runtime.InteropServices
#End Region

Partial Public Class BtrieveTable26
#Region "Definitions"
    ''' <summary>
    ''' Passed unchanged as the key number argument of the open call in btrOpen, so each value must
    ''' be one the engine accepts as an open mode; Normal (0) adds no special mode.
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
    ''' A lock bias is added to the operation code of each read. For example, Get Equal (5) with
    ''' Multiple_No_Wait_Record_Lock (400) sends 405. NoRecordLock adds 0 and leaves the plain
    ''' operation code.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed as the key number of the unlock call (operation 27) in btrUnlock. That method sends a
    ''' 4-byte record position only when it is given a non-zero Position pointer, which the
    ''' single-record-of-many case relies on.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Passed as the key number of every keyed call. Insert and update hand the returned key buffer
    ''' to KBtoVar only when this value is 0 or more, so NoCurrencyChange (-1) skips that readback
    ''' and leaves Keys as it was.
    ''' </summary>
    Public Enum KeyName
        key1 = 1
        key0 = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Holds the key values for both indexes and is reached through the Keys property. It is a
    ''' class, so Keys hands out the live instance, and a segment changed through it is seen by the
    ''' next VartoKB call.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' Segments for key number 1. They have the same order and types as the record fields
        ''' fldwpbenr1, fldwpart1, fldwparnr1 and fldwpdatum1, which occupy record bytes 16 to 25.
        ''' </summary>
        Public Class KeyOneStruct
            Dim sgm00_wpbenr1_priv As Decimal = 0
            Public Property Benr1() As Decimal
                Get
                    Benr1 = sgm00_wpbenr1_priv
                End Get
                Set(value As Decimal)
                    sgm00_wpbenr1_priv = value
                End Set
            End Property
            Dim sgm01_wpart1_priv As String = String.Empty
            Public Property sgm01_wpart1() As String
                Get
                    sgm01_wpart1 = sgm01_wpart1_priv
                End Get
                Set(value As String)
                    sgm01_wpart1_priv = value
                End Set
            End Property
            Dim sgm02_wparnr1_priv As Decimal = 0
            Public Property sgm02_wparnr1() As Decimal
                Get
                    sgm02_wparnr1 = sgm02_wparnr1_priv
                End Get
                Set(value As Decimal)
                    sgm02_wparnr1_priv = value
                End Set
            End Property
            Dim sgm03_wpdatum1_priv As Decimal = 0
            Public Property sgm03_wpdatum1() As Decimal
                Get
                    sgm03_wpdatum1 = sgm03_wpdatum1_priv
                End Get
                Set(value As Decimal)
                    sgm03_wpdatum1_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created together with the KeysStruct, so idx01_key1 is never Nothing at first; only the
        ''' setter can replace it.
        ''' </summary>
        Dim idx01_key1_priv As New KeyOneStruct
        Public Property idx01_key1() As KeyOneStruct
            Get
                idx01_key1 = idx01_key1_priv
            End Get
            Set(value As KeyOneStruct)
                idx01_key1_priv = value
            End Set
        End Property
        ''' <summary>
        ''' Segments for key number 0. They match, in order and type, the first five record fields
        ''' fldwpbenr, fldwpdatum, fldwpart, fldwpbelegnr and fldwparnr, which occupy record bytes 0
        ''' to 15.
        ''' </summary>
        Public Class KeyZeroStruct
            Dim sgm00_wpbenr_priv As Decimal = 0
            Public Property Benr() As Decimal
                Get
                    Benr = sgm00_wpbenr_priv
                End Get
                Set(value As Decimal)
                    sgm00_wpbenr_priv = value
                End Set
            End Property
            Dim sgm01_wpdatum_priv As Decimal = 0
            Public Property sgm01_wpdatum() As Decimal
                Get
                    sgm01_wpdatum = sgm01_wpdatum_priv
                End Get
                Set(value As Decimal)
                    sgm01_wpdatum_priv = value
                End Set
            End Property
            Dim sgm02_wpart_priv As String = String.Empty
            Public Property sgm02_wpart() As String
                Get
                    sgm02_wpart = sgm02_wpart_priv
                End Get
                Set(value As String)
                    sgm02_wpart_priv = value
                End Set
            End Property
            Dim sgm03_wpbelegnr_priv As Decimal = 0
            Public Property Belegnr() As Decimal
                Get
                    Belegnr = sgm03_wpbelegnr_priv
                End Get
                Set(value As Decimal)
                    sgm03_wpbelegnr_priv = value
                End Set
            End Property
            Dim sgm04_wparnr_priv As Decimal = 0
            Public Property sgm04_wparnr() As Decimal
                Get
                    sgm04_wparnr = sgm04_wparnr_priv
                End Get
                Set(value As Decimal)
                    sgm04_wparnr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Also created up front, so code can set idx00_key0 segments straight away without
        ''' assigning a new KeyZeroStruct.
        ''' </summary>
        Dim idx00_key0_priv As New KeyZeroStruct
        Public Property idx00_key0() As KeyZeroStruct
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(value As KeyZeroStruct)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Managed copy of one record, with one property per record field. It serves both as the
    ''' current record (pvFields) and as the element type of the Fields_ext array for extended
    ''' inserts. Every setter returns before storing when the new value equals the old one.
    ''' PropertyChanged therefore fires only on a real change, including the changes DBtoStruct
    ''' makes when it loads a record.
    ''' </summary>
    Public Class FieldsClass
        Implements ComponentModel.INotifyPropertyChanged

        Dim fldwpbenr_priv As Decimal = 0
        Public Property fldwpbenr() As Decimal
            Get
                fldwpbenr = fldwpbenr_priv
            End Get
            Set(value As Decimal)
                ' The early exit keeps bound views quiet when a read delivers the value the
                ' property already has.
                If fldwpbenr_priv = value Then Exit Property
                fldwpbenr_priv = value
                OnPropertyChanged("fldwpbenr")
            End Set
        End Property
        Dim fldwpdatum_priv As Decimal = 0
        Public Property fldwpdatum() As Decimal
            Get
                fldwpdatum = fldwpdatum_priv
            End Get
            Set(value As Decimal)
                If fldwpdatum_priv = value Then Exit Property
                fldwpdatum_priv = value
                OnPropertyChanged("fldwpdatum")
            End Set
        End Property
        Dim fldwpart_priv As String = String.Empty
        Public Property fldwpart() As String
            Get
                fldwpart = fldwpart_priv
            End Get
            Set(value As String)
                ' VB string equality treats Nothing and an empty string as equal. Assigning
                ' Nothing while the value is empty is therefore ignored, and the field stays an
                ' empty string.
                If fldwpart_priv = value Then Exit Property
                fldwpart_priv = value
                OnPropertyChanged("fldwpart")
            End Set
        End Property
        Dim fldwpbelegnr_priv As Decimal = 0
        Public Property fldwpbelegnr() As Decimal
            Get
                fldwpbelegnr = fldwpbelegnr_priv
            End Get
            Set(value As Decimal)
                If fldwpbelegnr_priv = value Then Exit Property
                fldwpbelegnr_priv = value
                OnPropertyChanged("fldwpbelegnr")
            End Set
        End Property
        Dim fldwparnr_priv As Decimal = 0
        Public Property fldwparnr() As Decimal
            Get
                fldwparnr = fldwparnr_priv
            End Get
            Set(value As Decimal)
                If fldwparnr_priv = value Then Exit Property
                fldwparnr_priv = value
                OnPropertyChanged("fldwparnr")
            End Set
        End Property
        Dim fldwpbenr1_priv As Decimal = 0
        Public Property fldwpbenr1() As Decimal
            Get
                fldwpbenr1 = fldwpbenr1_priv
            End Get
            Set(value As Decimal)
                If fldwpbenr1_priv = value Then Exit Property
                fldwpbenr1_priv = value
                OnPropertyChanged("fldwpbenr1")
            End Set
        End Property
        Dim fldwpart1_priv As String = String.Empty
        Public Property fldwpart1() As String
            Get
                fldwpart1 = fldwpart1_priv
            End Get
            Set(value As String)
                If fldwpart1_priv = value Then Exit Property
                fldwpart1_priv = value
                OnPropertyChanged("fldwpart1")
            End Set
        End Property
        Dim fldwparnr1_priv As Decimal = 0
        Public Property fldwparnr1() As Decimal
            Get
                fldwparnr1 = fldwparnr1_priv
            End Get
            Set(value As Decimal)
                If fldwparnr1_priv = value Then Exit Property
                fldwparnr1_priv = value
                OnPropertyChanged("fldwparnr1")
            End Set
        End Property
        Dim fldwpdatum1_priv As Decimal = 0
        Public Property fldwpdatum1() As Decimal
            Get
                fldwpdatum1 = fldwpdatum1_priv
            End Get
            Set(value As Decimal)
                If fldwpdatum1_priv = value Then Exit Property
                fldwpdatum1_priv = value
                OnPropertyChanged("fldwpdatum1")
            End Set
        End Property
        Dim fldwplinr_priv As Decimal = 0
        Public Property fldwplinr() As Decimal
            Get
                fldwplinr = fldwplinr_priv
            End Get
            Set(value As Decimal)
                If fldwplinr_priv = value Then Exit Property
                fldwplinr_priv = value
                OnPropertyChanged("fldwplinr")
            End Set
        End Property
        Dim fldwpmengeinant_priv As Decimal = 0
        Public Property fldwpmengeinant() As Decimal
            Get
                fldwpmengeinant = fldwpmengeinant_priv
            End Get
            Set(value As Decimal)
                If fldwpmengeinant_priv = value Then Exit Property
                fldwpmengeinant_priv = value
                OnPropertyChanged("fldwpmengeinant")
            End Set
        End Property
        Dim fldwpnetto_priv As Decimal = 0
        Public Property fldwpnetto() As Decimal
            Get
                fldwpnetto = fldwpnetto_priv
            End Get
            Set(value As Decimal)
                If fldwpnetto_priv = value Then Exit Property
                fldwpnetto_priv = value
                OnPropertyChanged("fldwpnetto")
            End Set
        End Property
        Dim fldwpmwpr_priv As Decimal = 0
        Public Property fldwpmwpr() As Decimal
            Get
                fldwpmwpr = fldwpmwpr_priv
            End Get
            Set(value As Decimal)
                If fldwpmwpr_priv = value Then Exit Property
                fldwpmwpr_priv = value
                OnPropertyChanged("fldwpmwpr")
            End Set
        End Property
        Dim fldwpsteuer_priv As Decimal = 0
        Public Property fldwpsteuer() As Decimal
            Get
                fldwpsteuer = fldwpsteuer_priv
            End Get
            Set(value As Decimal)
                If fldwpsteuer_priv = value Then Exit Property
                fldwpsteuer_priv = value
                OnPropertyChanged("fldwpsteuer")
            End Set
        End Property
        Dim fldwpuebernommen_priv As Decimal = 0
        Public Property fldwpuebernommen() As Decimal
            Get
                fldwpuebernommen = fldwpuebernommen_priv
            End Get
            Set(value As Decimal)
                If fldwpuebernommen_priv = value Then Exit Property
                fldwpuebernommen_priv = value
                OnPropertyChanged("fldwpuebernommen")
            End Set
        End Property
        Dim fldwpetikettegedruckt_priv As Decimal = 0
        Public Property fldwpetikettegedruckt() As Decimal
            Get
                fldwpetikettegedruckt = fldwpetikettegedruckt_priv
            End Get
            Set(value As Decimal)
                If fldwpetikettegedruckt_priv = value Then Exit Property
                fldwpetikettegedruckt_priv = value
                OnPropertyChanged("fldwpetikettegedruckt")
            End Set
        End Property
        ''' <summary>
        ''' Holds the 49-character tail of the record. StructtoDB pads it with blanks to exactly 49
        ''' characters before writing.
        ''' </summary>
        Dim fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(value As String)
                If fldfiller_priv = value Then Exit Property
                fldfiller_priv = value
                OnPropertyChanged("fldfiller")
            End Set
        End Property
        ''' <summary>
        ''' Raised with the changed property's own name, so a binding can refresh just that one
        ''' field.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so code in the same assembly can raise the event for a given name, and
        ''' not only the setters.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Byte-exact image of the record. Pack 1 removes padding, and Size 107 matches the buffer
    ''' length every record call passes; the total counts each Char as one byte. Offsets are Benr 0,
    ''' Datum 2, Part 6, Belegnr 7, Arnr 13, Benr1 16, Part1 18, Arnr1 19 and Datum1 22. From 26 on,
    ''' each field follows a one-byte null indicator, ending with the filler characters at 58 to
    ''' 106.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=107)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Packed decimal stores two digits per byte, and the last byte holds one digit plus a sign
        ''' nibble. That gives n bytes 2n - 1 digits, so these 2 bytes carry 3 digits, with values
        ''' from -999 to 999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend BenrPacked() As Byte
        ''' <summary>
        ''' 4 bytes give 7 digits, with no decimals in either conversion.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DatumPacked() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend PartChars() As Char
        ''' <summary>
        ''' 6 bytes give 11 digits, all before the decimal point.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend BelegnrPacked() As Byte
        ''' <summary>
        ''' 3 bytes give 5 digits; Arnr1Packed below uses the same width.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ArnrPacked() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend Benr1Packed() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend Part1Chars() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend Arnr1Packed() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend Datum1Packed() As Byte
        ''' <summary>
        ''' Null indicator for the field that follows it. StructtoDB sets it to 0 on every write,
        ''' and DBtoStruct does not look at it.
        ''' </summary>
        Friend z_026_wplinr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend LinrPacked() As Byte
        Friend z_029_wpmengeinant_nullable As Byte
        ''' <summary>
        ''' 5 bytes give 9 digits, and both conversions put 3 of them after the decimal point, so
        ''' the largest magnitude is 999999.999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend MengeinantPacked() As Byte
        Friend z_035_wpnetto_nullable As Byte
        ''' <summary>
        ''' 6 bytes give 11 digits with 3 decimals, so the magnitude goes up to 99999999.999.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend NettoPacked() As Byte
        Friend z_042_wpmwpr_nullable As Byte
        ''' <summary>
        ''' 3 bytes give 5 digits with 2 decimals, so the magnitude goes up to 999.99.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend MwprPacked() As Byte
        Friend z_046_wpsteuer_nullable As Byte
        ''' <summary>
        ''' Same width and scale as NettoPacked: 11 digits with 3 decimals.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend SteuerPacked() As Byte
        Friend z_053_wpuebernommen_nullable As Byte
        ''' <summary>
        ''' A single byte holds one digit in the high nibble and the sign in the low nibble, so only
        ''' values from -9 to 9 fit.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend UebernommenPacked() As Byte
        Friend z_055_wpetikettegedruckt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend EtikettePacked() As Byte
        Friend z_057_filler_nullable As Byte
        ''' <summary>
        ''' 49 characters fill the record out to its full 107 bytes (58 + 49).
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=49)> _
        Friend FillerChars() As Char
        ''' <summary>
        ''' Allocates each packed array at its SizeConst length. ReDim takes the upper bound, so
        ''' ReDim BenrPacked(1) yields 2 bytes. StructtoDB writes these arrays by index and would
        ''' hit a null reference without them. The Char arrays are left alone, because StructtoDB
        ''' assigns them whole new arrays.
        ''' </summary>
        Friend Sub initi()
            ReDim BenrPacked(1)
            ReDim DatumPacked(3)
            ReDim BelegnrPacked(5)
            ReDim ArnrPacked(2)
            ReDim Benr1Packed(1)
            ReDim Arnr1Packed(2)
            ReDim Datum1Packed(3)
            ReDim LinrPacked(1)
            ReDim MengeinantPacked(4)
            ReDim NettoPacked(5)
            ReDim MwprPacked(2)
            ReDim SteuerPacked(5)
            ReDim UebernommenPacked(0)
            ReDim EtikettePacked(0)
        End Sub

    End Structure
#End Region
#Region "Declaractions"
    ''' <summary>
    ''' 128-byte position block, passed to every call that works on the open file. The engine keeps
    ''' the file's state and current position here, so it must stay untouched between btrOpen and
    ''' btrClose.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length. It is used both to size each allocated key buffer and as the length
    ''' passed with it, so the two always agree.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(48) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path of the file. The path-taking constructors keep only its file name and
    ''' place it under their own directory.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kawpsql.mkd"
    ''' <summary>
    ''' Exchanged with the engine by btrSetDirectory (sent) and btrGetDirectory (received).
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent as the owner name by btrOpen when it is not blank.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New BtrieveTable26.KeysStruct
    ''' <summary>
    ''' Consulted only by DBtoStruct. Writes pad strings but never trim them.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    Private pvFields As New BtrieveTable26.FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. This must be set through Fields_ext before that call, because
    ''' its Length sizes the buffer.
    ''' </summary>
    Private pvFieldsExtr() As BtrieveTable26.FieldsClass
    ''' <summary>
    ''' Staging structure between pvFields and the raw record. It is a field rather than a property,
    ''' so initi and the per-element writes in StructtoDB change the stored value and not a copy of
    ''' the structure.
    ''' </summary>
    Private pvFieldsIntern As BtrieveTable26.FieldsClass_priv
    ''' <summary>
    ''' Receives AmountInserted after each btrInsertExtended call.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Filled by btrGetStat. Its members keep their earlier values when that call fails.
    ''' </summary>
    Private pvStatInfo As StatInfo

#End Region
#Region "Constructors"
    ''' <summary>
    ''' Every constructor calls initi before anything else can pack a record. This one keeps the
    ''' default path and does not trim strings.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Only the trimming choice changes; the data path stays at its default.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' DataPath is treated as a directory: Path.Combine joins it with the file name of the default
    ''' path. For example, "d:\data" yields "d:\data\" followed by that file name.
    ''' </summary>
    Public Sub New(DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the directory handling of the constructor above with the trimming flag.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' Pass-through to pvFields, so it reads and writes whatever record object Fields currently
    ''' holds, and that object's PropertyChanged still fires. The same holds for every field
    ''' property below.
    ''' </summary>
    Public Property fldwpbenr() As Decimal
        Get
            fldwpbenr = pvFields.fldwpbenr
        End Get
        Set(value As Decimal)
            pvFields.fldwpbenr = value
        End Set
    End Property

    Public Property fldwpdatum() As Decimal
        Get
            fldwpdatum = pvFields.fldwpdatum
        End Get
        Set(value As Decimal)
            pvFields.fldwpdatum = value
        End Set
    End Property

    Public Property fldwpart() As String
        Get
            fldwpart = pvFields.fldwpart
        End Get
        Set(value As String)
            pvFields.fldwpart = value
        End Set
    End Property

    Public Property fldwpbelegnr() As Decimal
        Get
            fldwpbelegnr = pvFields.fldwpbelegnr
        End Get
        Set(value As Decimal)
            pvFields.fldwpbelegnr = value
        End Set
    End Property

    Public Property fldwparnr() As Decimal
        Get
            fldwparnr = pvFields.fldwparnr
        End Get
        Set(value As Decimal)
            pvFields.fldwparnr = value
        End Set
    End Property

    Public Property fldwpbenr1() As Decimal
        Get
            fldwpbenr1 = pvFields.fldwpbenr1
        End Get
        Set(value As Decimal)
            pvFields.fldwpbenr1 = value
        End Set
    End Property

    Public Property fldwpart1() As String
        Get
            fldwpart1 = pvFields.fldwpart1
        End Get
        Set(value As String)
            pvFields.fldwpart1 = value
        End Set
    End Property

    Public Property fldwparnr1() As Decimal
        Get
            fldwparnr1 = pvFields.fldwparnr1
        End Get
        Set(value As Decimal)
            pvFields.fldwparnr1 = value
        End Set
    End Property

    Public Property fldwpdatum1() As Decimal
        Get
            fldwpdatum1 = pvFields.fldwpdatum1
        End Get
        Set(value As Decimal)
            pvFields.fldwpdatum1 = value
        End Set
    End Property

    Public Property fldwplinr() As Decimal
        Get
            fldwplinr = pvFields.fldwplinr
        End Get
        Set(value As Decimal)
            pvFields.fldwplinr = value
        End Set
    End Property

    Public Property fldwpmengeinant() As Decimal
        Get
            fldwpmengeinant = pvFields.fldwpmengeinant
        End Get
        Set(value As Decimal)
            pvFields.fldwpmengeinant = value
        End Set
    End Property

    Public Property fldwpnetto() As Decimal
        Get
            fldwpnetto = pvFields.fldwpnetto
        End Get
        Set(value As Decimal)
            pvFields.fldwpnetto = value
        End Set
    End Property

    Public Property fldwpmwpr() As Decimal
        Get
            fldwpmwpr = pvFields.fldwpmwpr
        End Get
        Set(value As Decimal)
            pvFields.fldwpmwpr = value
        End Set
    End Property

    Public Property fldwpsteuer() As Decimal
        Get
            fldwpsteuer = pvFields.fldwpsteuer
        End Get
        Set(value As Decimal)
            pvFields.fldwpsteuer = value
        End Set
    End Property

    Public Property fldwpuebernommen() As Decimal
        Get
            fldwpuebernommen = pvFields.fldwpuebernommen
        End Get
        Set(value As Decimal)
            pvFields.fldwpuebernommen = value
        End Set
    End Property

    Public Property fldwpetikettegedruckt() As Decimal
        Get
            fldwpetikettegedruckt = pvFields.fldwpetikettegedruckt
        End Get
        Set(value As Decimal)
            pvFields.fldwpetikettegedruckt = value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructors, this setter takes a full path with the file name included. btrOpen
    ''' reads the value when it is called, so a change affects only later opens.
    ''' </summary>
    Public Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen. A blank or whitespace-only value means no owner name is sent.
    ''' </summary>
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the KeysStruct swaps the source and target used by VartoKB and KBtoVar for all
    ''' later calls.
    ''' </summary>
    Public Property Keys() As BtrieveTable26.KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(value As BtrieveTable26.KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Checked by DBtoStruct on each read, so changing it affects only records read afterwards.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object redirects all later reads and writes to the new one. Handlers attached
    ''' to the old object get no further notifications.
    ''' </summary>
    Public Property Fields() As BtrieveTable26.FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(value As BtrieveTable26.FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrInsertExtended, whose buffer size depends on the array length.
    ''' </summary>
    Public Property Fields_ext() As BtrieveTable26.FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(value As BtrieveTable26.FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds AmountInserted from the most recent btrInsertExtended call.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds the values btrGetStat read on its last successful call.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

#End Region
#Region "Transfer Database to structure and vice-versa"

    ''' <summary>
    ''' Unmarshals the record buffer into pvFieldsIntern, then rebuilds each field into pvFields,
    ''' which raises PropertyChanged for each value that differs. A packed field's digit string is
    ''' built right to left. The high nibble of the last byte is the last digit, then each earlier
    ''' byte inserts its low nibble and then its high nibble in front. A low nibble of &amp;HD in
    ''' the last byte negates the value, and any other sign nibble leaves it positive.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Short)
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim myInt16 As Integer
        Dim myStrBldr As New System.Text.StringBuilder(2)
        Dim lwValByte As Integer
        Dim lvLenLoop As Integer
        '2   - Feld fldwpbenr
        '2.1 - - Feld fldwpbenr 0(Pg: 0)
        lwValByte = (pvFieldsIntern.BenrPacked(1) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        ' The loop bound is the field's byte count, and the index n - lvLenLoop walks from byte n
        ' - 2 back to byte 0. For this 2-byte field the loop runs once and covers byte 0.
        For lvLenLoop = 2 To 2
            myInt16 = pvFieldsIntern.BenrPacked(2 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        ' Decimal.Parse accepts the leading zeros, so a field holding only zero digits yields 0.
        pvFields.fldwpbenr = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.BenrPacked(1) And 15
        ' Only &HD negates. The &HC that StructtoDB writes for positives, or any other nibble,
        ' leaves the value as parsed.
        If lwValByte = &HD Then pvFields.fldwpbenr = -(pvFields.fldwpbenr)
        '4   - Feld fldwpdatum
        '4.1 - - Feld fldwpdatum 0(Pg: 2)
        myStrBldr = New System.Text.StringBuilder(4)
        ' Same scheme over 4 bytes: 1 digit from byte 3 and 6 from the loop give 7 digits, read as
        ' a whole number.
        lwValByte = (pvFieldsIntern.DatumPacked(3) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 4
            myInt16 = pvFieldsIntern.DatumPacked(4 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpdatum = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.DatumPacked(3) And 15
        If lwValByte = &HD Then pvFields.fldwpdatum = -(pvFields.fldwpdatum)
        '6 - Feld fldwpart
        '6.1 - - Feld fldwpart 0(Pg: 6)
        If pvTrimStrings Then
            ' Trim removes surrounding white space, so a single blank character reads back as an
            ' empty string.
            pvFields.fldwpart = New String(pvFieldsIntern.PartChars).Trim()
        Else
            ' Without trimming, the one character is kept as stored, blanks included.
            pvFields.fldwpart = New String(pvFieldsIntern.PartChars)
        End If
        '7   - Feld fldwpbelegnr
        '7.1 - - Feld fldwpbelegnr 0(Pg: 7)
        myStrBldr = New System.Text.StringBuilder(6)
        ' Six bytes give 11 digits: 1 from byte 5 and 10 from bytes 4 down to 0.
        lwValByte = (pvFieldsIntern.BelegnrPacked(5) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 6
            myInt16 = pvFieldsIntern.BelegnrPacked(6 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpbelegnr = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.BelegnrPacked(5) And 15
        If lwValByte = &HD Then pvFields.fldwpbelegnr = -(pvFields.fldwpbelegnr)
        '13  - Feld fldwparnr
        '13.1 - - Feld fldwparnr 0(Pg: 13)
        myStrBldr = New System.Text.StringBuilder(3)
        ' Three bytes give 5 digits; Arnr1 below is decoded the same way.
        lwValByte = (pvFieldsIntern.ArnrPacked(2) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 3
            myInt16 = pvFieldsIntern.ArnrPacked(3 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwparnr = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.ArnrPacked(2) And 15
        If lwValByte = &HD Then pvFields.fldwparnr = -(pvFields.fldwparnr)
        '16  - Feld fldwpbenr1
        '16.1 - - Feld fldwpbenr1 0(Pg: 16)
        myStrBldr = New System.Text.StringBuilder(2)
        lwValByte = (pvFieldsIntern.Benr1Packed(1) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 2
            myInt16 = pvFieldsIntern.Benr1Packed(2 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpbenr1 = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.Benr1Packed(1) And 15
        If lwValByte = &HD Then pvFields.fldwpbenr1 = -(pvFields.fldwpbenr1)
        '18  - Feld fldwpart1
        '18.1 - - Feld fldwpart1 0(Pg: 18)
        If pvTrimStrings Then
            pvFields.fldwpart1 = New String(pvFieldsIntern.Part1Chars).Trim()
        Else
            pvFields.fldwpart1 = New String(pvFieldsIntern.Part1Chars)
        End If
        '19  - Feld fldwparnr1
        '19.1 - - Feld fldwparnr1 0(Pg: 19)
        myStrBldr = New System.Text.StringBuilder(3)
        lwValByte = (pvFieldsIntern.Arnr1Packed(2) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 3
            myInt16 = pvFieldsIntern.Arnr1Packed(3 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwparnr1 = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.Arnr1Packed(2) And 15
        If lwValByte = &HD Then pvFields.fldwparnr1 = -(pvFields.fldwparnr1)
        '22  - Feld fldwpdatum1
        '22.1 - - Feld fldwpdatum1 0(Pg: 22)
        myStrBldr = New System.Text.StringBuilder(4)
        lwValByte = (pvFieldsIntern.Datum1Packed(3) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 4
            myInt16 = pvFieldsIntern.Datum1Packed(4 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpdatum1 = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.Datum1Packed(3) And 15
        If lwValByte = &HD Then pvFields.fldwpdatum1 = -(pvFields.fldwpdatum1)
        '27  - Feld fldwplinr
        '27.1 - - Feld fldwplinr 0(Pg: 26)
        myStrBldr = New System.Text.StringBuilder(2)
        ' Decoding starts at the packed bytes and skips the null indicator before them.
        lwValByte = (pvFieldsIntern.LinrPacked(1) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 2
            myInt16 = pvFieldsIntern.LinrPacked(2 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwplinr = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.LinrPacked(1) And 15
        If lwValByte = &HD Then pvFields.fldwplinr = -(pvFields.fldwplinr)
        '30  - Feld fldwpmengeinant
        '30.1 - - Feld fldwpmengeinant 0(Pg: 29)
        myStrBldr = New System.Text.StringBuilder(5)
        ' Five bytes give 9 digits. Only after the loop does the decimal point get its place, in
        ' the Parse call below.
        lwValByte = (pvFieldsIntern.MengeinantPacked(4) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 5
            myInt16 = pvFieldsIntern.MengeinantPacked(5 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        ' The separator goes after the 6th digit, so "001234500" becomes "001234.500", which is
        ' 1234.5. It comes from the current culture, which is the same one Decimal.Parse uses
        ' here, so parsing matches.
        pvFields.fldwpmengeinant = Decimal.Parse(myStrBldr.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        lwValByte = pvFieldsIntern.MengeinantPacked(4) And 15
        If lwValByte = &HD Then pvFields.fldwpmengeinant = -(pvFields.fldwpmengeinant)
        '36  - Feld fldwpnetto
        '36.1 - - Feld fldwpnetto 0(Pg: 35)
        myStrBldr = New System.Text.StringBuilder(6)
        lwValByte = (pvFieldsIntern.NettoPacked(5) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 6
            myInt16 = pvFieldsIntern.NettoPacked(6 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        ' Eleven digits with the separator after the 8th: "00000012345" becomes "00000012.345",
        ' which is 12.345.
        pvFields.fldwpnetto = Decimal.Parse(myStrBldr.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        lwValByte = pvFieldsIntern.NettoPacked(5) And 15
        If lwValByte = &HD Then pvFields.fldwpnetto = -(pvFields.fldwpnetto)
        '43  - Feld fldwpmwpr
        '43.1 - - Feld fldwpmwpr 0(Pg: 42)
        myStrBldr = New System.Text.StringBuilder(3)
        lwValByte = (pvFieldsIntern.MwprPacked(2) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 3
            myInt16 = pvFieldsIntern.MwprPacked(3 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        ' Five digits with the separator after the 3rd: "01900" becomes "019.00", which is 19.
        pvFields.fldwpmwpr = Decimal.Parse(myStrBldr.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        lwValByte = pvFieldsIntern.MwprPacked(2) And 15
        If lwValByte = &HD Then pvFields.fldwpmwpr = -(pvFields.fldwpmwpr)
        '47  - Feld fldwpsteuer
        '47.1 - - Feld fldwpsteuer 0(Pg: 46)
        myStrBldr = New System.Text.StringBuilder(6)
        lwValByte = (pvFieldsIntern.SteuerPacked(5) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 6
            myInt16 = pvFieldsIntern.SteuerPacked(6 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        ' Same layout as the field above: 11 digits and 3 decimals.
        pvFields.fldwpsteuer = Decimal.Parse(myStrBldr.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        lwValByte = pvFieldsIntern.SteuerPacked(5) And 15
        If lwValByte = &HD Then pvFields.fldwpsteuer = -(pvFields.fldwpsteuer)
        '54  - Feld fldwpuebernommen
        '54.1 - - Feld fldwpuebernommen 0(Pg: 53)
        myStrBldr = New System.Text.StringBuilder(1)
        ' For a one-byte field the For 2 To 1 loop below never runs. The value is just the high
        ' nibble, 0 to 9, with the sign from the low nibble.
        lwValByte = (pvFieldsIntern.UebernommenPacked(0) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 1
            myInt16 = pvFieldsIntern.UebernommenPacked(1 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpuebernommen = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.UebernommenPacked(0) And 15
        If lwValByte = &HD Then pvFields.fldwpuebernommen = -(pvFields.fldwpuebernommen)
        '56  - Feld fldwpetikettegedruckt
        '56.1 - - Feld fldwpetikettegedruckt 0(Pg: 55)
        myStrBldr = New System.Text.StringBuilder(1)
        ' Decoded like the single-byte field above, one digit plus sign.
        lwValByte = (pvFieldsIntern.EtikettePacked(0) And &HF0) / 16
        myStrBldr.Insert(0, lwValByte)
        For lvLenLoop = 2 To 1
            myInt16 = pvFieldsIntern.EtikettePacked(1 - lvLenLoop)
            lwValByte = (myInt16 And &HF)
            myStrBldr.Insert(0, lwValByte)
            lwValByte = (myInt16 And &HF0) / 16
            myStrBldr.Insert(0, lwValByte)
        Next
        pvFields.fldwpetikettegedruckt = Decimal.Parse(myStrBldr.ToString)
        lwValByte = pvFieldsIntern.EtikettePacked(0) And 15
        If lwValByte = &HD Then pvFields.fldwpetikettegedruckt = -(pvFields.fldwpetikettegedruckt)
        '58  - Feld fldfiller
        '58.1 - - Feld fldfiller 0(Pg: 57)
        If pvTrimStrings Then
            ' With trimming on, trailing blanks from the padded write disappear, so a filler
            ' written as "" reads back as "".
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Packs every pvFields value into pvFieldsIntern and marshals the result to pPtr2, which must
    ''' point to at least 107 writable bytes. Each numeric field is formatted with its record scale
    ''' (F0, F2 or F3), takes its sign from a leading minus, and is filtered through Cmmn_IsDigit.
    ''' The last digit joins the sign nibble in the final byte. The remaining digits fill earlier
    ''' bytes two at a time from the right, and unused leading bytes are zeroed.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        '2   - Feld fldwpbenr
        '2.1 - - Feld fldwpbenr 0(Pg: 0)
        Dim lvLenLoop As Integer
        Dim lvStrPos As Integer
        Dim myInt16 As Integer
        Dim lwValByte As Integer
        Dim lwSignByte As Integer
        Dim lwValNumStr As String
        ' F0 rounds to a whole number, because this field stores no decimals.
        lwValNumStr = pvFields.fldwpbenr.ToString("F0")
        ' Sign nibble &HD marks a negative value and &HC a positive one; these are the values
        ' DBtoStruct tests. A value that formats as "0" counts as positive.
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        ' The loop runs backwards, so removing a character does not shift the positions still to
        ' be checked.
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' lvLenLoop is the index of the next byte to fill from the right. It starts one byte
        ' before the sign byte, which is byte 0 for this 2-byte field.
        lvLenLoop = 0
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        ' The last digit goes into the high nibble beside the sign, so 12 gives &H2C here.
        pvFieldsIntern.BenrPacked(1) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        ' Each pass packs two digits, with the left digit in the high nibble. The loop stops when
        ' fewer than two digits remain or the bytes run out. Digits left over at that point are
        ' dropped from the left, so 1234 in this 3-digit field is stored as 234.
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.BenrPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        ' A single remaining digit (lvStrPos = 0) goes alone into the low nibble, with a zero high
        ' nibble. For 12, byte 0 becomes &H01, giving &H01 &H2C.
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.BenrPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        ' Zeroes whatever bytes remain on the left. For 5, only byte 1 (&H5C) was written, so byte
        ' 0 is cleared to &H00.
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.BenrPacked(lvLenLoop) = 0
        Next
        '4   - Feld fldwpdatum
        '4.1 - - Feld fldwpdatum 0(Pg: 2)
        lwValNumStr = pvFields.fldwpdatum.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Byte 3 holds the sign, so filling starts at byte 2.
        lvLenLoop = 2
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.DatumPacked(3) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.DatumPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.DatumPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.DatumPacked(lvLenLoop) = 0
        Next
        '6 - Feld fldwpart
        '6.1 - - Feld fldwpart 0(Pg: 6)
        pvFieldsIntern.PartChars = pvFields.fldwpart.PadRight(1).ToCharArray
        '7   - Feld fldwpbelegnr
        '7.1 - - Feld fldwpbelegnr 0(Pg: 7)
        lwValNumStr = pvFields.fldwpbelegnr.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Six bytes: the sign is in byte 5 and pairs fill bytes 4 down to 0.
        lvLenLoop = 4
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.BelegnrPacked(5) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.BelegnrPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.BelegnrPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.BelegnrPacked(lvLenLoop) = 0
        Next
        '13  - Feld fldwparnr
        '13.1 - - Feld fldwparnr 0(Pg: 13)
        lwValNumStr = pvFields.fldwparnr.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Three bytes: the sign is in byte 2 and pairs start at byte 1.
        lvLenLoop = 1
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.ArnrPacked(2) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.ArnrPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.ArnrPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.ArnrPacked(lvLenLoop) = 0
        Next
        '16  - Feld fldwpbenr1
        '16.1 - - Feld fldwpbenr1 0(Pg: 16)
        lwValNumStr = pvFields.fldwpbenr1.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Two bytes again: only byte 0 precedes the sign byte.
        lvLenLoop = 0
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.Benr1Packed(1) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.Benr1Packed(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.Benr1Packed(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.Benr1Packed(lvLenLoop) = 0
        Next
        '18  - Feld fldwpart1
        '18.1 - - Feld fldwpart1 0(Pg: 18)
        pvFieldsIntern.Part1Chars = pvFields.fldwpart1.PadRight(1).ToCharArray
        '19  - Feld fldwparnr1
        '19.1 - - Feld fldwparnr1 0(Pg: 19)
        lwValNumStr = pvFields.fldwparnr1.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Three bytes: pairs start at byte 1.
        lvLenLoop = 1
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.Arnr1Packed(2) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.Arnr1Packed(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.Arnr1Packed(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.Arnr1Packed(lvLenLoop) = 0
        Next
        '22  - Feld fldwpdatum1
        '22.1 - - Feld fldwpdatum1 0(Pg: 22)
        lwValNumStr = pvFields.fldwpdatum1.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Four bytes: pairs start at byte 2.
        lvLenLoop = 2
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.Datum1Packed(3) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.Datum1Packed(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.Datum1Packed(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.Datum1Packed(lvLenLoop) = 0
        Next
        '27  - Feld fldwplinr
        '27.1 - - Feld fldwplinr 0(Pg: 26)
        pvFieldsIntern.z_026_wplinr_nullable = 0
        ' Whole-number field packed into 2 bytes after its null indicator has been set to 0.
        lwValNumStr = pvFields.fldwplinr.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        lvLenLoop = 0
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.LinrPacked(1) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.LinrPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.LinrPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.LinrPacked(lvLenLoop) = 0
        Next
        '30  - Feld fldwpmengeinant
        '30.1 - - Feld fldwpmengeinant 0(Pg: 29)
        pvFieldsIntern.z_029_wpmengeinant_nullable = 0
        ' F3 keeps three decimals, so the digits match the scale DBtoStruct assumes. 1234.5
        ' formats as "1234.500"; once Cmmn_IsDigit has filtered it, the digits 1234500 are stored
        ' as &H00 &H12 &H34 &H50 &H0C.
        lwValNumStr = pvFields.fldwpmengeinant.ToString("F3")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Sign in byte 4, so pairs start at byte 3.
        lvLenLoop = 3
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.MengeinantPacked(4) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.MengeinantPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.MengeinantPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.MengeinantPacked(lvLenLoop) = 0
        Next
        '36  - Feld fldwpnetto
        '36.1 - - Feld fldwpnetto 0(Pg: 35)
        pvFieldsIntern.z_035_wpnetto_nullable = 0
        ' Three decimals, matching the separator DBtoStruct inserts after 8 of the 11 digits.
        lwValNumStr = pvFields.fldwpnetto.ToString("F3")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Sign in byte 5, so pairs start at byte 4.
        lvLenLoop = 4
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.NettoPacked(5) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.NettoPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.NettoPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.NettoPacked(lvLenLoop) = 0
        Next
        '43  - Feld fldwpmwpr
        '43.1 - - Feld fldwpmwpr 0(Pg: 42)
        pvFieldsIntern.z_042_wpmwpr_nullable = 0
        ' Two decimals for this 5-digit field. 19 formats as "19.00", and its digits 1900 are
        ' stored as &H01 &H90 &H0C.
        lwValNumStr = pvFields.fldwpmwpr.ToString("F2")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' Sign in byte 2, so pairs start at byte 1.
        lvLenLoop = 1
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.MwprPacked(2) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.MwprPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.MwprPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.MwprPacked(lvLenLoop) = 0
        Next
        '47  - Feld fldwpsteuer
        '47.1 - - Feld fldwpsteuer 0(Pg: 46)
        pvFieldsIntern.z_046_wpsteuer_nullable = 0
        ' Three decimals, with the same 6-byte layout as the field before.
        lwValNumStr = pvFields.fldwpsteuer.ToString("F3")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        lvLenLoop = 4
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.SteuerPacked(5) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.SteuerPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.SteuerPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.SteuerPacked(lvLenLoop) = 0
        Next
        '54  - Feld fldwpuebernommen
        '54.1 - - Feld fldwpuebernommen 0(Pg: 53)
        pvFieldsIntern.z_053_wpuebernommen_nullable = 0
        lwValNumStr = pvFields.fldwpuebernommen.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        ' With lvLenLoop at -1, the pair loop and the clearing loop below do nothing, and the
        ' single digit travels in the sign byte. Only a one-digit value fits. A value of 10 or
        ' more keeps only its last digit, as the leftover step needs lvLenLoop >= 0.
        lvLenLoop = -1
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.UebernommenPacked(0) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.UebernommenPacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.UebernommenPacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.UebernommenPacked(lvLenLoop) = 0
        Next
        '56  - Feld fldwpetikettegedruckt
        '56.1 - - Feld fldwpetikettegedruckt 0(Pg: 55)
        pvFieldsIntern.z_055_wpetikettegedruckt_nullable = 0
        lwValNumStr = pvFields.fldwpetikettegedruckt.ToString("F0")
        If lwValNumStr(0) = "-" Then
            lwSignByte = &HD
        Else
            lwSignByte = &HC
        End If
        For lvStrPos = lwValNumStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lwValNumStr(lvStrPos)) = False Then
                lwValNumStr = lwValNumStr.Remove(lvStrPos, 1)
            End If
        Next
        lvLenLoop = -1
        lwValByte = Cmmn_ChrToInt(lwValNumStr(lwValNumStr.Length - 1))
        pvFieldsIntern.EtikettePacked(0) = lwSignByte + (lwValByte * 16)
        lvStrPos = lwValNumStr.Length - 2
        Do While lvStrPos > 0 And lvLenLoop >= 0
            myInt16 = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lwValByte = Cmmn_ChrToInt(lwValNumStr(lvStrPos - 1))
            pvFieldsIntern.EtikettePacked(lvLenLoop) = myInt16 + (lwValByte * 16)
            lvLenLoop -= 1
            lvStrPos -= 2
        Loop
        If lvStrPos >= 0 And lvLenLoop >= 0 Then
            pvFieldsIntern.EtikettePacked(lvLenLoop) = Cmmn_ChrToInt(lwValNumStr(lvStrPos))
            lvLenLoop -= 1
        End If
        For lvLenLoop = lvLenLoop To 0 Step -1
            pvFieldsIntern.EtikettePacked(lvLenLoop) = 0
        Next
        '58  - Feld fldfiller
        '58.1 - - Feld fldfiller 0(Pg: 57)
        pvFieldsIntern.z_057_filler_nullable = 0
        ' PadRight(49) fills short values with blanks up to the full 49 characters.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(49).ToCharArray
        ' Copies the finished 107-byte image into the caller's buffer; every step above only
        ' changed pvFieldsIntern.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

#End Region
#Region "Base Methods"

    ''' <summary>
    ''' Opens the file at DataPath with the given mode. The file name goes in the key buffer and the
    ''' optional owner name in the data buffer, both as zero-terminated bytes in the system default
    ''' encoding. Mode is passed as the key number. On success the engine fills pvPB, which every
    ''' later call on this file reuses.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId() As Byte) As Short
        Dim myDataFN As String = pvDataPath & Cmmn_GetChar(32)
        Dim dataPtr As IntPtr
        Dim dataLen As Short
        ' dataLen covers the encoded string plus one byte.
        dataLen = CShort(System.Text.Encoding.Default.GetByteCount(myDataFN) + 1)
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim myOwner As IntPtr
        Dim myOwnerLn As Short
        ' A blank owner sends a null data buffer with length 0.
        If pvOwnerName.Trim.Length = 0 Then
            myOwnerLn = 0
            myOwner = IntPtr.Zero
        Else
            ' Length counts characters, so the buffer gets one byte per character plus one for the
            ' terminator.
            myOwnerLn = CShort(pvOwnerName.Length + 1)
            myOwner = Marshal.AllocHGlobal(myOwnerLn)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, myOwner, myOwnerLn - 1)
            Cmmn_WriteByte(myOwner, myOwnerLn - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(myDataFN), 0, dataPtr, dataLen - 1)
        ' The zero goes on the last byte of the encoded string, which is the byte of the character
        ' appended from Cmmn_GetChar(32). The engine therefore sees the path followed by a
        ' terminator.
        Cmmn_WriteByte(dataPtr, dataLen - 2, 0)
        ' Operation 0 opens the file.
        btrOpen = BTRCALLID(0, pvPB, myOwner, myOwnerLn, dataPtr, 255, Mode, ClientId)
        ' The owner buffer exists only when myOwnerLn is positive, so that is the only case in
        ' which it is freed.
        If myOwnerLn > 0 Then Marshal.FreeHGlobal(myOwner)
        Marshal.FreeHGlobal(dataPtr)
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL without a client ID.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes) As Short
        Dim myDataFN As String = pvDataPath & Cmmn_GetChar(32)
        Dim dataPtr As IntPtr
        Dim dataLen As Short
        dataLen = CShort(System.Text.Encoding.Default.GetByteCount(myDataFN) + 1)
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim myOwner As IntPtr
        Dim myOwnerLn As Short
        If pvOwnerName.Trim.Length = 0 Then
            myOwnerLn = 0
            myOwner = IntPtr.Zero
        Else
            myOwnerLn = CShort(pvOwnerName.Length + 1)
            myOwner = Marshal.AllocHGlobal(myOwnerLn)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, myOwner, myOwnerLn - 1)
            Cmmn_WriteByte(myOwner, myOwnerLn - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(myDataFN), 0, dataPtr, dataLen - 1)
        Cmmn_WriteByte(dataPtr, dataLen - 2, 0)
        btrOpen = BTRCALL(0, pvPB, myOwner, myOwnerLn, dataPtr, 255, Mode)
        If myOwnerLn > 0 Then Marshal.FreeHGlobal(myOwner)
        Marshal.FreeHGlobal(dataPtr)
    End Function
    ''' <summary>
    ''' Operation 1 closes the file. Only the position block matters here, so the buffers are null
    ''' and the lengths are 0.
    ''' </summary>
    Public Overridable Function btrClose(ClientId() As Byte) As Short
        btrClose = BTRCALLID(1, pvPB, Nothing, Nothing, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1, pvPB, Nothing, Nothing, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Builds the record from pvFields with StructtoDB, then runs operation 2 to insert it.
    ''' Try/Finally releases both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(sBuff)
            btrInsert = BTRCALLID(2, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
            ' Key readback happens only for a real index. With NoCurrencyChange (-1), Keys keeps
            ' its previous values.
            If Key_nr >= 0 Then
                If btrInsert = 0 Then KBtoVar(kBuff, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(kBuff)
            Marshal.FreeHGlobal(sBuff)
        End Try
    End Function
    Public Overridable Function btrInsert(Key_nr As KeyName) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(sBuff)
            btrInsert = BTRCALL(2, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
            If Key_nr >= 0 Then
                If btrInsert = 0 Then KBtoVar(kBuff, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(kBuff)
            Marshal.FreeHGlobal(sBuff)
        End Try
    End Function
    ''' <summary>
    ''' Operation 3 rewrites the current record held in pvPB with the packed pvFields. A successful
    ''' read of that record normally comes first.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(sBuff)
            btrUpdate = BTRCALLID(3, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 Then
                If btrUpdate = 0 Then KBtoVar(kBuff, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(kBuff)
            Marshal.FreeHGlobal(sBuff)
        End Try
    End Function
    Public Overridable Function btrUpdate(Key_nr As KeyName) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(sBuff)
            btrUpdate = BTRCALL(3, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
            If Key_nr >= 0 Then
                If btrUpdate = 0 Then KBtoVar(kBuff, Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(kBuff)
            Marshal.FreeHGlobal(sBuff)
        End Try
    End Function
    ''' <summary>
    ''' Operation 4 deletes the current record held in pvPB, so no buffers are passed.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId() As Byte) As Short
        btrDelete = BTRCALLID(4, pvPB, Nothing, Nothing, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4, pvPB, Nothing, Nothing, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Shortcut that reads without a lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' VartoKB prepares the key buffer for Key_nr before the call. The operation code is 5 plus the
    ''' lock bias, for example 105 with a single wait lock. The record and key are unpacked only on
    ''' status 0, so a failed lookup leaves pvFields and Keys unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetEqual = BTRCALLID(Lock_Bias + 5, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetEqual = BTRCALL(Lock_Bias + 5, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Operation 6 plus the lock bias. A fresh key buffer is filled by VartoKB on every call, so
    ''' the engine sees whatever Keys holds now. Keys should therefore still hold what the previous
    ''' successful read left there.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetNext = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Shortcut that reads without a lock.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated, filled by VartoKB and handed back through the ByRef parameter. Later
    ''' calls pass it unchanged, so the engine sees the key it last wrote. The method never frees
    ''' it, so the caller owns it and releases it with Marshal.FreeHGlobal. Keys is not updated
    ''' here.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then DBtoStruct(sBuff, sBLen)
        Else
            ' Reuses the caller's buffer exactly as the engine last left it, without consulting
            ' Keys.
            btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(sBuff, sBLen)
        Else
            btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 plus the lock bias. The key buffer comes from Keys, exactly as in btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Caller-owned key buffer, handled as in the matching btrGetNext overload. It is allocated
    ''' only when KeyBuffer is IntPtr.Zero and is never freed here.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(sBuff, sBLen)
        Else
            btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(sBuff, sBLen)
        Else
            btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, sBuff, sBLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias. Keys supplies the search value, and on success the found key
    ''' is read back into Keys.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetGreater = BTRCALLID(Lock_Bias + 8, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetGreater = BTRCALL(Lock_Bias + 8, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias; otherwise the same as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALLID(Lock_Bias + 9, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALL(Lock_Bias + 9, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetLessThan = BTRCALLID(Lock_Bias + 10, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetLessThan = BTRCALL(Lock_Bias + 10, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetLessThanOrEqual = BTRCALLID(Lock_Bias + 11, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrGetLessThanOrEqual = BTRCALL(Lock_Bias + 11, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. VartoKB is not called, because only the key number selects
    ''' the index. After success, the key the engine wrote is passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALLID(Lock_Bias + 12, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALL(Lock_Bias + 12, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias, with the same buffer handling as btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALLID(Lock_Bias + 13, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALL(Lock_Bias + 13, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(sBuff, sBLen)
            KBtoVar(kBuff, Key_nr)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Operation 15 with key number -1 and a data buffer of Short.MaxValue (32767) bytes. On
    ''' success it reads the record length (2 bytes at 0), page size (2 bytes at 2), index count
    ''' (byte 4), file version (byte 5) and record count (4 bytes at 6) into pvStatInfo.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = Short.MaxValue
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        btrGetStat = BTRCALL(15, pvPB, sBuff, sBLen, kBuff, pbKBL, -1)
        If btrGetStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(sBuff, 0)
        If btrGetStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(sBuff, 2)
        If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(sBuff, 4)
        If btrGetStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(sBuff, 5)
        If btrGetStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(sBuff, 6)
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Operation 17 works without an open file, so the position block is Nothing. The directory
    ''' goes in the key buffer as zero-terminated default-encoding bytes. With an empty Directory,
    ''' the buffer holds just the terminator.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId() As Byte) As Short
        Dim myPathPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, myPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(myPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALLID(17, Nothing, Nothing, Nothing, myPathPtr, Nothing, Nothing, ClientId)
        Marshal.FreeHGlobal(myPathPtr)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim myPathPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, myPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(myPathPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, Nothing, Nothing, myPathPtr, Nothing, Nothing)
        Marshal.FreeHGlobal(myPathPtr)
    End Function
    ''' <summary>
    ''' Operation 18 writes the directory for drive Disk_Drive_nr, passed as the key number, into a
    ''' 255-byte key buffer. On success it is read as a zero-terminated ANSI string into
    ''' pvDirectory, where Directory exposes it.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId() As Byte) As Short
        Dim myPathPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALLID(18, Nothing, Nothing, Nothing, myPathPtr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(myPathPtr)
        Marshal.FreeHGlobal(myPathPtr)
    End Function
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
        Dim myPathPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALL(18, Nothing, Nothing, Nothing, myPathPtr, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(myPathPtr)
        Marshal.FreeHGlobal(myPathPtr)
    End Function
    ''' <summary>
    ''' Operation 22 writes the 4-byte position of the current record to the memory Position points
    ''' to. The caller must pass a pointer to at least 4 writable bytes, such as one from
    ''' Marshal.AllocHGlobal(4). btrGetDirectRecord and btrUnlock then take that same pointer.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Short
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, Nothing, Nothing, Nothing, ClientId)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, Nothing, Nothing, Nothing)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Fetches the record at a position obtained from btrGetPosition. The 4 bytes at Position are
    ''' copied to offset 0 of the data buffer, where Btrieve expects them, and the same buffer then
    ''' receives the record. The key buffer receives the key, but Keys is not touched.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(sBuff, Nothing, Cmmn_ReadInt32(Position, Nothing))
        ' Operation 23 plus the lock bias, for example 123 with a single wait lock.
        btrGetDirectRecord = BTRCALLID(Lock_Bias + 23, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        ' The 4 position bytes are copied in first, because the same buffer then receives the
        ' record.
        Cmmn_WriteInt32(sBuff, Nothing, Cmmn_ReadInt32(Position, Nothing))
        btrGetDirectRecord = BTRCALL(Lock_Bias + 23, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepNext(ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 moves in physical order, independent of any index. No key buffer or key number
    ''' is passed, and Keys is left untouched.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepNext = BTRCALLID(Lock_Bias + 24, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing, ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepNext = BTRCALL(Lock_Bias + 24, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing)
        If btrStepNext = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Operation 27 releases locks. A non-zero Position sends the 4 bytes it points to; otherwise
    ''' the data length is 0. For IntPtr, Nothing and IntPtr.Zero are the same value, so the two
    ''' tests agree.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId() As Byte) As Short
        Dim lwPtr As IntPtr
        Dim lwPtrl As Short
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            lwPtrl = 0
        Else
            lwPtrl = 4
        End If
        lwPtr = Position
        btrUnlock = BTRCALLID(27, pvPB, lwPtr, lwPtrl, Nothing, Nothing, UnlockKey, ClientId)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short
        Dim lwPtr As IntPtr
        Dim lwPtrl As Short
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            lwPtrl = 0
        Else
            lwPtrl = 4
        End If
        lwPtr = Position
        btrUnlock = BTRCALL(27, pvPB, lwPtr, lwPtrl, Nothing, Nothing, UnlockKey)
    End Function
    ''' <summary>
    ''' Operation 30 removes the owner name from the open file, and no data is sent with it.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId() As Byte) As Short
        btrClearOwner = BTRCALLID(30, pvPB, Nothing, 0, Nothing, Nothing, Nothing, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(30, pvPB, Nothing, 0, Nothing, Nothing, Nothing)
    End Function
    Public Overridable Function btrStepFirst(ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias reads the first record in physical order.
    ''' </summary>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepFirst = BTRCALLID(Lock_Bias + 33, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing, ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepFirst = BTRCALL(Lock_Bias + 33, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing)
        If btrStepFirst = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepLast(ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias reads the last record in physical order.
    ''' </summary>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepLast = BTRCALLID(Lock_Bias + 34, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing, ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepLast = BTRCALL(Lock_Bias + 34, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing)
        If btrStepLast = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepPrevious(ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias steps back one record in physical order.
    ''' </summary>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepPrevious = BTRCALLID(Lock_Bias + 35, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing, ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        btrStepPrevious = BTRCALL(Lock_Bias + 35, pvPB, sBuff, sBLen, Nothing, Nothing, Nothing)
        If btrStepPrevious = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(sBuff)
    End Function
#End Region
#Region "Extended Methods"

    ''' <summary>
    ''' Operation 40 inserts every record of Fields_ext in one call, after VartoDB_ext fills the
    ''' buffer. The buffer holds 2 bytes plus 109 per record, which is the 107-byte record plus 2
    ''' more, so 10 records need 1092 bytes. Fields_ext must be set first. At 301 records, 32811
    ''' bytes exceeds Short.MaxValue.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short
        sBLen = (109 * pvFieldsExtr.Length) + 2
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(sBuff)
        btrInsertExtended = BTRCALLID(40, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        ' As with btrInsert, the key is read back only for a real index and only on success.
        If Key_nr >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(kBuff, Key_nr)
        End If
        ' Read regardless of the status, so after a failed call AmountInserted reflects whatever
        ' the buffer's first two bytes hold.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(sBuff, 0)
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function

    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short
        sBLen = (109 * pvFieldsExtr.Length) + 2
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(sBuff)
        btrInsertExtended = BTRCALL(40, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If Key_nr >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(kBuff, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(sBuff, 0)
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. The Short percentage is written at offset 0 of the data
    ''' buffer, which then receives the record. The key buffer is neither prepared nor read back, so
    ''' Keys keeps its values.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, _
                                                   Lock_Bias As RecordLocks, ClientId() As Byte) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(sBuff, Nothing, Percentage)
        btrGetByPercentage = BTRCALLID(Lock_Bias + 44, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, _
                                                   Lock_Bias As RecordLocks) As Short
        Dim sBuff As IntPtr
        Dim sBLen As Short = 107
        sBuff = Marshal.AllocHGlobal(sBLen)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(sBuff, Nothing, Percentage)
        btrGetByPercentage = BTRCALL(Lock_Bias + 44, pvPB, sBuff, sBLen, kBuff, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then
            DBtoStruct(sBuff, sBLen)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(sBuff)
    End Function
    ''' <summary>
    ''' Operation 45 works in the opposite direction: VartoKB supplies the key and the engine
    ''' returns a value in a 4-byte data buffer. Its first two bytes go into Percentage only on
    ''' success; otherwise the caller's value stays unchanged.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId() As Byte) As Short
        Dim lwValPtr As IntPtr
        Dim lwValPtrl As Short = 4
        lwValPtr = Marshal.AllocHGlobal(lwValPtrl)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrFindPercentage = BTRCALLID(45, pvPB, lwValPtr, lwValPtrl, kBuff, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(lwValPtr, 0)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(lwValPtr)
    End Function
    ''' <summary>
    ''' Same as the overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim lwValPtr As IntPtr
        Dim lwValPtrl As Short = 4
        lwValPtr = Marshal.AllocHGlobal(lwValPtrl)
        Dim kBuff As IntPtr
        kBuff = Marshal.AllocHGlobal(pbKBL)
        VartoKB(kBuff, Key_nr)
        btrFindPercentage = BTRCALL(45, pvPB, lwValPtr, lwValPtrl, kBuff, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(lwValPtr, 0)
        End If
        Marshal.FreeHGlobal(kBuff)
        Marshal.FreeHGlobal(lwValPtr)
    End Function
#End Region

End Class
