' Maps one fixed 212-byte record of a Btrieve file onto .NET properties and runs the engine
' operations that read and write it. Writes pass Fields through StructtoDB into a fresh unmanaged
' buffer before the call. Reads call the engine and, only on status 0, decode the buffer through
' DBtoStruct back into Fields, with numbers stored as packed decimal. The position block pvPB goes
' to every call except the directory ones, so btrOpen must succeed before any record operation,
' and btrClose ends the session. Each operation comes as a pair, one passing a client id to
' Func.BTRCALLID and one using Func.BTRCALL, and each returns the engine status unchanged.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.ComponentModel
Imports lybtrcom

Partial Public Class BtrieveTable19

''' <summary>
''' Position block. The same 128-byte array goes to every record and file call, so whatever state
''' the engine keeps in it carries from btrOpen through each later call until btrClose. Calling
''' btrOpen again on the same instance reuses this array.
''' </summary>
DIM pvPB(127) as byte
''' <summary>
''' Key buffer size of 255 bytes. Every key buffer, and the directory buffer of btrGetDirectory, is
''' allocated with this size, and it is the key length passed to the engine with those buffers.
''' </summary>
DIM pbKBL as Int16 = &HFF
DIM pvPtr as Intptr = Nothing
DIM pvStBld as New StringBuilder()

DIM pvPtr2 as Intptr = Nothing
DIM pvGC as GCHandle
DIM pvaBt(49) as byte
DIM pva16(0) as UInt16
DIM pva32(0) as UInt32
DIM pva64(0) as UInt64
DIM pvaSng(0) as Single
DIM pvaDbl(0) as Double


''' <summary>
''' These values go unchanged into the key-number argument of the open call in btrOpen. Normal is 0
''' and the others are negative.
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
''' Every get and step method adds this value to its operation code. For example, get-equal 5
''' becomes 105 with Single_Wait_Record_Lock and 405 with Multiple_No_Wait_Record_Lock. NoRecordLock
''' leaves the code as it is.
''' </summary>
Public Enum RecordLocks
	NoRecordLock = 0
	Single_Wait_Record_Lock = 100
	Single_No_Wait_Record_Lock = 200
	Multiple_Wait_Record_Lock = 300
	Multiple_No_Wait_Record_Lock = 400
End Enum

''' <summary>
''' Passed as the key number of operation 27 in btrUnlock. That method sends a 4-byte data length
''' only when it is given a non-zero Position pointer.
''' </summary>
Public Enum Unlock
	SingleRecordLock = 0
	OneRecordFromMultipleRecordLock = -1
	AllMultipleRecordLocks = -2
End Enum

''' <summary>
''' Each keyed call converts this to the key-number argument. NoCurrencyChange (-1) fails the Key_nr
''' &gt;= 0 test in the insert and update methods, so the key buffer they get back is not handed to
''' KBtoVar.
''' </summary>
Public Enum KeyName
	PrimaryIndex = 0
	NoCurrencyChange = -1
End Enum


''' <summary>
''' Full file path that btrOpen sends. The constructors that take a directory keep only the
''' file-name part of this default and put it under that directory. The DataPath property replaces
''' the whole path.
''' </summary>
Private pvDataPath as String = "k:\testkassedemo\psql\kaprzlsql.mkd" 

''' <summary>
''' Text that btrSetDirectory sends. btrGetDirectory replaces it when its call returns 0.
''' </summary>
Private pvDirectory as String = string.Empty

''' <summary>
''' Owner name for btrOpen. If it is empty or only whitespace, btrOpen sends no owner buffer and a
''' length of 0.
''' </summary>
Private pvOwnerName as String = string.Empty

'Structure and variable declarations
Private pvKeys as KeysStruct = New KeysStruct()
''' <summary>
''' When true, DBtoStruct trims each fixed-width text field after a read. When false, the fields
''' keep the space padding that StructtoDB adds with PadRight.
''' </summary>
Private pvTrimStrings as Boolean = false

''' <summary>
''' Byte image of one record. Pack:=1 removes alignment gaps and Size fixes the image at 212 bytes,
''' the buffer length every read and write allocates. Char arrays marshal as one byte each here, so
''' each z_ name holds its own offset: 50 text bytes put the first indicator at 50, the five packed
''' bytes after it put the next indicator at 56, and so on up to the 50-byte tail at 162, which ends
''' at 212.
''' </summary>
<StructLayout(LayoutKind.Sequential,Pack:=1,Size := 212)>
Friend Structure FieldsClass_priv
	''' <summary>
	''' 50 single-byte characters at offsets 0 to 49.
	''' </summary>
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=50)>
	Friend _rawGuidChars() as Char
	''' <summary>
	''' An indicator byte comes just before each field. StructtoDB writes 0 into every one of them,
	''' and DBtoStruct copies them in but never looks at them.
	''' </summary>
	Friend z_050_przlrebetr_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=5)>
	Friend _rebateBcd() as Byte
	Friend z_056_przlrebetr3nachk_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=6)>
	Friend _rebatePreciseBcd() as Byte
	Friend z_063_przlanzg_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=3)>
	Friend _quantityBcd() as Byte
	Friend z_067_przlreart_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=1)>
	Friend _rebateTypeChars() as Char
	Friend z_069_przlkonto_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=5)>
	Friend _accountBcd() as Byte
	Friend z_075_przlchippersonalnr_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=16)>
	Friend _chipPersonalChars() as Char
	Friend z_092_przlchipuniqueid_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=18)>
	Friend _chipUniqueChars() as Char
	Friend z_111_przlchipbenutzernr_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=10)>
	Friend _chipUserBcd() as Byte
	Friend z_122_przlchipbenutzerkat_nullable as Byte
	''' <summary>
	''' 2 bytes give 3 digits: a pair in byte 0 and one more digit beside the sign in byte 1. The
	''' cost-centre and price-category fields are the same.
	''' </summary>
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=2)>
	Friend _chipCategoryBcd() as Byte
	Friend z_125_przlchipkostenstnr_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=2)>
	Friend _chipCostBcd() as Byte
	Friend z_128_przlchippreiskat_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=2)>
	Friend _chipPriceBcd() as Byte
	Friend z_131_przlchipsub_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=3)>
	Friend _chipSubBcd() as Byte
	Friend z_135_przlchipsub2_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=3)>
	Friend _chipSub2Bcd() as Byte
	Friend z_139_przlchipsub3_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=3)>
	Friend _chipSub3Bcd() as Byte
	Friend z_143_przlchipbetrvor_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=6)>
	Friend _chipBeforeBcd() as Byte
	Friend z_150_przlchipbetrnach_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=6)>
	Friend _chipAfterBcd() as Byte
	Friend z_157_przlchipabbuchart_nullable as Byte
	''' <summary>
	''' A 1-byte packed field has room for one digit and the sign nibble only.
	''' </summary>
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=1)>
	Friend _chipDeductBcd() as Byte
	Friend z_159_przlkapr2sqlrenraend_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=1)>
	Friend _sqlTailBcd() as Byte
	Friend z_161_filler_nullable as Byte
	<MarshalAs(UnmanagedType.ByValArray,sizeconst:=50)>
	Friend _paddingChars() as Char
	''' <summary>
	''' Gives each packed byte array its marshalled length. StructtoDB writes into these arrays by
	''' index, so a fresh structure, whose arrays are Nothing, would fail on its first write without
	''' this call. The char arrays need no sizing because StructtoDB replaces them whole, and after
	''' any read DBtoStruct replaces the whole structure anyway.
	''' </summary>
	Friend Sub initi()
		Array.Resize(_rebateBcd,5)
		Array.Resize(_rebatePreciseBcd,6)
		Array.Resize(_quantityBcd,3)
		Array.Resize(_accountBcd,5)
		Array.Resize(_chipUserBcd,10)
		Array.Resize(_chipCategoryBcd,2)
		Array.Resize(_chipCostBcd,2)
		Array.Resize(_chipPriceBcd,2)
		Array.Resize(_chipSubBcd,3)
		Array.Resize(_chipSub2Bcd,3)
		Array.Resize(_chipSub3Bcd,3)
		Array.Resize(_chipBeforeBcd,6)
		Array.Resize(_chipAfterBcd,6)
		Array.Resize(_chipDeductBcd,1)
		Array.Resize(_sqlTailBcd,1)
	End Sub
End Structure

''' <summary>
''' Managed form of one record, with one property per field of FieldsClass_priv. Each setter stores
''' a value and raises PropertyChanged only when the value differs, so a read through DBtoStruct
''' raises events just for the fields whose decoded value changed. Instances of this class also make
''' up the array behind Fields_ext.
''' </summary>
Public Class FieldsClass
	Implements INotifyPropertyChanged

	Private fldprzlguid_priv As String = String.Empty
	Private fldprzlrebetr_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlrebetr3nachk_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlanzg_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlreart_priv As String = String.Empty
	Private fldprzlkonto_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchippersonalnr_priv As String = String.Empty
	Private fldprzlchipuniqueid_priv As String = String.Empty
	Private fldprzlchipbenutzernr_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipbenutzerkat_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipkostenstnr_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchippreiskat_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipsub_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipsub2_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipsub3_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipbetrvor_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipbetrnach_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlchipabbuchart_priv As Decimal = Convert.ToDecimal(0)
	Private fldprzlkapr2sqlrenraend_priv As Decimal = Convert.ToDecimal(0)
	Private fldfiller_priv As String = String.Empty

	Public Property RecordGuid As String
		Get
			Return fldprzlguid_priv
		End Get
		Set (ByVal Value As String)
			' VB's <> on strings treats Nothing and String.Empty as equal. Assigning Nothing over
			' an empty value therefore changes nothing and raises no event. Assigning Nothing over
			' other text stores Nothing, and the next StructtoDB then throws at PadRight.
			If fldprzlguid_priv <> Value Then
				fldprzlguid_priv = Value
				OnPropertyChanged("RecordGuid")
			End If
		End Set
	End Property

	Public Property RebateAmount As Decimal
		Get
			Return fldprzlrebetr_priv
		End Get
		Set (ByVal Value As Decimal)
			' Decimal comparison is by value, so 1.5 and 1.50 count as equal. Such an assignment
			' raises no event and keeps the old scale.
			If fldprzlrebetr_priv <> Value Then
				fldprzlrebetr_priv = Value
				OnPropertyChanged("RebateAmount")
			End If
		End Set
	End Property

	Public Property fldprzlrebetr3nachk As Decimal
		Get
			Return fldprzlrebetr3nachk_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlrebetr3nachk_priv <> Value Then
				fldprzlrebetr3nachk_priv = Value
				OnPropertyChanged("fldprzlrebetr3nachk")
			End If
		End Set
	End Property

	Public Property Quantity As Decimal
		Get
			Return fldprzlanzg_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlanzg_priv <> Value Then
				fldprzlanzg_priv = Value
				OnPropertyChanged("Quantity")
			End If
		End Set
	End Property

	Public Property RebateType As String
		Get
			Return fldprzlreart_priv
		End Get
		Set (ByVal Value As String)
			If fldprzlreart_priv <> Value Then
				fldprzlreart_priv = Value
				OnPropertyChanged("RebateType")
			End If
		End Set
	End Property

	Public Property Account As Decimal
		Get
			Return fldprzlkonto_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlkonto_priv <> Value Then
				fldprzlkonto_priv = Value
				OnPropertyChanged("Account")
			End If
		End Set
	End Property

	Public Property ChipPersonalNumber As String
		Get
			Return fldprzlchippersonalnr_priv
		End Get
		Set (ByVal Value As String)
			If fldprzlchippersonalnr_priv <> Value Then
				fldprzlchippersonalnr_priv = Value
				OnPropertyChanged("ChipPersonalNumber")
			End If
		End Set
	End Property

	Public Property ChipUniqueId As String
		Get
			Return fldprzlchipuniqueid_priv
		End Get
		Set (ByVal Value As String)
			If fldprzlchipuniqueid_priv <> Value Then
				fldprzlchipuniqueid_priv = Value
				OnPropertyChanged("ChipUniqueId")
			End If
		End Set
	End Property

	Public Property ChipUserNumber As Decimal
		Get
			Return fldprzlchipbenutzernr_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipbenutzernr_priv <> Value Then
				fldprzlchipbenutzernr_priv = Value
				OnPropertyChanged("ChipUserNumber")
			End If
		End Set
	End Property

	Public Property ChipUserCategory As Decimal
		Get
			Return fldprzlchipbenutzerkat_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipbenutzerkat_priv <> Value Then
				fldprzlchipbenutzerkat_priv = Value
				OnPropertyChanged("ChipUserCategory")
			End If
		End Set
	End Property

	Public Property ChipCostCentre As Decimal
		Get
			Return fldprzlchipkostenstnr_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipkostenstnr_priv <> Value Then
				fldprzlchipkostenstnr_priv = Value
				OnPropertyChanged("ChipCostCentre")
			End If
		End Set
	End Property

	Public Property ChipPriceCategory As Decimal
		Get
			Return fldprzlchippreiskat_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchippreiskat_priv <> Value Then
				fldprzlchippreiskat_priv = Value
				OnPropertyChanged("ChipPriceCategory")
			End If
		End Set
	End Property

	Public Property ChipSubAccount As Decimal
		Get
			Return fldprzlchipsub_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipsub_priv <> Value Then
				fldprzlchipsub_priv = Value
				OnPropertyChanged("ChipSubAccount")
			End If
		End Set
	End Property

	Public Property ChipSubAccount2 As Decimal
		Get
			Return fldprzlchipsub2_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipsub2_priv <> Value Then
				fldprzlchipsub2_priv = Value
				OnPropertyChanged("ChipSubAccount2")
			End If
		End Set
	End Property

	Public Property ChipSubAccount3 As Decimal
		Get
			Return fldprzlchipsub3_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipsub3_priv <> Value Then
				fldprzlchipsub3_priv = Value
				OnPropertyChanged("ChipSubAccount3")
			End If
		End Set
	End Property

	Public Property ChipAmountBefore As Decimal
		Get
			Return fldprzlchipbetrvor_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipbetrvor_priv <> Value Then
				fldprzlchipbetrvor_priv = Value
				OnPropertyChanged("ChipAmountBefore")
			End If
		End Set
	End Property

	Public Property ChipAmountAfter As Decimal
		Get
			Return fldprzlchipbetrnach_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipbetrnach_priv <> Value Then
				fldprzlchipbetrnach_priv = Value
				OnPropertyChanged("ChipAmountAfter")
			End If
		End Set
	End Property

	Public Property ChipDeductionType As Decimal
		Get
			Return fldprzlchipabbuchart_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlchipabbuchart_priv <> Value Then
				fldprzlchipabbuchart_priv = Value
				OnPropertyChanged("ChipDeductionType")
			End If
		End Set
	End Property

	Public Property fldprzlkapr2sqlrenraend As Decimal
		Get
			Return fldprzlkapr2sqlrenraend_priv
		End Get
		Set (ByVal Value As Decimal)
			If fldprzlkapr2sqlrenraend_priv <> Value Then
				fldprzlkapr2sqlrenraend_priv = Value
				OnPropertyChanged("fldprzlkapr2sqlrenraend")
			End If
		End Set
	End Property

	Public Property fldfiller As String
		Get
			Return fldfiller_priv
		End Get
		Set (ByVal Value As String)
			If fldfiller_priv <> Value Then
				fldfiller_priv = Value
				OnPropertyChanged("fldfiller")
			End If
		End Set
	End Property

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' The setters pass their own property name as a literal string, so renaming a property means
	''' changing that string too, or listeners that match on the name stop seeing it.
	''' </summary>
	Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
	End Sub
End Class

''' <summary>
''' The record that the public field properties forward to. DBtoStruct writes into it and StructtoDB
''' reads from it. Replacing it through Fields changes which instance later reads fill, and
''' PropertyChanged handlers attached to the old instance stop receiving events.
''' </summary>
Private pvFields As New FieldsClass
''' <summary>
''' Records for btrInsertExtended. That method reads its Length to size the buffer, so it must be
''' set through Fields_ext before the call.
''' </summary>
Private pvFieldsExtr as FieldsClass()
''' <summary>
''' Byte image shared by DBtoStruct and StructtoDB. Each read overwrites it whole; each write
''' rebuilds every field before marshalling, so no field carries over from an earlier record.
''' </summary>
Private pvFieldsIntern as FieldsClass_priv
	''' <summary>
	''' Set by btrInsertExtended after each of its calls, whatever the status, and exposed through
	''' ExtendedStatInfo.
	''' </summary>
	Private pvStatExt as lybtrcom.Globals.StatExtended
	''' <summary>
	''' Set by btrGetStat only when the stat call returns 0; otherwise it keeps its previous values.
	''' </summary>
	Private pvStatInfo as lybtrcom.Globals.StatInfo

''' <summary>
''' Every constructor calls initi, so StructtoDB can write the packed arrays of a new object even
''' before any read has happened.
''' </summary>
Public Sub New()
	pvFieldsIntern.initi
End Sub

Public Sub New (ByVal Trim_Strings As Boolean)
	pvTrimStrings = Trim_Strings
	pvFieldsIntern.initi
End Sub

''' <summary>
''' Path.Combine puts the file name of the default path under the given DataPath. Only that name
''' survives; the default directory is dropped.
''' </summary>
Public Sub New (ByVal DataPath As String)
	pvDataPath = Path.Combine(DataPath,Path.GetFileName(pvDataPath))
	pvFieldsIntern.initi
End Sub

''' <summary>
''' Combines the DataPath and Trim_Strings overloads; the order of the two assignments does not
''' matter.
''' </summary>
Public Sub New (ByVal DataPath As String, ByVal Trim_Strings As Boolean)
	pvDataPath = Path.Combine(DataPath,Path.GetFileName(pvDataPath))
	pvTrimStrings = Trim_Strings
	pvFieldsIntern.initi
End Sub

'Form Fields
Public Property RecordGuid As String
Get
	' Each record property below reads and writes pvFields, so after Fields is replaced they all
	' act on the new instance.
	Return pvFields.RecordGuid
End Get
	Set (ByVal Value As String)
		pvFields.RecordGuid = Value
	End Set
End Property

Public Property RebateAmount As Decimal
Get
	Return pvFields.RebateAmount
End Get
	Set (ByVal Value As Decimal)
		pvFields.RebateAmount = Value
	End Set
End Property

Public Property fldprzlrebetr3nachk As Decimal
Get
	Return pvFields.fldprzlrebetr3nachk
End Get
	Set (ByVal Value As Decimal)
		pvFields.fldprzlrebetr3nachk = Value
	End Set
End Property

Public Property Quantity As Decimal
Get
	Return pvFields.Quantity
End Get
	Set (ByVal Value As Decimal)
		pvFields.Quantity = Value
	End Set
End Property

Public Property RebateType As String
Get
	Return pvFields.RebateType
End Get
	Set (ByVal Value As String)
		pvFields.RebateType = Value
	End Set
End Property

Public Property Account As Decimal
Get
	Return pvFields.Account
End Get
	Set (ByVal Value As Decimal)
		pvFields.Account = Value
	End Set
End Property

Public Property ChipPersonalNumber As String
Get
	Return pvFields.ChipPersonalNumber
End Get
	Set (ByVal Value As String)
		pvFields.ChipPersonalNumber = Value
	End Set
End Property

Public Property ChipUniqueId As String
Get
	Return pvFields.ChipUniqueId
End Get
	Set (ByVal Value As String)
		pvFields.ChipUniqueId = Value
	End Set
End Property

Public Property ChipUserNumber As Decimal
Get
	Return pvFields.ChipUserNumber
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipUserNumber = Value
	End Set
End Property

Public Property ChipUserCategory As Decimal
Get
	Return pvFields.ChipUserCategory
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipUserCategory = Value
	End Set
End Property

Public Property ChipCostCentre As Decimal
Get
	Return pvFields.ChipCostCentre
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipCostCentre = Value
	End Set
End Property

Public Property ChipPriceCategory As Decimal
Get
	Return pvFields.ChipPriceCategory
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipPriceCategory = Value
	End Set
End Property

Public Property ChipSubAccount As Decimal
Get
	Return pvFields.ChipSubAccount
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipSubAccount = Value
	End Set
End Property

Public Property ChipSubAccount2 As Decimal
Get
	Return pvFields.ChipSubAccount2
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipSubAccount2 = Value
	End Set
End Property

Public Property ChipSubAccount3 As Decimal
Get
	Return pvFields.ChipSubAccount3
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipSubAccount3 = Value
	End Set
End Property

Public Property ChipAmountBefore As Decimal
Get
	Return pvFields.ChipAmountBefore
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipAmountBefore = Value
	End Set
End Property

Public Property ChipAmountAfter As Decimal
Get
	Return pvFields.ChipAmountAfter
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipAmountAfter = Value
	End Set
End Property

Public Property ChipDeductionType As Decimal
Get
	Return pvFields.ChipDeductionType
End Get
	Set (ByVal Value As Decimal)
		pvFields.ChipDeductionType = Value
	End Set
End Property

Public Property fldprzlkapr2sqlrenraend As Decimal
Get
	Return pvFields.fldprzlkapr2sqlrenraend
End Get
	Set (ByVal Value As Decimal)
		pvFields.fldprzlkapr2sqlrenraend = Value
	End Set
End Property

Public Property fldfiller As String
Get
	Return pvFields.fldfiller
End Get
	Set (ByVal Value As String)
		pvFields.fldfiller = Value
	End Set
End Property

''' <summary>
''' Replaces the full path, unlike the constructors, which keep the default file name. btrOpen reads
''' this value on each call, so a change takes effect at the next open.
''' </summary>
Public Property DataPath As String
Get
	Return pvDataPath
End Get
Set (ByVal Value As String)
	pvDataPath = Value
End Set
End Property


''' <summary>
''' Read by btrOpen on each call. Setting it has no effect on a file that is already open.
''' </summary>
Public Property Owner As String
Get
	Return pvOwnerName
End Get
Set (ByVal Value As String)
	pvOwnerName=Value
End Set
End Property

''' <summary>
''' Text for btrSetDirectory. btrGetDirectory overwrites it when its call returns 0.
''' </summary>
Public Property Directory As String
Get
	Return pvDirectory
End Get
Set (ByVal Value As String)
	pvDirectory=Value
End Set
End Property

''' <summary>
''' KeysStruct is a class, so the getter returns the same object the class keeps. Changes made
''' through that reference stay in effect without setting Keys again.
''' </summary>
Public Property Keys As KeysStruct
Get
	Return pvKeys
End Get
Set (ByVal Value As KeysStruct)
	pvKeys = Value
End Set
End Property

Public Property TrimStrings As Boolean
Get
	Return pvTrimStrings
End Get
Set (ByVal Value As Boolean)
	pvTrimStrings = Value
End Set
End Property

''' <summary>
''' Returns the live object, so property changes made through it are what the next insert or update
''' writes.
''' </summary>
Public Property Fields As FieldsClass
Get
	Return pvFields
End Get
Set (ByVal Value As FieldsClass)
	pvFields = Value
End Set
End Property

''' <summary>
''' Array that btrInsertExtended sizes its buffer from. Nothing here means that call cannot run.
''' </summary>
Public Property Fields_ext As FieldsClass()
Get
	Return pvFieldsExtr
End Get
Set (ByVal Value As FieldsClass())
	pvFieldsExtr = Value
End Set
End Property

''' <summary>
''' Reflects only the most recent btrInsertExtended.
''' </summary>
Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
	Get
		return pvStatExt
	End Get
End Property

''' <summary>
''' Reflects the most recent btrGetStat that returned 0.
''' </summary>
Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
	Get
		return pvStatInfo
	End Get
End Property

'Data Buffer to Structure
Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
	' Copies the 212 bytes at pPtr1 over the whole structure, so every array is replaced by a
	' freshly marshalled one.
	pvFieldsIntern = Marshal.PtrToStructure(pPtr1,GetType(FieldsClass_priv))
	' Text fields become strings of their full fixed width. With trimming on, leading and trailing
	' whitespace is removed, including the padding that StructtoDB adds.
	If (pvTrimStrings) Then
		pvFields.RecordGuid = (NEW String(pvFieldsIntern._rawGuidChars)).Trim
	Else
		pvFields.RecordGuid = new String(pvFieldsIntern._rawGuidChars)
	End If
	' Packed decimal is decoded by building a digit string from the right. The high nibble of the
	' last byte comes first; then, for each earlier byte, its low nibble and then its high nibble
	' are inserted at the front. Bytes 00 00 01 23 4C give 000001234.
	Dim fldb As New StringBuilder(5)
	Dim i As int32
	Dim j As int32
	' The mask And &hF0 isolates the high nibble, and dividing by 16 shifts it down. VB's /
	' returns a Double, but the masked value is a multiple of 16, so it converts to j exactly.
	j = (pvFieldsIntern._rebateBcd(4)And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 5
		j = pvFieldsIntern._rebateBcd(5-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' The separator goes after seven digits, which leaves two decimals: 000001234 becomes
	' 0000012.34 and parses to 12.34. The current culture's separator is inserted because
	' decimal.Parse reads with the current culture, so the two always agree.
	pvFields.RebateAmount = decimal.Parse(fldb.Insert(7,Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
	j = (pvFieldsIntern._rebateBcd(4) And &h0F)
	' Only a sign nibble of 13 makes the value negative; 12 or any other value leaves it positive.
	' In the example the last byte is 4C with sign 12, so 12.34 stays positive.
	If j = 13 Then pvFields.RebateAmount = - pvFields.RebateAmount

	fldb = New StringBuilder(6)
	j = (pvFieldsIntern._rebatePreciseBcd(5) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 6
		j = pvFieldsIntern._rebatePreciseBcd(6-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' Eleven digits with the separator after the eighth give three decimals, which matches the F3
	' format StructtoDB writes for this field.
	pvFields.fldprzlrebetr3nachk = decimal.Parse(fldb.Insert(8,Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
	j = (pvFieldsIntern._rebatePreciseBcd(5) And &h0F)
	If j = 13 Then pvFields.fldprzlrebetr3nachk = - pvFields.fldprzlrebetr3nachk

	fldb = New StringBuilder(3)
	j = (pvFieldsIntern._quantityBcd(2) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 3
		j = pvFieldsIntern._quantityBcd(3-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' No separator is inserted, so the 5 digits parse as a whole number with leading zeros
	' dropped; 00007 becomes 7.
	pvFields.Quantity = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._quantityBcd(2) And &h0F)
	If j = 13 Then pvFields.Quantity = - pvFields.Quantity

	If (pvTrimStrings) Then
		pvFields.RebateType = (NEW String(pvFieldsIntern._rebateTypeChars)).Trim
	Else
		pvFields.RebateType = new String(pvFieldsIntern._rebateTypeChars)
	End If
	fldb = New StringBuilder(5)
	j = (pvFieldsIntern._accountBcd(4)And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 5
		j = pvFieldsIntern._accountBcd(5-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' Nine digits parsed as a whole number. A value written with F0 comes back exactly, within the
	' 9-digit width.
	pvFields.Account = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._accountBcd(4) And &h0F)
	If j = 13 Then pvFields.Account = - pvFields.Account

	If (pvTrimStrings) Then
		pvFields.ChipPersonalNumber = (NEW String(pvFieldsIntern._chipPersonalChars)).Trim
	Else
		pvFields.ChipPersonalNumber = new String(pvFieldsIntern._chipPersonalChars)
	End If
	If (pvTrimStrings) Then
		pvFields.ChipUniqueId = (NEW String(pvFieldsIntern._chipUniqueChars)).Trim
	Else
		pvFields.ChipUniqueId = new String(pvFieldsIntern._chipUniqueChars)
	End If
	fldb = New StringBuilder(10)
	j = (pvFieldsIntern._chipUserBcd(9)And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 10
		j = pvFieldsIntern._chipUserBcd(10-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' Nineteen digits are well within the 28 or more digits a decimal holds, so the parse cannot
	' overflow.
	pvFields.ChipUserNumber = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipUserBcd(9) And &h0F)
	If j = 13 Then pvFields.ChipUserNumber = - pvFields.ChipUserNumber

	fldb = New StringBuilder(2)
	j = (pvFieldsIntern._chipCategoryBcd(1) And &hF0)/16
	fldb.Insert(0,j)
	' For a 2-byte field the loop runs once, for byte 0, giving three digits. Bytes 01 2C decode
	' to 012, which is 12.
	For i=2 To 2
		j = pvFieldsIntern._chipCategoryBcd(2-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipUserCategory = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipCategoryBcd(1) And &h0F)
	If j = 13 Then pvFields.ChipUserCategory = - pvFields.ChipUserCategory

	fldb = New StringBuilder(2)
	j = (pvFieldsIntern._chipCostBcd(1) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 2
		j = pvFieldsIntern._chipCostBcd(2-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipCostCentre = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipCostBcd(1) And &h0F)
	If j = 13 Then pvFields.ChipCostCentre = - pvFields.ChipCostCentre

	fldb = New StringBuilder(2)
	j = (pvFieldsIntern._chipPriceBcd(1) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 2
		j = pvFieldsIntern._chipPriceBcd(2-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipPriceCategory = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipPriceBcd(1) And &h0F)
	If j = 13 Then pvFields.ChipPriceCategory = - pvFields.ChipPriceCategory

	fldb = New StringBuilder(3)
	j = (pvFieldsIntern._chipSubBcd(2) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 3
		j = pvFieldsIntern._chipSubBcd(3-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' Bytes 12 34 5C decode to the full five digits 12345.
	pvFields.ChipSubAccount = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipSubBcd(2) And &h0F)
	If j = 13 Then pvFields.ChipSubAccount = - pvFields.ChipSubAccount

	fldb = New StringBuilder(3)
	j = (pvFieldsIntern._chipSub2Bcd(2) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 3
		j = pvFieldsIntern._chipSub2Bcd(3-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipSubAccount2 = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipSub2Bcd(2) And &h0F)
	If j = 13 Then pvFields.ChipSubAccount2 = - pvFields.ChipSubAccount2

	fldb = New StringBuilder(3)
	j = (pvFieldsIntern._chipSub3Bcd(2) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 3
		j = pvFieldsIntern._chipSub3Bcd(3-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipSubAccount3 = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipSub3Bcd(2) And &h0F)
	If j = 13 Then pvFields.ChipSubAccount3 = - pvFields.ChipSubAccount3

	fldb = New StringBuilder(6)
	j = (pvFieldsIntern._chipBeforeBcd(5)And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 6
		j = pvFieldsIntern._chipBeforeBcd(6-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	' Same 8-plus-3 split as fldprzlrebetr3nachk. Bytes 00 00 00 01 23 4C give 00000001234, which
	' becomes 00000001.234, that is 1.234.
	pvFields.ChipAmountBefore = decimal.Parse(fldb.Insert(8,Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
	j = (pvFieldsIntern._chipBeforeBcd(5) And &h0F)
	If j = 13 Then pvFields.ChipAmountBefore = - pvFields.ChipAmountBefore

	fldb = New StringBuilder(6)
	j = (pvFieldsIntern._chipAfterBcd(5)And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 6
		j = pvFieldsIntern._chipAfterBcd(6-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipAmountAfter = decimal.Parse(fldb.Insert(8,Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
	j = (pvFieldsIntern._chipAfterBcd(5) And &h0F)
	If j = 13 Then pvFields.ChipAmountAfter = - pvFields.ChipAmountAfter

	fldb = New StringBuilder(1)
	j = (pvFieldsIntern._chipDeductBcd(0) And &hF0)/16
	fldb.Insert(0,j)
	' For a 1-byte field, For i=2 To 1 with the default step of +1 never runs the body. The single
	' high nibble is then the whole value, so 0x5C decodes to 5.
	For i=2 To 1
		j = pvFieldsIntern._chipDeductBcd(1-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.ChipDeductionType = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._chipDeductBcd(0) And &h0F)
	If j = 13 Then pvFields.ChipDeductionType = - pvFields.ChipDeductionType

	fldb = New StringBuilder(1)
	j = (pvFieldsIntern._sqlTailBcd(0) And &hF0)/16
	fldb.Insert(0,j)
	For i=2 To 1
		j = pvFieldsIntern._sqlTailBcd(1-i)
		fldb.Insert(0,(j And &h0F))
		fldb.Insert(0,((j And &hF0)/16))
	Next i
	pvFields.fldprzlkapr2sqlrenraend = decimal.Parse(fldb.ToString)
	j = (pvFieldsIntern._sqlTailBcd(0) And &h0F)
	If j = 13 Then pvFields.fldprzlkapr2sqlrenraend = - pvFields.fldprzlkapr2sqlrenraend

	' The 50-character tail follows the same trim rule as the other text fields.
	If (pvTrimStrings) Then
		pvFields.fldfiller = (NEW String(pvFieldsIntern._paddingChars)).Trim
	Else
		pvFields.fldfiller = new String(pvFieldsIntern._paddingChars)
	End If
End Sub

'Structure to Data Buffer
Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
	' PadRight(50) widens the text to the 50-character width with spaces, and ToCharArray then
	' supplies the whole array.
	pvFieldsIntern._rawGuidChars = pvFields.RecordGuid.PadRight(50).ToCharArray
	pvFieldsIntern.z_050_przlrebetr_nullable = 0
	Dim fldb As String
	Dim j As int32
	Dim i As int32
	Dim k As int32
	Dim l As int32
	Dim m As int32
	' Encoding starts from a fixed-point string. F2 rounds to two decimals, so 12.346 becomes
	' 12.35 and 12 becomes 12.00. The sign is read from the first character, then every character
	' Cmmn_IsDigit rejects is removed, sign and separator included, leaving only digits such as
	' 1235 or 1200.
	fldb = pvFields.RebateAmount.ToString("F2")
	' l is the sign nibble, 13 for minus and 12 otherwise. It goes into the low half of the last
	' byte.
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' j is the next byte to fill, counting down from the one before the sign byte.
	j = 3
	' The last digit shares the final byte with the sign. For 1234, byte 4 = 12 + 4*16 = 0x4C.
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._rebateBcd(4) = l + k*16
	' Pairs are taken from the right: fldb(i) goes into the low nibble and fldb(i-1) into the high
	' nibble. For 1234 the first pass puts 3 and 2 into byte 3 as 0x23, and the loop ends with i
	' at 0.
	For i = fldb.Length - 2 To 1 Step - 2
		' Stops pairing once byte 0 has been filled, so this field keeps at most 9 digits (7
		' before the decimal point).
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._rebateBcd(j) = k + m*16
		j = j-1
	Next
	' After the loop, i >= 0 means one digit is left over: either an odd count remains, or the
	' loop ran out of bytes. If a byte is left it goes into the low nibble of byte j, else it is
	' dropped. For 1234 this puts 1 in byte 2.
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._rebateBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	' The bytes left at the front are zeroed so that no digits from an earlier write remain in the
	' shared structure. For 1234, bytes 1 and 0 become 0, giving 00 00 01 23 4C, which DBtoStruct
	' reads back as 12.34.
	For i = j To 0 Step - 1
		pvFieldsIntern._rebateBcd(i) = 0
	Next
	pvFieldsIntern.z_056_przlrebetr3nachk_nullable = 0
	' Three decimals to match the 8-plus-3 layout the read side uses. At most 11 digits are
	' written: one with the sign and five pairs.
	fldb = pvFields.fldprzlrebetr3nachk.ToString("F3")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' For 1.234, F3 gives 1.234 and the digits 1234 fill bytes 5, 4 and 3 as 0x4C, 0x23 and 0x01.
	' Bytes 2 to 0 are then zeroed, and DBtoStruct reads the result back as 1.234.
	j = 4
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._rebatePreciseBcd(5) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._rebatePreciseBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._rebatePreciseBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._rebatePreciseBcd(i) = 0
	Next
	pvFieldsIntern.z_063_przlanzg_nullable = 0
	' Whole number: F0 rounds away any fraction. Example: 7 gives byte 2 = 12 + 7*16 = 0x7C, the
	' loop does not run, and bytes 1 and 0 are zeroed. At most 5 digits are written.
	fldb = pvFields.Quantity.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._quantityBcd(2) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._quantityBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._quantityBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._quantityBcd(i) = 0
	Next
	pvFieldsIntern.z_067_przlreart_nullable = 0
	' PadRight(1) turns an empty RebateType into a single space.
	pvFieldsIntern._rebateTypeChars = pvFields.RebateType.PadRight(1).ToCharArray
	pvFieldsIntern.z_069_przlkonto_nullable = 0
	' Account is written as a whole number: F0 rounds away the fraction, so 41.6 becomes 42. Up to
	' 9 digits fit into its 5 bytes.
	fldb = pvFields.Account.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 3
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._accountBcd(4) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._accountBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._accountBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._accountBcd(i) = 0
	Next
	pvFieldsIntern.z_075_przlchippersonalnr_nullable = 0
	' The two chip texts are padded to their fixed widths of 16 and 18 characters.
	pvFieldsIntern._chipPersonalChars = pvFields.ChipPersonalNumber.PadRight(16).ToCharArray
	pvFieldsIntern.z_092_przlchipuniqueid_nullable = 0
	pvFieldsIntern._chipUniqueChars = pvFields.ChipUniqueId.PadRight(18).ToCharArray
	pvFieldsIntern.z_111_przlchipbenutzernr_nullable = 0
	' A decimal can have up to 29 digits. A value with more than 19 loses its leading digits,
	' because the pairing loop runs out of bytes and the leftover step finds j below 0.
	fldb = pvFields.ChipUserNumber.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' At most 19 digits are written into this 10-byte field.
	j = 8
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipUserBcd(9) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipUserBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipUserBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipUserBcd(i) = 0
	Next
	pvFieldsIntern.z_122_przlchipbenutzerkat_nullable = 0
	fldb = pvFields.ChipUserCategory.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' With j = 0 the pairing loop writes only byte 0, so three digits fit: the last one with the
	' sign, and the two before it in byte 0.
	j = 0
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipCategoryBcd(1) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipCategoryBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipCategoryBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipCategoryBcd(i) = 0
	Next
	pvFieldsIntern.z_125_przlchipkostenstnr_nullable = 0
	fldb = pvFields.ChipCostCentre.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' Same 3-digit layout as ChipUserCategory. 12 is written as 01 2C: the 2 goes beside the sign,
	' and the leftover 1 goes into byte 0.
	j = 0
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipCostBcd(1) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipCostBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipCostBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipCostBcd(i) = 0
	Next
	pvFieldsIntern.z_128_przlchippreiskat_nullable = 0
	fldb = pvFields.ChipPriceCategory.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' A value of 1000 is written as 00 0C and read back as 0. The last 0 takes the sign byte, the
	' pair 00 fills byte 0, and the leading 1 is dropped because j is already below 0.
	j = 0
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipPriceBcd(1) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipPriceBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipPriceBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipPriceBcd(i) = 0
	Next
	pvFieldsIntern.z_131_przlchipsub_nullable = 0
	fldb = pvFields.ChipSubAccount.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' 3 bytes hold 5 digits, laid out like Quantity. 12345 becomes 12 34 5C: two full pairs, and
	' no digit is left over.
	j = 1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipSubBcd(2) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipSubBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipSubBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipSubBcd(i) = 0
	Next
	pvFieldsIntern.z_135_przlchipsub2_nullable = 0
	fldb = pvFields.ChipSubAccount2.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipSub2Bcd(2) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipSub2Bcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipSub2Bcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipSub2Bcd(i) = 0
	Next
	pvFieldsIntern.z_139_przlchipsub3_nullable = 0
	fldb = pvFields.ChipSubAccount3.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipSub3Bcd(2) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipSub3Bcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipSub3Bcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipSub3Bcd(i) = 0
	Next
	pvFieldsIntern.z_143_przlchipbetrvor_nullable = 0
	' ChipAmountBefore and ChipAmountAfter use F3 and start at j = 4. This gives the same
	' 11-digit, 3-decimal layout as fldprzlrebetr3nachk.
	fldb = pvFields.ChipAmountBefore.ToString("F3")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 4
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipBeforeBcd(5) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipBeforeBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipBeforeBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipBeforeBcd(i) = 0
	Next
	pvFieldsIntern.z_150_przlchipbetrnach_nullable = 0
	' Same encoding as ChipAmountBefore, into its own 6-byte array.
	fldb = pvFields.ChipAmountAfter.ToString("F3")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	j = 4
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._chipAfterBcd(5) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j < 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipAfterBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipAfterBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._chipAfterBcd(i) = 0
	Next
	pvFieldsIntern.z_157_przlchipabbuchart_nullable = 0
	fldb = pvFields.ChipDeductionType.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' j = -1 because the 1-byte field has no room for pairs. Only values from -9 to 9 fit. Of a
	' longer value only the last digit is kept.
	j = -1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	' For 7, this byte becomes 12 + 7*16 = 0x7C.
	pvFieldsIntern._chipDeductBcd(0) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j <= 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._chipDeductBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._chipDeductBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	' With j at -1 this loop does not run, so the single byte is the whole field.
	For i = j To 0 Step - 1
		pvFieldsIntern._chipDeductBcd(i) = 0
	Next
	pvFieldsIntern.z_159_przlkapr2sqlrenraend_nullable = 0
	fldb = pvFields.fldprzlkapr2sqlrenraend.ToString("F0")
	If fldb(0) = "-" Then l = 13 Else l = 12
	For i = fldb.Length - 1 To 0 Step - 1
		If (Translate.Cmmn_IsDigit(fldb(i))) = false Then fldb = fldb.Remove(i,1)
	Next
	' Same single-byte handling as ChipDeductionType, so a value of 0 is written as 0x0C.
	j = -1
	k = Translate.Cmmn_ChrToInt(fldb(fldb.Length - 1))
	pvFieldsIntern._sqlTailBcd(0) = l + k*16
	For i = fldb.Length - 2 To 1 Step - 2
		if j <= 0 then exit for
		k = Translate.Cmmn_ChrToInt(fldb(i))
		m = Translate.Cmmn_ChrToInt(fldb(i-1))
		pvFieldsIntern._sqlTailBcd(j) = k + m*16
		j = j-1
	Next
	if (i >= 0) AndAlso (j >= 0) then
		pvFieldsIntern._sqlTailBcd(j) = Translate.Cmmn_ChrToInt(fldb(i))
		j = j-1
	End if
	For i = j To 0 Step - 1
		pvFieldsIntern._sqlTailBcd(i) = 0
	Next
	pvFieldsIntern.z_161_filler_nullable = 0
	' The 50-character tail is padded in the same way as the record's first text field.
	pvFieldsIntern._paddingChars = pvFields.fldfiller.PadRight(50).ToCharArray
	' Writes the finished 212-byte image into the buffer the caller allocated. The caller then
	' hands that buffer to the engine.
	Marshal.StructureToPtr(pvFieldsIntern,pPtr2,true)
End Sub

'btrOpen
Public Overridable Function btrOpen (ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
	' A character from Translate.Cmmn_GetChar(&H20) is appended, and its byte is later overwritten
	' with the terminator. The path bytes are therefore followed directly by a zero byte.
	Dim pDataPath As String = pvDataPath & Translate.Cmmn_GetChar(&H20)
	Dim pOwnerName As IntPtr
	Dim pOwnerNameLen As Int16

	Dim pFilePath As IntPtr
	' The length is the byte count of the extended path plus one. For a path of 10 single-byte
	' characters that is 12: bytes 0 to 10 are copied, and byte 10 is then set to 0.
	Dim pFilePathLen As Int16 = cInt((System.Text.Encoding.Default.GetByteCount(pDataPath) + 1))
	pFilePath = Marshal.AllocHGlobal(cInt((pFilePathLen)))

	' An empty or whitespace-only owner sends IntPtr.Zero with length 0. Otherwise the name and a
	' zero terminator are copied into their own buffer, whose length counts the terminator.
	If (pvOwnerName.Trim.Length = 0 ) Then
		pOwnerNameLen = cInt((0))
		pOwnerName = IntPtr.Zero
	Else
		pOwnerNameLen = cInt((pvOwnerName.Length + 1))
		pOwnerName = Marshal.AllocHGlobal(cInt((pOwnerNameLen)))
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName),0,pOwnerName,pOwnerNameLen-1)
		Translate.Cmmn_WriteByte(pOwnerName,pOwnerNameLen-1,cInt((&H0)))
	End If
	Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath),0,pFilePath,pFilePathLen-1)
	Translate.Cmmn_WriteByte(pFilePath,pFilePathLen-2,cInt((&H0)))

	Dim pStatus As Int16
	' Operation 0. The owner name travels in the data-buffer slot, the path in the key-buffer slot
	' with length 255, and the open mode in the key-number slot.
	pStatus = Func.BTRCALLID( cInt((0)), pvPB, pOwnerName, pOwnerNameLen, pFilePath, cInt((255)), cInt((cInt((Mode)))), ClientId)

	' The owner buffer is freed only when one was allocated, which a length above 0 shows.
	If pOwnerNameLen > cInt((0)) Then Marshal.FreeHGlobal(pOwnerName)
	Marshal.FreeHGlobal(pFilePath)
	Return pStatus
End Function

''' <summary>
''' Same steps as the overload above, calling Func.BTRCALL without a client id.
''' </summary>
Public Overridable Function btrOpen (ByVal Mode As OpenModes) As Int16
	Dim pDataPath As String = pvDataPath & Translate.Cmmn_GetChar(&H20)
	Dim pOwnerName As IntPtr
	Dim pOwnerNameLen As Int16

	Dim pFilePath As IntPtr
	Dim pFilePathLen As Int16 = cInt((System.Text.Encoding.Default.GetByteCount(pDataPath) + 1))
	pFilePath = Marshal.AllocHGlobal(cInt((pFilePathLen)))

	If (pvOwnerName.Trim.Length = 0 ) Then
		pOwnerNameLen = cInt((0))
		pOwnerName = IntPtr.Zero
	Else
		pOwnerNameLen = cInt((pvOwnerName.Length + 1))
		pOwnerName = Marshal.AllocHGlobal(cInt((pOwnerNameLen)))
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName),0,pOwnerName,pOwnerNameLen-1)
		Translate.Cmmn_WriteByte(pOwnerName,pOwnerNameLen-1,cInt((&H0)))
	End If
	Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath),0,pFilePath,pFilePathLen-1)
	Translate.Cmmn_WriteByte(pFilePath,pFilePathLen-2,cInt((&H0)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL( cInt((0)), pvPB, pOwnerName, pOwnerNameLen, pFilePath, cInt((255)), cInt((cInt((Mode)))))

	If pOwnerNameLen > cInt((0)) Then Marshal.FreeHGlobal(pOwnerName)
	Marshal.FreeHGlobal(pFilePath)
	Return pStatus
End Function

'btrClose
Public Overridable Function btrClose (ByVal ClientId As Byte()) As Int16
	' Operation 1 with no data or key buffer; the engine works from pvPB alone.
	Return Func.BTRCALLID( cInt((1)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
End Function

Public Overridable Function btrClose () As Int16
	Return Func.BTRCALL( cInt((1)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)))
End Function

'btrInsert
Public Overridable Function btrInsert (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	' Writes Fields as a new record. StructtoDB fills the 212-byte buffer and operation 2 sends
	' it. The key buffer the engine returns is handed to KBtoVar only on status 0 with a key
	' number of 0 or more.
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	' The Finally block frees both buffers even when StructtoDB throws, for example on a text
	' field that holds Nothing.
	Try
	StructtoDB(pPtr1)
	pStatus = Func.BTRCALLID( cInt((2)), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	' With NoCurrencyChange (-1) this test fails, so KBtoVar is skipped even when the insert
	' succeeds.
	If cInt((Key_nr)) >= cInt((0)) AndAlso pStatus = cInt((0)) Then
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Finally
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)
	End Try

	Return pStatus

End Function

Public Overridable Function btrInsert (ByVal Key_nr As KeyName) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	Try
	StructtoDB(pPtr1)
	' Same as the client-id overload, calling Func.BTRCALL.
	pStatus = Func.BTRCALL( cInt((2)), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If cInt((Key_nr)) >= cInt((0)) AndAlso pStatus = cInt((0)) Then
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Finally
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)
	End Try

	Return pStatus

End Function

'btrUpdate
Public Overridable Function btrUpdate (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	' Same steps as btrInsert with operation 3. The current Fields are written over the record
	' that pvPB refers to, as left by an earlier get or step.
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	Try
	StructtoDB(pPtr1)
	pStatus = Func.BTRCALLID( cInt((3)), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If cInt((Key_nr)) >= cInt((0)) AndAlso pStatus = cInt((0)) Then
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Finally
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)
	End Try

	Return pStatus

End Function

Public Overridable Function btrUpdate (ByVal Key_nr As KeyName) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	Try
	StructtoDB(pPtr1)
	pStatus = Func.BTRCALL( cInt((3)), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If cInt((Key_nr)) >= cInt((0)) AndAlso pStatus = cInt((0)) Then
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Finally
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)
	End Try

	Return pStatus

End Function

'btrDelete
Public Overridable Function btrDelete (ByVal ClientId As Byte()) As Int16
	' Operation 4 sends no data or key. The record removed is the one pvPB refers to after an
	' earlier get or step.
	Return Func.BTRCALLID( cInt((4)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
End Function

Public Overridable Function btrDelete () As Int16
	Return Func.BTRCALL( cInt((4)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)))
End Function

'btrGetEqual
Public Overridable Function btrGetEqual (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	' Forwards with NoRecordLock, so the call uses plain operation 5.
	Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetEqual (ByVal Key_nr As KeyName) As Int16
	Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' VartoKB fills the key buffer for Key_nr before the call, and operation 5 plus Lock_Bias then
''' reads the matching record. On status 0 the record goes through DBtoStruct into Fields and the
''' key buffer goes to KBtoVar. On any other status Fields keeps its old values.
''' </summary>
Public Overridable Function btrGetEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	' Lock arithmetic: Single_No_Wait_Record_Lock gives 200 + 5 = 205.
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 5))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

''' <summary>
''' Overload without a client id; the steps are otherwise identical.
''' </summary>
Public Overridable Function btrGetEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 5))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetNext
Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	' Operation 6 plus the lock. VartoKB refills the key buffer before each call, so the search
	' starts from what VartoKB writes, not from a buffer an earlier call returned.
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetNext (ByVal Key_nr As KeyName) As Int16
	Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Lets a caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte buffer
''' is allocated, filled once by VartoKB and handed back through KeyBuffer. Later calls with that
''' pointer send it unchanged, so the engine continues from the key it last wrote there. KBtoVar is
''' not called in either branch.
''' </summary>
Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Marshal.AllocHGlobal(cInt((pbKBL)))
		VartoKB(KeyBuffer,cInt((cInt((Key_nr)))))
		pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	Else
		pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	End If
	' Only the data buffer is freed here. KeyBuffer stays with the caller, who frees it with
	' Marshal.FreeHGlobal when finished.
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	If KeyBuffer.Equals(IntPtr.Zero ) Then
		KeyBuffer = Marshal.AllocHGlobal(cInt((pbKBL)))
		VartoKB(KeyBuffer,cInt((cInt((Key_nr)))))
		pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	Else
		pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 6))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

''' <summary>
''' Forwards with NoRecordLock. KeyBuffer is passed on by reference, so a buffer allocated in the
''' target overload reaches this caller.
''' </summary>
Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
	Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetNext (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
	Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
End Function

'btrGetPrevious
Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	' Operation 7 plus the lock, with the same buffer handling as btrGetNext.
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName) As Int16
	Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Same caller-owned key buffer scheme as the ByRef btrGetNext, using operation 7.
''' </summary>
Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Marshal.AllocHGlobal(cInt((pbKBL)))
		VartoKB(KeyBuffer,cInt((cInt((Key_nr)))))
		pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	Else
		pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	If KeyBuffer.Equals(IntPtr.Zero ) Then
		KeyBuffer = Marshal.AllocHGlobal(cInt((pbKBL)))
		VartoKB(KeyBuffer,cInt((cInt((Key_nr)))))
		pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	Else
		pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 7))), pvPB, pPtr1, pBufferLen, KeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
		If pStatus = cInt((0)) Then
		DBtoStruct(pPtr1,pBufferLen)
		End If
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

''' <summary>
''' Forwards by reference, so the caller receives any key buffer the target allocates and must free
''' it.
''' </summary>
Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
	Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetPrevious (ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
	Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
End Function

'btrGetGreater
Public Overridable Function btrGetGreater (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetGreater (ByVal Key_nr As KeyName) As Int16
	Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 8 plus the lock, searched from the key that VartoKB writes. On success both Fields and
''' the key buffer are handed on.
''' </summary>
Public Overridable Function btrGetGreater (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 8))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetGreater (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 8))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetGreaterThanOrEqual
Public Overridable Function btrGetGreaterThanOrEqual (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetGreaterThanOrEqual (ByVal Key_nr As KeyName) As Int16
	Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 9 plus the lock; the buffer handling is the same as in btrGetGreater.
''' </summary>
Public Overridable Function btrGetGreaterThanOrEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 9))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetGreaterThanOrEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 9))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetLessThan
Public Overridable Function btrGetLessThan (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetLessThan (ByVal Key_nr As KeyName) As Int16
	Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 10 plus the lock; the buffer handling is the same as in btrGetGreater.
''' </summary>
Public Overridable Function btrGetLessThan (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 10))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetLessThan (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 10))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetLessThanOrEqual
Public Overridable Function btrGetLessThanOrEqual (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetLessThanOrEqual (ByVal Key_nr As KeyName) As Int16
	Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 11 plus the lock; the buffer handling is the same as in btrGetGreater.
''' </summary>
Public Overridable Function btrGetLessThanOrEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 11))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetLessThanOrEqual (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	VartoKB(pKeyBuffer,cInt((cInt((Key_nr)))))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 11))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetFirst
Public Overridable Function btrGetFirst (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetFirst (ByVal Key_nr As KeyName) As Int16
	Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 12 plus the lock. VartoKB is not called, so the key buffer goes to the engine
''' unfilled. On status 0, DBtoStruct and KBtoVar run as in the other get methods.
''' </summary>
Public Overridable Function btrGetFirst (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 12))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetFirst (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 12))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetLast
Public Overridable Function btrGetLast (ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
	Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetLast (ByVal Key_nr As KeyName) As Int16
	Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 13 plus the lock; like btrGetFirst, it sends the key buffer without filling it.
''' </summary>
Public Overridable Function btrGetLast (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 13))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetLast (ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 13))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	KBtoVar(pKeyBuffer,cInt((cInt((Key_nr)))))
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrGetStat
Public Overridable Function btrGetStat () As Int16
	' Operation 15 with key number -1 into the 212-byte buffer. On status 0 the header is read: an
	' Int16 record length at offset 0, an Int16 page size at 2, the index count and file version
	' as single bytes at 4 and 5, and an Int32 record count at 6. On failure pvStatInfo keeps its
	' previous values. This operation has no client-id form.
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL( cInt((15)), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((-1)))
	If pStatus = cInt((0)) Then
	pvStatInfo.RecordLength = translate.Cmmn_ReadInt16(pPtr1,0)
	End If
	If pStatus = cInt((0)) Then
	pvStatInfo.PageSize = translate.Cmmn_ReadInt16(pPtr1,2)
	End If
	If pStatus = cInt((0)) Then
	pvStatInfo.NrOfIndexes = translate.Cmmn_ReadByte(pPtr1,4)
	End If
	If pStatus = cInt((0)) Then
	pvStatInfo.FileVersion = translate.Cmmn_ReadByte(pPtr1,5)
	End If
	If pStatus = cInt((0)) Then
	pvStatInfo.RecordCount = translate.Cmmn_ReadInt32(pPtr1,6)
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrSetDirectory
Public Overridable Function btrSetDirectory (ByVal ClientId As Byte()) As Int16
	' pvDirectory is copied as default-encoding bytes, followed by a zero terminator, into a
	' buffer one byte longer than its byte count; for example, 4 bytes of text go into a 5-byte
	' buffer. The buffer is sent in the key-buffer slot of operation 17, and no position block is
	' passed.
	Dim pDirectoryName As IntPtr = Marshal.AllocHGlobal(cInt((System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)))
	Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory),0,pDirectoryName,System.Text.Encoding.Default.GetByteCount(pvDirectory))
	Translate.Cmmn_WriteByte(pDirectoryName,System.Text.Encoding.Default.GetByteCount(pvDirectory),cInt((&H0)))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((17)), Nothing, IntPtr.Zero, cInt((0)), pDirectoryName, cInt((0)), cInt((0)), ClientId)
	Marshal.FreeHGlobal(pDirectoryName)
	Return pStatus
End Function

Public Overridable Function btrSetDirectory () As Int16
	Dim pDirectoryName As IntPtr = Marshal.AllocHGlobal(cInt((System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)))
	Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory),0,pDirectoryName,System.Text.Encoding.Default.GetByteCount(pvDirectory))
	Translate.Cmmn_WriteByte(pDirectoryName,System.Text.Encoding.Default.GetByteCount(pvDirectory),cInt((&H0)))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((17)), Nothing, IntPtr.Zero, cInt((0)), pDirectoryName, cInt((0)), cInt((0)))
	Marshal.FreeHGlobal(pDirectoryName)
	Return pStatus
End Function

'btrGetDirectory
Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr as Int16, ByVal ClientId As Byte()) As Int16
	' Operation 18 with Disk_Drive_nr in the key-number slot. On status 0 the 255-byte buffer is
	' read as an ANSI string up to its first zero byte and becomes pvDirectory; on failure
	' pvDirectory is left unchanged.
	Dim pDirectoryName As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((18)), Nothing, IntPtr.Zero, cInt((0)), pDirectoryName, cInt((pbKBL)), Disk_Drive_nr, ClientId)
	If pStatus = cInt((0)) Then
	pvDirectory = Marshal.PtrToStringAnsi(pDirectoryName)
	End If
	Marshal.FreeHGlobal(pDirectoryName)
	Return pStatus
End Function

Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr as Int16) As Int16
	Dim pDirectoryName As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((18)), Nothing, IntPtr.Zero, cInt((0)), pDirectoryName, cInt((pbKBL)), Disk_Drive_nr)
	If pStatus = cInt((0)) Then
	pvDirectory = Marshal.PtrToStringAnsi(pDirectoryName)
	End If
	Marshal.FreeHGlobal(pDirectoryName)
	Return pStatus
End Function

'btrGetPosition
Public Overridable Function btrGetPosition (ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
	' Operation 22. Position must point to at least 4 writable bytes, and that memory is what the
	' engine fills. The same 4-byte value is what btrGetDirectRecord and btrUnlock take.
	Return Func.BTRCALLID(cInt((22)), pvPB, Position, cInt((4)), IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
End Function

Public Overridable Function btrGetPosition (ByRef Position As IntPtr) As Int16
	Return Func.BTRCALL(cInt((22)), pvPB, Position, cInt((4)), IntPtr.Zero, cInt((0)), cInt((0)))
End Function

'btrGetDirectRecord
Public Overridable Function btrGetDirectRecord (ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
	Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrGetDirectRecord (ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
	Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' The 4 bytes at Position are copied to the start of the data buffer, which carries the position
''' into operation 23 plus the lock; the same buffer then receives the record. Key_nr fills the
''' key-number slot, but the returned key buffer is not passed to KBtoVar.
''' </summary>
Public Overridable Function btrGetDirectRecord (ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Translate.Cmmn_WriteInt32(pPtr1,0,Translate.Cmmn_ReadInt32(Position,0))
	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 23))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrGetDirectRecord (ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))
	Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))

	Translate.Cmmn_WriteInt32(pPtr1,0,Translate.Cmmn_ReadInt32(Position,0))
	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 23))), pvPB, pPtr1, pBufferLen, pKeyBuffer, cInt((pbKBL)), cInt((cInt((Key_nr)))))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pKeyBuffer)
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function


'btrStepNext
Public Overridable Function btrStepNext (ByVal ClientId As Byte()) As Int16
	Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrStepNext () As Int16
	Return btrStepNext(RecordLocks.NoRecordLock)
End Function

''' <summary>
''' The step operations (24 here, then 33, 34 and 35) send no key buffer (IntPtr.Zero, length 0), so
''' a successful call changes only Fields.
''' </summary>
Public Overridable Function btrStepNext (ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 24))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrStepNext (ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 24))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrUnlock
Public Overridable Function btrUnlock (ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
	' A zero Position sends a data length of 0, and any other pointer a length of 4, the size
	' btrGetPosition fills. UnlockKey goes in the key-number slot of operation 27.
	Dim pPosLen As Int16
	If Position = IntPtr.Zero OrElse Position = IntPtr.Zero Then
		pPosLen = cInt((0))
	Else
		pPosLen = cInt((4))
	End If
	Return Func.BTRCALLID( cInt((27)), pvPB, Position, pPosLen, IntPtr.Zero, cInt((0)), cInt((cInt((UnlockKey)))), ClientId)
End Function

Public Overridable Function btrUnlock (ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
	Dim pPosLen As Int16
	If Position = IntPtr.Zero OrElse Position = IntPtr.Zero Then
		pPosLen = cInt((0))
	Else
		pPosLen = cInt((4))
	End If
	Return Func.BTRCALL( cInt((27)), pvPB, Position, pPosLen, IntPtr.Zero, cInt((0)), cInt((cInt((UnlockKey)))))
End Function

'btrClearOwner
Public Overridable Function btrClearOwner (ByVal ClientId As Byte()) As Int16
	' Operation 30 with no buffers, acting on the file that pvPB refers to.
	Return Func.BTRCALLID( cInt((30)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
End Function

Public Overridable Function btrClearOwner () As Int16
	Return Func.BTRCALL( cInt((30)), pvPB, IntPtr.Zero, cInt((0)), IntPtr.Zero, cInt((0)), cInt((0)))
End Function

'btrStepFirst
Public Overridable Function btrStepFirst (ByVal ClientId As Byte()) As Int16
	Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrStepFirst () As Int16
	Return btrStepFirst(RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 33 plus the lock. Like the other step methods, it uses no key buffer.
''' </summary>
Public Overridable Function btrStepFirst (ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 33))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrStepFirst (ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 33))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrStepLast
Public Overridable Function btrStepLast (ByVal ClientId As Byte()) As Int16
	Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrStepLast () As Int16
	Return btrStepLast(RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 34 plus the lock. Like the other step methods, it uses no key buffer.
''' </summary>
Public Overridable Function btrStepLast (ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 34))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrStepLast (ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 34))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrStepPrevious
Public Overridable Function btrStepPrevious (ByVal ClientId As Byte()) As Int16
	Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
End Function

Public Overridable Function btrStepPrevious () As Int16
	Return btrStepPrevious(RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 35 plus the lock. Like the other step methods, it uses no key buffer.
''' </summary>
Public Overridable Function btrStepPrevious (ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALLID(cInt((cInt((cInt((Lock_Bias))) + 35))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)), ClientId)
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

Public Overridable Function btrStepPrevious (ByVal Lock_Bias As RecordLocks) As Int16
	Dim pPtr1 As IntPtr = Nothing
	Dim pBufferLen As Int16 = cInt((212))
	pPtr1 = Marshal.AllocHGlobal(cInt((pBufferLen)))

	Dim pStatus As Int16
	pStatus = Func.BTRCALL(cInt((cInt((cInt((Lock_Bias))) + 35))), pvPB, pPtr1, pBufferLen, IntPtr.Zero, cInt((0)), cInt((0)))
	If pStatus = cInt((0)) Then
	DBtoStruct(pPtr1,pBufferLen)
	End If
	Marshal.FreeHGlobal(pPtr1)

	Return pStatus

End Function

'btrInsertExtended
Public Overridable Function btrInsertExtended(ByVal Key_nr as KeyName, ByVal ClientId As Byte()) As Int16
' The buffer holds 214 bytes per element of Fields_ext plus 2, so 3 records need 644 bytes;
' VartoDB_ext fills it. At 154 elements the length would be 32958, which no longer fits the Int16
' it is stored in, so 153 elements is the most that fits.
Dim pDataBufferLength, pKeyBufferLength as Int16
Dim pDataBuffer, pKeyBuffer as IntPtr
Dim pStatus as Int16
pDataBufferLength = 214 * pvFieldsExtr.Length + 2
pDataBuffer = Marshal.AllocHGlobal(pDataBufferLength)
pKeyBufferLength = pbKBL
pKeyBuffer = Marshal.AllocHGlobal(pKeyBufferLength)
VartoDB_ext(pDataBuffer)
' Operation 40. KBtoVar follows only on status 0 with a key number of 0 or more.
pStatus = Func.BTRCALLID(40,pvPB,pDataBuffer,pDatabufferLength,pKeyBuffer,pKeyBufferLength,Key_Nr,ClientId)
If Key_Nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKeyBuffer,Key_Nr)
' The first two bytes are read after the call whatever the status, so ExtendedStatInfo is always
' updated.
pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pDataBuffer,0)
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pDataBuffer)
Return pStatus
End Function

Public Overridable Function btrInsertExtended(ByVal Key_nr as KeyName) As Int16
Dim pDataBufferLength, pKeyBufferLength as Int16
Dim pDataBuffer, pKeyBuffer as IntPtr
Dim pStatus as Int16
pDataBufferLength = 214 * pvFieldsExtr.Length + 2
pDataBuffer = Marshal.AllocHGlobal(pDataBufferLength)
pKeyBufferLength = pbKBL
pKeyBuffer = Marshal.AllocHGlobal(pKeyBufferLength)
VartoDB_ext(pDataBuffer)
pStatus = Func.BTRCALL(40,pvPB,pDataBuffer,pDatabufferLength,pKeyBuffer,pKeyBufferLength,Key_Nr)
If Key_Nr >= 0 AndAlso pStatus = 0 Then KBtoVar(pKeyBuffer,Key_Nr)
pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pDataBuffer,0)
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pDataBuffer)
Return pStatus
End Function

'btrGetByPercentage
Public Overridable Function btrGetByPercentage(ByVal Key_nr as KeyName, ByVal Percentage as Int16, ByVal ClientId As Byte()) As Int16
Return btrGetByPercentage(Key_nr,Percentage,RecordLocks.NoRecordLock,ClientId)
End Function

Public Overridable Function btrGetByPercentage(ByVal Key_nr as KeyName, ByVal Percentage as Int16) As Int16
Return btrGetByPercentage(Key_nr,Percentage,RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Percentage is written as an Int16 at offset 0 of the data buffer, and the same buffer then
''' receives the record. It goes through DBtoStruct only on status 0.
''' </summary>
Public Overridable Function btrGetByPercentage(ByVal Key_nr as KeyName, ByVal Percentage as Int16, ByVal Lock_Bias as RecordLocks, ByVal ClientId As Byte()) As Int16
Dim pBufferLen as Int16
Dim pBuffer as IntPtr
Dim pStatus as Int16
pBufferLen = 212
pBuffer = Marshal.AllocHGlobal(pBufferLen)
Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))
Translate.Cmmn_WriteInt16(pBuffer,0,Percentage)
' Operation 44 plus the lock bias. The key buffer receives the key, but Keys stay as they were.
pStatus = Func.BTRCALLID(44 + cInt(Lock_Bias),pvPB,pBuffer,pBufferLen,pKeyBuffer,cInt((pbKBL)),Key_nr,ClientId)
If pStatus = 0 Then
	DBtoStruct(pBuffer,pBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pBuffer)
Return pStatus
End Function

''' <summary>
''' Overload without a client id; the steps are otherwise the same.
''' </summary>
Public Overridable Function btrGetByPercentage(ByVal Key_nr as KeyName, ByVal Percentage as Int16, ByVal Lock_Bias as RecordLocks) As Int16
Dim pBufferLen as Int16
Dim pBuffer as IntPtr
Dim pStatus as Int16
pBufferLen = 212
pBuffer = Marshal.AllocHGlobal(pBufferLen)
Dim pKeyBuffer As IntPtr = Marshal.AllocHGlobal(cInt((pbKBL)))
Translate.Cmmn_WriteInt16(pBuffer,0,Percentage)
pStatus = Func.BTRCALL(44 + cInt(Lock_Bias),pvPB,pBuffer,pBufferLen,pKeyBuffer,cInt((pbKBL)),Key_nr)
If pStatus = 0 Then
	DBtoStruct(pBuffer,pBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pBuffer)
Return pStatus
End Function

'btrFindPercentage
Public Overridable Function btrFindPercentage(ByVal Key_nr as KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
' VartoKB fills the key buffer and operation 45 writes into a 4-byte data buffer. On status 0 its
' first two bytes become Percentage, a value btrGetByPercentage accepts. On any other status
' Percentage keeps the caller's value.
Dim pPosLen as Int16
Dim pPos as IntPtr
Dim pStatus as Int16
Dim pKeyBufferLength as Int16
Dim pKeyBuffer as IntPtr


pPosLen = 4
pPos = Marshal.AllocHGlobal(pPosLen)
pKeyBufferLength = pbKBL
pKeyBuffer = Marshal.AllocHGlobal(pKeyBufferLength)
VartoKB(pKeyBuffer,Key_nr)
pStatus = Func.BTRCALLID(45,pvPB,pPos,pPosLen,pKeyBuffer,pKeyBufferLength,Key_nr,ClientId)
If pStatus = 0 Then
	Percentage = Translate.Cmmn_ReadInt16(pPos,0)
End If
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pPos)
Return pStatus
End Function


''' <summary>
''' Overload without a client id; Percentage is likewise left unchanged on failure.
''' </summary>
Public Overridable Function btrFindPercentage(ByVal Key_nr as KeyName, ByRef Percentage As Int16) As Int16
Dim pPosLen as Int16
Dim pPos as IntPtr
Dim pStatus as Int16
Dim pKeyBufferLength as Int16
Dim pKeyBuffer as IntPtr


pPosLen = 4
pPos = Marshal.AllocHGlobal(pPosLen)
pKeyBufferLength = pbKBL
pKeyBuffer = Marshal.AllocHGlobal(pKeyBufferLength)
VartoKB(pKeyBuffer,Key_nr)
pStatus = Func.BTRCALL(45,pvPB,pPos,pPosLen,pKeyBuffer,pKeyBufferLength,Key_nr)
If pStatus = 0 Then
	Percentage = Translate.Cmmn_ReadInt16(pPos,0)
End If
Marshal.FreeHGlobal(pKeyBuffer)
Marshal.FreeHGlobal(pPos)
Return pStatus
End Function

''' <summary>
''' Holds key 0, the only index declared here, as one text segment. Each level is a class, so
''' objects reached through the properties are shared rather than copied.
''' </summary>
Public Class KeysStruct
	Private idx00_key0_priv As GuidKeySegment = New GuidKeySegment()

	Public Property idx00_key0 As GuidKeySegment
		Get
			Return idx00_key0_priv
		End Get
		Set (ByVal Value As GuidKeySegment)
			idx00_key0_priv = Value
		End Set
	End Property

	''' <summary>
	''' The single text segment of key 0.
	''' </summary>
	Public Class GuidKeySegment
		Private sgm00_przlguid_priv As String = String.Empty

		Public Property _guidSegment As String
			Get
				Return sgm00_przlguid_priv
			End Get
			Set (ByVal Value As String)
				sgm00_przlguid_priv = Value
			End Set
		End Property
	End Class

End Class

End Class
