Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports lybtrcom

Partial Public Class tblkabdsqlfilter
	''' <summary>
	''' Instantiate the file kabdsqlfilter.mkd for processing.
	''' </summary>
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Instantiate the file kabdsqlfilter.mkd for processing.
	''' </summary>
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Instantiate the file dataPath\kabdsqlfilter.mkd for processing.
	''' </summary>
	Public Sub New(ByVal DataPath As String)
		' Only the directory is replaced; the file name is kept from the default path. For
		' example, DataPath "D:\Data" gives "D:\Data\kabdsqlfilter.mkd".
		pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Instantiate the file dataPath\kabdsqlfilter.mkd for processing.
	''' </summary>
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Between btrOpen and btrClose the engine owns the contents of this 128-byte block. It is
	''' passed unchanged to every file call, so one instance serves one open file at a time.
	''' </summary>
	Private pvPB(127) As Byte                                                                              'position block needed by btrieve
	''' <summary>
	''' This is the key buffer size allocated and passed by Insert, Update, Get Directory and Find
	''' Percentage.
	''' </summary>
	Private Shadows pbKBL As Short = 255                                                                   'Key buffer length needed by Btrieve
	Private pvPtr As IntPtr
	Private pvStBld As New System.Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As GCHandle
	Private pvaBt(500) As Byte                                                                             'local byte array
	Private pva16(0) As UShort                                                                             'local short array
	Private pva32(0) As UInteger                                                                           'local int32 array
	Private pva64(0) As ULong                                                                              'local int64 array
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double
	''' <summary>
	''' This path is used as is unless a constructor with DataPath or the DataPath property changes
	''' it.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kabdsqlfilter.mkd" 'use this path for path information if the OpenPath is not set.
	Private pvDirectory As String = String.Empty                                     'it is the actives default directory.
	Private pvOwnerName As String = String.Empty
	Private pvKeys As New KeysStruct
	Private pvTrimStrings As Boolean = False
	Private pvFields As New FieldsClass
	''' <summary>
	''' Nothing until Fields_ext is set, and btrInsertExtended needs it.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' Filled with the inserted count by btrInsertExtended.
	''' </summary>
	Private pvStatExt As Globals.StatExtended
	Private pvStatInfo As Globals.StatInfo
	Public Enum KeyName
		''' <summary>
		''' A key number of -1 asks the engine to keep the current position, with no currency
		''' change.
		''' </summary>
		NoCurrencyChange = -1
	End Enum

	''' <summary>
	''' Sent in the key number slot of Open; Normal (0) opens with no special mode.
	''' </summary>
	Public Enum OpenModes
		Accelerated = -1
		Read_Only = -2
		Verify = -3                                                               'not in the help for pervasive psql6,but Btratype include it
		Exclusive = -4
		Normal = 0
		Single_Engine_File_Sharing = -32
		Multi_Engine_File_Sharing = -64
	End Enum
	Public Enum RecordLocks
		''' <summary>
		''' Lock values are multiples of 100 that are added to the operation code. For example,
		''' Single_Wait_Record_Lock with Step Next (24) gives 124. NoRecordLock is 0 and leaves the
		''' code unchanged.
		''' </summary>
		NoRecordLock = ((0 * 100) + 0)
		Single_Wait_Record_Lock = (1 * 100)
		Single_No_Wait_Record_Lock = (2 * 100)
		Multiple_Wait_Record_Lock = (3 * 100)
		Multiple_No_Wait_Record_Lock = (4 * 100)
	End Enum
	Public Enum Unlock
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum
	''' <summary>
	''' The field sizes add up to the record length: 4 + 26 + 41 + 51 + 501 + 4 + 501 + 1 = 1129,
	''' the length passed to every read and write in this class. Pack 1 keeps the fields unpadded. A
	''' change to any field size must also change Size and every 1129 in this class.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, Size:=1129)> _
	Friend Structure FieldsClass_priv
		Friend FilterId As Integer

		''' <summary>
		''' ByValTStr stores at most sizeconst - 1 characters plus a terminating zero. FilterName
		''' therefore keeps 25 characters, and longer values are cut when the record is written.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=26)> _
		Friend FilterName As String

		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=41)> _
		Friend ColumnName As String

		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=51)> _
		Friend ColumnSort As String

		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=501)> _
		Friend ColumnOperator As String

		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=4)> _
		Friend ColumnLogicalOperator As String

		<MarshalAs(UnmanagedType.ByValTStr, sizeconst:=501)> _
		Friend ColumnValue As String

		Friend Flags As Byte
		Friend Sub initi()
		End Sub
	End Structure

	''' <summary>
	''' Fields in kabdsqlfilter
	''' </summary>
	Public Class FieldsClass
		Implements INotifyPropertyChanged
		Private fldfilterid_priv As Integer = 0                                                            'Element (1)
		''' <summary> Notification property value Change </summary>
		Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)                           ' Property changed  Function
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub
		Private fldfiltername_priv As String = String.Empty                                                'Element (2)
		Private fldcolname_priv As String = String.Empty                                                   'Element (3)
		Private fldcolsort_priv As String = String.Empty                                                   'Element (4)
		Private fldcoloperator_priv As String = String.Empty                                               'Element (5)
		Private fldcollogicaloperator_priv As String = String.Empty                                        'Element (6)
		Private fldcolvalue_priv As String = String.Empty                                                  'Element (7)
		Private fldcolhidden_priv As Boolean = False                                                       'Element (8)
		Private fldstandard_priv As Boolean = False                                                        'Element (9)

		Public Property fldfilterid() As Integer
			Get
				Return fldfilterid_priv
			End Get
			Set(ByVal Value As Integer)
				' Returns before assigning when the value is unchanged, so PropertyChanged fires
				' only on real changes. A record read by DBtoStruct therefore raises events only
				' for fields that differ from the previous record.
				If fldfilterid_priv = Value Then Return
				fldfilterid_priv = Value
				OnPropertyChanged("fldfilterid")
			End Set
		End Property
		Public Property fldfiltername() As String
			Get
				Return fldfiltername_priv
			End Get
			Set(ByVal Value As String)
				' Visual Basic "=" treats Nothing and String.Empty as equal. Setting one while the
				' other is held raises no event and keeps the old value.
				If fldfiltername_priv = Value Then Return
				fldfiltername_priv = Value
				OnPropertyChanged("fldfiltername")
			End Set
		End Property
		Public Property fldcolname() As String
			Get
				Return fldcolname_priv
			End Get
			Set(ByVal Value As String)
				If fldcolname_priv = Value Then Return
				fldcolname_priv = Value
				OnPropertyChanged("fldcolname")
			End Set
		End Property
		Public Property fldcolsort() As String
			Get
				Return fldcolsort_priv
			End Get
			Set(ByVal Value As String)
				If fldcolsort_priv = Value Then Return
				fldcolsort_priv = Value
				OnPropertyChanged("fldcolsort")
			End Set
		End Property
		Public Property fldcoloperator() As String
			Get
				Return fldcoloperator_priv
			End Get
			Set(ByVal Value As String)
				If fldcoloperator_priv = Value Then Return
				fldcoloperator_priv = Value
				OnPropertyChanged("fldcoloperator")
			End Set
		End Property
		Public Property fldcollogicaloperator() As String
			Get
				Return fldcollogicaloperator_priv
			End Get
			Set(ByVal Value As String)
				If fldcollogicaloperator_priv = Value Then Return
				fldcollogicaloperator_priv = Value
				OnPropertyChanged("fldcollogicaloperator")
			End Set
		End Property
		Public Property fldcolvalue() As String
			Get
				Return fldcolvalue_priv
			End Get
			Set(ByVal Value As String)
				If fldcolvalue_priv = Value Then Return
				fldcolvalue_priv = Value
				OnPropertyChanged("fldcolvalue")
			End Set
		End Property
		Public Property fldcolhidden() As Boolean
			Get
				Return fldcolhidden_priv
			End Get
			Set(ByVal Value As Boolean)
				If fldcolhidden_priv = Value Then Return
				fldcolhidden_priv = Value
				OnPropertyChanged("fldcolhidden")
			End Set
		End Property
		Public Property fldstandard() As Boolean
			Get
				Return fldstandard_priv
			End Get
			Set(ByVal Value As Boolean)
				If fldstandard_priv = Value Then Return
				fldstandard_priv = Value
				OnPropertyChanged("fldstandard")
			End Set
		End Property

	End Class
	Public Class KeysStruct
	End Class

	''' <summary>
	''' Forwards to the current Fields object. Every successful read from the file overwrites these
	''' values.
	''' </summary>
	Public Property fldfilterid() As Integer
		Get
			Return pvFields.fldfilterid
		End Get
		Set(ByVal Value As Integer)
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

	''' <summary>
	''' Gets or sets the full path of the file kabdsqlfilter.mkd.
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
	''' The property is for the pervasive sql use. 
	''' The string is the owner name sent when the file is opened.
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
	''' Retrieve or Sets the Default Directory for the Btrieve System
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
	''' Use this Structure do define the keys used by this file. 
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
	''' Trimming the string element's 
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
	''' structur for kabdsqlfilter.mkd
	''' </summary>
	Public Property Fields() As FieldsClass
		Get
			Return pvFields
		End Get
		Set(ByVal Value As FieldsClass)
			' After Fields is replaced, the forwarding properties and later reads act on the new
			' object. Handlers attached to the old object stop receiving changes.
			pvFields = Value
		End Set
	End Property

	Public Property Fields_ext() As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(ByVal value As FieldsClass())
			pvFieldsExtr = value
		End Set
	End Property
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
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
		' The buffer must hold the full 1129-byte record, since the marshaller reads that many
		' bytes.
		pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
		' Values go through the property setters, so listeners on Fields are notified for each
		' changed field.
		pvFields.fldfilterid = pvFieldsIntern.FilterId
		pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.FilterName.Trim, pvFieldsIntern.FilterName)
		pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.ColumnName.Trim, pvFieldsIntern.ColumnName)
		pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.ColumnSort.Trim, pvFieldsIntern.ColumnSort)
		pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.ColumnOperator.Trim, pvFieldsIntern.ColumnOperator)
		pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.ColumnLogicalOperator.Trim, pvFieldsIntern.ColumnLogicalOperator)
		pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.ColumnValue.Trim, pvFieldsIntern.ColumnValue)
		' Only bits 0 and 1 are read. Any other bits of the flag byte are dropped here and written
		' back as zero by StructtoDB.
		pvFields.fldcolhidden = CBool(pvFieldsIntern.Flags And CByte(1))
		pvFields.fldstandard = CBool(pvFieldsIntern.Flags And CByte(2))
	End Sub
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		pvFieldsIntern.FilterId = pvFields.fldfilterid
		pvFieldsIntern.FilterName = pvFields.fldfiltername
		pvFieldsIntern.ColumnName = pvFields.fldcolname
		pvFieldsIntern.ColumnSort = pvFields.fldcolsort
		pvFieldsIntern.ColumnOperator = pvFields.fldcoloperator
		pvFieldsIntern.ColumnLogicalOperator = pvFields.fldcollogicaloperator
		pvFieldsIntern.ColumnValue = pvFields.fldcolvalue
		' pvFieldsIntern still holds the last record read. The flag byte is cleared before the
		' bits are ORed in; otherwise a bit set by an earlier record could never be cleared.
		pvFieldsIntern.Flags = 0
		' CInt(True) is -1 in Visual Basic, with all bits set, so And 1 yields 1 here and And 2 on
		' the next line yields 2; False yields 0. Bit 0 holds fldcolhidden and bit 1 holds
		' fldstandard, matching the masks in DBtoStruct.
		pvFieldsIntern.Flags = CByte(pvFieldsIntern.Flags Or CByte(CInt(pvFields.fldcolhidden) And 1))
		pvFieldsIntern.Flags = CByte(pvFieldsIntern.Flags Or CByte(CInt(pvFields.fldstandard) And 2))
		System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub

	''' <summary>
	''' Opens the specified file. 
	''' The defined elements in the record will be conntected to the btrieve system. 
	''' A User can send an owner name. 
	''' The owner name must be given if the file was prepared with one. 
	''' </summary>
	''' <param name="Mode">OpenModes enumeration Values: see enumeration class.</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <returns>Function Results; 0: Successfull.</returns>
	''' <remarks>
	''' This call is used to makes the File available to the Btr-Application. The position block
	''' of the opened file is kept in pvPB. </remarks>
	Public Overridable Shadows Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
		Dim pvPtr As IntPtr                                                                              'Pointer Variable Fileowner.
		Dim lb As Short                                                                                  'Length of the owner name.
		Dim pvPtr2 As IntPtr                                                                             'Puffer for filename
		' One character is appended so that the zero written at lg - 2 lands on it. The name the
		' engine sees therefore ends right after pvDataPath. For example, a 20-character path
		' gives lg = 22: 21 bytes are copied and the zero goes at offset 20.
		Dim pvPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
		Dim lg As Short = CType(Encoding.Default.GetByteCount(pvPath) + 1, Short)
		pvPtr2 = Marshal.AllocHGlobal(lg)
		' An owner made only of blanks counts as no owner. A non-blank owner is sent untrimmed,
		' spaces included.
		If pvOwnerName.Trim.Length = 0 Then
			lb = 0                                                                                     'Lenght = 0 if there is no owner.
			pvPtr = IntPtr.Zero                                                                         'Pointer = 0,if no owner.
		Else
			lb = CType(pvOwnerName.Length + 1, Short)
			pvPtr = Marshal.AllocHGlobal(lb)
			' Copies lb - 1 bytes, one per character, and the zero then fills the last allocated
			' byte. For example, owner "abc" gives lb = 4, with the zero at offset 3.
			Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr, lb - 1)
			Translate.Cmmn_WriteByte(pvPtr, lb - 1, CByte(0))                                        'Terminate the String
		End If
		Marshal.Copy(Encoding.Default.GetBytes(pvPath), 0, pvPtr2, lg - 1)
		Translate.Cmmn_WriteByte(pvPtr2, lg - 2, 0)         'Set termination character, 0 for C .

		' Operation 0 is Open. The owner name goes in the data buffer, the file name in the key
		' buffer and the open mode in the key number slot. On success the engine fills pvPB, which
		' every later call on this file uses.
		btrOpen = Func.BTRCALLID(0, pvPB, pvPtr, lb, pvPtr2, 255, CType(Mode, Short), ClientId)
		' lb is nonzero only when the owner buffer was allocated, so this test matches the branch
		' above.
		If lb > 0 Then Marshal.FreeHGlobal(pvPtr)                                                     'if there is no owner, then Pointer = 0, else free the memory. 
		Marshal.FreeHGlobal(pvPtr2)
	End Function
	''' <summary>
	''' Opens the specified file. 
	''' The defined elements in the record will be conntected to the btrieve system. 
	''' A User can send an owner name. 
	''' The owner name must be given if the file was prepared with one. 
	''' </summary>
	''' <param name="Mode">OpenModes enumeration Values: see enumeration class.</param>
	''' <returns>Function Results; 0: Successfull.</returns>
	''' <remarks>
	''' This call is used to makes the File available to the Btr-Application. The position block
	''' of the opened file is kept in pvPB. </remarks>
	Public Overridable Shadows Function btrOpen(ByVal Mode As OpenModes) As Short
		Dim pvPtr As IntPtr                                                                              'Pointer Variable Fileowner.
		Dim lb As Short                                                                                  'Length of the owner name.
		Dim pvPtr2 As IntPtr                                                                             'Puffer for filename
		Dim pvPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
		Dim lg As Short = CType(Encoding.Default.GetByteCount(pvPath) + 1, Short)
		pvPtr2 = Marshal.AllocHGlobal(lg)
		If pvOwnerName.Trim.Length = 0 Then
			lb = 0                                                                                     'Lenght = 0 if there is no owner.
			pvPtr = IntPtr.Zero                                                                         'Pointer = 0,if no owner.
		Else
			lb = CType(pvOwnerName.Length + 1, Short)
			pvPtr = Marshal.AllocHGlobal(lb)
			Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr, lb - 1)
			Translate.Cmmn_WriteByte(pvPtr, lb - 1, CByte(0))                                        'Terminate the String
		End If
		Marshal.Copy(Encoding.Default.GetBytes(pvPath), 0, pvPtr2, lg - 1)
		Translate.Cmmn_WriteByte(pvPtr2, lg - 2, 0)         'Set termination character, 0 for C .

		' Same call as the ClientId overload, but without a client ID.
		btrOpen = Func.BTRCALL(0, pvPB, pvPtr, lb, pvPtr2, 255, CType(Mode, Short))
		If lb > 0 Then Marshal.FreeHGlobal(pvPtr)                                                     'if there is no owner, then Pointer = 0, else free the memory. 
		Marshal.FreeHGlobal(pvPtr2)
	End Function

	''' <summary>
	''' Close the file
	''' </summary> 
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' The File is closed within this call and the position block is released.
	''' </remarks>
	Public Overridable Shadows Function btrClose(ByVal ClientId() As Byte) As Short
		' Operation 1 is Close. Afterwards pvPB refers to no open file until btrOpen succeeds
		' again.
		btrClose = Func.BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	''' <summary>
	''' Close the file
	''' </summary> 
	''' <remarks>
	''' The File is closed within this call and the position block is released.
	''' </remarks>
	Public Overridable Shadows Function btrClose() As Short
		btrClose = Func.BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Inserts a record into the file.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' This call inserts the record from pvFields into the database. 
	''' All key fields in the record must contain unique values (the exception is the REPEATING key)
	''' </remarks>
	Public Overridable Shadows Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		' The record length, which must match Size in FieldsClass_priv.
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(n1)
			' Operation 2 is Insert. The record built by StructtoDB goes in the data buffer. The key
			' buffer of pbKBL bytes receives the key value for Key_nr.
			btrInsert = Func.BTRCALLID(2, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short), ClientId)
		Finally
			Marshal.FreeHGlobal(pvPtr1)
			Marshal.FreeHGlobal(n1)
		End Try
	End Function
	''' <summary>
	''' Inserts a record into the file.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <remarks>
	''' This call inserts the record from pvFields into the database. 
	''' All key fields in the record must contain unique values (the exception is the REPEATING key)
	''' </remarks>
	Public Overridable Shadows Function btrInsert(ByVal Key_nr As KeyName) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(n1)
			btrInsert = Func.BTRCALL(2, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short))
		Finally
			Marshal.FreeHGlobal(pvPtr1)
			Marshal.FreeHGlobal(n1)
		End Try
	End Function
	''' <summary>
	''' Updates a record in a file previously positioned.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' This call updates a record within a databank. Before an update is possible, the Record 
	''' must be gotten by a btrGet-call. 
	''' The Update call maintains current record position within the file and does not alter the file's position for the index defined by keyNum.
	''' All key fields in the record must contain unique values (except REPEATABLE key field).
	''' </remarks>
	Public Overridable Shadows Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(n1)
			' Operation 3 is Update. It applies to the record last read through pvPB, so a Get or Step
			' call must succeed first.
			btrUpdate = Func.BTRCALLID(3, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short), ClientId)
		Finally
			Marshal.FreeHGlobal(pvPtr1)
			Marshal.FreeHGlobal(n1)
		End Try
	End Function
	''' <summary>
	''' Updates a record in a file previously positioned.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <remarks>
	''' This call updates a record within a databank. Before an update is possible, the Record 
	''' must be gotten by a btrGet-call. 
	''' The Update call maintains current record position within the file and does not alter the file's position for the index defined by keyNum.
	''' All key fields in the record must contain unique values (except REPEATABLE key field).
	''' </remarks>
	Public Overridable Shadows Function btrUpdate(ByVal Key_nr As KeyName) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(n1)
			btrUpdate = Func.BTRCALL(3, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short))
		Finally
			Marshal.FreeHGlobal(pvPtr1)
			Marshal.FreeHGlobal(n1)
		End Try
	End Function
	''' <summary>
	''' The currently held record will be deleted from the data file.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrDelete(ByVal ClientId() As Byte) As Short
		' Operation 4 is Delete. It removes the record last read through pvPB.
		btrDelete = Func.BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	''' <summary>
	''' The currently held record will be deleted from the datafile.
	''' </summary>
	Public Overridable Shadows Function btrDelete() As Short
		btrDelete = Func.BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
	End Function
	''' <summary>
	''' Sets the current directory to the value of the Directory property.
	''' </summary> 
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrSetDirectory(ByVal ClientId() As Byte) As Short
		' One extra byte holds the terminating zero. An empty Directory gives a one-byte buffer
		' containing only the terminator.
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(pvPtr, Encoding.Default.GetByteCount(pvDirectory), CByte(0))
		' Operation 17 is Set Directory. It needs no position block, and the path goes in the key
		' buffer.
		btrSetDirectory = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, pvPtr, 0, 0, ClientId)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Sets the current directory to the value of the Directory property.
	''' </summary> 
	Public Overridable Shadows Function btrSetDirectory() As Short
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(pvPtr, Encoding.Default.GetByteCount(pvDirectory), CByte(0))
		btrSetDirectory = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, pvPtr, 0, 0)
		Marshal.FreeHGlobal(pvPtr)
	End Function

	''' <summary>
	''' Retrieves the current or a specified disk or directory. Use this call to identify the
	''' current disk drive directory or a specified disk drive's directory.
	''' </summary>
	''' <param name="Disk_Drive_nr">Set disk_drive 1 for A:\,2 for B:\ ....user 0 (zero) for the system to use the current disk drive.</param>
	''' <param name="ClientId">ClientID for tracking definitio</param>
	''' <remarks>afterward the path information is stored in the Class. The Directory property holds this information.</remarks>
	Public Overridable Shadows Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' Operation 18 is Get Directory. The drive number goes in the key number slot, and the
		' engine writes a zero-terminated path into the key buffer of pbKBL bytes.
		btrGetDirectory = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr, ClientId)
		' Directory changes only on status 0; on failure it keeps its old value.
		If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvPtr)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Retrieves the current or a specified disk or directory. Use this call to identify the
	''' current disk drive directory or a specified disk drive's directory.
	''' </summary>
	''' <param name="Disk_Drive_nr">Set disk_drive 1 for A:\,2 for B:\ ....user 0 (zero) for the system to use the current disk drive.</param>
	''' <remarks>afterward the path information is stored in the Class. The Directory property holds this information.</remarks>
	Public Overridable Shadows Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		btrGetDirectory = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr)
		If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvPtr)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Identifies the current record position.
	''' </summary> 
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' First the record is Searched with a btrGet- Call. Then the position of the record is written to Position.
	''' </remarks>
	Public Overridable Shadows Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
		' Operation 22 is Get Position. The engine writes the 4-byte position of the current
		' record to the memory at Position, which must hold at least 4 bytes. A record must have
		' been read first.
		btrGetPosition = Func.BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)
	End Function
	''' <summary>
	''' Identifies the current record position.
	''' </summary> 
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <remarks>
	''' First the record is Searched with a btrGet- Call. Then the position of the record is written to Position.
	''' </remarks>
	Public Overridable Shadows Function btrGetPosition(ByRef Position As IntPtr) As Short
		btrGetPosition = Func.BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)
	End Function
	''' <summary>
	''' Retrieves the record at the given physical position.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' Btrieve reads the physical record address and uses the address to retrieve the record.</remarks>
	Public Overridable Shadows Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Retrieves the record at the given physical position.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <remarks>
	''' Btrieve reads the physical record address and uses the address to retrieve the record.</remarks>
	Public Overridable Shadows Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Retrieves the record at the given physical position.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	''' <remarks>
	''' Btrieve reads the physical record address and uses the address to retrieve the record.
	''' The bias option is implemented by adding the record lock value to the operation code.</remarks>
	Public Overridable Shadows Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' Position must point to memory holding the 4-byte position, as filled by btrGetPosition.
		' The pointer itself is not the position.
		Translate.Cmmn_WriteInt32(pvPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
		' Operation 23 is Get Direct. Before the call, the first four bytes of the data buffer
		' hold the record position. The engine then overwrites the buffer with the record.
		btrGetDirectRecord = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 23), pvPB, pvPtr, lg, pvPtr1, pbKBL, CShort(Key_nr), ClientId)
		If btrGetDirectRecord = 0 Then DBtoStruct(pvPtr, lg)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Retrieves the record at the given physical position.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="Position"> AddressPointer to field containing record posistion</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	''' <remarks>
	''' Btrieve reads the physical record address and uses the address to retrieve the record.
	''' The bias option is implemented by adding the record lock value to the operation code.</remarks>
	Public Overridable Shadows Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt32(pvPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
		btrGetDirectRecord = Func.BTRCALL(CShort(CInt(Lock_Bias) + 23), pvPB, pvPtr, lg, pvPtr1, pbKBL, CShort(Key_nr))
		If btrGetDirectRecord = 0 Then DBtoStruct(pvPtr, lg)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Retrieves the next record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrStepNext(ByVal ClientId() As Byte) As Short
		btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Retrieves the next record in physical order with no lock bias option.
	''' </summary>
	Public Overridable Shadows Function btrStepNext() As Short
		btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Retrieves the next record in physical order with lock bias option.
	''' </summary> 
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepNext = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 24), pvPB, n1, lg, Nothing, 0, 0, ClientId)
		' Fields are copied only on status 0. At end of file or on any error, Fields keep the
		' previous record.
		If btrStepNext = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Retrieves the next record in physical order with lock bias option.
	''' </summary>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepNext = Func.BTRCALL(CShort(CInt(Lock_Bias) + 24), pvPB, n1, lg, Nothing, 0, 0)
		If btrStepNext = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function

	''' <summary>
	''' Releases a record lock acquired previously by a Get call.For more information on
	''' locking, see the Btrieve Programming Guide.
	''' </summary>
	''' <param name="UnlockKey">Unlock enumeration Values: see enumeration class. Specifies if all or one record should be unlocked.
	''' </param>
	''' <param name="Position">Position pointer from record handling</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>This call is used to ensure that the record is not blocked for other processes after the handling.</remarks>
	Public Overridable Shadows Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim lg As Short
		' For an IntPtr, Nothing is IntPtr.Zero, so both tests check the same value. With no
		' position the data length is 0; otherwise the engine reads 4 bytes from Position.
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			lg = 0
		Else
			lg = 4
		End If
		' Operation 27 is Unlock. The Unlock value goes in the key number slot: 0 for a single
		' lock, -1 for the record at Position among multiple locks, -2 for all multiple locks.
		btrUnlock = Func.BTRCALLID(27, pvPB, Position, lg, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
	End Function
	''' <summary>
	''' Releases a record lock acquired previously by a Get call.For more information on
	''' locking, see the Btrieve Programming Guide.
	''' </summary>
	''' <param name="UnlockKey">Unlock enumeration Values: see enumeration class. Specifies if all or one record should be unlocked.
	''' </param>
	''' <param name="Position">Position pointer from record handling</param>
	''' <remarks>This call is used to ensure that the record is not blocked for other processes after the handling.</remarks>
	Public Overridable Shadows Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
		Dim lg As Short
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			lg = 0
		Else
			lg = 4
		End If
		btrUnlock = Func.BTRCALL(27, pvPB, Position, lg, IntPtr.Zero, 0, CShort(UnlockKey))
	End Function
	''' <summary>
	''' Clears the owner name of the file.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrClearOwner(ByVal ClientId() As Byte) As Short
		' Operation 30 is Clear Owner. It acts through pvPB, so the file must be open.
		btrClearOwner = Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	''' <summary>
	''' Clears the owner name of the file.
	''' </summary>
	Public Overridable Shadows Function btrClearOwner() As Short
		btrClearOwner = Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function


	''' <summary>
	''' Retrieves the first record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrStepFirst(ByVal ClientId() As Byte) As Short
		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Retrieves the first record in physical order.
	''' </summary>
	Public Overridable Shadows Function btrStepFirst() As Short
		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Retrieves the first record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		' Operation 33 is Step First; 34 and 35 below are Step Last and Step Previous. All of them
		' read in physical order, so 0 goes in the key number slot.
		btrStepFirst = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 33), pvPB, n1, lg, Nothing, 0, 0, ClientId)
		If btrStepFirst = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Retrieves the first record in physical order.
	''' </summary>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepFirst = Func.BTRCALL(CShort(CInt(Lock_Bias) + 33), pvPB, n1, lg, Nothing, 0, 0)
		If btrStepFirst = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Retrieves the last record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrStepLast(ByVal ClientId() As Byte) As Short
		btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Retrieves the last record in physical order.
	''' </summary>
	Public Overridable Shadows Function btrStepLast() As Short
		btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Retrieves the last record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepLast = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 34), pvPB, n1, lg, Nothing, 0, 0, ClientId)
		If btrStepLast = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Retrieves the last record in physical order.
	''' </summary>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepLast = Func.BTRCALL(CShort(CInt(Lock_Bias) + 34), pvPB, n1, lg, Nothing, 0, 0)
		If btrStepLast = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function

	''' <summary>
	''' Retrieves the previous record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	Public Overridable Shadows Function btrStepPrevious(ByVal ClientId() As Byte) As Short
		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Retrieves the previous record in physical order.
	''' </summary>
	Public Overridable Shadows Function btrStepPrevious() As Short
		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Retrieves the previous record in physical order.
	''' </summary>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepPrevious = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 35), pvPB, n1, lg, Nothing, 0, 0, ClientId)
		If btrStepPrevious = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Retrieves the previous record in physical order.
	''' </summary>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	Public Overridable Shadows Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		btrStepPrevious = Func.BTRCALL(CShort(CInt(Lock_Bias) + 35), pvPB, n1, lg, Nothing, 0, 0)
		If btrStepPrevious = 0 Then DBtoStruct(n1, lg)
		Marshal.FreeHGlobal(n1)
	End Function

	''' <summary>
	''' Inserts several records at once.Extended Base call for inserting data records.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' This call inserts the records from Fields_ext into the database. 
	''' All key fields in the record must contain unique values (using the REPEATING attribute allows duplicated values))
	''' </remarks>
	Public Overridable Shadows Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		' The buffer is sized for the extended insert layout: a 2-byte record count, then for each
		' record a 2-byte length and the 1129-byte record, 1131 bytes each. Three records give
		' 1131 * 3 + 2 = 3395 bytes. CShort throws an OverflowException above 32767, so at most 28
		' records fit (28 records need 31670 bytes, 29 need 32801). Fields_ext must be set first,
		' because it is Nothing until assigned.
		Dim lg As Short = CShort(1131 * pvFieldsExtr.Length + 2)
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(n1)
		btrInsertExtended = Func.BTRCALLID(40, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short), ClientId)
		' The engine writes the number of inserted records into the first two bytes of the buffer.
		' The count is read whatever status the call returned.
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(n1, 0)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Inserts several records at once.Extended Base call for inserting data records.
	''' </summary> 
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class, define  Key number used to position the record.</param>
	''' <remarks>
	''' This call inserts the records from Fields_ext into the database. 
	''' All key fields in the record must contain unique values (using the REPEATING attribute allows duplicated values))
	''' </remarks>
	Public Overridable Shadows Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
		Dim lg As Short = CShort(1131 * pvFieldsExtr.Length + 2)
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(n1)
		btrInsertExtended = Func.BTRCALL(40, pvPB, n1, lg, pvPtr1, pbKBL, CType(Key_nr, Short))
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(n1, 0)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(n1)
	End Function

	''' <summary>
	''' Position the file pointer in a file at a specified percentage.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">integer value between 0 to 100 percent</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <remarks>
	''' Use btrGetByPercentage to position the file pointer at percent through the group of
	''' records that match a specific path. For example, with percentage set to 50, Btrieve
	''' positions the file pointer to a record in the middle of the group of records that match the
	''' current file path.The selected index is important. The index path limits the group of records for
	''' positioning. Different values of the index argument can specify different groups of
	''' records. The percent is calculated for any index, not necessarily the index on which
	''' the record is positioned. In other words, the reference index for the group of records
	''' can be changed without altering the file pointer's current position.If Key Number is given, then btrGetByPercentage gets the record.
	''' </remarks>
	Public Overridable Shadows Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function
	''' <summary>
	''' Position the file pointer in a file at a specified percentage.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">integer value between 0 to 100 percent</param>
	''' <remarks>
	''' Use btrGetByPercentage to position the file pointer at percent through the group of
	''' records that match a specific path. For example, with percentage set to 50, Btrieve
	''' positions the file pointer to a record in the middle of the group of records that match the
	''' current file path.The selected index is important. The index path limits the group of records for
	''' positioning. Different values of the index argument can specify different groups of
	''' records. The percent is calculated for any index, not necessarily the index on which
	''' the record is positioned. In other words, the reference index for the group of records
	''' can be changed without altering the file pointer's current position.If Key Number is given, then btrGetByPercentage gets the record.
	''' </remarks>
	Public Overridable Shadows Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Position the file pointer in a file at a specified percentage.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">integer value between 0 to 100 percent</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	''' <remarks>
	''' Use btrGetByPercentage to position the file pointer at percent through the group of
	''' records that match a specific path. For example, with percentage set to 50, Btrieve
	''' positions the file pointer to a record in the middle of the group of records that match the
	''' current file path.
	''' The selected index is important. The index path limits the group of records for
	''' positioning. Different values of the index argument can specify different groups of
	''' records. The percent is calculated for any index, not necessarily the index on which
	''' the record is positioned. In other words, the reference index for the group of records
	''' can be changed without altering the file pointer's current position.If Key Number is given, then btrGetByPercentage gets the record.
	''' </remarks>
	Public Overridable Shadows Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 1129
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' The percentage is passed in the first two bytes of the data buffer. The engine then
		' overwrites the buffer with the record found.
		Translate.Cmmn_WriteInt16(pvPtr, 0, Percentage)
		' Operation 44 is Get By Percentage, and Key_nr selects the index path.
		btrGetByPercentage = Func.BTRCALLID(CShort(CInt(Lock_Bias) + 44), pvPB, pvPtr, lg, pvPtr1, pbKBL, CShort(Key_nr), ClientId)
		If btrGetByPercentage = 0 Then DBtoStruct(pvPtr, lg)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Position the file pointer in a file at a specified percentage.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">integer value between 0 to 100 percent</param>
	''' <param name="Lock_Bias">RecordLocks enumeration Values: see enumeration class. Specify lock bias option.</param>
	''' <remarks>
	''' Use btrGetByPercentage to position the file pointer at percent through the group of
	''' records that match a specific path. For example, with percentage set to 50, Btrieve
	''' positions the file pointer to a record in the middle of the group of records that match the
	''' current file path.The selected index is important. The index path limits the group of records for
	''' positioning. Different values of the index argument can specify different groups of
	''' records. The percent is calculated for any index, not necessarily the index on which
	''' the record is positioned. In other words, the reference index for the group of records
	''' can be changed without altering the file pointer's current position.If Key Number is given, then btrGetByPercentage gets the record.
	''' </remarks>
	Public Overridable Shadows Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
		Dim lg As Short = 1129
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt16(pvPtr, 0, Percentage)
		btrGetByPercentage = Func.BTRCALL(CShort(CInt(Lock_Bias) + 44), pvPB, pvPtr, lg, pvPtr1, pbKBL, CShort(Key_nr))
		If btrGetByPercentage = 0 Then DBtoStruct(pvPtr, lg)
		Marshal.FreeHGlobal(pvPtr1)
		Marshal.FreeHGlobal(pvPtr)
	End Function
	''' <summary>
	''' Returns the percentage the current record occupies in the group of records that would
	''' match a specific path.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">Returns the percent a record occupies inside the defined Datafile</param>
	''' <param name="ClientId">ClientID for tracking definition.</param>	
	''' <remarks>
	''' btrFindPercentage returns the percentage the current record occupies in the group of records
	''' that would match a specific path. The group of records is defined by key value.
	''' Therefore, if you want to know the percentage of personnel with last name "Smith",
	''' you would GetEqual or IncEqual on "Smith" and then call btrFindPercentage. This call is
	''' for traversing index paths before using the GetByPercentage call.
	''' If the path is changed or the position in the file is changed, then the returned percent
	''' value is meaningless.
	''' returnValue.When successful, Btrieve returns the percent that the current record
	''' occupies in the group of records defined by the key value.
	''' </remarks>
	Public Overridable Shadows Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim lg As Short = 4
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' Operation 45 is Find Percentage. The result comes back in the first two bytes of the
		' 4-byte buffer. It is copied to Percentage only on status 0, so on failure Percentage
		' keeps the caller's value.
		btrFindPercentage = Func.BTRCALLID(45, pvPB, n1, lg, pvPtr, pbKBL, CType(Key_nr, Short), ClientId)
		If btrFindPercentage = 0 Then Percentage = Translate.Cmmn_ReadInt16(n1, 0)                 'Set Output Value
		Marshal.FreeHGlobal(pvPtr)                                                                  'Free local pointer
		Marshal.FreeHGlobal(n1)
	End Function
	''' <summary>
	''' Returns the percentage the current record occupies in the group of records that would
	''' match a specific path.
	''' </summary>
	''' <param name="Key_nr">KeyName enumeration Values: see enumeration class,Index number that identifies the index used to locate the record.</param>
	''' <param name="Percentage">Returns the percent a record occupies inside the defined Datafile</param>
	''' <remarks>
	''' btrFindPercentage returns the percentage the current record occupies in the group of records
	''' that would match a specific path. The group of records is defined by key value.
	''' Therefore, if you want to know the percentage of personnel with last name "Smith",
	''' you would GetEqual or IncEqual on "Smith" and then call btrFindPercentage. This call is
	''' for traversing index paths before using the GetByPercentage call.
	''' If the path is changed or the position in the file is changed, then the returned percent
	''' value is meaningless.
	''' returnValue.When successful, Btrieve returns the percent that the current record
	''' occupies in the group of records defined by the key value.
	''' </remarks>
	Public Overridable Shadows Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim lg As Short = 4
		Dim n1 As IntPtr = Marshal.AllocHGlobal(lg)
		Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		btrFindPercentage = Func.BTRCALL(45, pvPB, n1, lg, pvPtr, pbKBL, CType(Key_nr, Short))
		If btrFindPercentage = 0 Then Percentage = Translate.Cmmn_ReadInt16(n1, 0)                 'Set Output Value
		Marshal.FreeHGlobal(pvPtr)                                                                  'Free local pointer
		Marshal.FreeHGlobal(n1)
	End Function

End Class
