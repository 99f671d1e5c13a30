Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class tblkaweivsqlfilter

    ''' <summary>
    ''' Key numbers passed to the engine. Only key 0 is handled by KeysStruct, VartoKB and KBtoVar.
    ''' </summary>
    Public Enum KeyName
        PrimaryKey = 0

        ''' <summary>
        ''' A negative key number makes Insert, Update and Insert Extended skip copying the returned
        ''' key into Keys.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Passed in the key-number slot of the open call, where the engine reads it as the open mode.
    ''' </summary>
    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        [Exclusive] = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Added to the operation code. A Get Equal (5) with Single_Wait_Record_Lock sends 105, and one
    ''' with Multiple_No_Wait_Record_Lock sends 405. Only the get and step calls take a bias.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed in the key-number slot of the unlock call.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Holds the key value sent with keyed reads. After a successful call it is filled back from
    ''' the key buffer, so it tracks the current position.
    ''' </summary>
    Public Class KeysStruct

        Public Class Key0Segment

            ''' <summary>
            ''' Travels as a 4-byte integer at offset 0 of the key buffer.
            ''' </summary>
            Public Property sgm00_filterid As Int32 = 0
        End Class

        Private idx00_key0_priv As New Key0Segment

        Public Property idx00_key0() As Key0Segment
            Get
                Return idx00_key0_priv
            End Get
            Set(value As Key0Segment)
                idx00_key0_priv = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each constructor ends with initi so that _stockDate exists before any write.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only stores the flag; the record mapping shown does not depend on it.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Field initialisers run before this body, so pvDataPath still holds the default path here.
    ''' Only its file name is kept and joined to the given directory.
    ''' </summary>
    Public Sub New(DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(DataPath As String,
                   Trim_Strings As Boolean)
        ' Same order as above: the default file name is taken before anything else changes
        ' pvDataPath.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' A 128-byte position block owned by this instance. It carries the open file and the current
    ''' position, so each instance has its own cursor. The same array has to be used from open to
    ''' close.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length sent on every keyed call and the size allocated for every key buffer. 255
    ''' is the largest key buffer the engine accepts.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As System.Text.StringBuilder = New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(256) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path. The DataPath constructors keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassemike\psql\kaweivsqlfilter.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Blank means the file is opened without an owner name.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Bindable copy of one record. Each setter raises PropertyChanged only when the value actually
    ''' changes.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldfilterid_priv As Int32
        Private fldfiltername_priv As String
        Private fldlager_priv As String
        Private fldlagergruppiert_priv As Boolean
        Private fldartikel_priv As String
        Private fldartikelkz_priv As String
        Private fldwg_priv As String
        Private fldkarten_priv As String
        Private fldartikelwert0_priv As Boolean
        Private fldartikelbestand0_priv As Boolean
        Private fldartikelvkpreis0_priv As Boolean
        Private fldartikelsollbestand0_priv As Boolean
        Private fldbewertung_priv As Int32
        Private fldbestand_priv As Int32
        Private fldbestandlautcompart_priv As Int32
        Private fldbestanddatum_priv As Date
        Private fldausgabesort_priv As Int32
        Private fldausgabesortaufab_priv As Int32

        Public Event PropertyChanged(sender As Object,
                                     e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

        Public Property fldfilterid As Int32
            Get
                Return fldfilterid_priv
            End Get
            Set(value As Int32)
                If fldfilterid_priv <> value Then
                    fldfilterid_priv = value
                    OnPropertyChanged("fldfilterid")
                End If
            End Set
        End Property

        Public Property fldfiltername As String
            Get
                Return fldfiltername_priv
            End Get
            Set(value As String)
                ' For strings, VB's <> treats Nothing and "" as equal. Setting "" over Nothing, or
                ' the reverse, keeps the old value and raises nothing.
                If fldfiltername_priv <> value Then
                    fldfiltername_priv = value
                    OnPropertyChanged("fldfiltername")
                End If
            End Set
        End Property

        Public Property fldlager As String
            Get
                Return fldlager_priv
            End Get
            Set(value As String)
                If fldlager_priv <> value Then
                    fldlager_priv = value
                    OnPropertyChanged("fldlager")
                End If
            End Set
        End Property

        Public Property fldlagergruppiert As Boolean
            Get
                Return fldlagergruppiert_priv
            End Get
            Set(value As Boolean)
                If fldlagergruppiert_priv <> value Then
                    fldlagergruppiert_priv = value
                    OnPropertyChanged("fldlagergruppiert")
                End If
            End Set
        End Property

        Public Property fldartikel As String
            Get
                Return fldartikel_priv
            End Get
            Set(value As String)
                If fldartikel_priv <> value Then
                    fldartikel_priv = value
                    OnPropertyChanged("fldartikel")
                End If
            End Set
        End Property

        Public Property fldartikelkz As String
            Get
                Return fldartikelkz_priv
            End Get
            Set(value As String)
                If fldartikelkz_priv <> value Then
                    fldartikelkz_priv = value
                    OnPropertyChanged("fldartikelkz")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stores into fldwg_priv but raises the change as "MerchandiseGroup", so bindings have to
        ''' use that name.
        ''' </summary>
        Public Property MerchandiseGroup As String
            Get
                Return fldwg_priv
            End Get
            Set(value As String)
                If fldwg_priv <> value Then
                    fldwg_priv = value
                    OnPropertyChanged("MerchandiseGroup")
                End If
            End Set
        End Property

        Public Property fldkarten As String
            Get
                Return fldkarten_priv
            End Get
            Set(value As String)
                If fldkarten_priv <> value Then
                    fldkarten_priv = value
                    OnPropertyChanged("fldkarten")
                End If
            End Set
        End Property

        Public Property fldartikelwert0 As Boolean
            Get
                Return fldartikelwert0_priv
            End Get
            Set(value As Boolean)
                If fldartikelwert0_priv <> value Then
                    fldartikelwert0_priv = value
                    OnPropertyChanged("fldartikelwert0")
                End If
            End Set
        End Property

        Public Property fldartikelbestand0 As Boolean
            Get
                Return fldartikelbestand0_priv
            End Get
            Set(value As Boolean)
                If fldartikelbestand0_priv <> value Then
                    fldartikelbestand0_priv = value
                    OnPropertyChanged("fldartikelbestand0")
                End If
            End Set
        End Property

        Public Property fldartikelvkpreis0 As Boolean
            Get
                Return fldartikelvkpreis0_priv
            End Get
            Set(value As Boolean)
                If fldartikelvkpreis0_priv <> value Then
                    fldartikelvkpreis0_priv = value
                    OnPropertyChanged("fldartikelvkpreis0")
                End If
            End Set
        End Property

        Public Property fldartikelsollbestand0 As Boolean
            Get
                Return fldartikelsollbestand0_priv
            End Get
            Set(value As Boolean)
                If fldartikelsollbestand0_priv <> value Then
                    fldartikelsollbestand0_priv = value
                    OnPropertyChanged("fldartikelsollbestand0")
                End If
            End Set
        End Property

        Public Property fldbewertung As Int32
            Get
                Return fldbewertung_priv
            End Get
            Set(value As Int32)
                If fldbewertung_priv <> value Then
                    fldbewertung_priv = value
                    OnPropertyChanged("fldbewertung")
                End If
            End Set
        End Property

        Public Property fldbestand As Int32
            Get
                Return fldbestand_priv
            End Get
            Set(value As Int32)
                If fldbestand_priv <> value Then
                    fldbestand_priv = value
                    OnPropertyChanged("fldbestand")
                End If
            End Set
        End Property

        Public Property fldbestandlautcompart As Int32
            Get
                Return fldbestandlautcompart_priv
            End Get
            Set(value As Int32)
                If fldbestandlautcompart_priv <> value Then
                    fldbestandlautcompart_priv = value
                    OnPropertyChanged("fldbestandlautcompart")
                End If
            End Set
        End Property

        Public Property fldbestanddatum As Date
            Get
                Return fldbestanddatum_priv
            End Get
            Set(value As Date)
                If fldbestanddatum_priv <> value Then
                    fldbestanddatum_priv = value
                    OnPropertyChanged("fldbestanddatum")
                End If
            End Set
        End Property

        Public Property fldausgabesort As Int32
            Get
                Return fldausgabesort_priv
            End Get
            Set(value As Int32)
                If fldausgabesort_priv <> value Then
                    fldausgabesort_priv = value
                    OnPropertyChanged("fldausgabesort")
                End If
            End Set
        End Property

        Public Property fldausgabesortaufab As Int32
            Get
                Return fldausgabesortaufab_priv
            End Get
            Set(value As Int32)
                If fldausgabesortaufab_priv <> value Then
                    fldausgabesortaufab_priv = value
                    OnPropertyChanged("fldausgabesortaufab")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mirrors one stored record byte for byte. Pack 1 removes alignment padding, and Size fixes
    ''' the total at 667, the same length every record call passes as the data buffer length. A
    ''' change to any field width shifts every later offset and has to be matched in the file and in
    ''' every lDL.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=667)>
    Friend Structure FieldsClass_priv
        Friend _filterId As Int32
        ''' <summary>
        ''' No CharSet is given, so strings marshal as ANSI and each SizeConst counts bytes. On read
        ''' a slot ends at its first zero byte or at its width. Longer strings are cut to the slot
        ''' when written.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=26)> Friend _filterName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=257)> Friend _warehouse As String
        ''' <summary>
        ''' Bit field. Only bit 0 is mapped, to fldlagergruppiert.
        ''' </summary>
        Friend _groupFlags As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=31)> Friend _articleNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=31)> Friend _articleCode As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=31)> Friend _merchandiseGroup As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=257)> Friend _stockCards As String
        ''' <summary>
        ''' Bit field for the four Booleans ending in 0. DBtoStruct and StructtoDB define the bit
        ''' order.
        ''' </summary>
        Friend _zeroFlags As Byte
        Friend _valuation As Int32
        Friend _stock As Int32
        Friend _stockPerCompartment As Int32
        ''' <summary>
        ''' Two slots: index 0 is milliseconds since midnight and index 1 is days since GL_1900. The
        ''' array has to exist with two elements before StructtoDB runs.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2, ArraySubType:=UnmanagedType.I4)> Friend _stockDate() As Int32
        Friend _outputSort As Int32
        Friend _outputSortDescending As Int32

        ''' <summary>
        ''' Every constructor calls this. A fresh structure has _stockDate as Nothing, so without
        ''' this call the first insert or update would throw in StructtoDB. DBtoStruct later
        ''' replaces the whole structure, including the array, from the record.
        ''' </summary>
        Friend Sub initi()
            ReDim _stockDate(1)
        End Sub
    End Structure

    ''' <summary>
    ''' Filled only by btrInsertExtended.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Filled only by a successful btrGetStat. After a failed call it keeps the older values.
    ''' </summary>
    Private pvStatInfo As StatInfo
    ''' <summary>
    ''' Marshalling image of the record. It is reused between calls, which is why StructtoDB resets
    ''' the flag bytes before building them.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' The record as callers see it. DBtoStruct writes into it through the setters, so every read
    ''' raises PropertyChanged for each field that changed.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records sent by btrInsertExtended. It has to be set before that call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' These properties forward to whatever object Fields holds at the time of the call.
    ''' </summary>
    Public Property fldfilterid As Int32
        Get
            Return pvFields.fldfilterid
        End Get
        Set(value As Int32)
            pvFields.fldfilterid = value
        End Set
    End Property

    Public Property fldfiltername As String
        Get
            Return pvFields.fldfiltername
        End Get
        Set(value As String)
            pvFields.fldfiltername = value
        End Set
    End Property

    Public Property fldlager As String
        Get
            Return pvFields.fldlager
        End Get
        Set(value As String)
            pvFields.fldlager = value
        End Set
    End Property

    Public Property fldlagergruppiert As Boolean
        Get
            Return pvFields.fldlagergruppiert
        End Get
        Set(value As Boolean)
            pvFields.fldlagergruppiert = value
        End Set
    End Property

    Public Property fldartikel As String
        Get
            Return pvFields.fldartikel
        End Get
        Set(value As String)
            pvFields.fldartikel = value
        End Set
    End Property

    Public Property fldartikelkz As String
        Get
            Return pvFields.fldartikelkz
        End Get
        Set(value As String)
            pvFields.fldartikelkz = value
        End Set
    End Property

    Public Property MerchandiseGroup As String
        Get
            Return pvFields.MerchandiseGroup
        End Get
        Set(value As String)
            pvFields.MerchandiseGroup = value
        End Set
    End Property

    Public Property fldkarten As String
        Get
            Return pvFields.fldkarten
        End Get
        Set(value As String)
            pvFields.fldkarten = value
        End Set
    End Property

    Public Property fldartikelwert0 As Boolean
        Get
            Return pvFields.fldartikelwert0
        End Get
        Set(value As Boolean)
            pvFields.fldartikelwert0 = value
        End Set
    End Property

    Public Property fldartikelbestand0 As Boolean
        Get
            Return pvFields.fldartikelbestand0
        End Get
        Set(value As Boolean)
            pvFields.fldartikelbestand0 = value
        End Set
    End Property

    Public Property fldartikelvkpreis0 As Boolean
        Get
            Return pvFields.fldartikelvkpreis0
        End Get
        Set(value As Boolean)
            pvFields.fldartikelvkpreis0 = value
        End Set
    End Property

    Public Property fldartikelsollbestand0 As Boolean
        Get
            Return pvFields.fldartikelsollbestand0
        End Get
        Set(value As Boolean)
            pvFields.fldartikelsollbestand0 = value
        End Set
    End Property

    Public Property fldbewertung As Int32
        Get
            Return pvFields.fldbewertung
        End Get
        Set(value As Int32)
            pvFields.fldbewertung = value
        End Set
    End Property

    Public Property fldbestand As Int32
        Get
            Return pvFields.fldbestand
        End Get
        Set(value As Int32)
            pvFields.fldbestand = value
        End Set
    End Property

    Public Property fldbestandlautcompart As Int32
        Get
            Return pvFields.fldbestandlautcompart
        End Get
        Set(value As Int32)
            pvFields.fldbestandlautcompart = value
        End Set
    End Property

    Public Property fldbestanddatum As Date
        Get
            Return pvFields.fldbestanddatum
        End Get
        Set(value As Date)
            pvFields.fldbestanddatum = value
        End Set
    End Property

    Public Property fldausgabesort As Int32
        Get
            Return pvFields.fldausgabesort
        End Get
        Set(value As Int32)
            pvFields.fldausgabesort = value
        End Set
    End Property

    Public Property fldausgabesortaufab As Int32
        Get
            Return pvFields.fldausgabesortaufab
        End Get
        Set(value As Int32)
            pvFields.fldausgabesortaufab = value
        End Set
    End Property

    ''' <summary>
    ''' The path is only read when btrOpen builds the file name. A change affects the next open, not
    ''' a file already open.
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
    ''' Read only by btrOpen.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property

    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property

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
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects all forwarded properties to the new one. PropertyChanged
    ''' handlers attached to the previous object stop seeing reads.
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
    ''' Must not be Nothing before btrInsertExtended. It can hold at most 48 records, because the
    ''' buffer length is an Int16.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Copies the key value from Keys into the key buffer before a keyed read. Only key 0 is
    ''' written; for any other key number the buffer goes out as allocated.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr,
                        ByVal pKey As Int16)
        If pKey = 0 Then
            Cmmn_WriteInt32(pPtr,
                            0,
                            pvKeys.idx00_key0.sgm00_filterid)
        End If
    End Sub

    ''' <summary>
    ''' Reverse of VartoKB. It reads key 0 back into Keys after a successful call.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr,
                        ByVal pKey As Int16)
        If pKey = 0 Then
            pvKeys.idx00_key0.sgm00_filterid = Cmmn_ReadInt32(pPtr4,
                                                              0)
        End If
    End Sub

    ''' <summary>
    ''' Called only after status 0. After a failure, such as reaching the end of the file, Fields
    ''' keeps the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr,
                           ByVal pDBL As Int16)
        ' Reads the full 667-byte layout from the buffer into a new structure, replacing
        ' _stockDate along with everything else.
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1,
                                                GetType(FieldsClass_priv))
        pvFields.fldfilterid = pvFieldsIntern._filterId
        pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern._filterName.Trim, pvFieldsIntern._filterName)
        pvFields.fldlager = If(pvTrimStrings, pvFieldsIntern._warehouse.Trim, pvFieldsIntern._warehouse)
        ' Bit 0 of _groupFlags carries fldlagergruppiert. >> binds tighter than And, so this reads
        ' as (flags >> 0) And 1, and any non-zero result becomes True.
        pvFields.fldlagergruppiert = pvFieldsIntern._groupFlags >> 0 And 1
        pvFields.fldartikel = If(pvTrimStrings, pvFieldsIntern._articleNumber.Trim, pvFieldsIntern._articleNumber)
        pvFields.fldartikelkz = If(pvTrimStrings, pvFieldsIntern._articleCode.Trim, pvFieldsIntern._articleCode)
        pvFields.MerchandiseGroup = If(pvTrimStrings, pvFieldsIntern._merchandiseGroup.Trim, pvFieldsIntern._merchandiseGroup)
        pvFields.fldkarten = If(pvTrimStrings, pvFieldsIntern._stockCards.Trim, pvFieldsIntern._stockCards)
        ' _zeroFlags packs four Booleans: bit 0 is fldartikelwert0, bit 1 is fldartikelbestand0,
        ' bit 2 is fldartikelvkpreis0 and bit 3 is fldartikelsollbestand0. A stored 10 (binary
        ' 1010) reads as bits 1 and 3 set.
        pvFields.fldartikelwert0 = pvFieldsIntern._zeroFlags >> 0 And 1
        pvFields.fldartikelbestand0 = pvFieldsIntern._zeroFlags >> 1 And 1
        pvFields.fldartikelvkpreis0 = pvFieldsIntern._zeroFlags >> 2 And 1
        pvFields.fldartikelsollbestand0 = pvFieldsIntern._zeroFlags >> 3 And 1
        pvFields.fldbewertung = pvFieldsIntern._valuation
        pvFields.fldbestand = pvFieldsIntern._stock
        pvFields.fldbestandlautcompart = pvFieldsIntern._stockPerCompartment
        ' The stored time is milliseconds since midnight. VB's Mod keeps the sign of the dividend,
        ' so -3600000 stays -3600000 here and the next line turns it into 82800000, which is
        ' 23:00.
        Dim lTempTP As Int32 = (pvFieldsIntern._stockDate(0) Mod 86400000)
        ' Moves a negative remainder into the range 0 to 86399999, so the time part never pulls
        ' the date back a day. Any whole days held in this slot are dropped by the Mod.
        If lTempTP < 0 Then lTempTP += 86400000
        ' Slot 1 holds whole days counted from GL_1900 and slot 0 holds the time of day. For
        ' example, 2 days and 45000000 ms give GL_1900 plus two days at 12:30. A negative day
        ' count gives a date before GL_1900.
        pvFields.fldbestanddatum = GL_1900.Add(New TimeSpan(pvFieldsIntern._stockDate(1),
                                                            0,
                                                            0,
                                                            0))
        ' The property is assigned twice, so one read can raise PropertyChanged for
        ' fldbestanddatum twice: first with the date at midnight, then with the full time.
        pvFields.fldbestanddatum = pvFields.fldbestanddatum.Add(TimeSpan.FromMilliseconds(lTempTP))
        pvFields.fldausgabesort = pvFieldsIntern._outputSort
        pvFields.fldausgabesortaufab = pvFieldsIntern._outputSortDescending
    End Sub

    ''' <summary>
    ''' Fills the buffer from Fields. Every insert and update calls it immediately before the engine
    ''' call.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern._filterId = pvFields.fldfilterid
        pvFieldsIntern._filterName = pvFields.fldfiltername
        pvFieldsIntern._warehouse = pvFields.fldlager
        ' Cleared first because pvFieldsIntern still holds the flags of the last record read.
        ' Without the reset, a bit set there could never be written back as False. Bits 1 to 7
        ' always go out as zero.
        pvFieldsIntern._groupFlags = 0
        ' CByte(True) is 255, with all bits set, so And with the mask leaves exactly that bit.
        ' CByte(False) is 0.
        pvFieldsIntern._groupFlags = CByte(pvFields.fldlagergruppiert) And 1 Or pvFieldsIntern._groupFlags
        pvFieldsIntern._articleNumber = pvFields.fldartikel
        pvFieldsIntern._articleCode = pvFields.fldartikelkz
        pvFieldsIntern._merchandiseGroup = pvFields.MerchandiseGroup
        pvFieldsIntern._stockCards = pvFields.fldkarten
        ' Same reset as for _groupFlags. Bits 4 to 7 are always written as zero.
        pvFieldsIntern._zeroFlags = 0
        ' Each of these four lines ORs one mask into the byte: 1, 2, 4 and 8, in the bit order
        ' DBtoStruct reads. All four True give 15; only fldartikelbestand0 True gives 2.
        pvFieldsIntern._zeroFlags = CByte(pvFields.fldartikelwert0) And 1 Or pvFieldsIntern._zeroFlags
        pvFieldsIntern._zeroFlags = CByte(pvFields.fldartikelbestand0) And 2 Or pvFieldsIntern._zeroFlags
        pvFieldsIntern._zeroFlags = CByte(pvFields.fldartikelvkpreis0) And 4 Or pvFieldsIntern._zeroFlags
        pvFieldsIntern._zeroFlags = CByte(pvFields.fldartikelsollbestand0) And 8 Or pvFieldsIntern._zeroFlags
        pvFieldsIntern._valuation = pvFields.fldbewertung
        pvFieldsIntern._stock = pvFields.fldbestand
        pvFieldsIntern._stockPerCompartment = pvFields.fldbestandlautcompart
        ' CInt rounds the sub-millisecond part of TimeOfDay to a whole millisecond, with ties
        ' going to even. 12:30 writes 45000000. The value is always below 86400000, so it fits.
        pvFieldsIntern._stockDate(0) = CInt(pvFields.fldbestanddatum.TimeOfDay.TotalMilliseconds)
        ' Only the calendar date counts here. A date before GL_1900 is stored as a negative day
        ' count, and DBtoStruct adds it back as a negative TimeSpan.
        pvFieldsIntern._stockDate(1) = pvFields.fldbestanddatum.Date.Subtract(GL_1900).Days
        pvFieldsIntern._outputSort = pvFields.fldausgabesort
        pvFieldsIntern._outputSortDescending = pvFields.fldausgabesortaufab
        ' Writes the full 667-byte layout into the unmanaged buffer, with every string at its
        ' fixed offset.
        Marshal.StructureToPtr(pvFieldsIntern,
                               pPtr2,
                               True)
    End Sub

    ''' <summary>
    ''' Opens the file with specified open-mode and client-id.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes,
                                        ByVal ClientId() As Byte) As Int16
        Dim lFileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim lFileNameLen As Int16 = Encoding.Default.GetByteCount(lFileName) + 1
        Dim lFileV As IntPtr = Marshal.AllocHGlobal(lFileNameLen)
        Dim lOwnerName As IntPtr
        Dim lOwnerLength As Int16
        ' A whitespace-only owner counts as blank. In that case a null pointer and length 0 are
        ' sent and nothing is allocated.
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerLength = 0
            lOwnerName = IntPtr.Zero
        Else
            ' The length includes the terminator written below.
            lOwnerLength = pvOwnerName.Length + 1
            lOwnerName = Marshal.AllocHGlobal(lOwnerLength)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName),
                         0,
                         lOwnerName,
                         lOwnerLength - 1)
            Cmmn_WriteByte(lOwnerName,
                           lOwnerLength - 1,
                           0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(lFileName),
                     0,
                     lFileV,
                     lFileNameLen - 1)
        Cmmn_WriteByte(lFileV,
                       lFileNameLen - 2,
                       0)
        ' Operation 0 is Open. The file name goes in the key buffer slot and the open mode in the
        ' key-number slot. pvPB receives the file's position block, which every later call on this
        ' instance uses.
        btrOpen = BTRCALLID(0,
                            pvPB,
                            lOwnerName,
                            lOwnerLength,
                            lFileV,
                            255,
                            Mode,
                            ClientId)
        ' Freed only when it was allocated above.
        If lOwnerLength > 0 Then
            Marshal.FreeHGlobal(lOwnerName)
        End If
        Marshal.FreeHGlobal(lFileV)
    End Function

    ''' <summary>
    ''' Opens the file with specified open-mode.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        ' Same buffer handling as the ClientId overload: the appended character becomes the
        ' terminator.
        Dim lFileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim lFileNameLen As Int16 = Encoding.Default.GetByteCount(lFileName) + 1
        Dim lFileV As IntPtr = Marshal.AllocHGlobal(lFileNameLen)
        Dim lOwnerName As IntPtr
        Dim lOwnerLength As Int16
        ' A blank or whitespace-only owner sends a null pointer with length 0.
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerLength = 0
            lOwnerName = IntPtr.Zero
        Else
            lOwnerLength = pvOwnerName.Length + 1
            lOwnerName = Marshal.AllocHGlobal(lOwnerLength)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName),
                         0,
                         lOwnerName,
                         lOwnerLength - 1)
            Cmmn_WriteByte(lOwnerName,
                           lOwnerLength - 1,
                           0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(lFileName),
                     0,
                     lFileV,
                     lFileNameLen - 1)
        Cmmn_WriteByte(lFileV,
                       lFileNameLen - 2,
                       0)
        ' Operation 0, Open, without a client id.
        btrOpen = BTRCALL(0,
                          pvPB,
                          lOwnerName,
                          lOwnerLength,
                          lFileV,
                          255,
                          Mode)
        If lOwnerLength > 0 Then
            Marshal.FreeHGlobal(lOwnerName)
        End If
        Marshal.FreeHGlobal(lFileV)
    End Function

    ''' <summary>
    ''' Closes the file associated with the posistion block and client-id.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        ' Operation 1 is Close. No data or key buffer is passed.
        btrClose = BTRCALLID(1,
                             pvPB,
                             IntPtr.Zero,
                             0,
                             IntPtr.Zero,
                             0,
                             0,
                             ClientId)
    End Function

    ''' <summary>
    ''' Closes the file associated with the posistion block.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrClose() As Int16
        ' Operation 1, Close, without a client id.
        btrClose = BTRCALL(1,
                           pvPB,
                           IntPtr.Zero,
                           0,
                           IntPtr.Zero,
                           0,
                           0)
    End Function

    ''' <summary>
    ''' Inserts a record into the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName,
                                          ByVal ClientId() As Byte) As Int16
        ' 667 has to equal the Size of FieldsClass_priv, because StructtoDB writes exactly that
        ' many bytes.
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            ' The buffer is built from Fields before the call, and the engine stores the whole record.
            StructtoDB(lDB)
            ' Operation 2 is Insert. On success the engine returns the value of key Key_nr in the key
            ' buffer.
            btrInsert = BTRCALLID(2,
                                  pvPB,
                                  lDB,
                                  lDL,
                                  lKB,
                                  pbKBL,
                                  Key_nr,
                                  ClientId)
            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(lKB,
                        Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lKB)
            Marshal.FreeHGlobal(lDB)
        End Try
    End Function

    ''' <summary>
    ''' Inserts a record into the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            ' Same order as above: the record is built before the insert call.
            StructtoDB(lDB)
            btrInsert = BTRCALL(2,
                                pvPB,
                                lDB,
                                lDL,
                                lKB,
                                pbKBL,
                                Key_nr)
            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(lKB,
                        Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lKB)
            Marshal.FreeHGlobal(lDB)
        End Try
    End Function

    ''' <summary>
    ''' Updates the record in the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName,
                                          ByVal ClientId() As Byte) As Int16
        ' Update (3) rewrites the record this position block currently points to, so a get or step
        ' must come first. Fields has to hold the complete new record, because every byte is
        ' written.
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lDB)
            ' On success the key buffer returns the key value for Key_nr, which KBtoVar copies into
            ' Keys.
            btrUpdate = BTRCALLID(3,
                                  pvPB,
                                  lDB,
                                  lDL,
                                  lKB,
                                  pbKBL,
                                  Key_nr,
                                  ClientId)
            ' Skipped for NoCurrencyChange and on failure, so Keys stays unchanged.
            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(lKB,
                        Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lKB)
            Marshal.FreeHGlobal(lDB)
        End Try
    End Function

    ''' <summary>
    ''' Updates the record in the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lDB)
            btrUpdate = BTRCALL(3,
                                pvPB,
                                lDB,
                                lDL,
                                lKB,
                                pbKBL,
                                Key_nr)
            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(lKB,
                        Key_nr)
            End If
        Finally
            Marshal.FreeHGlobal(lKB)
            Marshal.FreeHGlobal(lDB)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the record from the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        ' Operation 4 is Delete. It removes the record this position block currently points to; no
        ' buffers are needed.
        btrDelete = BTRCALLID(4,
                              pvPB,
                              IntPtr.Zero,
                              0,
                              IntPtr.Zero,
                              0,
                              0,
                              ClientId)
    End Function

    ''' <summary>
    ''' Deletes the record from the database.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrDelete() As Int16
        btrDelete = BTRCALL(4,
                            pvPB,
                            IntPtr.Zero,
                            0,
                            IntPtr.Zero,
                            0,
                            0)
    End Function

    ''' <summary>
    ''' Gets the record from database with key equal.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal ClientId() As Byte) As Int16
        ' Unlocked read. Keys.idx00_key0 has to hold the wanted value before the call.
        btrGetEqual = btrGetEqual(Key_nr,
                                  RecordLocks.NoRecordLock,
                                  ClientId)
    End Function

    ''' <summary>
    ''' Gets the record from database with key equal.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr,
                                  RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database with key equal.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Seeds the key buffer from Keys; this is the value the engine looks up.
        VartoKB(lKB,
                Key_nr)
        ' 5 is Get Equal, with a lock bias of 100 to 400 added when one is given.
        btrGetEqual = BTRCALLID(Lock_Bias + 5,
                                pvPB,
                                lDB,
                                lDL,
                                lKB,
                                pbKBL,
                                Key_nr,
                                ClientId)
        ' Fields and Keys change only when the record was found.
        If btrGetEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database with key equal.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key buffer comes from Keys, so Keys must be set before the call.
        VartoKB(lKB,
                Key_nr)
        btrGetEqual = BTRCALL(Lock_Bias + 5,
                              pvPB,
                              lDB,
                              lDL,
                              lKB,
                              pbKBL,
                              Key_nr)
        If btrGetEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key buffer is rebuilt from Keys. Keys has to still hold what the previous call
        ' returned, because changing it in between changes the key buffer the engine receives.
        VartoKB(lKB,
                Key_nr)
        ' 6 is Get Next along Key_nr from the current position.
        btrGetNext = BTRCALLID(Lock_Bias + 6,
                               pvPB,
                               lDB,
                               lDL,
                               lKB,
                               pbKBL,
                               Key_nr,
                               ClientId)
        ' Updating Keys here lets the next call continue from this record.
        If btrGetNext = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 6, Get Next, without a client id. The key buffer is rebuilt from Keys exactly as above.
        btrGetNext = BTRCALL(Lock_Bias + 6,
                             pvPB,
                             lDB,
                             lDL,
                             lKB,
                             pbKBL,
                             Key_nr)
        If btrGetNext = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr,
                                RecordLocks.NoRecordLock,
                                ClientId)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr,
                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' When the caller passes IntPtr.Zero, a key buffer of pbKBL bytes is allocated here,
        ' seeded from Keys and handed back through KeyBuffer. The caller owns it from then on and
        ' must release it with Marshal.FreeHGlobal. It is meant to be passed back unchanged on the
        ' next call.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer,
                    Key_nr)
            btrGetNext = BTRCALLID(Lock_Bias + 6,
                                   pvPB,
                                   lDB,
                                   lDL,
                                   KeyBuffer,
                                   pbKBL,
                                   Key_nr,
                                   ClientId)
            If btrGetNext = 0 Then DBtoStruct(lDB,
                                              lDL)
            ' Only the data buffer is freed here. The key buffer stays alive for the caller's next
            ' call.
            Marshal.FreeHGlobal(lDB)
            Exit Function
        End If
        ' With a caller-owned buffer, Keys is neither read nor updated, so the current key lives
        ' only in that buffer.
        btrGetNext = BTRCALLID(Lock_Bias + 6,
                               pvPB,
                               lDB,
                               lDL,
                               KeyBuffer,
                               pbKBL,
                               Key_nr,
                               ClientId)
        If btrGetNext = 0 Then DBtoStruct(lDB,
                                          lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' Same ownership rule as the ClientId overload: a buffer allocated here belongs to the
        ' caller and is never freed by this class.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer,
                    Key_nr)
            btrGetNext = BTRCALL(Lock_Bias + 6,
                                 pvPB,
                                 lDB,
                                 lDL,
                                 KeyBuffer,
                                 pbKBL,
                                 Key_nr)
            If btrGetNext = 0 Then DBtoStruct(lDB,
                                              lDL)
            Marshal.FreeHGlobal(lDB)
            Exit Function
        End If
        btrGetNext = BTRCALL(Lock_Bias + 6,
                             pvPB,
                             lDB,
                             lDL,
                             KeyBuffer,
                             pbKBL,
                             Key_nr)
        If btrGetNext = 0 Then DBtoStruct(lDB,
                                          lDL)
        Marshal.FreeHGlobal(lDB)

    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr,
                                KeyBuffer,
                                RecordLocks.NoRecordLock,
                                ClientId)
    End Function

    ''' <summary>
    ''' Gets the next record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr,
                                KeyBuffer,
                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 7 is Get Previous along Key_nr from the current position. As with Get Next, Keys has to
        ' be unchanged since the last call.
        btrGetPrevious = BTRCALLID(Lock_Bias + 7,
                                   pvPB,
                                   lDB,
                                   lDL,
                                   lKB,
                                   pbKBL,
                                   Key_nr,
                                   ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrGetPrevious = BTRCALL(Lock_Bias + 7,
                                 pvPB,
                                 lDB,
                                 lDL,
                                 lKB,
                                 pbKBL,
                                 Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr,
                                        RecordLocks.NoRecordLock,
                                        ClientId)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr,
                                        RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' When the caller passes IntPtr.Zero, a pbKBL-byte key buffer is allocated, seeded from
        ' Keys and returned. The caller frees it with Marshal.FreeHGlobal.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer,
                    Key_nr)
            btrGetPrevious = BTRCALLID(Lock_Bias + 7,
                                       pvPB,
                                       lDB,
                                       lDL,
                                       KeyBuffer,
                                       pbKBL,
                                       Key_nr,
                                       ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(lDB,
                                                  lDL)
            ' The key buffer is deliberately kept, because the next call reuses it.
            Marshal.FreeHGlobal(lDB)
            Exit Function
        End If
        ' With a caller-owned buffer, Keys is neither read nor updated.
        btrGetPrevious = BTRCALLID(Lock_Bias + 7,
                                   pvPB,
                                   lDB,
                                   lDL,
                                   KeyBuffer,
                                   pbKBL,
                                   Key_nr,
                                   ClientId)
        If btrGetPrevious = 0 Then DBtoStruct(lDB,
                                              lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' Same ownership rule as the ClientId overload: the caller frees any buffer allocated
        ' here.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer,
                    Key_nr)
            btrGetPrevious = BTRCALL(Lock_Bias + 7,
                                     pvPB,
                                     lDB,
                                     lDL,
                                     KeyBuffer,
                                     pbKBL,
                                     Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(lDB,
                                                  lDL)
            Marshal.FreeHGlobal(lDB)
            Exit Function
        End If
        btrGetPrevious = BTRCALL(Lock_Bias + 7,
                                 pvPB,
                                 lDB,
                                 lDL,
                                 KeyBuffer,
                                 pbKBL,
                                 Key_nr)
        If btrGetPrevious = 0 Then DBtoStruct(lDB,
                                              lDL)
        Marshal.FreeHGlobal(lDB)

    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr,
                                        KeyBuffer,
                                        RecordLocks.NoRecordLock,
                                        ClientId)
    End Function

    ''' <summary>
    ''' Gets the previous record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr,
                                        KeyBuffer,
                                        RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr,
                                      RecordLocks.NoRecordLock,
                                      ClientId)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr,
                                      RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks,
                                              ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 8 is Get Greater. It returns the first record whose key is above the value in Keys.
        btrGetGreater = BTRCALLID(Lock_Bias + 8,
                                  pvPB,
                                  lDB,
                                  lDL,
                                  lKB,
                                  pbKBL,
                                  Key_nr,
                                  ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrGetGreater = BTRCALL(Lock_Bias + 8,
                                pvPB,
                                lDB,
                                lDL,
                                lKB,
                                pbKBL,
                                Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr,
                                                            RecordLocks.NoRecordLock,
                                                            ClientId)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr,
                                                            RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks,
                                                         ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 9 is Get Greater Or Equal.
        btrGetGreaterThanOrEqual = BTRCALLID(Lock_Bias + 9,
                                             pvPB,
                                             lDB,
                                             lDL,
                                             lKB,
                                             pbKBL,
                                             Key_nr,
                                             ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrGetGreaterThanOrEqual = BTRCALL(Lock_Bias + 9,
                                           pvPB,
                                           lDB,
                                           lDL,
                                           lKB,
                                           pbKBL,
                                           Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr,
                                        RecordLocks.NoRecordLock,
                                        ClientId)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr,
                                        RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 10 is Get Less Than.
        btrGetLessThan = BTRCALLID(Lock_Bias + 10,
                                   pvPB,
                                   lDB,
                                   lDL,
                                   lKB,
                                   pbKBL,
                                   Key_nr,
                                   ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrGetLessThan = BTRCALL(Lock_Bias + 10,
                                 pvPB,
                                 lDB,
                                 lDL,
                                 lKB,
                                 pbKBL,
                                 Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr,
                                                      RecordLocks.NoRecordLock,
                                                      ClientId)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number and key buffer value.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr,
                                                      RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks,
                                                      ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        ' 11 is Get Less Than Or Equal.
        btrGetLessThanOrEqual = BTRCALLID(Lock_Bias + 11,
                                          pvPB,
                                          lDB,
                                          lDL,
                                          lKB,
                                          pbKBL,
                                          Key_nr,
                                          ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets the record from database using key number, key buffer value and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrGetLessThanOrEqual = BTRCALL(Lock_Bias + 11,
                                        pvPB,
                                        lDB,
                                        lDL,
                                        lKB,
                                        pbKBL,
                                        Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets first record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr,
                                  RecordLocks.NoRecordLock,
                                  ClientId)
    End Function

    ''' <summary>
    ''' Gets first record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr,
                                  RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets first record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 12 is Get First. The key buffer is not seeded, because the engine needs no input key and
        ' returns the first key in it.
        btrGetFirst = BTRCALLID(Lock_Bias + 12,
                                pvPB,
                                lDB,
                                lDL,
                                lKB,
                                pbKBL,
                                Key_nr,
                                ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets first record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALL(Lock_Bias + 12,
                              pvPB,
                              lDB,
                              lDL,
                              lKB,
                              pbKBL,
                              Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets last record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr,
                                RecordLocks.NoRecordLock,
                                ClientId)
    End Function

    ''' <summary>
    ''' Gets last record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr,
                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Gets last record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 13 is Get Last. The key buffer is handled as for Get First.
        btrGetLast = BTRCALLID(Lock_Bias + 13,
                               pvPB,
                               lDB,
                               lDL,
                               lKB,
                               pbKBL,
                               Key_nr,
                               ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Gets last record from database using key number and lock bias parameters.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALL(Lock_Bias + 13,
                             pvPB,
                             lDB,
                             lDL,
                             lKB,
                             pbKBL,
                             Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(lDB,
                       lDL)
            KBtoVar(lKB,
                    Key_nr)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Get statistic information about the file.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetStat() As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 15 is Stat. The data buffer receives the file specification, read at fixed offsets
        ' below.
        btrGetStat = BTRCALL(15,
                             pvPB,
                             lDB,
                             lDL,
                             lKB,
                             pbKBL,
                             -1)
        ' Layout read here: record length as Int16 at offset 0, page size as Int16 at 2, index
        ' count as a byte at 4, file version as a byte at 5 and record count as Int32 at 6. Each
        ' field is set only on status 0.
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lDB,
                                                     0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lDB,
                                                 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lDB,
                                                   4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lDB,
                                                   5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lDB,
                                                    6)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Sets the directory.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        ' The encoded bytes plus the terminator. An empty Directory sends a single zero byte.
        Dim lDir As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory),
                     0,
                     lDir,
                     Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDir,
                       Encoding.Default.GetByteCount(pvDirectory),
                       0)
        ' 17 is Set Directory. It uses no position block, which is why Nothing is passed.
        btrSetDirectory = BTRCALLID(17,
                                    Nothing,
                                    IntPtr.Zero,
                                    0,
                                    lDir,
                                    0,
                                    0,
                                    ClientId)
        Marshal.FreeHGlobal(lDir)
    End Function

    ''' <summary>
    ''' Sets the directory.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrSetDirectory() As Int16
        Dim lDir As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory),
                     0,
                     lDir,
                     Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDir,
                       Encoding.Default.GetByteCount(pvDirectory),
                       0)
        btrSetDirectory = BTRCALL(17,
                                  Nothing,
                                  IntPtr.Zero,
                                  0,
                                  lDir,
                                  0,
                                  0)
        Marshal.FreeHGlobal(lDir)
    End Function

    ''' <summary>
    ''' Gets the directory of the corresponding disk name.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16,
                                                ByVal ClientId() As Byte) As Int16
        Dim lDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 18 is Get Directory. The drive number goes in the key-number slot and the path comes
        ' back in the 255-byte key buffer.
        btrGetDirectory = BTRCALLID(18,
                                    Nothing,
                                    IntPtr.Zero,
                                    0,
                                    lDir,
                                    pbKBL,
                                    Disk_Drive_nr,
                                    ClientId)
        ' Directory changes only on success and is read as an ANSI string up to the first zero
        ' byte.
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lDir)
        End If
        Marshal.FreeHGlobal(lDir)
    End Function

    ''' <summary>
    ''' Gets the directory of the corresponding disk name.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim lDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALL(18,
                                  Nothing,
                                  IntPtr.Zero,
                                  0,
                                  lDir,
                                  pbKBL,
                                  Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lDir)
        End If
        Marshal.FreeHGlobal(lDir)
    End Function

    ''' <summary>
    ''' Gets position of the current record currently being accessed.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr,
                                               ByVal ClientId() As Byte) As Int16
        Dim l As Int16 = 4
        ' 22 is Get Position. It writes a 4-byte record address into the memory Position points
        ' to, so the caller must supply at least 4 bytes. The pointer itself is left unchanged.
        btrGetPosition = BTRCALLID(22,
                                   pvPB,
                                   Position,
                                   l,
                                   IntPtr.Zero,
                                   0,
                                   0,
                                   ClientId)
    End Function

    ''' <summary>
    ''' Gets position of the current record currently being accessed.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Dim l As Int16 = 4
        btrGetPosition = BTRCALL(22,
                                 pvPB,
                                 Position,
                                 l,
                                 IntPtr.Zero,
                                 0,
                                 0)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr,
                                                Position,
                                                RecordLocks.NoRecordLock,
                                                ClientId)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr,
                                                Position,
                                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Get Direct expects the 4-byte address in the first bytes of the data buffer. The engine
        ' then overwrites the buffer with the record.
        Cmmn_WriteInt32(lDB,
                        0,
                        Cmmn_ReadInt32(Position,
                                       0))
        ' 23 is Get Direct. Key_nr sets the key path that later Get Next and Get Previous calls
        ' follow. Keys is not updated.
        btrGetDirectRecord = BTRCALLID(Lock_Bias + 23,
                                       pvPB,
                                       lDB,
                                       lDL,
                                       lKB,
                                       pbKBL,
                                       Key_nr,
                                       ClientId)
        If btrGetDirectRecord = 0 Then DBtoStruct(lDB,
                                                  lDL)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lDB,
                        0,
                        Cmmn_ReadInt32(Position,
                                       0))
        btrGetDirectRecord = BTRCALL(Lock_Bias + 23,
                                     pvPB,
                                     lDB,
                                     lDL,
                                     lKB,
                                     pbKBL,
                                     Key_nr)
        If btrGetDirectRecord = 0 Then DBtoStruct(lDB,
                                                  lDL)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to without any regard to an Index.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock,
                                  ClientId)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to without any regard to an Index.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to without any regard to an Index.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' 24 is Step Next, which follows physical order. No key buffer is passed and Keys is left
        ' alone.
        btrStepNext = BTRCALLID(Lock_Bias + 24,
                                pvPB,
                                lDB,
                                lDL,
                                IntPtr.Zero,
                                0,
                                0,
                                ClientId)
        If btrStepNext = 0 Then DBtoStruct(lDB,
                                           lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Retrieves the record being moved to without any regard to an Index.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        btrStepNext = BTRCALL(Lock_Bias + 24,
                              pvPB,
                              lDB,
                              lDL,
                              IntPtr.Zero,
                              0,
                              0)
        If btrStepNext = 0 Then DBtoStruct(lDB,
                                           lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Unlocks the Single Record Lock.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock,
                                          ByVal Position As IntPtr,
                                          ByVal ClientId() As Byte) As Int16
        Dim l As Int16
        ' For IntPtr, Nothing and IntPtr.Zero are the same value. Either one means no position,
        ' and length 0 is sent.
        If Position = Nothing OrElse
           Position = IntPtr.Zero Then
            l = 0
        Else
            ' A 4-byte record address as returned by btrGetPosition, used with
            ' OneRecordFromMultipleRecordLock to release a single record.
            l = 4
        End If
        ' 27 is Unlock. UnlockKey goes in the key-number slot.
        btrUnlock = BTRCALLID(27,
                              pvPB,
                              Position,
                              l,
                              IntPtr.Zero,
                              0,
                              UnlockKey,
                              ClientId)
    End Function

    ''' <summary>
    ''' Unlocks the Single Record Lock.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock,
                                          ByVal Position As IntPtr) As Int16
        Dim l As Int16
        If Position = Nothing OrElse
           Position = IntPtr.Zero Then
            l = 0
        Else
            l = 4
        End If
        btrUnlock = BTRCALL(27,
                            pvPB,
                            Position,
                            l,
                            IntPtr.Zero,
                            0,
                            UnlockKey)
    End Function

    ''' <summary>
    ''' Clears OWNER name currently in effect for the file and its Position Block.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Dim l As Int16 = 0
        ' 30 is Clear Owner. It needs no buffers.
        btrClearOwner = BTRCALLID(30,
                                  pvPB,
                                  IntPtr.Zero,
                                  l,
                                  IntPtr.Zero,
                                  0,
                                  0,
                                  ClientId)
    End Function

    ''' <summary>
    ''' Clears OWNER name currently in effect for the file and its Position Block.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrClearOwner() As Int16
        Dim l As Int16 = 0
        btrClearOwner = BTRCALL(30,
                                pvPB,
                                IntPtr.Zero,
                                l,
                                IntPtr.Zero,
                                0,
                                0)
    End Function

    ''' <summary>
    ''' Returns the beginning of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock,
                                    ClientId)
    End Function

    ''' <summary>
    ''' Returns the beginning of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Returns the beginning of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks,
                                             ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' 33 is Step First, which returns the physically first record. Keys is not touched.
        btrStepFirst = BTRCALLID(Lock_Bias + 33,
                                 pvPB,
                                 lDB,
                                 lDL,
                                 IntPtr.Zero,
                                 0,
                                 0,
                                 ClientId)
        If btrStepFirst = 0 Then DBtoStruct(lDB,
                                            lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the beginning of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        btrStepFirst = BTRCALL(Lock_Bias + 33,
                               pvPB,
                               lDB,
                               lDL,
                               IntPtr.Zero,
                               0,
                               0)
        If btrStepFirst = 0 Then DBtoStruct(lDB,
                                            lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the end of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock,
                                  ClientId)
    End Function

    ''' <summary>
    ''' Returns the end of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Returns the end of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' 34 is Step Last, which returns the physically last record.
        btrStepLast = BTRCALLID(Lock_Bias + 34,
                                pvPB,
                                lDB,
                                lDL,
                                IntPtr.Zero,
                                0,
                                0,
                                ClientId)
        If btrStepLast = 0 Then DBtoStruct(lDB,
                                           lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the end of the datafile.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        btrStepLast = BTRCALL(Lock_Bias + 34,
                              pvPB,
                              lDB,
                              lDL,
                              IntPtr.Zero,
                              0,
                              0)
        If btrStepLast = 0 Then DBtoStruct(lDB,
                                           lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the record before the current record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock,
                                          ClientId)
    End Function

    ''' <summary>
    ''' Returns the record before the current record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Returns the record before the current record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks,
                                                ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        ' 35 is Step Previous, in physical order.
        btrStepPrevious = BTRCALLID(Lock_Bias + 35,
                                    pvPB,
                                    lDB,
                                    lDL,
                                    IntPtr.Zero,
                                    0,
                                    0,
                                    ClientId)
        If btrStepPrevious = 0 Then DBtoStruct(lDB,
                                               lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the record before the current record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        btrStepPrevious = BTRCALL(Lock_Bias + 35,
                                  pvPB,
                                  lDB,
                                  lDL,
                                  IntPtr.Zero,
                                  0,
                                  0)
        If btrStepPrevious = 0 Then DBtoStruct(lDB,
                                               lDL)
        Marshal.FreeHGlobal(lDB)
    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName,
                                                  ByVal ClientId() As Byte) As Int16
        ' The buffer is two bytes plus 669 bytes per record, two more than the 667-byte record.
        ' Three records need 2 + 3 × 669 = 2009 bytes. From 49 records on, the product passes
        ' 32767 and the conversion to Int16 throws OverflowException. If Fields_ext is Nothing,
        ' this line throws NullReferenceException.
        Dim lDL As Int16 = 669 * pvFieldsExtr.Length + 2
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lDB)
        ' 40 is Insert Extended. It sends every record of Fields_ext in one call.
        btrInsertExtended = BTRCALLID(40,
                                      pvPB,
                                      lDB,
                                      lDL,
                                      lKB,
                                      pbKBL,
                                      Key_nr,
                                      ClientId)
        ' Skipped for NoCurrencyChange and on failure, so Keys stays as it was in those cases.
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(lKB,
                    Key_nr)
        End If
        ' Read without checking the status, so this value is only meaningful after a successful
        ' call.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lDB,
                                                  0)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        ' Same sizing as the ClientId overload: 2 + 669 per record. The limit is 48 records before
        ' Int16 overflows.
        Dim lDL As Int16 = 669 * pvFieldsExtr.Length + 2
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lDB)
        btrInsertExtended = BTRCALL(40,
                                    pvPB,
                                    lDB,
                                    lDL,
                                    lKB,
                                    pbKBL,
                                    Key_nr)
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(lKB,
                    Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lDB,
                                                  0)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the record according to the specified percentage.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr,
                                                Percentage,
                                                RecordLocks.NoRecordLock,
                                                ClientId)
    End Function

    ''' <summary>
    ''' Returns the record according to the specified percentage.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr,
                                                Percentage,
                                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Returns the record according to the specified percentage.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId() As Byte) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The percentage goes in the first two bytes. The engine counts in hundredths of a
        ' percent, so 5000 asks for the record halfway along Key_nr, and the valid range is 0 to
        ' 10000.
        Cmmn_WriteInt16(lDB,
                        0,
                        Percentage)
        ' 44 is Get By Percentage. Keys is not updated.
        btrGetByPercentage = BTRCALLID(Lock_Bias + 44,
                                       pvPB,
                                       lDB,
                                       lDL,
                                       lKB,
                                       pbKBL,
                                       Key_nr,
                                       ClientId)
        If btrGetByPercentage = 0 Then DBtoStruct(lDB,
                                                  lDL)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the record according to the specified percentage.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal Lock_Bias As RecordLocks) As Int16
        Dim lDL As Int16 = 667
        Dim lDB As IntPtr = Marshal.AllocHGlobal(lDL)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(lDB,
                        0,
                        Percentage)
        btrGetByPercentage = BTRCALL(Lock_Bias + 44,
                                     pvPB,
                                     lDB,
                                     lDL,
                                     lKB,
                                     pbKBL,
                                     Key_nr)
        If btrGetByPercentage = 0 Then DBtoStruct(lDB,
                                                  lDL)
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the percentage of a record based on the index value and record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName,
                                                  ByRef Percentage As Int16,
                                                  ByVal ClientId() As Byte) As Int16
        ' The data buffer only has to hold the result.
        Dim l As Int16 = 4
        Dim lDB As IntPtr = Marshal.AllocHGlobal(l)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key value whose position is wanted comes from Keys.
        VartoKB(lKB,
                Key_nr)
        ' 45 is Find Percentage. It returns, in hundredths of a percent, where the key in Keys
        ' lies along Key_nr.
        btrFindPercentage = BTRCALLID(45,
                                      pvPB,
                                      lDB,
                                      l,
                                      lKB,
                                      pbKBL,
                                      Key_nr,
                                      ClientId)
        If btrFindPercentage = 0 Then
            ' On failure, Percentage keeps the value the caller passed in.
            Percentage = Cmmn_ReadInt16(lDB,
                                        0)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

    ''' <summary>
    ''' Returns the percentage of a record based on the index value and record.
    ''' </summary>
    ''' <returns>Operation success is reflected by the returned value.</returns>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName,
                                                  ByRef Percentage As Int16) As Int16
        Dim l As Int16 = 4
        Dim lDB As IntPtr = Marshal.AllocHGlobal(l)
        Dim lKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lKB,
                Key_nr)
        btrFindPercentage = BTRCALL(45,
                                    pvPB,
                                    lDB,
                                    l,
                                    lKB,
                                    pbKBL,
                                    Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(lDB,
                                        0)
        End If
        Marshal.FreeHGlobal(lKB)
        Marshal.FreeHGlobal(lDB)
    End Function

End Class
