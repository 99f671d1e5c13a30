' Maps one 80-byte fixed-length price record between managed properties and the unmanaged buffers
' that the record calls BTRCALL and BTRCALLID work on, and wraps those calls as btr methods.
' Writing methods such as btrInsert and btrUpdate first run StructtoDB, which packs the values of
' pvFields into FieldsClass_priv as signed packed-decimal digits and marshals that structure into
' a buffer. Reading methods run DBtoStruct when the call returns zero, turning the buffer back
' into pvFields, and many of them also run KBtoVar to copy the returned key into pvKeys. The
' position block pvPB is handed to the record calls from btrOpen onward and kept in the instance
' between calls, so one instance works on one opened file. The wrappers allocate their buffers
' with Marshal.AllocHGlobal, free the ones they own before returning, and return the status of the
' call as an Int16, with zero taken as success.
Imports System.Runtime.InteropServices
Imports System
Imports System.Globalization
Imports lybtrcom.Translate
Imports System.Text

Imports lybtrcom.Globals
Imports lybtrcom.Func

Partial Public Class ArticlePriceTable
  ''' <summary>
  ''' Position block passed by reference to the record calls, from btrOpen through btrClose; it
  ''' lives in the instance, so calls made on this object share it, and the directory calls pass
  ''' Nothing instead of it.
  ''' </summary>
  Private pvPB(127) As Byte
  ''' <summary>
  ''' Length of 255 used to allocate the key buffers and passed as the key-length argument of the
  ''' keyed calls; btrGetDirectory also uses it to size its text buffer.
  ''' </summary>
  Private pbKBL As Int16 = 255
  Private pvPtr As IntPtr
  Private pvStBld As New StringBuilder
  Private pvPtr2 As IntPtr
  Private pvGC As GCHandle


  ''' <summary>
  ''' Klasse to define the key definitions
  ''' </summary>
  Public Class KeysStruct

    ''' <summary>
    ''' Class to define the Keysegments [sgmxx] in Key : [idxxx]
    ''' </summary>
    Public Class PrimaryKeySegments

      ''' <summary>
      ''' Keysegment : [idx00] [sgm00]  -  Length of segment in the record is 3, data type Integer Position in the Record : 1 
      ''' </summary>
      Public Property sgm00_arprnr As Decimal = 0
      ''' <summary>
      ''' Keysegment : [idx00] [sgm01]  -  Length of segment in the record is 3, data type Integer Position in the Record : 4 
      ''' </summary>
      Public Property sgm01_arprpreisebene As Decimal = 0
      ''' <summary>
      ''' Keysegment : [idx00] [sgm02]  -  Length of segment in the record is 3, data type Integer Position in the Record : 7 
      ''' </summary>
      Public Property sgm02_arprfilnr As Decimal = 0

    End Class

    ''' <summary>
    ''' The class 'PrimaryKeySegments' is referenced in Key idx00_key0 [3 Segments]
    ''' </summary>
    Public Property idx00_key0 As New PrimaryKeySegments

  End Class
  ''' <summary>
  ''' Key segments written by KBtoVar after successful keyed calls on key 0; the Keys property
  ''' returns and can replace this object.
  ''' </summary>
  Private pvKeys As New KeysStruct

#Region "FieldsWithKeysinside"
  ''' <summary>
  ''' Pack 1 and the Ansi charset keep the members byte-adjacent and marshal each filler Char as one
  ''' byte, so they add up to the 80 bytes named by Size: three 3-byte key fields, nullable bytes at
  ''' offsets 9, 14, 19, 23 and 28 in front of the 4, 4, 3 and 4 byte value fields, and 51 filler
  ''' bytes from offset 29. The numbers in the z_ names match those offsets. Numeric arrays hold
  ''' packed decimal digits, two per byte, with the sign in the low half of the last byte:
  ''' StructtoDB writes &amp;HC for zero or positive and &amp;HD for negative.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Pack:=1, Charset:=CharSet.Ansi, Size:=80)> _
  Friend Structure FieldsClass_priv
    ''' <summary>
    ''' Bgm01_int16 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend _articleNumberBytes() As Byte
    ''' <summary>
    ''' Bgm02_int16 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend _priceLevelBytes() As Byte
    ''' <summary>
    ''' Bgm03_int16 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend _branchNumberBytes() As Byte
    ''' <summary>
    '''  - nullable-Indicator 
    ''' </summary>
    Friend z_009_arprpreis_nullable As Byte                'Nullable - Indikator 
    ''' <summary>
    ''' Bgm06_decimal_2 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend _priceBytes() As Byte
    ''' <summary>
    '''  - nullable-Indicator 
    ''' </summary>
    Friend z_014_arprpreisbetrag_nullable As Byte                'Nullable - Indikator 
    ''' <summary>
    ''' Bgm07_decimal_2 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend _priceAmountBytes() As Byte
    ''' <summary>
    '''  - nullable-Indicator 
    ''' </summary>
    Friend z_019_arprpreisprozent_nullable As Byte                'Nullable - Indikator 
    ''' <summary>
    ''' Bgm08_decimal_2 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend _pricePercentBytes() As Byte
    ''' <summary>
    '''  - nullable-Indicator 
    ''' </summary>
    Friend z_023_arprpreisneu_nullable As Byte                'Nullable - Indikator 
    ''' <summary>
    ''' Bgm09_decimal_2 - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend _newPriceBytes() As Byte
    ''' <summary>
    '''  - nullable-Indicator 
    ''' </summary>
    Friend z_028_filler_nullable As Byte                'Nullable - Indikator 
    ''' <summary>
    ''' Bgm10_asci_str - value 
    ''' </summary>
    <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=51)> Friend _fillerChars() As Char


    ''' <summary>
    ''' Gives the seven numeric arrays their marshalled lengths; ReDim n keeps n + 1 elements, so
    ''' ReDim 2 makes 3 bytes and ReDim 3 makes 4. StructtoDB writes into these arrays by index,
    ''' which would fail on the Nothing arrays of a fresh structure, so the constructors call this.
    ''' The filler array is left alone because StructtoDB assigns a new array to it.
    ''' </summary>
    Friend Sub initi()
      ReDim _articleNumberBytes(2)
      ReDim _priceLevelBytes(2)
      ReDim _branchNumberBytes(2)
      ReDim _priceBytes(3)
      ReDim _priceAmountBytes(3)
      ReDim _pricePercentBytes(2)
      ReDim _newPriceBytes(3)
    End Sub
  End Structure
#End Region

#Region "CBFields"
  ''' <summary>
  ''' Managed copy of one record with the decoded decimals and the filler string; DBtoStruct writes
  ''' it after a read and StructtoDB reads it before a write. The setters store the value and raise
  ''' PropertyChanged only when it differs from the stored one, so a read that brings back unchanged
  ''' values raises no events for them.
  ''' </summary>
  Public Class FieldsClass
    Implements ComponentModel.INotifyPropertyChanged
    Dim fldarprnr_priv As Decimal = 0

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property fldarprnr As Decimal
      Get
        fldarprnr = fldarprnr_priv
      End Get
      Set(ByVal value As Decimal)
        ' Comparing before storing keeps listeners from hearing about writes that change nothing,
        ' which matters because DBtoStruct assigns these properties on each successful read.
        If (Not fldarprnr_priv = value) Then
          fldarprnr_priv = value
          OnPropertyChanged("fldarprnr")
        End If
      End Set
    End Property

    Dim fldarprpreisebene_priv As Decimal = 0

    Public Property fldarprpreisebene As Decimal
      Get
        fldarprpreisebene = fldarprpreisebene_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprpreisebene_priv = value) Then
          fldarprpreisebene_priv = value
          OnPropertyChanged("fldarprpreisebene")
        End If
      End Set
    End Property

    Dim fldarprfilnr_priv As Decimal = 0

    Public Property fldarprfilnr As Decimal
      Get
        fldarprfilnr = fldarprfilnr_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprfilnr_priv = value) Then
          fldarprfilnr_priv = value
          OnPropertyChanged("fldarprfilnr")
        End If
      End Set
    End Property

    Dim fldarprpreis_priv As Decimal = 0

    Public Property fldarprpreis As Decimal
      Get
        fldarprpreis = fldarprpreis_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprpreis_priv = value) Then
          fldarprpreis_priv = value
          OnPropertyChanged("fldarprpreis")
        End If
      End Set
    End Property

    Dim fldarprpreisbetrag_priv As Decimal = 0

    Public Property fldarprpreisbetrag As Decimal
      Get
        fldarprpreisbetrag = fldarprpreisbetrag_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprpreisbetrag_priv = value) Then
          fldarprpreisbetrag_priv = value
          OnPropertyChanged("fldarprpreisbetrag")
        End If
      End Set
    End Property

    Dim fldarprpreisprozent_priv As Decimal = 0

    Public Property fldarprpreisprozent As Decimal
      Get
        fldarprpreisprozent = fldarprpreisprozent_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprpreisprozent_priv = value) Then
          fldarprpreisprozent_priv = value
          OnPropertyChanged("fldarprpreisprozent")
        End If
      End Set
    End Property

    Dim fldarprpreisneu_priv As Decimal = 0

    Public Property fldarprpreisneu As Decimal
      Get
        fldarprpreisneu = fldarprpreisneu_priv
      End Get
      Set(ByVal value As Decimal)
        If (Not fldarprpreisneu_priv = value) Then
          fldarprpreisneu_priv = value
          OnPropertyChanged("fldarprpreisneu")
        End If
      End Set
    End Property

    Dim fldfiller_priv As String = String.Empty

    Public Property fldfiller As String
      Get
        fldfiller = fldfiller_priv
      End Get
      Set(ByVal value As String)
        ' The VB string = operator treats Nothing and an empty string as equal, so assigning
        ' Nothing while the filler is empty stores nothing and raises no event.
        If (Not fldfiller_priv = value) Then
          fldfiller_priv = value
          OnPropertyChanged("fldfiller")
        End If
      End Set
    End Property


    ''' <summary>
    ''' Raises PropertyChanged with the name handed in; the setters pass their own property names,
    ''' which is what bound listeners match against.
    ''' </summary>
    Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)

      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))

    End Sub

  End Class
#End Region

  ''' <summary>
  ''' Current record as callers see it; the outer fld properties forward to this object, so
  ''' replacing it through Fields also redirects them and the conversions.
  ''' </summary>
  Private pvFields As New FieldsClass
  ''' <summary>
  ''' Records for btrInsertExtended, whose buffer size is taken from this array's Length; it stays
  ''' Nothing until Fields_ext is assigned.
  ''' </summary>
  Private pvFieldsExtr() As FieldsClass
  ''' <summary>
  ''' Byte-level image shared by DBtoStruct and StructtoDB; it persists between calls, and each
  ''' successful read overwrites it, arrays included, through PtrToStructure.
  ''' </summary>
  Private pvFieldsIntern As FieldsClass_priv

#Region "DataRegion"
  Private pvaBt(50) As Byte
  Private pva16(0) As UInt16
  Private pva32(0) As UInt32
  Private pva64(0) As UInt64
  Private pvaSng(0) As Single
  Private pvaDbl(0) As Double
  ''' <summary>
  ''' Full path of the data file sent by btrOpen; the DataPath constructors keep only the file name
  ''' part of this default and place it under the directory they are given.
  ''' </summary>
  Private pvDataPath As String = "k:\testkassedemo\psql\kaarprsql.mkd"
  ''' <summary>
  ''' Directory text sent by btrSetDirectory and written by a successful btrGetDirectory.
  ''' </summary>
  Private pvDirectory As String = String.Empty
  ''' <summary>
  ''' Owner name for btrOpen; when it is empty or only whitespace no owner buffer is passed.
  ''' </summary>
  Private pvOwnerName As String = String.Empty
  ''' <summary>
  ''' When True, DBtoStruct trims the filler text it reads; the constructors taking Trim_Strings set
  ''' it, the others leave it False.
  ''' </summary>
  Private pvTrimStrings As Boolean = False

#End Region

#Region "Extended Data defs"
  ''' <summary>
  ''' Written by btrInsertExtended with the count read back from its buffer.
  ''' </summary>
  Private pvStatExt As StatExtended
#End Region

#Region "Stat Info data"
  ''' <summary>
  ''' Written by btrGetStat, field by field, when the status call succeeds.
  ''' </summary>
  Private pvStatInfo As StatInfo
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Keeps the built-in data path and untrimmed strings; the structure arrays are still sized
  ''' through initi.
  ''' </summary>
  Sub New()
    pvFieldsIntern.initi()
  End Sub

  Sub New(ByVal Trim_Strings As Boolean)
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub

  ''' <summary>
  ''' Path.Combine joins the given directory with the file name of the default path, so only the
  ''' folder changes; if DataPath were an absolute file path Combine would still append the file
  ''' name to it.
  ''' </summary>
  Sub New(ByVal DataPath As String)
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvFieldsIntern.initi()
  End Sub

  Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
    pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
    pvTrimStrings = Trim_Strings
    pvFieldsIntern.initi()
  End Sub

#End Region

#Region "Getters_And_Setters"
  ''' <summary>
  ''' The record properties forward to pvFields, so change notifications come from the FieldsClass
  ''' object, not from this class.
  ''' </summary>
  Public Property fldarprnr As Decimal
    Get
      fldarprnr = pvFields.fldarprnr
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprnr = value
    End Set
  End Property

  Public Property fldarprpreisebene As Decimal
    Get
      fldarprpreisebene = pvFields.fldarprpreisebene
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprpreisebene = value
    End Set
  End Property

  Public Property fldarprfilnr As Decimal
    Get
      fldarprfilnr = pvFields.fldarprfilnr
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprfilnr = value
    End Set
  End Property

  Public Property fldarprpreis As Decimal
    Get
      fldarprpreis = pvFields.fldarprpreis
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprpreis = value
    End Set
  End Property

  Public Property fldarprpreisbetrag As Decimal
    Get
      fldarprpreisbetrag = pvFields.fldarprpreisbetrag
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprpreisbetrag = value
    End Set
  End Property

  Public Property fldarprpreisprozent As Decimal
    Get
      fldarprpreisprozent = pvFields.fldarprpreisprozent
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprpreisprozent = value
    End Set
  End Property

  Public Property fldarprpreisneu As Decimal
    Get
      fldarprpreisneu = pvFields.fldarprpreisneu
    End Get
    Set(ByVal value As Decimal)
      pvFields.fldarprpreisneu = value
    End Set
  End Property

  Public Property fldfiller As String
    Get
      fldfiller = pvFields.fldfiller
    End Get
    Set(ByVal value As String)
      pvFields.fldfiller = value
    End Set
  End Property


  ''' <summary>
  ''' Only btrOpen reads this value, so setting it takes effect on the next open of this instance.
  ''' </summary>
  Public Property DataPath As String
    Get
      DataPath = pvDataPath
    End Get
    Set(ByVal value As String)
      pvDataPath = value
    End Set
  End Property

  Public Property Owner As String
    Get
      Owner = pvOwnerName
    End Get
    Set(ByVal value As String)
      pvOwnerName = value
    End Set
  End Property

  Public Property Directory As String
    Get
      Directory = pvDirectory
    End Get
    Set(ByVal value As String)
      pvDirectory = value
    End Set
  End Property

  ''' <summary>
  ''' Holds the key segment values that KBtoVar writes; assigning a new object here makes later
  ''' KBtoVar calls write into that object.
  ''' </summary>
  Public Property Keys() As KeysStruct
    Get
      Keys = pvKeys
    End Get
    Set(ByVal value As KeysStruct)
      pvKeys = value
    End Set
  End Property

  Public Property TrimStrings As Boolean
    Get
      TrimStrings = pvTrimStrings
    End Get
    Set(ByVal value As Boolean)
      pvTrimStrings = value
    End Set
  End Property

  ''' <summary>
  ''' Replacing the object moves the outer fld properties, DBtoStruct and StructtoDB onto the new
  ''' instance; handlers attached to the old instance get no further events from reads.
  ''' </summary>
  Public Property Fields() As FieldsClass
    Get
      Fields = pvFields
    End Get
    Set(ByVal value As FieldsClass)
      pvFields = value
    End Set
  End Property

  ''' <summary>
  ''' The array reference is stored as given, so later changes by the caller to its elements are
  ''' seen by btrInsertExtended.
  ''' </summary>
  Public Property Fields_ext() As FieldsClass()
    Get
      Fields_ext = pvFieldsExtr
    End Get
    Set(ByVal value As FieldsClass())
      pvFieldsExtr = value
    End Set
  End Property

  Public ReadOnly Property ExtendedStatInfo() As StatExtended
    Get
      ExtendedStatInfo = pvStatExt
    End Get
  End Property

  Public ReadOnly Property StatInformation() As StatInfo
    Get
      StatInformation = pvStatInfo
    End Get
  End Property


#End Region

#Region "Conversion"
  ''' <summary>
  ''' Decodes the key buffer returned by a keyed call into pvKeys.idx00_key0, and only for key
  ''' number 0; other key numbers leave pvKeys unchanged. The three segments sit as 3-byte packed
  ''' numbers at offsets 0, 3 and 6, matching the record positions 1, 4 and 7 in the segment
  ''' comments, and each is read from its last byte backwards: the high half of the last byte is the
  ''' units digit, then each earlier byte adds its low and then its high digit at the front. A low
  ''' half of 13 in the last byte negates the value.
  ''' </summary>
  Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
    If pKey = 0 Then
      Dim i As Int32
      Dim uB As Byte
      Dim sBld As New StringBuilder(3)
      Dim tmpInt As Int32

      ' Example for the segment at offsets 3 to 5 holding 01 23 4C: offset 5 gives 4, offset 4
      ' gives 3 then 2, offset 3 gives 1 then 0, so the text is 01234 and the value 1234; the C in
      ' the sign half leaves it positive.
      tmpInt = Cmmn_ReadByte(pPtr4, 5) And &HF0
      ' /= on an Int32 divides as Double and converts back; the masked value is a multiple of 16,
      ' so the result is the exact high digit from 0 to 15.
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
      ' With i from 2 to 3, 6 - i addresses offsets 4 and 3, the two bytes before the sign byte,
      ' so three bytes yield five digits.
      For i = 2 To 3
        uB = Marshal.ReadByte(pPtr4, 6 - i)
        tmpInt = uB And &HF
        sBld.Insert(0, tmpInt)
        tmpInt = uB And &HF0
        tmpInt /= &H10
        sBld.Insert(0, tmpInt)
      Next
      pvKeys.idx00_key0.sgm01_arprpreisebene = Decimal.Parse(sBld.ToString)
      ' The sign half is read again because Decimal.Parse only saw the digit text; negation is
      ' applied to the parsed value afterwards, and any sign half other than 13 leaves it
      ' positive.
      tmpInt = Cmmn_ReadByte(pPtr4, 5) And &HF    'Do NOT remove this line
      If tmpInt = 13 Then
        pvKeys.idx00_key0.sgm01_arprpreisebene = Decimal.Negate(pvKeys.idx00_key0.sgm01_arprpreisebene)
      End If

      sBld = New StringBuilder(3)
      ' Same decoding for the segment at offsets 6 to 8, stored in sgm02.
      tmpInt = Cmmn_ReadByte(pPtr4, 8) And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
      For i = 2 To 3
        uB = Marshal.ReadByte(pPtr4, 9 - i)
        tmpInt = uB And &HF
        sBld.Insert(0, tmpInt)
        tmpInt = uB And &HF0
        tmpInt /= &H10
        sBld.Insert(0, tmpInt)
      Next
      pvKeys.idx00_key0.sgm02_arprfilnr = Decimal.Parse(sBld.ToString)
      tmpInt = Cmmn_ReadByte(pPtr4, 8) And &HF    'Do NOT remove this line
      If tmpInt = 13 Then
        pvKeys.idx00_key0.sgm02_arprfilnr = Decimal.Negate(pvKeys.idx00_key0.sgm02_arprfilnr)
      End If

      sBld = New StringBuilder(3)
      ' The segment at offsets 0 to 2 is decoded last and goes into sgm00; the order of the three
      ' blocks does not matter since they write different properties.
      tmpInt = Cmmn_ReadByte(pPtr4, 2) And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
      For i = 2 To 3
        uB = Marshal.ReadByte(pPtr4, 3 - i)
        tmpInt = uB And &HF
        sBld.Insert(0, tmpInt)
        tmpInt = uB And &HF0
        tmpInt /= &H10
        sBld.Insert(0, tmpInt)
      Next
      pvKeys.idx00_key0.sgm00_arprnr = Decimal.Parse(sBld.ToString)
      tmpInt = Cmmn_ReadByte(pPtr4, 2) And &HF    'Do NOT remove this line
      If tmpInt = 13 Then
        pvKeys.idx00_key0.sgm00_arprnr = Decimal.Negate(pvKeys.idx00_key0.sgm00_arprnr)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Copies the 80-byte record from unmanaged memory into pvFieldsIntern and converts each packed
  ''' field into the matching property of pvFields, which raises PropertyChanged for values that
  ''' change. The callers run it only after the call returned zero, since the buffer holds no record
  ''' otherwise. The three key fields come out as integers, the four value fields with two decimals
  ''' each, and the filler as text.
  ''' </summary>
  Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
    Dim uB As Byte
    Dim tmpInt As Int32
    Dim sBld As StringBuilder
    Dim i As Int32

    ' PtrToStructure builds new arrays for the ByValArray members with the lengths given by
    ' SizeConst, so the indexes below match the marshalled layout.
    pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

    sBld = New StringBuilder(3)

    ' Three-byte integer fields give five digits and no separator is added, so the text is parsed
    ' as a whole number; leading zeros such as 00042 parse to 42.
    tmpInt = pvFieldsIntern._articleNumberBytes(2) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 3
      uB = pvFieldsIntern._articleNumberBytes(3 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprnr = Decimal.Parse(sBld.ToString)
    tmpInt = pvFieldsIntern._articleNumberBytes(2) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprnr = Decimal.Negate(pvFields.fldarprnr)
    End If

    sBld = New StringBuilder(3)

    tmpInt = pvFieldsIntern._priceLevelBytes(2) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 3
      uB = pvFieldsIntern._priceLevelBytes(3 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprpreisebene = Decimal.Parse(sBld.ToString)
    tmpInt = pvFieldsIntern._priceLevelBytes(2) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprpreisebene = Decimal.Negate(pvFields.fldarprpreisebene)
    End If

    sBld = New StringBuilder(3)

    tmpInt = pvFieldsIntern._branchNumberBytes(2) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 3
      uB = pvFieldsIntern._branchNumberBytes(3 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprfilnr = Decimal.Parse(sBld.ToString)
    tmpInt = pvFieldsIntern._branchNumberBytes(2) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprfilnr = Decimal.Negate(pvFields.fldarprfilnr)
    End If

    sBld = New StringBuilder(4)

    ' Four-byte fields give seven digits; inserting the current culture's decimal separator at
    ' index 5 leaves two fraction digits. Example: bytes 00 12 34 5C give 0012345, then 00123.45
    ' and a value of 123.45. Decimal.Parse also reads with the current culture, so the inserted
    ' separator and the parser agree.
    tmpInt = pvFieldsIntern._priceBytes(3) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    ' With i from 2 to 4, 4 - i reads offsets 2, 1 and 0 in front of the sign byte at offset 3.
    For i = 2 To 4
      uB = pvFieldsIntern._priceBytes(4 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprpreis = Decimal.Parse(sBld.Insert(5, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    tmpInt = pvFieldsIntern._priceBytes(3) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprpreis = Decimal.Negate(pvFields.fldarprpreis)
    End If

    sBld = New StringBuilder(4)

    ' Same four-byte layout and two-decimal scale as the price field above, read into
    ' fldarprpreisbetrag.
    tmpInt = pvFieldsIntern._priceAmountBytes(3) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 4
      uB = pvFieldsIntern._priceAmountBytes(4 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprpreisbetrag = Decimal.Parse(sBld.Insert(5, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    tmpInt = pvFieldsIntern._priceAmountBytes(3) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprpreisbetrag = Decimal.Negate(pvFields.fldarprpreisbetrag)
    End If

    sBld = New StringBuilder(3)

    ' The 3-byte percentage gives five digits and the separator goes in at index 3, keeping three
    ' integer and two fraction digits: bytes 12 34 5C read as 123.45.
    tmpInt = pvFieldsIntern._pricePercentBytes(2) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 3
      uB = pvFieldsIntern._pricePercentBytes(3 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprpreisprozent = Decimal.Parse(sBld.Insert(3, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    tmpInt = pvFieldsIntern._pricePercentBytes(2) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprpreisprozent = Decimal.Negate(pvFields.fldarprpreisprozent)
    End If

    sBld = New StringBuilder(4)

    ' Same four-byte layout and two-decimal scale as the price field, read into fldarprpreisneu.
    tmpInt = pvFieldsIntern._newPriceBytes(3) And &HF0
    tmpInt /= &H10
    sBld.Insert(0, tmpInt)
    For i = 2 To 4
      uB = pvFieldsIntern._newPriceBytes(4 - i)
      tmpInt = uB And &HF
      sBld.Insert(0, tmpInt)
      tmpInt = uB And &HF0
      tmpInt /= &H10
      sBld.Insert(0, tmpInt)
    Next
    pvFields.fldarprpreisneu = Decimal.Parse(sBld.Insert(5, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
    tmpInt = pvFieldsIntern._newPriceBytes(3) And &HF    'Do NOT remove this line
    If tmpInt = 13 Then
      pvFields.fldarprpreisneu = Decimal.Negate(pvFields.fldarprpreisneu)
    End If

    ' The filler string is built from all 51 marshalled characters; without TrimStrings it keeps
    ' that full length with whatever padding the record holds.
    If pvTrimStrings Then
      pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim
    Else
      pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
    End If
  End Sub

  ''' <summary>
  ''' Reverses DBtoStruct: each decimal of pvFields is formatted to text, stripped to its digits,
  ''' and packed from the right into the byte arrays of pvFieldsIntern with the sign in the last
  ''' byte; then the nullable bytes are set to zero, the filler is padded, and the structure is
  ''' marshalled to pPtr2. The callers allocate the 80 bytes the layout needs before calling it.
  ''' </summary>
  Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
    Dim sU As Int32
    Dim uB As Byte
    Dim tmpInt As Int32
    Dim sVal As String
    Dim i As Int32
    Dim tmpsgn As Byte

    ' F0 formats without decimals, so any fraction on these whole-number fields is rounded off
    ' before packing; the sign is taken from the text before the minus is stripped with the other
    ' non-digits.
    sVal = pvFields.fldarprnr.ToString("F0")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    ' Walking from the end keeps the indexes still to be checked valid while Remove shortens the
    ' string; this drops the minus sign and any decimal separator.
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    ' Example for 12345 in a 3-byte field: the last digit 5 goes with sign C into byte 2 as &H5C,
    ' the loop then packs 4 and 3 into byte 1 as &H34 and 2 and 1 into byte 0 as &H12; i ends at
    ' -1, so no single digit is left over.
    sU = 1
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._articleNumberBytes(2) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    ' Digit pairs are taken while at least two digits remain (i > 0) and a byte is free; with more
    ' digits than the field holds, sU drops below zero first and the leading digits are not
    ' written, so 1234567 in three bytes is stored as 34 56 7C and reads back as 34567.
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._articleNumberBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    ' An odd digit left at index 0 goes alone into the low half of the next byte, so 1234 becomes
    ' 01 23 4C.
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._articleNumberBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    ' Leading bytes not reached are zeroed, because the arrays still hold the values of the
    ' previous read or write.
    For sU = sU To 0 Step -1
      pvFieldsIntern._articleNumberBytes(sU) = 0
    Next

    sVal = pvFields.fldarprpreisebene.ToString("F0")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    sU = 1
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._priceLevelBytes(2) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._priceLevelBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._priceLevelBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._priceLevelBytes(sU) = 0
    Next

    sVal = pvFields.fldarprfilnr.ToString("F0")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    sU = 1
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._branchNumberBytes(2) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._branchNumberBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._branchNumberBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._branchNumberBytes(sU) = 0
    Next

    ' Each value field's nullable byte is written as zero before its value is packed.
    pvFieldsIntern.z_009_arprpreis_nullable = 0
    ' F2 keeps two decimals, so removing the separator scales the value by 100: 123.45 becomes the
    ' digits 12345; sU starts at 2 because the 4-byte field has three bytes in front of its sign
    ' byte, giving room for seven digits.
    sVal = pvFields.fldarprpreis.ToString("F2")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    sU = 2
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._priceBytes(3) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._priceBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._priceBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._priceBytes(sU) = 0
    Next

    pvFieldsIntern.z_014_arprpreisbetrag_nullable = 0
    sVal = pvFields.fldarprpreisbetrag.ToString("F2")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    sU = 2
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._priceAmountBytes(3) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._priceAmountBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._priceAmountBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._priceAmountBytes(sU) = 0
    Next

    pvFieldsIntern.z_019_arprpreisprozent_nullable = 0
    ' F2 applies here as well, so the two decimals count toward the five digits the 3-byte field
    ' holds.
    sVal = pvFields.fldarprpreisprozent.ToString("F2")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    ' sU starts at 1 for the three bytes; 1234.5 formats as 1234.50, packs as 23 45 0C and reads
    ' back as 234.50, so values from 1000 upward lose their leading digits.
    sU = 1
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._pricePercentBytes(2) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._pricePercentBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._pricePercentBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._pricePercentBytes(sU) = 0
    Next

    pvFieldsIntern.z_023_arprpreisneu_nullable = 0
    sVal = pvFields.fldarprpreisneu.ToString("F2")
    If sVal(0) = "-" Then
      tmpsgn = &HD
    Else
      tmpsgn = &HC
    End If
    For i = sVal.Length - 1 To 0 Step -1    'Remove all other characters like . or ,
      If Not Cmmn_IsDigit(sVal(i)) Then
        sVal = sVal.Remove(i, 1)
      End If
    Next
    sU = 2
    tmpInt = Cmmn_ChrToInt(sVal(sVal.Length - 1))
    pvFieldsIntern._newPriceBytes(3) = tmpsgn + (tmpInt * &H10)
    i = sVal.Length - 2
    While i > 0 And sU >= 0
      uB = Cmmn_ChrToInt(sVal(i))
      tmpInt = Cmmn_ChrToInt(sVal(i - 1))
      pvFieldsIntern._newPriceBytes(sU) = uB + (tmpInt * &H10)
      sU -= 1
      i -= 2
    End While
    If i >= 0 And sU >= 0 Then
      pvFieldsIntern._newPriceBytes(sU) = Cmmn_ChrToInt(sVal(i))
      sU -= 1
    End If
    For sU = sU To 0 Step -1
      pvFieldsIntern._newPriceBytes(sU) = 0
    Next

    pvFieldsIntern.z_028_filler_nullable = 0
    ' PadRight brings the filler to at least 51 characters so the ByValArray has its full length;
    ' a longer filler is not shortened here.
    pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(51).ToCharArray

    ' The finished image is copied into the caller's buffer in the 80-byte layout described by
    ' FieldsClass_priv.
    Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
  End Sub

#End Region

#Region "GeneratedFunctions"

  ''' <summary>
  ''' Builds a zero-terminated path and an optional owner name in unmanaged memory with
  ''' Encoding.Default, then calls operation 0 with the owner buffer as the data buffer and Mode in
  ''' the key-number slot. Both buffers are freed before the status is returned, and pvPB keeps
  ''' whatever the call leaves in it for the later calls of this instance.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16

    Dim pchP As IntPtr
    Dim pchO As IntPtr
    Dim pchPLen As Int16
    Dim pchOLen As Int16
    Dim fnc As Int16
    Dim sPath As String

    ' A space is appended and then overwritten by the terminator at pchPLen - 2. Example: a
    ' 10-byte path becomes 11 bytes with the space, pchPLen is 12, bytes 0 to 10 are copied, byte
    ' 10 receives the zero and byte 11 is left unwritten.
    sPath = pvDataPath & Cmmn_GetChar(32)
    pchPLen = Encoding.Default.GetByteCount(sPath) + 1
    pchP = Marshal.AllocHGlobal(pchPLen)
    If pvOwnerName.Trim.Length = 0 Then
      pchOLen = 0
      pchO = IntPtr.Zero
    Else
      ' The owner length counts characters, the copy takes that many bytes from the encoded name,
      ' and the terminator goes right after them.
      pchOLen = pvOwnerName.Length + 1
      pchO = Marshal.AllocHGlobal(pchOLen)
      Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pchO, pchOLen - 1)
      Cmmn_WriteByte(pchO, pchOLen - 1, CByte(0))
    End If
    Marshal.Copy(Encoding.Default.GetBytes(sPath), 0, pchP, pchPLen - 1)
    Cmmn_WriteByte(pchP, pchPLen - 2, CByte(0))
    fnc = BTRCALLID(0, pvPB, pchO, pchOLen, pchP, 255, CShort(Mode), ClientId)
    ' pchOLen is zero exactly when no owner buffer was allocated, so the free is skipped for
    ' IntPtr.Zero.
    If pchOLen > 0 Then
      Marshal.FreeHGlobal(pchO)
    End If
    Marshal.FreeHGlobal(pchP)
    btrOpen = fnc

  End Function


  ''' <summary>
  ''' Same steps as the overload above, calling BTRCALL without a client id.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16

    Dim pchP As IntPtr
    Dim pchO As IntPtr
    Dim pchPLen As Int16
    Dim pchOLen As Int16
    Dim fnc As Int16
    Dim sPath As String

    sPath = pvDataPath & Cmmn_GetChar(32)
    pchPLen = Encoding.Default.GetByteCount(sPath) + 1
    pchP = Marshal.AllocHGlobal(pchPLen)
    If pvOwnerName.Trim.Length = 0 Then
      pchOLen = 0
      pchO = IntPtr.Zero
    Else
      pchOLen = pvOwnerName.Length + 1
      pchO = Marshal.AllocHGlobal(pchOLen)
      Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pchO, pchOLen - 1)
      Cmmn_WriteByte(pchO, pchOLen - 1, CByte(0))
    End If
    Marshal.Copy(Encoding.Default.GetBytes(sPath), 0, pchP, pchPLen - 1)
    Cmmn_WriteByte(pchP, pchPLen - 2, CByte(0))
    fnc = BTRCALL(0, pvPB, pchO, pchOLen, pchP, 255, CShort(Mode))
    If pchOLen > 0 Then
      Marshal.FreeHGlobal(pchO)
    End If
    Marshal.FreeHGlobal(pchP)
    btrOpen = fnc

  End Function


  ''' <summary>
  ''' Operation 1 with no data or key buffer; only the position block tells the call which file is
  ''' meant.
  ''' </summary>
  Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16

    btrClose = BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

  End Function


  Public Overridable Function btrClose() As Int16

    btrClose = BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

  End Function


  ''' <summary>
  ''' Packs pvFields into a new 80-byte buffer with StructtoDB and calls operation 2. On success
  ''' with a real key number, the key buffer returned by the call is decoded into pvKeys; with
  ''' KeyName.NoCurrencyChange (-1) the decode is skipped and pvKeys keeps its values. pvFields
  ''' itself is not changed by an insert.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    StructtoDB(pchB)
    fnc = BTRCALLID(2, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId)
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrInsert = fnc

  End Function


  ''' <summary>
  ''' Same as the overload above through BTRCALL; the key buffer is only read after the call, so
  ''' nothing is written into it beforehand.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    StructtoDB(pchB)
    fnc = BTRCALL(2, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr))
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrInsert = fnc

  End Function


  ''' <summary>
  ''' Same flow as btrInsert with operation 3; the whole record is rebuilt from pvFields, so a field
  ''' not set since the last read goes back with the value that read produced.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    StructtoDB(pchB)
    fnc = BTRCALLID(3, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId)
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrUpdate = fnc

  End Function


  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    StructtoDB(pchB)
    fnc = BTRCALL(3, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr))
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrUpdate = fnc

  End Function


  ''' <summary>
  ''' Operation 4 with no record or key buffer; which record it acts on is left to the position
  ''' block.
  ''' </summary>
  Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16

    btrDelete = BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

  End Function


  Public Overridable Function btrDelete() As Int16

    btrDelete = BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

  End Function


  ''' <summary>
  ''' The overloads without a lock pass NoRecordLock, which adds zero to the operation code.
  ''' </summary>
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function

  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16

    btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

  End Function

  ''' <summary>
  ''' The lock bias is added to base operation 5, so Single_Wait_Record_Lock sends 105 and
  ''' Multiple_No_Wait_Record_Lock sends 405. VartoKB is given the fresh key buffer and key number
  ''' before the call; on success the record goes through DBtoStruct and the returned key through
  ''' KBtoVar, while on failure pvFields and pvKeys keep their earlier values.
  ''' </summary>
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 5), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetEqual = fnc

  End Function

  ''' <summary>
  ''' Same as the overload above through BTRCALL; both free the key buffer and the record buffer
  ''' whether or not the call succeeded.
  ''' </summary>
  Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 5), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetEqual = fnc

  End Function


  ''' <summary>
  ''' Base operation 6 plus the lock bias; the key buffer is allocated anew and passed through
  ''' VartoKB before each call, so nothing of an earlier call's key buffer carries over into this
  ''' one.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetNext = fnc

  End Function


  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetNext = fnc

  End Function


  ''' <summary>
  ''' Lock-free forms of btrGetNext with a private key buffer.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16

    btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' When KeyBuffer is IntPtr.Zero, a key buffer of pbKBL bytes is allocated, set up with VartoKB
  ''' and handed back through the ByRef parameter; later calls with that pointer pass it on as it
  ''' is, so the key the previous call left there is reused. This method does not free it, and it
  ''' does not run KBtoVar, so pvKeys is not updated here.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CInt(Key_nr))
      fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr), ClientId))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    Else
      ' A buffer passed in skips VartoKB and is sent with the length pbKBL, so it needs at least
      ' 255 bytes.
      fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr), ClientId))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetNext = fnc

  End Function


  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CInt(Key_nr))
      fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr)))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    Else
      fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr)))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetNext = fnc

  End Function


  ''' <summary>
  ''' Lock-free forms of the KeyBuffer overloads; the key buffer still belongs to the caller after
  ''' the call.
  ''' </summary>
  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16

    btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16

    btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 7 plus the lock bias, otherwise the same steps as btrGetNext with a private key
  ''' buffer.
  ''' </summary>
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetPrevious = fnc

  End Function

  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetPrevious = fnc

  End Function


  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16

    btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Same handling of a caller-held KeyBuffer as btrGetNext, with base operation 7; pvKeys is not
  ''' updated.
  ''' </summary>
  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CInt(Key_nr))
      fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr), ClientId))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    Else
      fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr), ClientId))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetPrevious = fnc

  End Function


  Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    If KeyBuffer.Equals(IntPtr.Zero) Then
      KeyBuffer = Marshal.AllocHGlobal(pbKBL)
      VartoKB(KeyBuffer, CInt(Key_nr))
      fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr)))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    Else
      fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pchB, iBLen, KeyBuffer, pbKBL, CInt(Key_nr)))
      If fnc = 0 Then
        DBtoStruct(pchB, iBLen)
      End If
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetPrevious = fnc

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
  ''' Base operation 8 plus the lock bias; the key buffer is set up with VartoKB before the call and
  ''' decoded with KBtoVar after a successful one.
  ''' </summary>
  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 8), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetGreater = fnc

  End Function

  Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 8), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetGreater = fnc

  End Function


  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16

    btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 9 plus the lock bias, with the same buffer handling as btrGetGreater.
  ''' </summary>
  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 9), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetGreaterThanOrEqual = fnc

  End Function

  Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 9), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetGreaterThanOrEqual = fnc

  End Function


  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function

  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16

    btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

  End Function

  ''' <summary>
  ''' Base operation 10 plus the lock bias, with the same buffer handling as btrGetGreater.
  ''' </summary>
  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 10), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLessThan = fnc

  End Function

  Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 10), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLessThan = fnc

  End Function


  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function

  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16

    btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

  End Function

  ''' <summary>
  ''' Base operation 11 plus the lock bias, with the same buffer handling as btrGetGreater.
  ''' </summary>
  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 11), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLessThanOrEqual = fnc

  End Function

  Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 11), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLessThanOrEqual = fnc

  End Function


  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16

    btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 12 plus the lock bias; VartoKB is not run, so the key buffer serves only as
  ''' output here and is decoded into pvKeys on success.
  ''' </summary>
  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 12), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetFirst = fnc

  End Function


  Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 12), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetFirst = fnc

  End Function


  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16

    btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 13 plus the lock bias; like btrGetFirst it writes nothing into the key buffer
  ''' before the call.
  ''' </summary>
  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 13), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLast = fnc

  End Function


  Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 13), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
      KBtoVar(pchK, CInt(Key_nr))
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetLast = fnc

  End Function


  ''' <summary>
  ''' Operation 15 with NoCurrencyChange in the key-number slot and no client id overload. On
  ''' success five values are read from the start of the data buffer: Int16 values at offsets 0 and
  ''' 2, bytes at 4 and 5, and an Int32 at 6; on failure pvStatInfo keeps its earlier content.
  ''' </summary>
  Public Overridable Function btrGetStat() As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    fnc = BTRCALL(15, pvPB, pchB, iBLen, pchK, pbKBL, KeyName.NoCurrencyChange)
    If fnc = 0 Then
      pvStatInfo.RecordLength = Cmmn_ReadInt16(pchB, 0)
    End If
    If fnc = 0 Then
      pvStatInfo.PageSize = Cmmn_ReadInt16(pchB, 2)
    End If
    If fnc = 0 Then
      pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pchB, 4)
    End If
    If fnc = 0 Then
      pvStatInfo.FileVersion = Cmmn_ReadByte(pchB, 5)
    End If
    If fnc = 0 Then
      pvStatInfo.RecordCount = Cmmn_ReadInt32(pchB, 6)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetStat = fnc

  End Function


  ''' <summary>
  ''' The directory text is copied with Encoding.Default and a zero terminator and passed as the key
  ''' buffer with length 0; Nothing takes the place of the position block, and the status is
  ''' returned without changing pvDirectory.
  ''' </summary>
  Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
    Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pchB, Encoding.Default.GetByteCount(pvDirectory))
    Cmmn_WriteByte(pchB, Encoding.Default.GetByteCount(pvDirectory), CByte(0))
    fnc = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pchB, 0, 0, ClientId)
    Marshal.FreeHGlobal(pchB)
    btrSetDirectory = fnc

  End Function

  ''' <summary>
  ''' Same as the overload above through BTRCALL.
  ''' </summary>
  Public Overridable Function btrSetDirectory() As Int16

    Dim pchB As IntPtr
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
    Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pchB, Encoding.Default.GetByteCount(pvDirectory))
    Cmmn_WriteByte(pchB, Encoding.Default.GetByteCount(pvDirectory), CByte(0))
    fnc = BTRCALL(17, Nothing, IntPtr.Zero, 0, pchB, 0, 0)
    Marshal.FreeHGlobal(pchB)
    btrSetDirectory = fnc

  End Function


  ''' <summary>
  ''' Disk_Drive_nr goes in the key-number slot; on success the zero-terminated ANSI text in the
  ''' 255-byte buffer becomes pvDirectory, which the Directory property returns.
  ''' </summary>
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(pbKBL)
    fnc = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pchB, pbKBL, Disk_Drive_nr, ClientId)
    If fnc = 0 Then
      pvDirectory = Marshal.PtrToStringAnsi(pchB)
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetDirectory = fnc

  End Function

  ''' <summary>
  ''' Same as the overload above through BTRCALL.
  ''' </summary>
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16

    Dim pchB As IntPtr
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(pbKBL)
    fnc = BTRCALL(18, Nothing, IntPtr.Zero, 0, pchB, pbKBL, Disk_Drive_nr)
    If fnc = 0 Then
      pvDirectory = Marshal.PtrToStringAnsi(pchB)
    End If
    Marshal.FreeHGlobal(pchB)
    btrGetDirectory = fnc

  End Function


  ''' <summary>
  ''' Position is sent as a 4-byte data buffer owned by the caller; this method neither allocates
  ''' nor frees it, and the pointer value is passed unchanged.
  ''' </summary>
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16

    btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)

  End Function

  Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16

    btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)

  End Function


  ''' <summary>
  ''' The 4 bytes at Position are copied to the start of the record buffer before the call with base
  ''' operation 23 plus the lock bias, so Position has to point at 4 readable bytes. On success the
  ''' buffer is decoded as a record; the key buffer is allocated and freed but not decoded, so
  ''' pvKeys stays as it was.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    Dim pchK As IntPtr
    pchK = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt32(pchB, 0, Cmmn_ReadInt32(Position, 0))
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 23), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetDirectRecord = fnc

  End Function

  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    Dim pchK As IntPtr
    pchK = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt32(pchB, 0, Cmmn_ReadInt32(Position, 0))
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 23), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetDirectRecord = fnc

  End Function


  ''' <summary>
  ''' Lock-free forms of btrGetDirectRecord; Position is read the same way.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16

    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16

    btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' The step operations here (24, and 33, 34 and 35 below) pass no key buffer and key number 0, so
  ''' on success only pvFields is refreshed; the lock bias is added as in the keyed reads.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 24), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0, ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepNext = fnc

  End Function


  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 24), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepNext = fnc

  End Function


  ''' <summary>
  ''' Lock-free forms of btrStepNext.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16

    btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrStepNext() As Int16

    btrStepNext = btrStepNext(RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' A zero Position sends a zero-length data buffer, otherwise Position is sent as 4 bytes.
  ''' UnlockKey goes in the key-number slot, so SingleRecordLock sends 0,
  ''' OneRecordFromMultipleRecordLock -1 and AllMultipleRecordLocks -2.
  ''' </summary>
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16

    Dim iLen As Int16

    If Position = IntPtr.Zero Then
      iLen = 0
    Else
      iLen = 4
    End If
    btrUnlock = BTRCALLID(27, pvPB, Position, iLen, IntPtr.Zero, 0, CInt(UnlockKey), ClientId)

  End Function

  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16

    Dim iLen As Int16

    If Position = IntPtr.Zero Then
      iLen = 0
    Else
      iLen = 4
    End If
    btrUnlock = BTRCALL(27, pvPB, Position, iLen, IntPtr.Zero, 0, CInt(UnlockKey))

  End Function


  ''' <summary>
  ''' Operation 30 with only the position block and no buffers.
  ''' </summary>
  Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16

    btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

  End Function

  Public Overridable Function btrClearOwner() As Int16

    btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

  End Function


  ''' <summary>
  ''' Base operation 33 plus the lock bias, with the same buffer handling as btrStepNext.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 33), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0, ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepFirst = fnc

  End Function


  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 33), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepFirst = fnc

  End Function


  Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16

    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrStepFirst() As Int16

    btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 34 plus the lock bias, with the same buffer handling as btrStepNext.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 34), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0, ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepLast = fnc

  End Function


  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 34), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepLast = fnc

  End Function


  Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16

    btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrStepLast() As Int16

    btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' Base operation 35 plus the lock bias, with the same buffer handling as btrStepNext.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 35), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0, ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepPrevious = fnc

  End Function


  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 35), pvPB, pchB, iBLen, IntPtr.Zero, 0, 0))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchB)
    btrStepPrevious = fnc

  End Function


  Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16

    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrStepPrevious() As Int16

    btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' The buffer takes 82 bytes per element of pvFieldsExtr plus 2, so 10 records need 822 bytes;
  ''' pvFieldsExtr has to be assigned first, and from 400 records on the size of 32802 no longer
  ''' fits the Int16. VartoDB_ext fills the buffer, and AmountInserted is read from its first two
  ''' bytes after the call whether or not the status is zero.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 82 * pvFieldsExtr.Length + 2
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(pchB)
    fnc = BTRCALLID(40, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId)
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    pvStatExt.AmountInserted = Cmmn_ReadInt16(pchB, 0)
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrInsertExtended = fnc

  End Function

  ''' <summary>
  ''' Same as the overload above through BTRCALL; KBtoVar runs only for a successful call with a key
  ''' number above -1.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 82 * pvFieldsExtr.Length + 2
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(pchB)
    fnc = BTRCALL(40, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr))
    If Key_nr > -1 AndAlso fnc = 0 Then      'Convert current position to vars
      KBtoVar(pchK, CInt(Key_nr))
    End If
    pvStatExt.AmountInserted = Cmmn_ReadInt16(pchB, 0)
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrInsertExtended = fnc

  End Function


  ''' <summary>
  ''' Percentage is written as an Int16 at offset 0 of the record buffer before the call with base
  ''' operation 44 plus the lock bias; on success the same buffer is decoded as the record found,
  ''' and pvKeys is left unchanged.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    Dim pchK As IntPtr
    pchK = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt16(pchB, 0, Percentage)
    fnc = CShort(BTRCALLID(CShort(CShort(Lock_Bias) + 44), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetByPercentage = fnc

  End Function

  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16

    Dim pchB As IntPtr
    Dim iBLen As Int16 = 80
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    Dim pchK As IntPtr
    pchK = Marshal.AllocHGlobal(pbKBL)
    Cmmn_WriteInt16(pchB, 0, Percentage)
    fnc = CShort(BTRCALL(CShort(CShort(Lock_Bias) + 44), pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr)))
    If fnc = 0 Then
      DBtoStruct(pchB, iBLen)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrGetByPercentage = fnc

  End Function


  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16

    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

  End Function


  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16

    btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

  End Function


  ''' <summary>
  ''' The key buffer is set up with VartoKB and the data buffer is 4 bytes; on success its first two
  ''' bytes are returned through Percentage, which otherwise keeps the value the caller passed.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 4
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = BTRCALLID(45, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr), ClientId)
    If fnc = 0 Then
      Percentage = Cmmn_ReadInt16(pchB, 0)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrFindPercentage = fnc

  End Function

  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16

    Dim pchB As IntPtr
    Dim pchK As IntPtr
    Dim iBLen As Int16 = 4
    Dim fnc As Int16

    pchB = Marshal.AllocHGlobal(iBLen)
    pchK = Marshal.AllocHGlobal(pbKBL)
    VartoKB(pchK, CInt(Key_nr))
    fnc = BTRCALL(45, pvPB, pchB, iBLen, pchK, pbKBL, CInt(Key_nr))
    If fnc = 0 Then
      Percentage = Cmmn_ReadInt16(pchB, 0)
    End If
    Marshal.FreeHGlobal(pchK)
    Marshal.FreeHGlobal(pchB)
    btrFindPercentage = fnc

  End Function


#End Region

#Region "Enums"
  ''' <summary>
  ''' PrimaryKeyIndex 0 is the one key number KBtoVar decodes; NoCurrencyChange (-1) fails the
  ''' Key_nr &gt; -1 test in the insert and update wrappers and is the key number btrGetStat sends.
  ''' </summary>
  Public Enum KeyName As Integer
    PrimaryKeyIndex = 0
    NoCurrencyChange = -1
  End Enum

  ''' <summary>
  ''' btrOpen sends these as the key-number argument; Normal is 0 and the other modes are negative.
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
  ''' These values are added to the base operation code of a read or step, keeping the base in the
  ''' last two digits: 200 + 12 sends 212 from btrGetFirst, and NoRecordLock sends the base code
  ''' unchanged.
  ''' </summary>
  Public Enum RecordLocks As Integer
    NoRecordLock = 0
    Single_Wait_Record_Lock = 100
    Single_No_Wait_Record_Lock = 200
    Multiple_Wait_Record_Lock = 300
    Multiple_No_Wait_Record_Lock = 400
  End Enum

  ''' <summary>
  ''' btrUnlock sends these values in the key-number slot; they are not added to any operation code.
  ''' </summary>
  Public Enum Unlock As Integer
    SingleRecordLock = 0
    OneRecordFromMultipleRecordLock = -1
    AllMultipleRecordLocks = -2
  End Enum
#End Region


End Class
