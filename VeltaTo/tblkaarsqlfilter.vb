' Holds one record of a filter table in two forms. FieldsClass is the change-notifying view that
' callers read and write, and FieldsClass_priv is the fixed 1387-byte layout of a stored record.
' DBtoStruct and StructtoDB convert between them through the shared pvFieldsIntern copy, packing
' four Booleans into bits of two flag bytes. The call methods of this partial class use pvPB,
' pbKBL and the path, owner and directory kept here, while the outer properties forward to
' whichever FieldsClass object pvFields currently holds.
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom
Partial Public Class tblkaarsqlfilter
  ''' <summary>
  ''' With an upper bound of 127 the array is 128 bytes. It is the same array on every file call, so
  ''' whatever the library keeps in it links btrOpen, the later calls and btrClose on this instance.
  ''' </summary>
  Private pvPB(127) As Byte
  ''' <summary>
  ''' Size of each key buffer the call methods allocate, also passed as the key-buffer length and as
  ''' the size of the buffer btrGetDirectory reads.
  ''' </summary>
  Private pbKBL As Short = 255
  Private pvPtr As IntPtr
  Private pvStBld As New StringBuilder
  Private pvPtr2 As IntPtr
  Private pvGC As System.Runtime.InteropServices.GCHandle

  Private pvaBt(500) As Byte
  Private pva16(0) As UShort
  Private pva32(0) As UInt32
  Private pva64(0) As UInt64
  Private pvaSng(0) As Single
  Private pvaDbl(0) As Double

  ''' <summary>
  ''' Constructors that take DataPath keep this file name and replace only the folder, while the
  ''' DataPath property replaces the whole path.
  ''' </summary>
  Private pvDataPath As String = "k:\testkassedemo\psql\kaarsqlfilter.mkd"
  Private pvDirectory As String = String.Empty
  ''' <summary>
  ''' A blank or whitespace-only owner makes btrOpen send no owner at all.
  ''' </summary>
  Private pvOwnerName As String = String.Empty
  Private pvKeys As New KeysStruct

  ''' <summary>
  ''' When True, DBtoStruct trims each string it reads; StructtoDB never trims what it writes.
  ''' </summary>
  Private pvTrimStrings As Boolean = False
  Private pvFields As New FieldsClass
  ''' <summary>
  ''' Read by btrInsertExtended, whose buffer grows by 1389 bytes per entry and overflows above 23
  ''' entries.
  ''' </summary>
  Private pvFieldsExtr() As FieldsClass
  ''' <summary>
  ''' With Pack 1 leaving no gaps, the fields add up exactly to 1387 (4+26+41+51+501+4+501+1+257+1).
  ''' Every single-record buffer in the call methods uses that size, so changing a width means
  ''' changing those constants too.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, pack:=1, Size:=1387)>
  Friend Structure FieldsClass_priv
    Friend FilterId As Int32   'fldfilterid
    ''' <summary>
    ''' A ByValTStr holds SizeConst bytes including the zero terminator, so FilterName keeps at most
    ''' 25 characters, and longer values are cut when marshalled.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=26)> Friend FilterName As String   'fldfiltername
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=41)> Friend ColumnName As String   'fldcolname
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=51)> Friend ColumnSort As String   'fldcolsort
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> Friend ColumnOperator As String   'fldcoloperator
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4)> Friend ColumnLogicalOperator As String   'fldcollogicaloperator
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=501)> Friend ColumnValue As String   'fldcolvalue
    ''' <summary>
    ''' Bit 0 carries fldcolhidden and bit 1 carries fldstandard.
    ''' </summary>
    Friend StatusFlags As Byte   'fldcolhidden
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=257)> Friend Details As String   'flddetails
    ''' <summary>
    ''' Bit 0 carries fldverkauf and bit 1 carries fldkartenfilter.
    ''' </summary>
    Friend OptionFlags As Byte  'fldverkauf
    Friend Sub initi()
    End Sub
  End Structure
  ''' <summary>
  ''' Shared by DBtoStruct and StructtoDB, it holds the last record read or prepared for writing.
  ''' </summary>
  Private pvFieldsIntern As FieldsClass_priv
  ''' <summary>
  ''' btrInsertExtended stores its AmountInserted here after each call.
  ''' </summary>
  Private pvStatExt As Globals.StatExtended
  Private pvStatInfo As Globals.StatInfo

  ''' <summary>
  ''' Passed as the key-number argument of the open call.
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
  ''' Values go out as the key number; other key numbers can be passed by converting an integer to
  ''' KeyName.
  ''' </summary>
  Public Enum KeyName
    NoCurrencyChange = -1
  End Enum

  ''' <summary>
  ''' Added to a base opcode, so btrStepNext with Single_No_Wait_Record_Lock sends 24 + 200 = 224.
  ''' </summary>
  Public Enum RecordLocks
    NoRecordLock = 0
    Single_Wait_Record_Lock = 100
    Single_No_Wait_Record_Lock = 200
    Multiple_Wait_Record_Lock = 300
    Multiple_No_Wait_Record_Lock = 400
  End Enum

  ''' <summary>
  ''' Passed to btrUnlock in the key-number slot.
  ''' </summary>
  Public Enum Unlock
    SingleRecordLock = 0
    OneRecordFromMultipleRecordLock = -1
    AllMultipleRecordLocks = -2
  End Enum

  Public Class KeysStruct
  End Class

  ''' <summary>
  ''' Each setter stores a value and raises PropertyChanged only when it differs from the one held,
  ''' so bound views see only real changes.
  ''' </summary>
  Public Class FieldsClass
    Implements System.ComponentModel.INotifyPropertyChanged

    Private fldfilterid_priv As Int32 = 0
    Private fldfiltername_priv As String = String.Empty
    Private fldcolname_priv As String = String.Empty
    Private fldcolsort_priv As String = String.Empty
    Private fldcoloperator_priv As String = String.Empty
    Private fldcollogicaloperator_priv As String = String.Empty
    Private fldcolvalue_priv As String = String.Empty
    Private fldcolhidden_priv As Boolean = False
    Private fldstandard_priv As Boolean = False
    Private flddetails_priv As String = String.Empty
    Private fldverkauf_priv As Boolean = False
    Private fldkartenfilter_priv As Boolean = False

    Public Property fldfilterid() As Int32
      Get
        Return fldfilterid_priv
      End Get
      Set(ByVal Value As Int32)
        If fldfilterid_priv <> Value Then
          fldfilterid_priv = Value
          Me.OnPropertyChanged("fldfilterid")
        End If
      End Set
    End Property

    Public Property fldfiltername() As String
      Get
        Return fldfiltername_priv
      End Get
      Set(ByVal Value As String)
        ' VB string comparison treats Nothing and an empty string as equal, so assigning one while
        ' the other is held neither stores it nor raises the event.
        If fldfiltername_priv <> Value Then
          fldfiltername_priv = Value
          Me.OnPropertyChanged("fldfiltername")
        End If
      End Set
    End Property

    Public Property fldcolname() As String
      Get
        Return fldcolname_priv
      End Get
      Set(ByVal Value As String)
        If fldcolname_priv <> Value Then
          fldcolname_priv = Value
          Me.OnPropertyChanged("fldcolname")
        End If
      End Set
    End Property

    Public Property fldcolsort() As String
      Get
        Return fldcolsort_priv
      End Get
      Set(ByVal Value As String)
        If fldcolsort_priv <> Value Then
          fldcolsort_priv = Value
          Me.OnPropertyChanged("fldcolsort")
        End If
      End Set
    End Property

    Public Property fldcoloperator() As String
      Get
        Return fldcoloperator_priv
      End Get
      Set(ByVal Value As String)
        If fldcoloperator_priv <> Value Then
          fldcoloperator_priv = Value
          Me.OnPropertyChanged("fldcoloperator")
        End If
      End Set
    End Property

    Public Property fldcollogicaloperator() As String
      Get
        Return fldcollogicaloperator_priv
      End Get
      Set(ByVal Value As String)
        If fldcollogicaloperator_priv <> Value Then
          fldcollogicaloperator_priv = Value
          Me.OnPropertyChanged("fldcollogicaloperator")
        End If
      End Set
    End Property

    Public Property fldcolvalue() As String
      Get
        Return fldcolvalue_priv
      End Get
      Set(ByVal Value As String)
        If fldcolvalue_priv <> Value Then
          fldcolvalue_priv = Value
          Me.OnPropertyChanged("fldcolvalue")
        End If
      End Set
    End Property

    Public Property fldcolhidden() As Boolean
      Get
        Return fldcolhidden_priv
      End Get
      Set(ByVal Value As Boolean)
        If fldcolhidden_priv <> Value Then
          fldcolhidden_priv = Value
          Me.OnPropertyChanged("fldcolhidden")
        End If
      End Set
    End Property

    Public Property fldstandard() As Boolean
      Get
        Return fldstandard_priv
      End Get
      Set(ByVal Value As Boolean)
        If fldstandard_priv <> Value Then
          fldstandard_priv = Value
          Me.OnPropertyChanged("fldstandard")
        End If
      End Set
    End Property

    Public Property flddetails() As String
      Get
        Return flddetails_priv
      End Get
      Set(ByVal Value As String)
        If flddetails_priv <> Value Then
          flddetails_priv = Value
          Me.OnPropertyChanged("flddetails")
        End If
      End Set
    End Property

    Public Property fldverkauf() As Boolean
      Get
        Return fldverkauf_priv
      End Get
      Set(ByVal Value As Boolean)
        If fldverkauf_priv <> Value Then
          fldverkauf_priv = Value
          Me.OnPropertyChanged("fldverkauf")
        End If
      End Set
    End Property

    Public Property fldkartenfilter() As Boolean
      Get
        Return fldkartenfilter_priv
      End Get
      Set(ByVal Value As Boolean)
        If fldkartenfilter_priv <> Value Then
          fldkartenfilter_priv = Value
          Me.OnPropertyChanged("fldkartenfilter")
        End If
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Runs on the caller's thread, including inside DBtoStruct when a read brings in a different
    ''' value.
    ''' </summary>
    Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
    End Sub

  End Class

  Public Sub New()
    pvFieldsIntern.initi()
  End Sub
  Public Sub New(Trim_Strings As Boolean)
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Only the file name of the default path survives: a DataPath of d:\data gives
  ''' d:\data\kaarsqlfilter.mkd.
  ''' </summary>
  Public Sub New(DataPath As String)
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvFieldsIntern.initi()
  End Sub
  Public Sub New(DataPath As String, Trim_Strings As Boolean)
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub
  ''' <summary>
  ''' Each outer property forwards to the current pvFields object, so replacing Fields redirects all
  ''' of them.
  ''' </summary>
  Public Property fldfilterid() As Int32
    Get
      Return pvFields.fldfilterid
    End Get
    Set(ByVal Value As Int32)
      pvFields.fldfilterid = Value
    End Set
  End Property

  Public Property fldfiltername() As String
    Get
      Return pvFields.fldfiltername
    End Get
    Set(ByVal Value As String)
      pvFields.fldfiltername = Value
    End Set
  End Property

  Public Property fldcolname() As String
    Get
      Return pvFields.fldcolname
    End Get
    Set(ByVal Value As String)
      pvFields.fldcolname = Value
    End Set
  End Property

  Public Property fldcolsort() As String
    Get
      Return pvFields.fldcolsort
    End Get
    Set(ByVal Value As String)
      pvFields.fldcolsort = Value
    End Set
  End Property

  Public Property fldcoloperator() As String
    Get
      Return pvFields.fldcoloperator
    End Get
    Set(ByVal Value As String)
      pvFields.fldcoloperator = Value
    End Set
  End Property

  Public Property fldcollogicaloperator() As String
    Get
      Return pvFields.fldcollogicaloperator
    End Get
    Set(ByVal Value As String)
      pvFields.fldcollogicaloperator = Value
    End Set
  End Property

  Public Property fldcolvalue() As String
    Get
      Return pvFields.fldcolvalue
    End Get
    Set(ByVal Value As String)
      pvFields.fldcolvalue = Value
    End Set
  End Property

  Public Property fldcolhidden() As Boolean
    Get
      Return pvFields.fldcolhidden
    End Get
    Set(ByVal Value As Boolean)
      pvFields.fldcolhidden = Value
    End Set
  End Property

  Public Property fldstandard() As Boolean
    Get
      Return pvFields.fldstandard
    End Get
    Set(ByVal Value As Boolean)
      pvFields.fldstandard = Value
    End Set
  End Property

  Public Property flddetails() As String
    Get
      Return pvFields.flddetails
    End Get
    Set(ByVal Value As String)
      pvFields.flddetails = Value
    End Set
  End Property

  Public Property fldverkauf() As Boolean
    Get
      Return pvFields.fldverkauf
    End Get
    Set(ByVal Value As Boolean)
      pvFields.fldverkauf = Value
    End Set
  End Property

  Public Property fldkartenfilter() As Boolean
    Get
      Return pvFields.fldkartenfilter
    End Get
    Set(ByVal Value As Boolean)
      pvFields.fldkartenfilter = Value
    End Set
  End Property

  ''' <summary>
  ''' Copies the 1387 bytes at pPtr1 into pvFieldsIntern, then assigns each value through the
  ''' FieldsClass setters, so PropertyChanged fires only for fields that differ from the previous
  ''' record.
  ''' </summary>
  Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
    pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
    pvFields.fldfilterid = pvFieldsIntern.FilterId
    pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.FilterName.Trim, pvFieldsIntern.FilterName)
    pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.ColumnName.Trim, pvFieldsIntern.ColumnName)
    pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.ColumnSort.Trim, pvFieldsIntern.ColumnSort)
    pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.ColumnOperator.Trim, pvFieldsIntern.ColumnOperator)
    pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.ColumnLogicalOperator.Trim, pvFieldsIntern.ColumnLogicalOperator)
    pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.ColumnValue.Trim, pvFieldsIntern.ColumnValue)
    ' Each Boolean comes from one bit: StatusFlags 3 makes fldcolhidden and fldstandard both True,
    ' while 2 makes only fldstandard True.
    pvFields.fldcolhidden = CBool(pvFieldsIntern.StatusFlags And 1)
    pvFields.fldstandard = CBool(pvFieldsIntern.StatusFlags And 2)
    pvFields.flddetails = If(pvTrimStrings, pvFieldsIntern.Details.Trim, pvFieldsIntern.Details)
    pvFields.fldverkauf = CBool(pvFieldsIntern.OptionFlags And 1)
    pvFields.fldkartenfilter = CBool(pvFieldsIntern.OptionFlags And 2)
  End Sub

  ''' <summary>
  ''' Fills pvFieldsIntern from pvFields and marshals it into the caller's buffer, which must hold
  ''' at least 1387 bytes.
  ''' </summary>
  Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
    pvFieldsIntern.FilterId = pvFields.fldfilterid
    pvFieldsIntern.FilterName = pvFields.fldfiltername
    pvFieldsIntern.ColumnName = pvFields.fldcolname
    pvFieldsIntern.ColumnSort = pvFields.fldcolsort
    pvFieldsIntern.ColumnOperator = pvFields.fldcoloperator
    pvFieldsIntern.ColumnLogicalOperator = pvFields.fldcollogicaloperator
    pvFieldsIntern.ColumnValue = pvFields.fldcolvalue
    ' Reset before the OR steps so bits left from the previous record cannot carry over.
    pvFieldsIntern.StatusFlags = 0
    ' CInt(True) is -1 in VB, so the mask picks out one bit. With both flags True, -1 And 1 = 1
    ' and -1 And 2 = 2, giving StatusFlags = 3; False always gives 0.
    pvFieldsIntern.StatusFlags = CByte(CInt(pvFields.fldcolhidden) And 1) Or pvFieldsIntern.StatusFlags
    pvFieldsIntern.StatusFlags = CByte(CInt(pvFields.fldstandard) And 2) Or pvFieldsIntern.StatusFlags
    pvFieldsIntern.Details = pvFields.flddetails
    pvFieldsIntern.OptionFlags = 0
    pvFieldsIntern.OptionFlags = CByte(CInt(pvFields.fldverkauf) And 1) Or pvFieldsIntern.OptionFlags
    pvFieldsIntern.OptionFlags = CByte(CInt(pvFields.fldkartenfilter) And 2) Or pvFieldsIntern.OptionFlags

    System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
  End Sub

  Public Property DataPath() As String
    Get
      Return pvDataPath
    End Get
    Set(ByVal txt As String)
      pvDataPath = txt
    End Set
  End Property

  Public Property Owner() As String
    Get
      Return pvOwnerName
    End Get
    Set(ByVal txt As String)
      pvOwnerName = txt
    End Set
  End Property
  ''' <summary>
  ''' Read by btrSetDirectory and overwritten by a btrGetDirectory that returns status zero.
  ''' </summary>
  Public Property Directory() As String
    Get
      Return pvDirectory
    End Get
    Set(ByVal txt As String)
      pvDirectory = txt
    End Set
  End Property
  Public Property Keys() As KeysStruct
    Get
      Return pvKeys
    End Get
    Set(ByVal KeyField As KeysStruct)
      pvKeys = KeyField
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
  ''' After replacement, DBtoStruct and StructtoDB work on the new object, and handlers attached to
  ''' the old one no longer see reads.
  ''' </summary>
  Public Property Fields() As FieldsClass
    Get
      Return pvFields
    End Get
    Set(ByVal Field As FieldsClass)
      pvFields = Field
    End Set
  End Property

  Public Property Fields_ext() As FieldsClass()
    Get
      Return pvFieldsExtr
    End Get
    Set(ByVal Field() As FieldsClass)
      pvFieldsExtr = Field
    End Set
  End Property

  ''' <summary>
  ''' Reflects the AmountInserted that the last btrInsertExtended stored, whatever status that call
  ''' returned.
  ''' </summary>
  Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
    Get
      Return pvStatExt
    End Get
  End Property
  Public ReadOnly Property StatInformation() As Globals.StatInfo
    Get
      Return pvStatInfo
    End Get
  End Property

End Class
