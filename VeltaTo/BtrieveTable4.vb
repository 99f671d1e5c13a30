' Maps one 104-byte record, and the two segments of its key 0, onto .NET properties, and runs
' Btrieve operations on that record through Func.BTRCALL and Func.BTRCALLID. On the write path,
' the public properties fill FieldsClass, and StructToDB packs each number as a sign-nibble packed
' decimal into FieldsClass_priv before marshaling that structure into unmanaged memory. On the
' read path, DBtoStruct unpacks the returned bytes into FieldsClass, and KBtoVar decodes the
' returned key buffer into Keys. Every file operation shares the position block pvPB, so a
' successful btrOpen must come first. Each call returns the engine status, and record, key and
' stat values change only when that status is 0.
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom
Imports lybtrcom.Translate


Partial Public Class BtrieveTable4
    ''' <summary>
    ''' Position block passed to every file operation. The open call lets the engine fill it, and
    ''' each later call on this instance passes the same array, so one instance works on one open
    ''' file. Set Directory and Get Directory pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length used for every key buffer in this class. Each key buffer is allocated with this many
    ''' bytes, and the same value is passed to the engine as its length. Get Directory also uses it
    ''' as the size of the returned path buffer.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default file location. The constructors that take a DataPath keep only the file name from
    ''' this value and place it under the given directory. btrOpen uses whatever DataPath holds at
    ''' the moment it is called.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassejonas\psql\kaarsczusql.mkd"
    ''' <summary>
    ''' Input of btrSetDirectory. A successful btrGetDirectory replaces it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or all-blank value sends no owner buffer at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Passed unchanged as the key number of operation 0 in btrOpen. 0 is normal access, and each
    ''' negative value selects the mode it names.
    ''' </summary>
    Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' A lock bias is added to the operation code. For example, a Get Equal (5) with
    ''' Single_No_Wait_Record_Lock goes out as 205. NoRecordLock adds 0, so the plain code is sent.
    ''' </summary>
    Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed as the key number of operation 27. To release one record of a multiple lock,
    ''' btrUnlock also sends the record position as a 4-byte data buffer.
    ''' </summary>
    Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Key number for keyed calls. KBtoVar decodes only 0. Insert and Update skip the key read-back
    ''' for any negative number, and for -1 the read calls reach KBtoVar but it does nothing.
    ''' </summary>
    Enum KeyName
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Holds the values of key 0, split into its two segments. KBtoVar refreshes them from the
    ''' engine's key buffer after successful inserts, updates and keyed reads.
    ''' </summary>
    Public Class KeysStruct
        Private _000 As New KeyZeroSegments
        Public Class KeyZeroSegments
            ''' <summary>
            ''' Segment 0: the 2-byte packed value at key-buffer offsets 0 and 1, so three digits
            ''' plus a sign.
            ''' </summary>
            Private sgm00_arsczutransnr_priv As Decimal = System.Convert.ToDecimal(0)
            ''' <summary>
            ''' Segment 1: the 3-byte packed value at key-buffer offsets 2 to 4, so five digits plus
            ''' a sign.
            ''' </summary>
            Private sgm01_arsczuzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
            Public Property sgm00_arsczutransnr As Decimal
                Get
                    Return sgm00_arsczutransnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arsczutransnr_priv = value
                End Set
            End Property
            Public Property sgm01_arsczuzeilennr As Decimal
                Get
                    Return sgm01_arsczuzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_arsczuzeilennr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' The object may be replaced. KBtoVar writes into whichever instance is current when a
        ''' call returns, so a caller holding the previous instance no longer sees updates.
        ''' </summary>
        Public Property idx00_key0 As KeyZeroSegments 
            Get
                return _000
            End Get
            Set(ByVal Value As KeyZeroSegments)
                _000 = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mirrors the record byte for byte. Pack 1 and the fixed Size of 104 keep the marshaler from
    ''' adding padding, and the ANSI char set makes each filler char one byte. The offsets follow
    ''' from the field sizes: transaction number at 0-1 and line number at 2-4. Each later number
    ''' has a null indicator byte followed by three value bytes, for example the indicator at 5 and
    ''' the value at 6-8. The last ones are the indicator at 53 and the filler at 54-103.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi, Size:=104)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Two packed bytes hold three digits and a sign. Byte 0 carries the first two digits, one
        ''' per nibble. Byte 1 carries the last digit in its high nibble and the sign in its low
        ''' nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransactionNumberBytes() As Byte
        ''' <summary>
        ''' Three packed bytes hold five digits and a sign. The last byte follows the same
        ''' digit-and-sign rule as the transaction number.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LineNumberBytes() As Byte
        ''' <summary>
        ''' Null indicator byte in front of the bar number. StructToDB always writes 0 here, and
        ''' DBtoStruct never reads it. A record is therefore decoded from its digit bytes whatever
        ''' this byte holds.
        ''' </summary>
        Friend z_005_arsczuschankarnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BarNumberBytes() As Byte
        Friend z_009_arsczukassenarnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend CashRegisterBytes() As Byte
        Friend z_013_arsczufolgearnr1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes1() As Byte
        Friend z_017_arsczufolgearnr2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes2() As Byte
        Friend z_021_arsczufolgearnr3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes3() As Byte
        Friend z_025_arsczufolgearnr4_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes4() As Byte
        Friend z_029_arsczufolgearnr5_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes5() As Byte
        Friend z_033_arsczufolgearnr6_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes6() As Byte
        Friend z_037_arsczufolgearnr7_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes7() As Byte
        Friend z_041_arsczufolgearnr8_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes8() As Byte
        Friend z_045_arsczufolgearnr9_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes9() As Byte
        Friend z_049_arsczufolgearnr10_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FollowUpBytes10() As Byte
        ''' <summary>
        ''' Null indicator of the filler, written as 0 like the others.
        ''' </summary>
        Friend z_053_filler_nullable As Byte
        ''' <summary>
        ''' initi does not size this array. StructToDB assigns a fresh array of at least 50 chars
        ''' before each marshal, and PtrToStructure builds one of exactly 50 when reading.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend FillerChars() As Char

        ''' <summary>
        ''' Gives each packed-number array its marshaled length so StructToDB can write into it by
        ''' index. The arrays of a new structure start as Nothing, which is why every constructor
        ''' calls this before any write. ReDim with an upper bound n makes n+1 elements, so 1 gives
        ''' the 2 transaction bytes and 2 gives 3 bytes.
        ''' </summary>
        Friend Sub initi()
            Redim TransactionNumberBytes(1)
            Redim LineNumberBytes(2)
            Redim BarNumberBytes(2)
            Redim CashRegisterBytes(2)
            Redim FollowUpBytes1(2)
            Redim FollowUpBytes2(2)
            Redim FollowUpBytes3(2)
            Redim FollowUpBytes4(2)
            Redim FollowUpBytes5(2)
            Redim FollowUpBytes6(2)
            Redim FollowUpBytes7(2)
            Redim FollowUpBytes8(2)
            Redim FollowUpBytes9(2)
            Redim FollowUpBytes10(2)
        End Sub
    End Structure

    ''' <summary>
    ''' Staging copy of the raw record. DBtoStruct replaces it wholesale with the engine's bytes,
    ''' and StructToDB fills it from pvFields before marshaling it out. Its contents only matter
    ''' inside those two methods.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Decoded record values. Each setter stores the value and raises PropertyChanged only when the
    ''' new value differs. DBtoStruct assigns every property on each read, so listeners hear only
    ''' about fields that actually changed.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' All numbers are Decimals starting at 0. A fresh object therefore packs to zero digits
        ''' with the positive sign nibble, for example 00 00 0C in a three-byte field.
        ''' </summary>
        Private fldarsczutransnr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczutransnr As Decimal 
            Get
                return fldarsczutransnr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality compares values. Assigning 5.0 over 5 counts as no change and
                ' raises nothing.
                If (fldarsczutransnr_priv=Value) = False then
                    fldarsczutransnr_priv = value
                    OnPropertyChanged ("fldarsczutransnr")
                End If
            End Set
        End Property
        Private fldarsczuzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczuzeilennr As Decimal 
            Get
                return fldarsczuzeilennr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczuzeilennr_priv=Value) = False then
                    fldarsczuzeilennr_priv = value
                    OnPropertyChanged ("fldarsczuzeilennr")
                End If
            End Set
        End Property
        Private fldarsczuschankarnr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczuschankarnr As Decimal 
            Get
                return fldarsczuschankarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczuschankarnr_priv=Value) = False then
                    fldarsczuschankarnr_priv = value
                    OnPropertyChanged ("fldarsczuschankarnr")
                End If
            End Set
        End Property
        Private fldarsczukassenarnr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczukassenarnr As Decimal 
            Get
                return fldarsczukassenarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczukassenarnr_priv=Value) = False then
                    fldarsczukassenarnr_priv = value
                    OnPropertyChanged ("fldarsczukassenarnr")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr1_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr1 As Decimal 
            Get
                return fldarsczufolgearnr1_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr1_priv=Value) = False then
                    fldarsczufolgearnr1_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr1")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr2_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr2 As Decimal 
            Get
                return fldarsczufolgearnr2_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr2_priv=Value) = False then
                    fldarsczufolgearnr2_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr2")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr3_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr3 As Decimal 
            Get
                return fldarsczufolgearnr3_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr3_priv=Value) = False then
                    fldarsczufolgearnr3_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr3")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr4_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr4 As Decimal 
            Get
                return fldarsczufolgearnr4_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr4_priv=Value) = False then
                    fldarsczufolgearnr4_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr4")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr5_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr5 As Decimal 
            Get
                return fldarsczufolgearnr5_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr5_priv=Value) = False then
                    fldarsczufolgearnr5_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr5")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr6_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr6 As Decimal 
            Get
                return fldarsczufolgearnr6_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr6_priv=Value) = False then
                    fldarsczufolgearnr6_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr6")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr7_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr7 As Decimal 
            Get
                return fldarsczufolgearnr7_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr7_priv=Value) = False then
                    fldarsczufolgearnr7_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr7")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr8_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr8 As Decimal 
            Get
                return fldarsczufolgearnr8_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr8_priv=Value) = False then
                    fldarsczufolgearnr8_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr8")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr9_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr9 As Decimal 
            Get
                return fldarsczufolgearnr9_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr9_priv=Value) = False then
                    fldarsczufolgearnr9_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr9")
                End If
            End Set
        End Property
        Private fldarsczufolgearnr10_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarsczufolgearnr10 As Decimal 
            Get
                return fldarsczufolgearnr10_priv
            End Get
            Set(ByVal value As Decimal)
                If (fldarsczufolgearnr10_priv=Value) = False then
                    fldarsczufolgearnr10_priv = value
                    OnPropertyChanged ("fldarsczufolgearnr10")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starts empty, so a fresh object writes 50 spaces as filler.
        ''' </summary>
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller As String 
            Get
                return fldfiller_priv
            End Get
            Set(ByVal value As String)
                ' VB string equality treats Nothing and an empty string as equal. Assigning
                ' Nothing while the value is empty therefore leaves it unchanged and raises no
                ' event.
                If (fldfiller_priv=Value) = False then
                    fldfiller_priv = value
                    OnPropertyChanged ("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised by OnPropertyChanged with this object as sender. Handlers attach to the specific
        ''' FieldsClass instance, not to the table.
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so code in the same assembly can also raise the event for a property
        ''' name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged ( ByVal pPropName As String )
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
    ''' <summary>
    ''' Record values that StructToDB reads and DBtoStruct writes. The field properties of the table
    ''' class forward here.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It must be set through Fields_ext before that call, because
    ''' its Length sizes the data buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Key 0 segment values, kept current by KBtoVar.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Written by btrInsertExtended with the count read back from its data buffer.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Written by btrGetStat, only when the status is 0.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo
    ''' <summary>
    ''' Only DBtoStruct reads this. When True, the filler is trimmed on read; writes always pad it
    ''' to 50 characters.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Keeps the default file location. initi must run so the packed arrays exist before the first
    ''' insert or update.
    ''' </summary>
    Public Sub New ()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Trim_Strings only changes how DBtoStruct returns the filler.
    ''' </summary>
    Public Sub New ( ByVal Trim_Strings As Boolean )
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps just the file name of the default path and puts it under DataPath. If DataPath is a
    ''' directory D, the result is D combined with that file name. A DataPath that is itself a full
    ''' file path therefore gets the default file name appended after it.
    ''' </summary>
    Public Sub New ( ByVal DataPath As String )
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Same path rule as the DataPath-only constructor, plus the trim setting.
    ''' </summary>
    Public Sub New ( ByVal DataPath As String, ByVal Trim_Strings As Boolean )
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' The field properties forward to pvFields. Reading one returns what the last successful read
    ''' decoded or what was last assigned, and writing one changes what the next insert or update
    ''' sends. Each assignment goes through the FieldsClass setter, so PropertyChanged fires on a
    ''' real change.
    ''' </summary>
    Public Property fldarsczutransnr As Decimal
        Get
            Return pvFields.fldarsczutransnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczutransnr = value
        End Set
    End Property
    Public Property fldarsczuzeilennr As Decimal
        Get
            Return pvFields.fldarsczuzeilennr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczuzeilennr = value
        End Set
    End Property
    Public Property fldarsczuschankarnr As Decimal
        Get
            Return pvFields.fldarsczuschankarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczuschankarnr = value
        End Set
    End Property
    Public Property fldarsczukassenarnr As Decimal
        Get
            Return pvFields.fldarsczukassenarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczukassenarnr = value
        End Set
    End Property
    Public Property fldarsczufolgearnr1 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr1 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr2 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr2 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr3 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr3
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr3 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr4 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr4
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr4 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr5 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr5
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr5 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr6 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr6
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr6 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr7 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr7
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr7 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr8 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr8
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr8 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr9 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr9
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr9 = value
        End Set
    End Property
    Public Property fldarsczufolgearnr10 As Decimal
        Get
            Return pvFields.fldarsczufolgearnr10
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsczufolgearnr10 = value
        End Set
    End Property
    ''' <summary>
    ''' StructToDB sends up to 50 characters and pads shorter values with spaces.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen at call time. Changing it after opening does not affect the file already
    ''' open, because btrOpen copies the string into its own buffer.
    ''' </summary>
    Public Property DataPath As String 
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen at call time, in the same way as DataPath.
    ''' </summary>
    Public Property Owner As String 
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String )
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Input to btrSetDirectory and output of a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory As String 
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String )
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object changes where KBtoVar writes the decoded key.
    ''' </summary>
    Public Property Keys As KeysStruct 
        Get
            Return pvKeys
        End Get
        Set ( ByVal Value As KeysStruct )
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Changing it affects only later reads. Values already in Fields are not trimmed again.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get 
            Return pvTrimStrings
        End Get
        Set ( ByVal Value As Boolean )
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object redirects all later reads and writes. Handlers attached to
    ''' PropertyChanged of the previous object stop seeing changes.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass) 
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' The array is returned and stored by reference, so changes to its elements after setting are
    ''' what btrInsertExtended sends.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the count read after the most recent btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended 
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Values from the last btrGetStat that returned 0.
    ''' </summary>
    Public ReadOnly Property StatInformation As Globals.StatInfo 
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Decodes key 0 from the key buffer returned by the engine into Keys; any other key number
    ''' leaves Keys unchanged. Both segments are packed two digits per byte, with the last digit and
    ''' the sign in the final byte. Example: key bytes 01 0C 00 12 3C decode to transaction number
    ''' 10 and line number 123, and with 3D as the last byte the line number becomes -123.
    ''' </summary>
    Private Sub KBtoVar ( ByRef pPtr4 As IntPtr, ByVal pKey As Int16 )
        Dim pvbyte As Byte = 0
        Dim pvZähler As Integer = 0
        Dim i As Integer = 0
        Dim pvStB As New StringBuilder( 3 )
        If pKey = 0 Then
            pvbyte = Cmmn_ReadByte( pPtr4, 4 )
            ' The high nibble of the last byte is the last digit. For 0x3C, masking with &HF0
            ' gives 48, and 48 / 16 is exactly 3, so CInt loses nothing even though "/" divides as
            ' floating point.
            pvZähler = CInt((pvbyte And &HF0) / 16)
            ' StringBuilder.Insert of an Integer inserts its decimal text. Each nibble is expected
            ' to hold 0 to 9 so that one character is added per digit.
            pvStB.Insert( 0, pvZähler )
            ' Walks offsets 3 and then 2, inserting each byte's low nibble and then its high
            ' nibble at the front, so the digits end up in reading order. For 00 12 after the last
            ' digit 3, the text grows from "3" to "123" and then to "00123".
            For i = 2 to 3
                pvbyte = Marshal.ReadByte( pPtr4, 5 - i )
                pvZähler = pvbyte And &HF
                pvStB.Insert( 0, pvZähler )
                pvZähler = CInt((pvbyte And &HF0) / 16)
                pvStB.Insert( 0, pvZähler )
            Next
            ' The parsed value is stored before the sign check, so a negative line number is first
            ' stored positive and then negated.
            pvKeys.idx00_key0.sgm01_arsczuzeilennr = Decimal.Parse(pvStB.ToString)
            ' The low nibble of the last byte is the sign. 0xD negates; any other nibble leaves
            ' the number positive.
            pvZähler = Cmmn_ReadByte( pPtr4, 4 ) And &HF
            If pvZähler = &HD Then
                pvKeys.idx00_key0.sgm01_arsczuzeilennr = Decimal.Negate( pvKeys.idx00_key0.sgm01_arsczuzeilennr )
            End If
            ' Transaction number: one digit byte in front of the sign byte, so the loop below runs
            ' exactly once, for offset 0.
            pvStB = New StringBuilder( 2 )
            pvbyte = Cmmn_ReadByte( pPtr4, 1 )
            pvZähler = CInt((pvbyte And &HF0) / 16)
            pvStB.Insert( 0, pvZähler )
            For i = 2 to 2
                pvbyte = Marshal.ReadByte( pPtr4, 2 - i )
                pvZähler = pvbyte And &HF
                pvStB.Insert( 0, pvZähler )
                pvZähler = CInt((pvbyte And &HF0) / 16)
                pvStB.Insert( 0, pvZähler )
            Next
            ' As with the line number, the value is stored positive first, and a sign nibble of
            ' 0xD then negates it.
            pvKeys.idx00_key0.sgm00_arsczutransnr = Decimal.Parse(pvStB.ToString)
            pvZähler = Cmmn_ReadByte( pPtr4, 1 ) And &HF
            If pvZähler = &HD Then
                pvKeys.idx00_key0.sgm00_arsczutransnr = Decimal.Negate( pvKeys.idx00_key0.sgm00_arsczutransnr )
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the 104 returned bytes into pvFieldsIntern, then decodes each packed number into
    ''' pvFields through its setter, so PropertyChanged fires for changed values. pDBL is not
    ''' consulted; the fixed layout size decides how much is read. Each number is rebuilt as digit
    ''' text and parsed. For example, 00 04 2C reads as 42 and 00 04 2D as -42.
    ''' </summary>
    Private Sub DBtoStruct ( ByRef pPtr1 As IntPtr, ByVal pDBL As Int16 )
        Dim pvStB As StringBuilder
        Dim pvZähler As Integer
        ' Replaces the whole staging structure, including its arrays, with what the engine
        ' returned. The arrays sized by initi are discarded here, and the new ones take their
        ' lengths from SizeConst.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)),FieldsClass_priv)

        pvStB = New StringBuilder( 2 )
        ' The high nibble of byte 1 is the last digit of the transaction number; the loop then
        ' adds both digits of byte 0.
        pvZähler = CInt((pvFieldsIntern.TransactionNumberBytes(1) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 2
            pvZähler = pvFieldsIntern.TransactionNumberBytes(2 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczutransnr = Decimal.Parse(pvStB.ToString)
        ' A low nibble of 0xD marks a negative value; 0xC or any other nibble keeps it positive.
        ' The parse runs before the sign check, so reading -45 over a stored -45 raises
        ' PropertyChanged twice: once for 45 and once for -45.
        pvZähler = CInt(pvFieldsIntern.TransactionNumberBytes(1) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczutransnr = Decimal.Negate( pvFields.fldarsczutransnr )
        End If

        ' Line number: index 2 carries the final digit and the sign. The loop takes indexes 1 and
        ' 0, two digits each, for five digits in all.
        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.LineNumberBytes(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.LineNumberBytes(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczuzeilennr = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.LineNumberBytes(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczuzeilennr = Decimal.Negate( pvFields.fldarsczuzeilennr )
        End If

        ' Bar number, offsets 6-8, decoded like the line number. The indicator byte at offset 5 is
        ' skipped.
        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.BarNumberBytes(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.BarNumberBytes(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczuschankarnr = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.BarNumberBytes(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczuschankarnr = Decimal.Negate( pvFields.fldarsczuschankarnr )
        End If

        ' Cash register number, offsets 10-12. Worked example: 12 34 5D gives the text "12345",
        ' which the sign nibble then turns into -12345.
        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.CashRegisterBytes(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.CashRegisterBytes(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczukassenarnr = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.CashRegisterBytes(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczukassenarnr = Decimal.Negate( pvFields.fldarsczukassenarnr )
        End If

        ' Follow-up numbers 1 to 10 repeat the same three-byte decoding, each from its own bytes
        ' after its indicator: 14-16, 18-20, and so on, four bytes apart, up to 50-52.
        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes1(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes1(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr1 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes1(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr1 = Decimal.Negate( pvFields.fldarsczufolgearnr1 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes2(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes2(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr2 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes2(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr2 = Decimal.Negate( pvFields.fldarsczufolgearnr2 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes3(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes3(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr3 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes3(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr3 = Decimal.Negate( pvFields.fldarsczufolgearnr3 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes4(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes4(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr4 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes4(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr4 = Decimal.Negate( pvFields.fldarsczufolgearnr4 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes5(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes5(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr5 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes5(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr5 = Decimal.Negate( pvFields.fldarsczufolgearnr5 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes6(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes6(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr6 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes6(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr6 = Decimal.Negate( pvFields.fldarsczufolgearnr6 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes7(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes7(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr7 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes7(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr7 = Decimal.Negate( pvFields.fldarsczufolgearnr7 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes8(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes8(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr8 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes8(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr8 = Decimal.Negate( pvFields.fldarsczufolgearnr8 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes9(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes9(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr9 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes9(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr9 = Decimal.Negate( pvFields.fldarsczufolgearnr9 )
        End If

        pvStB = New StringBuilder( 3 )
        pvZähler = CInt((pvFieldsIntern.FollowUpBytes10(2) And &HF0) / 16)
        pvStB.Insert( 0, pvZähler )
        For i As Integer = 2 to 3
            pvZähler = pvFieldsIntern.FollowUpBytes10(3 - i)
            pvStB.Insert( 0, pvZähler And &HF )
            pvStB.Insert( 0, CInt((pvZähler And &HF0) / 16))
        Next
        pvFields.fldarsczufolgearnr10 = Decimal.Parse(pvStB.ToString)
        pvZähler = CInt(pvFieldsIntern.FollowUpBytes10(2) And &HF)
        If pvZähler = &HD Then
            pvFields.fldarsczufolgearnr10 = Decimal.Negate( pvFields.fldarsczufolgearnr10 )
        End If

        ' With TrimStrings, the filler loses leading and trailing whitespace, including the
        ' padding StructToDB adds. Without it, all 50 characters come back, padding included.
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = new string(pvFieldsIntern.FillerChars)
        End If
    End Sub

    ''' <summary>
    ''' Packs each numeric property of pvFields into its byte array in pvFieldsIntern, then marshals
    ''' the whole structure into the 104-byte buffer at pPtr2. Each value is formatted without
    ''' decimals, and its sign picks the low nibble of the last byte: 12 for plus, 13 for minus.
    ''' Digits are written from the right, two per byte, and unused leading bytes become 0. A value
    ''' with more digits than the field holds loses its leading digits.
    ''' </summary>
    Private Sub StructToDB ( ByRef pPtr2 As IntPtr )
        Dim pvZ As String
        Dim pvZähler As Integer
        Dim pvZähler2 As Integer
        Dim pVTemp As Integer
        Dim pvVZ As Integer
        Dim i2 As Integer

        ' F0 gives a whole number with no decimal point, with a leading minus sign when negative.
        ' A value with a fraction is rounded to a whole number by this format before packing.
        pvZ = pvFields.fldarsczutransnr.ToString("F0")
        ' 12 and 13 are the sign nibbles that DBtoStruct and KBtoVar read back. 13 (0xD) means
        ' negative; anything else is read as positive.
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        ' Removes every non-digit, working from the right so the indexes still to be visited stay
        ' valid. This is what strips the minus sign after pVTemp has recorded it.
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        ' pvZähler starts one below the index of the last byte. For this 2-byte field that is 0,
        ' so the pair loop runs at most once, and at most two further digits go into byte 0.
        ' Worked example: 45 gives byte 1 = 12 + 5 * 16 = 0x5C and byte 0 = 0x04, while -45 gives
        ' 0x5D and 0x04.
        pvZähler = 0
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.TransactionNumberBytes(1) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        ' With 999 the loop writes 0x99 into byte 0 and stops. With a four-digit value such as
        ' 1234, it writes 0x23 and no byte is left for the leading 1, so 234 is stored.
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.TransactionNumberBytes(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        ' A single leftover leading digit goes alone into the low nibble of the next free byte;
        ' for 45 that puts 4 into byte 0. The step is skipped when no byte is left.
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.TransactionNumberBytes(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        ' Zero-fills any bytes still free at the front. When the digits used every byte, pvZähler
        ' is already below 0, so this loop does nothing.
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.TransactionNumberBytes(pvZähler) = 0
        Next
        ' Line number: the same packing into three bytes, holding up to five digits.
        pvZ = pvFields.fldarsczuzeilennr.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        ' Index 1 is the byte before the sign byte, so digit pairs from the right land in bytes 1
        ' and then 0. Example 12345: byte 2 = 0x5C, byte 1 = 0x34 and byte 0 = 0x12.
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.LineNumberBytes(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        ' With pvZähler starting at 1, this loop writes at most two digit pairs, into bytes 1 and
        ' 0. Otherwise byte 0 is left to the single-digit step or to the zero fill.
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.LineNumberBytes(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        ' Example 42: i2 is 0, so the pair loop is skipped. Here 4 goes into byte 1 and the zero
        ' fill clears byte 0, giving 00 04 2C.
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.LineNumberBytes(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        ' Example 7: neither step above runs, so this loop clears bytes 1 and 0, giving 00 00 7C.
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.LineNumberBytes(pvZähler) = 0
        Next
        ' Each later number is preceded by its null indicator byte, written as 0 before the value
        ' is packed.
        pvFieldsIntern.z_005_arsczuschankarnr_nullable = 0
        pvZ = pvFields.fldarsczuschankarnr.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.BarNumberBytes(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        ' Six digits overflow a three-byte field. 123456 fills the bytes 23 45 6C and the leading
        ' 1 is dropped, so 23456 is stored and read back.
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.BarNumberBytes(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.BarNumberBytes(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.BarNumberBytes(pvZähler) = 0
        Next
        pvFieldsIntern.z_009_arsczukassenarnr_nullable = 0
        ' Cash register number, same rule. Negative values keep their magnitude: -12345 packs to
        ' 12 34 5D.
        pvZ = pvFields.fldarsczukassenarnr.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.CashRegisterBytes(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.CashRegisterBytes(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.CashRegisterBytes(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.CashRegisterBytes(pvZähler) = 0
        Next
        pvFieldsIntern.z_013_arsczufolgearnr1_nullable = 0
        ' Example -5: the minus sign sets pVTemp to 13 before the digit loop removes it, so the
        ' bytes become 00 00 5D.
        pvZ = pvFields.fldarsczufolgearnr1.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes1(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes1(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes1(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes1(pvZähler) = 0
        Next
        pvFieldsIntern.z_017_arsczufolgearnr2_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr2.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes2(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes2(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes2(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes2(pvZähler) = 0
        Next
        pvFieldsIntern.z_021_arsczufolgearnr3_nullable = 0
        ' Zero is formatted as "0" and stored as 00 00 0C, so a zero value always carries the
        ' positive sign nibble.
        pvZ = pvFields.fldarsczufolgearnr3.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes3(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes3(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes3(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes3(pvZähler) = 0
        Next
        pvFieldsIntern.z_025_arsczufolgearnr4_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr4.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes4(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes4(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes4(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes4(pvZähler) = 0
        Next
        pvFieldsIntern.z_029_arsczufolgearnr5_nullable = 0
        ' A Decimal with a fraction is stored as the whole number F0 produces. Reading it back
        ' returns that whole number, not the original fraction.
        pvZ = pvFields.fldarsczufolgearnr5.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes5(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes5(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes5(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes5(pvZähler) = 0
        Next
        pvFieldsIntern.z_033_arsczufolgearnr6_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr6.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes6(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes6(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes6(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes6(pvZähler) = 0
        Next
        pvFieldsIntern.z_037_arsczufolgearnr7_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr7.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes7(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes7(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes7(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes7(pvZähler) = 0
        Next
        pvFieldsIntern.z_041_arsczufolgearnr8_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr8.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes8(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes8(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes8(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes8(pvZähler) = 0
        Next
        pvFieldsIntern.z_045_arsczufolgearnr9_nullable = 0
        pvZ = pvFields.fldarsczufolgearnr9.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes9(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes9(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes9(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes9(pvZähler) = 0
        Next
        pvFieldsIntern.z_049_arsczufolgearnr10_nullable = 0
        ' The last follow-up number goes into offsets 50-52, just before the filler's indicator
        ' byte.
        pvZ = pvFields.fldarsczufolgearnr10.ToString("F0")
        If pvZ(0) = "-" then pVTemp = 13 Else pvTemp = 12
        For i2 = pvZ.Length-1 To 0 Step -1
            If Cmmn_IsDigit(pvZ(i2)) = False Then
                pvZ = pvZ.Remove(i2,1)
            End If
        Next
        pvZähler = 1
        pvZähler2 = Cmmn_ChrToInt(pvZ(pvZ.Length-1))
        pvFieldsIntern.FollowUpBytes10(2) = CType( pVTemp + (pvZähler2 * 16), Byte )
        i2 = pvZ.Length-2
        Do While i2 > 0 And pvZähler >= 0
            pvVZ = Cmmn_ChrToInt(pvZ.Chars(i2))
            pvZähler2 = Cmmn_ChrToInt(pvZ.Chars(i2-1))
            pvFieldsIntern.FollowUpBytes10(pvZähler) = CType(pvVZ + (pvZähler2 * 16), Byte)
            pvZähler -= 1
            i2 -= 2
        Loop
        If i2 >= 0 And pvZähler >= 0 Then
            pvFieldsIntern.FollowUpBytes10(pvZähler) = CType(Cmmn_ChrToInt(pvZ(i2)), Byte)
            pvZähler -= 1
        End If
        For pvZähler = pvZähler To 0 Step -1
            pvFieldsIntern.FollowUpBytes10(pvZähler) = 0
        Next
        ' Filler indicator at offset 53. The filler itself is padded to at least 50 characters so
        ' the marshaled array at 54-103 is complete.
        pvFieldsIntern.z_053_filler_nullable = 0
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(50).ToCharArray
        ' Writes all 104 bytes of pvFieldsIntern into the buffer that the calling method then
        ' hands to the engine.
        Marshal.StructureToPtr ( pvFieldsIntern, pPtr2, True )
    End Sub
    ''' <summary>
    ''' Opens the file at DataPath with operation 0. The owner name goes in the data-buffer slot,
    ''' the path in the key-buffer slot, and Mode as the key number. Both strings are copied into
    ''' unmanaged memory with a 0 terminator and freed after the call. This overload passes ClientId
    ''' to BTRCALLID; the one below is identical but leaves the client id out.
    ''' </summary>
    Public Overridable Function btrOpen ( ByVal Mode As OpenModes, ByVal ClientId() As Byte ) As Int16
        Dim pvOwnPtr As IntPtr
        Dim pvOwnLen As Int16
        ' The extra character makes the encoded path one byte longer, and the terminator is later
        ' written over exactly that byte.
        Dim pvDataPath As String = Me.pvDataPath & Cmmn_GetChar( 32 )
        Dim pvDataPtr As IntPtr
        ' One more byte than the encoded path plus its extra character. Example: a path of 20
        ' bytes encodes to 21 bytes with the extra character, so the length is 22. Bytes 0-20 are
        ' copied and byte 20 then becomes 0.
        Dim pvDataLen As Int16 = Encoding.Default.GetByteCount(pvDataPath) + 1
        pvDataPtr = Marshal.AllocHGlobal( pvDataLen )
        ' A blank owner sends a null data pointer with length 0, so nothing needs freeing for it
        ' later.
        If pvOwnerName.Trim.Length = 0 Then
            pvOwnLen = 0
            pvOwnPtr = IntPtr.Zero
        Else
            ' The extra byte holds the terminating 0 written at pvOwnLen - 1. The byte count
            ' assumes one byte per character.
            pvOwnLen = pvOwnerName.Length + 1
            pvOwnPtr = Marshal.AllocHGlobal( pvOwnLen )
            Marshal.Copy ( Encoding.Default.GetBytes ( pvOwnerName ), 0, pvOwnPtr, pvOwnLen-1 )
            Cmmn_WriteByte( pvOwnPtr, pvOwnLen-1, 0 )
        End If
        Marshal.Copy( Encoding.Default.GetBytes( pvDataPath ), 0, pvDataPtr, pvDataLen-1 )
        ' The terminator replaces the appended character, directly after the path bytes.
        Cmmn_WriteByte( pvDataPtr, pvDataLen - 2, 0 )
        ' Key length 255 is passed as a literal rather than through pbKBL. A status of 0 leaves
        ' pvPB holding the open file for every later call on this instance.
        btrOpen = Func.BTRCALLID( 0, pvPB, pvOwnPtr, pvOwnLen, pvDataPtr, 255, CType(Mode, Int16), ClientId )
        ' The owner buffer exists only when pvOwnLen is above 0, which matches the branch that
        ' allocated it.
        If pvOwnLen > 0 Then Marshal.FreeHGlobal( pvOwnPtr )
        Marshal.FreeHGlobal( pvDataPtr )
    End Function
    ''' <summary>
    ''' Same buffer handling as the overload above; only the call leaves out the client id.
    ''' </summary>
    Public Overridable Function btrOpen ( ByVal Mode As OpenModes ) As Int16
        Dim pvOwnPtr As IntPtr
        Dim pvOwnLen As Int16
        Dim pvDataPath As String = Me.pvDataPath & Cmmn_GetChar( 32 )
        Dim pvDataPtr As IntPtr
        Dim pvDataLen As Int16 = Encoding.Default.GetByteCount(pvDataPath) + 1
        pvDataPtr = Marshal.AllocHGlobal( pvDataLen )
        If pvOwnerName.Trim.Length = 0 Then
            pvOwnLen = 0
            pvOwnPtr = IntPtr.Zero
        Else
            pvOwnLen = pvOwnerName.Length + 1
            pvOwnPtr = Marshal.AllocHGlobal( pvOwnLen )
            Marshal.Copy ( Encoding.Default.GetBytes ( pvOwnerName ), 0, pvOwnPtr, pvOwnLen-1 )
            Cmmn_WriteByte( pvOwnPtr, pvOwnLen-1, 0 )
        End If
        Marshal.Copy( Encoding.Default.GetBytes( pvDataPath ), 0, pvDataPtr, pvDataLen-1 )
        Cmmn_WriteByte( pvDataPtr, pvDataLen - 2, 0 )
        ' Same open call without a client id. Path and owner buffers are built and freed exactly
        ' as in the other overload.
        btrOpen = Func.BTRCALL( 0, pvPB, pvOwnPtr, pvOwnLen, pvDataPtr, 255, CType(Mode, Int16) )
        If pvOwnLen > 0 Then Marshal.FreeHGlobal( pvOwnPtr )
        Marshal.FreeHGlobal( pvDataPtr )
    End Function
    ''' <summary>
    ''' Operation 1 on the file held in pvPB, with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose ( ByVal ClientId() As Byte ) As Int16
        btrClose = Func.BTRCALLID( 1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId )
    End Function
    Public Overridable Function btrClose ( ) As Int16
        btrClose = Func.BTRCALL( 1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0 )
    End Function
    ''' <summary>
    ''' Inserts pvFields as a new record with operation 2. StructToDB packs the values into a
    ''' 104-byte buffer. For a key number of 0 or more and a status of 0, the key buffer the engine
    ''' returns is decoded into Keys. Try/Finally frees both buffers even when packing or the call
    ''' throws.
    ''' </summary>
    Public Overridable Function btrInsert ( ByVal Key_nr As KeyName, _
                                            ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        ' 104 matches the Size of FieldsClass_priv, which StructToDB writes in full.
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        ' The key buffer is output only here; nothing fills it before the call.
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Try
            ' Packing runs inside the Try block, so an exception from StructToDB, such as one from
            ' a Nothing filler, still frees both buffers.
            StructtoDB( pvstPos )
            btrInsert = Func.BTRCALLID( 2, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ), ClientId )
            ' A negative key number such as NoCurrencyChange skips the key read-back, so Keys
            ' keeps its earlier values.
            If CType( Key_nr, Int16 ) >= 0 AndAlso btrInsert = 0 Then
                KBtoVar( pvKey, CType(Key_nr, Int16))
            End If
        Finally
            Marshal.FreeHGlobal( pvKey )
            Marshal.FreeHGlobal ( pvstPos )
        End Try
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrInsert ( ByVal Key_nr As KeyName ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Try
            StructtoDB( pvstPos )
            btrInsert = Func.BTRCALL( 2, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
            If CType( Key_nr, Int16 ) >= 0 AndAlso btrInsert = 0 Then
                KBtoVar( pvKey, CType(Key_nr, Int16))
            End If
        Finally
            Marshal.FreeHGlobal( pvKey )
            Marshal.FreeHGlobal ( pvstPos )
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the record currently positioned on through pvPB using operation 3, so a successful
    ''' read must come first. Packing, key read-back and cleanup work as in btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate ( ByVal Key_nr As KeyName, _
                                            ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Try
            StructtoDB( pvstPos )
            btrUpdate = Func.BTRCALLID( 3, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ), ClientId )
            If CType( Key_nr, Int16 ) >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar( pvKey, CType(Key_nr, Int16))
            End If
        Finally
            Marshal.FreeHGlobal( pvKey )
            Marshal.FreeHGlobal ( pvstPos )
        End Try
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrUpdate ( ByVal Key_nr As KeyName ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Try
            StructtoDB( pvstPos )
            btrUpdate = Func.BTRCALL( 3, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
            If CType( Key_nr, Int16 ) >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar( pvKey, CType(Key_nr, Int16))
            End If
        Finally
            Marshal.FreeHGlobal( pvKey )
            Marshal.FreeHGlobal ( pvstPos )
        End Try
    End Function
    ''' <summary>
    ''' Operation 4 deletes the record currently positioned on through pvPB. No data or key buffer
    ''' is sent.
    ''' </summary>
    Public Overridable Function btrDelete ( ByVal ClientId() As Byte ) As Int16
        btrDelete = Func.BTRCALLID( 4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId )
    End Function
    Public Overridable Function btrDelete ( ) As Int16
        btrDelete = Func.BTRCALL( 4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0 )
    End Function
    ''' <summary>
    ''' Shortcut with NoRecordLock, which adds 0 to the operation code.
    ''' </summary>
    Public Overridable Function btrGetEqual ( ByVal Key_nr As KeyName, _
                                              ByVal ClientId() As Byte ) As Int16

        btrGetEqual = btrGetEqual( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetEqual ( ByVal Key_nr As KeyName ) As Int16

        btrGetEqual = btrGetEqual( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Reads the record whose key equals the value in a fresh key buffer, which is first handed to
    ''' VartoKB. The operation code is 5 plus the lock bias, for example 105 with a single wait
    ''' lock. On status 0, the record is decoded into Fields and the returned key into Keys; on any
    ''' other status both stay as they were. Both buffers are freed after the call.
    ''' </summary>
    Public Overridable Function btrGetEqual ( ByVal Key_nr As KeyName, _
                                              ByVal Lock_Bias As RecordLocks, _
                                              ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        ' The key buffer is handed to VartoKB before the call, and the engine reads the search
        ' value from it.
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetEqual = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 5, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetEqual = 0 Then
            ' pvDBBufferLen is passed along, but DBtoStruct always reads the 104 bytes of the
            ' layout.
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetEqual ( ByVal Key_nr As KeyName, _
                                              ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetEqual = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 5, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ))
        If btrGetEqual = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Moves to the next record in Key_nr order, using code 6 plus the lock bias. A fresh key
    ''' buffer goes through VartoKB before the call. On status 0, Fields and Keys are both
    ''' refreshed, and both buffers are freed afterwards.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByVal Lock_Bias As RecordLocks, _
                                             ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetNext = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetNext = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetNext = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16))
        If btrGetNext = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' NoRecordLock shortcut with client id.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByVal ClientId() As Byte ) As Int16

        btrGetNext = btrGetNext( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName ) As Int16

        btrGetNext = btrGetNext( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Keeps the key buffer across calls. With a zero pointer, a buffer of pbKBL bytes is
    ''' allocated, handed to VartoKB and returned through KeyBuffer. With a non-zero pointer, the
    ''' buffer goes to the engine untouched, so the key it left there last time drives the next
    ''' step. This method never frees the buffer; the caller owns it until it calls
    ''' Marshal.FreeHGlobal. Keys is not updated here, only Fields, on status 0.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByRef KeyBuffer As IntPtr, _
                                             ByVal Lock_Bias As RecordLocks, _
                                             ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr

        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        ' IntPtr.Zero marks the first call of a scan, when the key buffer still has to be created.
        If KeyBuffer.Equals ( IntPtr.Zero ) Then
            KeyBuffer = Marshal.AllocHGlobal ( pbKBL )
            VartoKB( KeyBuffer, CType( Key_nr, Int16 ) )
            btrGetNext = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ),ClientId )
            If btrGetNext = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        Else
            ' An existing buffer must be at least pbKBL bytes long, because that length is passed
            ' with it.
            btrGetNext = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ),ClientId )
            If btrGetNext = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        End If
        ' Only the data buffer is freed; KeyBuffer stays with the caller, allocated even when the
        ' call failed.
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByRef KeyBuffer As IntPtr, _
                                             ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr

        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        If KeyBuffer.Equals ( IntPtr.Zero ) Then
            KeyBuffer = Marshal.AllocHGlobal ( pbKBL )
            VartoKB( KeyBuffer, CType( Key_nr, Int16 ) )
            btrGetNext = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ) )
            If btrGetNext = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        Else
            btrGetNext = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 6, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ) )
            If btrGetNext = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' NoRecordLock shortcut for the form with a caller-owned key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByRef KeyBuffer As IntPtr, _
                                             ByVal ClientId As Byte () ) As Int16

        btrGetNext = btrGetNext( Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetNext ( ByVal Key_nr As KeyName, _
                                             ByRef KeyBuffer As IntPtr ) As Int16

        btrGetNext = btrGetNext( Key_nr, KeyBuffer, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 7 plus the lock bias: the previous record in Key_nr order. Otherwise it works like the
    ''' fresh-buffer btrGetNext, refreshing Fields and Keys on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByVal Lock_Bias As RecordLocks, _
                                                 ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetPrevious = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetPrevious = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByVal Lock_Bias As RecordLocks ) As Int16

        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetPrevious = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ))
        If btrGetPrevious = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByVal ClientId() As Byte ) As Int16

        btrGetPrevious = btrGetPrevious( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName ) As Int16

        btrGetPrevious = btrGetPrevious( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Caller-owned key buffer form, as for btrGetNext. The buffer is allocated on a zero pointer
    ''' and reused otherwise, and it is never freed here. Only Fields changes on success; Keys is
    ''' left as it was.
    ''' </summary>
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByRef KeyBuffer As IntPtr, _
                                                 ByVal Lock_Bias As RecordLocks, _
                                                 ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr

        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        If KeyBuffer.Equals ( IntPtr.Zero ) Then
            KeyBuffer = Marshal.AllocHGlobal ( pbKBL )
            VartoKB( KeyBuffer, CType( Key_nr, Int16 ) )
            btrGetPrevious = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ),ClientId )
            If btrGetPrevious = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        Else
            btrGetPrevious = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ),ClientId )
            If btrGetPrevious = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByRef KeyBuffer As IntPtr, _
                                                 ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr

        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        If KeyBuffer.Equals ( IntPtr.Zero ) Then
            KeyBuffer = Marshal.AllocHGlobal ( pbKBL )
            VartoKB( KeyBuffer, CType( Key_nr, Int16 ) )
            btrGetPrevious = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ) )
            If btrGetPrevious = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        Else
            btrGetPrevious = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 7, pvPB, pvstPos, pvDBBufferLen, KeyBuffer, pbKBL, CType( Key_nr, Int16 ) )
            If btrGetPrevious = 0 Then
                DBtoStruct ( pvstPos, pvDBBufferLen )
            End If
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByRef KeyBuffer As IntPtr, _
                                                 ByVal ClientId() As Byte ) As Int16

        btrGetPrevious = btrGetPrevious( Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId )
        
    End Function
    Public Overridable Function btrGetPrevious ( ByVal Key_nr As KeyName, _
                                                 ByRef KeyBuffer As IntPtr ) As Int16

        btrGetPrevious = btrGetPrevious( Key_nr, KeyBuffer, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Shortcut with NoRecordLock, which adds 0 to the operation code.
    ''' </summary>
    Public Overridable Function btrGetGreater ( ByVal Key_nr As KeyName, _
                                                ByVal ClientId() As Byte ) As Int16

        btrGetGreater = btrGetGreater( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetGreater ( ByVal Key_nr As KeyName ) As Int16

        btrGetGreater = btrGetGreater( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 8 plus the lock bias: the first record whose key is greater than the search key in the
    ''' buffer given to VartoKB. Fields and Keys are refreshed on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater ( ByVal Key_nr As KeyName, _
                                                ByVal Lock_Bias As RecordLocks, _
                                                ByVal ClientId() As Byte ) As Int16

        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetGreater = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 8, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetGreater = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetGreater ( ByVal Key_nr As KeyName, _
                                                ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetGreater = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 8, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16) )
        If btrGetGreater = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual ( ByVal Key_nr As KeyName, _
                                                           ByVal ClientId() As Byte ) As Int16

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual ( ByVal Key_nr As KeyName ) As Int16

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 9 plus the lock bias: greater than or equal to the search key. Buffer handling and
    ''' read-back are as in btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual ( ByVal Key_nr As KeyName, _
                                                           ByVal Lock_Bias As RecordLocks, _
                                                           ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetGreaterThanOrEqual = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 9, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual ( ByVal Key_nr As KeyName, _
                                                           ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetGreaterThanOrEqual = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 9, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetLessThan ( ByVal Key_nr As KeyName, _
                                                 ByVal ClientId() As Byte ) As Int16

        btrGetLessThan = btrGetLessThan( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetLessThan ( ByVal Key_nr As KeyName ) As Int16

        btrGetLessThan = btrGetLessThan( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 10 plus the lock bias: the last record whose key is less than the search key.
    ''' </summary>
    Public Overridable Function btrGetLessThan ( ByVal Key_nr As KeyName, _
                                                 ByVal Lock_Bias As RecordLocks, _
                                                 ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetLessThan = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 10, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetLessThan = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan ( ByVal Key_nr As KeyName, _
                                                 ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetLessThan = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 10, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetLessThan = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetLessThanOrEqual ( ByVal Key_nr As KeyName, _
                                                        ByVal ClientId() As Byte ) As Int16

        btrGetLessThanOrEqual = btrGetLessThanOrEqual( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetLessThanOrEqual ( ByVal Key_nr As KeyName ) As Int16

        btrGetLessThanOrEqual = btrGetLessThanOrEqual( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 11 plus the lock bias: less than or equal to the search key.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual ( ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks, _
                                                        ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ) )
        btrGetLessThanOrEqual = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 11, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual ( ByVal Key_nr As KeyName, _
                                                        ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrGetLessThanOrEqual = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 11, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetFirst ( ByVal Key_nr As KeyName, _
                                              ByVal ClientId() As Byte ) As Int16

        btrGetFirst = btrGetFirst( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetFirst ( ByVal Key_nr As KeyName ) As Int16

        btrGetFirst = btrGetFirst( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 12 plus the lock bias. No search value is needed, so VartoKB is not called and the key
    ''' buffer starts unfilled. The engine writes the first key into it, and KBtoVar decodes it when
    ''' the key number is 0.
    ''' </summary>
    Public Overridable Function btrGetFirst ( ByVal Key_nr As KeyName, _
                                              ByVal Lock_Bias As RecordLocks, _
                                              ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        btrGetFirst = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 12, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetFirst = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetFirst ( ByVal Key_nr As KeyName, _
                                              ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        btrGetFirst = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 12, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetFirst = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetLast ( ByVal Key_nr As KeyName, _
                                             ByVal ClientId() As Byte ) As Int16

        btrGetLast = btrGetLast( Key_nr, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetLast ( ByVal Key_nr As KeyName ) As Int16

        btrGetLast = btrGetLast( Key_nr, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 13 plus the lock bias: the last record in Key_nr order. Like btrGetFirst, it sends an
    ''' unfilled key buffer and decodes the returned key.
    ''' </summary>
    Public Overridable Function btrGetLast ( ByVal Key_nr As KeyName, _
                                             ByVal Lock_Bias As RecordLocks, _
                                             ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        btrGetLast = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 13, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetLast = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetLast ( ByVal Key_nr As KeyName, _
                                             ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        btrGetLast = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 13, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetLast = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
            KBtoVar ( pvKey, CType(Key_nr, Int16))
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Operation 15 with key number -1 and a 104-byte data buffer. On status 0 it reads the record
    ''' length (Int16 at 0), page size (Int16 at 2), number of indexes (byte at 4), file version
    ''' (byte at 5) and record count (Int32 at 6) into StatInformation. A non-zero status leaves the
    ''' previous values.
    ''' </summary>
    Public Overridable Function btrGetStat ( ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        ' This call has no overload with a client id and always uses BTRCALL.
        btrGetStat = Func.BTRCALL( 15, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, -1 )
        If btrGetStat = 0 Then
            With pvstatInfo
                ' Each read below has its own status check. The status does not change between
                ' them, so either all five values are updated or none.
                .RecordLength = Cmmn_ReadInt16( pvstPos, 0 )
            End With
        End If
        If btrGetStat = 0 Then
            With pvstatInfo
                .PageSize = Cmmn_ReadInt16( pvstPos, 2 )
            End With
        End If
        If btrGetStat = 0 Then
            With pvstatInfo
                .NrOfIndexes = Cmmn_ReadByte( pvstPos, 4 )
            End With
        End If
        If btrGetStat = 0 Then
            With pvstatInfo
                .FileVersion = Cmmn_ReadByte( pvstPos, 5 )
            End With
        End If
        If btrGetStat = 0 Then
            With pvstatInfo
                .RecordCount = Cmmn_ReadInt32( pvstPos, 6 )
            End With
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Set Directory (17) sends no position block. Directory is copied as its encoded bytes and
    ''' terminated with 0, so an empty Directory sends the terminator alone.
    ''' </summary>
    Public Overridable Function btrSetDirectory ( ByVal ClientId() As Byte ) As Int16
        Dim pvStr As IntPtr
        pvStr = Marshal.AllocHGlobal( Encoding.Default.GetByteCount(pvDirectory) + 1 )
        Marshal.Copy( Encoding.Default.GetBytes( pvDirectory ), 0, pvStr, Encoding.Default.GetByteCount(pvDirectory) )
        Cmmn_WriteByte( pvStr, Encoding.Default.GetByteCount(pvDirectory), 0 )
        btrSetDirectory = Func.BTRCALLID( 17, Nothing, IntPtr.Zero, 0, pvStr, 0, 0, ClientId )
        Marshal.FreeHGlobal( pvStr )
    End Function
    ''' <summary>
    ''' Same directory buffer as the overload above; only the call leaves out the client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory ( ) As Int16
        Dim pvStr As IntPtr
        pvStr = Marshal.AllocHGlobal( Encoding.Default.GetByteCount(pvDirectory) + 1 )
        Marshal.Copy( Encoding.Default.GetBytes( pvDirectory ), 0, pvStr, Encoding.Default.GetByteCount(pvDirectory) )
        Cmmn_WriteByte( pvStr, Encoding.Default.GetByteCount(pvDirectory), 0 )
        btrSetDirectory = Func.BTRCALL( 17, Nothing, IntPtr.Zero, 0, pvStr, 0, 0 )
        Marshal.FreeHGlobal( pvStr )
    End Function
    ''' <summary>
    ''' Operation 18 with the drive number as key number and no position block. The engine writes a
    ''' 0-terminated path into a buffer of pbKBL bytes, which becomes Directory on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory ( ByVal Disk_Drive_nr As Int16, _
                                                  ByVal ClientId() As Byte ) As Int16
        Dim pvStr As IntPtr
        pvStr = Marshal.AllocHGlobal( pbKBL )
        btrGetDirectory = Func.BTRCALLID( 18, Nothing, IntPtr.Zero, 0, pvStr, pbKBL, Disk_Drive_nr, ClientId )
        ' PtrToStringAnsi stops at the first 0 byte, so only the path text reaches Directory.
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi ( pvStr )
        Marshal.FreeHGlobal( pvStr )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory ( ByVal Disk_Drive_nr As Int16 ) As Int16
        Dim pvStr As IntPtr
        pvStr = Marshal.AllocHGlobal( pbKBL )
        btrGetDirectory = Func.BTRCALL( 18, Nothing, IntPtr.Zero, 0, pvStr, pbKBL, Disk_Drive_nr )
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi ( pvStr )
        Marshal.FreeHGlobal( pvStr )
    End Function
    ''' <summary>
    ''' Operation 22 writes the 4-byte position of the current record into the memory Position
    ''' points to. The caller must supply at least 4 writable bytes there. This method does not
    ''' reassign the pointer.
    ''' </summary>
    Public Overridable Function btrGetPosition ( ByRef Position As IntPtr, _
                                                 ByVal ClientId() As Byte ) As Int16
        Dim pvBufLen As Int16 = 4
        btrGetPosition = Func.BTRCALLID( 22, pvPB, Position, pvBufLen, IntPtr.Zero, 0, 0, ClientId )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetPosition ( ByRef Position As IntPtr ) As Int16
        Dim pvBufLen As Int16 = 4
        btrGetPosition = Func.BTRCALL( 22, pvPB, Position, pvBufLen, IntPtr.Zero, 0, 0 )
    End Function
    ''' <summary>
    ''' Shortcut with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord ( ByVal Key_nr As KeyName, _
                                                     ByVal Position As IntPtr, _
                                                     ByVal ClientId() As Byte ) As Int16

        btrGetDirectRecord = btrGetDirectRecord( Key_nr, Position, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetDirectRecord ( ByVal Key_nr As KeyName, _
                                                     ByVal Position As IntPtr ) As Int16

        btrGetDirectRecord = btrGetDirectRecord( Key_nr, Position, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Reads the record at a position from btrGetPosition, using code 23 plus the lock bias. The
    ''' position is copied into the start of the data buffer, which the engine then overwrites with
    ''' the record. On status 0 only Fields is refreshed, not Keys, although a key number is passed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord ( ByVal Key_nr As KeyName, _
                                                     ByVal Position As IntPtr, _
                                                     ByVal Lock_Bias As RecordLocks, _
                                                     ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        ' Position must point to 4 readable bytes, such as the buffer filled by btrGetPosition.
        ' Its value goes into offset 0 of the data buffer.
        Cmmn_WriteInt32 ( pvstPos, 0, Cmmn_ReadInt32( Position, 0 ) )
        btrGetDirectRecord = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 23, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL,  CType( Key_nr, Int16 ), ClientId )
        If btrGetDirectRecord = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord ( ByVal Key_nr As KeyName, _
                                                     ByVal Position As IntPtr, _
                                                     ByVal Lock_Bias As RecordLocks ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Cmmn_WriteInt32 ( pvstPos, 0, Cmmn_ReadInt32( Position, 0 ) )
        btrGetDirectRecord = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 23, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetDirectRecord = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' The step operations move through records without a key, so Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrStepNext ( ByVal ClientId() As Byte ) As Int16

        btrStepNext = btrStepNext( RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrStepNext ( ) As Int16

        btrStepNext = btrStepNext( RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 24 plus the lock bias, with no key buffer and key number 0. On status 0, only Fields is
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrStepNext ( ByVal Lock_Bias As RecordLocks, _
                                              ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepNext = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 24, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0, ClientId )
        If btrStepNext = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrStepNext ( ByVal Lock_Bias As RecordLocks ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepNext = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 24, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0 )
        If btrStepNext = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Operation 27 with UnlockKey as the key number. A non-zero Position goes out as a 4-byte data
    ''' buffer, as needed to release one record of a multiple lock. Otherwise the data length is 0.
    ''' </summary>
    Public Overridable Function btrUnlock ( ByVal UnlockKey As Unlock, _
                                            ByVal Position As IntPtr, _
                                            ByVal ClientId() As Byte ) As Int16
        Dim pvBufLen As Int16
        ' For IntPtr, Nothing is IntPtr.Zero, so both tests check the same condition.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvBufLen = 0
        Else
            pvBufLen = 4
        End If
        btrUnlock = Func.BTRCALLID( 27, pvPB, Position, pvBufLen, IntPtr.Zero, 0, CType(UnlockKey, Int16), ClientId )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrUnlock ( ByVal UnlockKey As Unlock, _
                                            ByVal Position As IntPtr ) As Int16
        Dim pvBufLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvBufLen = 0
        Else
            pvBufLen = 4
        End If
        btrUnlock = Func.BTRCALL( 27, pvPB, Position, pvBufLen, IntPtr.Zero, 0, CType(UnlockKey, Int16) )
    End Function
    ''' <summary>
    ''' Operation 30 on the file in pvPB, with empty data and key buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner ( ByVal ClientId() As Byte ) As Int16
        btrClearOwner = Func.BTRCALLID( 30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId )
    End Function
    Public Overridable Function btrClearOwner ( ) As Int16
        btrClearOwner = Func.BTRCALL( 30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0 )
    End Function
    Public Overridable Function btrStepFirst ( ByVal ClientId() As Byte ) As Int16

        btrStepFirst = btrStepFirst( RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrStepFirst ( ) As Int16

        btrStepFirst = btrStepFirst( RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 33 plus the lock bias: the first record without using a key. Fields is decoded on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst ( ByVal Lock_Bias As RecordLocks, _
                                               ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepFirst = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 33, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0, ClientId )
        If btrStepFirst = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrStepFirst ( ByVal Lock_Bias As RecordLocks ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepFirst = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 33, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0 )
        If btrStepFirst = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrStepLast ( ByVal ClientId() As Byte ) As Int16

        btrStepLast = btrStepLast( RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrStepLast ( ) As Int16

        btrStepLast = btrStepLast( RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 34 plus the lock bias: the last record without using a key. Fields is decoded on status
    ''' 0.
    ''' </summary>
    Public Overridable Function btrStepLast ( ByVal Lock_Bias As RecordLocks, _
                                              ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepLast = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 34, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0, ClientId )
        If btrStepLast = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrStepLast ( ByVal Lock_Bias As RecordLocks ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepLast = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 34, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0 )
        If btrStepLast = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrStepPrevious ( ByVal ClientId() As Byte ) As Int16

        btrStepPrevious = btrStepPrevious( RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrStepPrevious ( ) As Int16

        btrStepPrevious = btrStepPrevious( RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 35 plus the lock bias: steps back one record without using a key.
    ''' </summary>
    Public Overridable Function btrStepPrevious ( ByVal Lock_Bias As RecordLocks, _
                                                  ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepPrevious = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 35, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0, ClientId )
        If btrStepPrevious = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious ( ByVal Lock_Bias As RecordLocks ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        btrStepPrevious = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 35, pvPB, pvstPos, DBBufferLen, IntPtr.Zero, 0, 0 )
        If btrStepPrevious = 0 Then
            DBtoStruct ( pvstPos, DBBufferLen )
        End If
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Inserts every record of Fields_ext in one operation 40. The buffer takes 106 bytes per
    ''' record, which is the 104-byte record plus 2, plus 2 more overall; 3 records need 320 bytes.
    ''' Because the length is an Int16, 309 records give 32756 bytes, while 310 would exceed 32767
    ''' and the assignment throws. Fields_ext must not be Nothing, because its Length is read first.
    ''' </summary>
    Public Overridable Function btrInsertExtended ( ByVal Key_nr As KeyName, _
                                                    ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = (106 * pvFieldsExtr.Length) + 2
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        ' VartoDB_ext receives the buffer before the call and writes the records of Fields_ext
        ' into it.
        VartoDB_ext(pvstPos)
        btrInsertExtended = Func.BTRCALLID( 40, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ), ClientId )
        ' The key read-back follows the rule of btrInsert: only for key numbers of 0 or more, and
        ' only on status 0.
        If CType( Key_nr, Int16 ) >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar( pvKey, CType(Key_nr, Int16))
        End If
        ' Read after every call, whatever the status, from the first two bytes the engine left in
        ' the buffer.
        pvStatExt.AmountInserted = Cmmn_ReadInt16( pvstPos, 0 )
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id. The buffer size and the count read-back
    ''' follow the same rules.
    ''' </summary>
    Public Overridable Function btrInsertExtended ( ByVal Key_nr As KeyName ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = (106 * pvFieldsExtr.Length) + 2
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoDB_ext(pvstPos)
        btrInsertExtended = Func.BTRCALL( 40, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If CType( Key_nr, Int16 ) >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar( pvKey, CType(Key_nr, Int16))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16( pvstPos, 0 )
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    Public Overridable Function btrGetByPercentage ( ByVal Key_nr As KeyName, _
                                                     ByVal Percentage As Int16, _
                                                     ByVal ClientId() As Byte ) As Int16

        ' Shortcut with NoRecordLock.
        btrGetByPercentage = btrGetByPercentage( Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId )
    End Function
    Public Overridable Function btrGetByPercentage ( ByVal Key_nr As KeyName, _
                                                     ByVal Percentage As Int16 ) As Int16

        btrGetByPercentage = btrGetByPercentage( Key_nr, Percentage, RecordLocks.NoRecordLock )
    End Function
    ''' <summary>
    ''' Code 44 plus the lock bias. Percentage is written as an Int16 at offset 0 of the data buffer
    ''' before the call, and the engine returns the record in that same buffer. On status 0 Fields
    ''' is refreshed; Keys is not.
    ''' </summary>
    Public Overridable Function btrGetByPercentage ( ByVal Key_nr As KeyName, _
                                                     ByVal Percentage As Int16, _
                                                     ByVal Lock_Bias As RecordLocks, _
                                                     ByVal ClientId() As Byte ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Cmmn_WriteInt16( pvstPos, 0, Percentage )
        btrGetByPercentage = Func.BTRCALLID( CType( Lock_Bias, Int16 ) + 44, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ),ClientId )
        If btrGetByPercentage = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage ( ByVal Key_nr As KeyName, _
                                                     ByVal Percentage As Int16, _
                                                     ByVal Lock_Bias As RecordLocks ) As Int16
        Dim pvDBBufferLen As Int16
        Dim pvstPos As IntPtr
        pvDBBufferLen = 104
        pvstPos = Marshal.AllocHGlobal ( pvDBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        Cmmn_WriteInt16( pvstPos, 0, Percentage )
        btrGetByPercentage = Func.BTRCALL( CType( Lock_Bias, Int16 ) + 44, pvPB, pvstPos, pvDBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ) )
        If btrGetByPercentage = 0 Then
            DBtoStruct ( pvstPos, pvDBBufferLen )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer. The key buffer goes through VartoKB first. On status
    ''' 0, the Int16 at offset 0 is returned through Percentage; on any other status, Percentage
    ''' keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage ( ByVal Key_nr As KeyName, _
                                                    ByRef Percentage As Int16, _
                                                    ByVal ClientId() As Byte ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 4
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrFindPercentage = Func.BTRCALLID( 45, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16 ), ClientId )
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16( pvstPos, 0 )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
    ''' <summary>
    ''' Same as the overload above, without the client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage ( ByVal Key_nr As KeyName, _
                                                    ByRef Percentage As Int16 ) As Int16
        Dim DBBufferLen As Int16
        Dim pvstPos As IntPtr
        DBBufferLen = 4
        pvstPos = Marshal.AllocHGlobal ( DBBufferLen )
        Dim pvKey As IntPtr = Marshal.AllocHGlobal ( pbKBL )
        VartoKB( pvKey, CType( Key_nr, Int16 ))
        btrFindPercentage = Func.BTRCALL( 45, pvPB, pvstPos, DBBufferLen, pvKey, pbKBL, CType( Key_nr, Int16) )
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16( pvstPos, 0 )
        End If
        Marshal.FreeHGlobal( pvKey )
        Marshal.FreeHGlobal ( pvstPos )
    End Function
End Class
