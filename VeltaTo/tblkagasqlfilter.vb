' Maps one record file of filter definitions onto a bindable object model and a set of engine
' calls. Record data moves through a packed 1129-byte layout (FieldsClass_priv): writes go from
' pvFields through StructtoDB into unmanaged memory, and reads come back through DBtoStruct only
' when the engine returns status 0. All record operations reuse the instance's position block
' pvPB, so btrOpen has to succeed before record calls, and btrClose releases the file. Each
' operation has two overloads that differ only in whether a client id is passed, routing to
' btrCallId instead of btrCall. Results are reported as the engine's Int16 status code.
Option Explicit On
Imports System.Runtime.InteropServices
Imports lybtrcom.Func
Imports lybtrcom.Translate
Partial Public Class tblkagasqlfilter
	''' <summary>
	''' Position block handed to the engine by every record operation of this instance. The engine
	''' keeps its contents between calls, so one instance follows one open file and one current
	''' position.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' Length passed for key buffers. btrGetDirectory also uses it as the size of the buffer for
	''' the returned path.
	''' </summary>
	Private pbKBL As Int16 = 255
	Private pvPtr As IntPtr
    Private pvStBld As New Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(500) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path of the data file. The constructors that take a folder keep only its file
    ''' name and place that name in the given folder.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kagasqlfilter.mkd"
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty
	Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the fixed-width strings read from a record. Values written by
    ''' StructtoDB are never trimmed.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record as callers see it. The class-level properties forward to this object, and
    ''' DBtoStruct overwrites it in place after each successful read.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. This must be assigned before that call, because its buffer
    ''' size comes from UBound of this array.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Packed copy of the record that is marshalled to and from the unmanaged buffers.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only btrInsertExtended sets this, with the count the engine writes back.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(DataPath As String)
		' Example: New("d:\data") keeps the default file name and yields that name inside d:\data.
		' A DataPath given later through the property replaces the whole path instead.
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(DataPath As String, Trim_Strings As Boolean)
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
    ''' <summary>
    ''' Open modes go to the engine in the key-number argument of btrOpen.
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
    Public Enum KeyName
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' A lock bias is added to the operation code of a read. For example, btrStepFirst with
    ''' Single_Wait_Record_Lock sends 100 + 33 = 133, and NoRecordLock leaves the plain code
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed as the key number of btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#Region "Fields Class"
    Public Class KeysStruct

    End Class
	''' <summary>
	''' Size 1129 is the sum of the members at pack 1: 4 bytes for FilterId, 26+41+51+501+4+501 =
	''' 1124 for the inline ANSI strings, and 1 byte for Flags. Every single-record buffer in this
	''' class is allocated at this size.
	''' </summary>
	<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, Size:=1129)>
	Friend Structure FieldsClass_priv
		Friend FilterId As Int32
		''' <summary>
		''' ByValTStr members are inline fixed-width character arrays, so each string slot has a
		''' fixed byte count. The marshaller cuts off a longer value instead of growing the record.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=26)> Friend FilterName As String
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=41)> Friend ColumnName As String
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=51)> Friend ColumnSort As String
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=501)> Friend ColumnOperator As String
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=4)> Friend LogicalOperator As String
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=501)> Friend ColumnValue As String
		''' <summary>
		''' Bit 1 holds fldcolhidden, bit 2 holds fldstandard and bit 4 holds flddetailsladen.
		''' DBtoStruct and StructtoDB pack and unpack these bits.
		''' </summary>
		Friend Flags As Byte
		Friend Sub initi()
		End Sub
    End Structure
    ''' <summary>
    ''' Bindable record. Each setter stores a value and raises PropertyChanged only when the new
    ''' value differs from the stored one, so assigning an equal value is silent.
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
        Private flddetailsladen_priv As Boolean = False
        Public Property fldfilterid() As Int32
            Get
                Return fldfilterid_priv
            End Get
            Set(value As Int32)
                If Not fldfilterid_priv = value Then
                    fldfilterid_priv = value
                    OnPropertyChanged("fldfilterid")
                End If
            End Set
        End Property
        Public Property fldfiltername() As String
            Get
                Return fldfiltername_priv
            End Get
            Set(value As String)
                ' VB string <> treats Nothing and an empty string as equal. Assigning Nothing over
                ' an empty value therefore stores nothing and raises no event, and the same holds
                ' for the other string setters.
                If fldfiltername_priv <> value Then
                    fldfiltername_priv = value
                    OnPropertyChanged("fldfiltername")
                End If
            End Set
        End Property
        Public Property fldcolname() As String
            Get
                Return fldcolname_priv
            End Get
            Set(value As String)
                If fldcolname_priv <> value Then
                    fldcolname_priv = value
                    OnPropertyChanged("fldcolname")
                End If
            End Set
        End Property
        Public Property fldcolsort() As String
            Get
                Return fldcolsort_priv
            End Get
            Set(value As String)
                If fldcolsort_priv <> value Then
                    fldcolsort_priv = value
                    OnPropertyChanged("fldcolsort")
                End If
            End Set
        End Property
        Public Property fldcoloperator() As String
            Get
                Return fldcoloperator_priv
            End Get
            Set(value As String)
                If fldcoloperator_priv <> value Then
                    fldcoloperator_priv = value
                    OnPropertyChanged("fldcoloperator")
                End If
            End Set
        End Property
        Public Property fldcollogicaloperator() As String
            Get
                Return fldcollogicaloperator_priv
            End Get
            Set(value As String)
                If fldcollogicaloperator_priv <> value Then
                    fldcollogicaloperator_priv = value
                    OnPropertyChanged("fldcollogicaloperator")
                End If
            End Set
        End Property
        Public Property fldcolvalue() As String
            Get
                Return fldcolvalue_priv
            End Get
            Set(value As String)
                If fldcolvalue_priv <> value Then
                    fldcolvalue_priv = value
                    OnPropertyChanged("fldcolvalue")
                End If
            End Set
        End Property
        Public Property fldcolhidden() As Boolean
            Get
                Return fldcolhidden_priv
            End Get
            Set(value As Boolean)
                If Not fldcolhidden_priv = value Then
                    fldcolhidden_priv = value
                    OnPropertyChanged("fldcolhidden")
                End If
            End Set
        End Property
        Public Property fldstandard() As Boolean
            Get
                Return fldstandard_priv
            End Get
            Set(value As Boolean)
                If Not fldstandard_priv = value Then
                    fldstandard_priv = value
                    OnPropertyChanged("fldstandard")
                End If
            End Set
        End Property
        Public Property flddetailsladen() As Boolean
            Get
                Return flddetailsladen_priv
            End Get
            Set(value As Boolean)
                If Not flddetailsladen_priv = value Then
                    flddetailsladen_priv = value
                    OnPropertyChanged("flddetailsladen")
                End If
            End Set
        End Property
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' The property name passed here must match the public property, or bound controls will not
        ''' refresh the right field.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region
    ''' <summary>
    ''' The class-level properties forward to whatever object pvFields holds right now. After the
    ''' Fields setter swaps that object, handlers attached to the old one no longer see changes.
    ''' </summary>
    Public Property fldfilterid() As Int32
        Get
            Return pvFields.fldfilterid
        End Get
        Set(value As Int32)
            pvFields.fldfilterid = value
        End Set
    End Property
    Public Property fldfiltername() As String
        Get
            Return pvFields.fldfiltername
        End Get
        Set(value As String)
            pvFields.fldfiltername = value
        End Set
    End Property
    Public Property fldcolname() As String
        Get
            Return pvFields.fldcolname
        End Get
        Set(value As String)
            pvFields.fldcolname = value
        End Set
    End Property
    Public Property fldcolsort() As String
        Get
            Return pvFields.fldcolsort
        End Get
        Set(value As String)
            pvFields.fldcolsort = value
        End Set
    End Property
    Public Property fldcoloperator() As String
        Get
            Return pvFields.fldcoloperator
        End Get
        Set(value As String)
            pvFields.fldcoloperator = value
        End Set
    End Property
    Public Property fldcollogicaloperator() As String
        Get
            Return pvFields.fldcollogicaloperator
        End Get
        Set(value As String)
            pvFields.fldcollogicaloperator = value
        End Set
    End Property
    Public Property fldcolvalue() As String
        Get
            Return pvFields.fldcolvalue
        End Get
        Set(value As String)
            pvFields.fldcolvalue = value
        End Set
    End Property
    Public Property fldcolhidden() As Boolean
        Get
            Return pvFields.fldcolhidden
        End Get
        Set(value As Boolean)
            pvFields.fldcolhidden = value
        End Set
    End Property
    Public Property fldstandard() As Boolean
        Get
            Return pvFields.fldstandard
        End Get
        Set(value As Boolean)
            pvFields.fldstandard = value
        End Set
    End Property
    Public Property flddetailsladen() As Boolean
        Get
            Return pvFields.flddetailsladen
        End Get
        Set(value As Boolean)
            pvFields.flddetailsladen = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this replaces the full path used by btrOpen. The constructors instead combine a
    ''' folder with the default file name.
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
    ''' A blank or whitespace-only owner makes btrOpen send no owner at all.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrSetDirectory and written by a successful btrGetDirectory.
    ''' </summary>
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
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' Holds no records until assigned. btrInsertExtended sizes its buffer from this array.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Only AmountInserted is filled, by btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Copies the unmanaged record at pPtr1 into pvFieldsIntern, then into pvFields one property at
    ''' a time. Because the setters compare values, PropertyChanged fires only for fields that
    ''' differ from the previously loaded record. pDBL is not read; the structure layout fixes how
    ''' many bytes are taken.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Int16)
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        pvFields.fldfilterid = pvFieldsIntern.FilterId
        ' Trimming happens only when TrimStrings is set. Otherwise each string comes back exactly
        ' as the marshaller produced it from its fixed-width slot.
        pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern.FilterName.Trim, pvFieldsIntern.FilterName)
        pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern.ColumnName.Trim, pvFieldsIntern.ColumnName)
        pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern.ColumnSort.Trim, pvFieldsIntern.ColumnSort)
        pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern.ColumnOperator.Trim, pvFieldsIntern.ColumnOperator)
        pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern.LogicalOperator.Trim, pvFieldsIntern.LogicalOperator)
        pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern.ColumnValue.Trim, pvFieldsIntern.ColumnValue)
        ' Worked example: Flags = 5 (binary 101) gives fldcolhidden True, fldstandard False and
        ' flddetailsladen True.
        pvFields.fldcolhidden = (pvFieldsIntern.Flags And 1) <> 0
        pvFields.fldstandard = (pvFieldsIntern.Flags And 2) <> 0
        pvFields.flddetailsladen = (pvFieldsIntern.Flags And 4) <> 0
    End Sub
    ''' <summary>
    ''' Builds pvFieldsIntern from pvFields and writes it to pPtr2. pPtr2 must point to at least
    ''' 1129 bytes, which is the size every caller allocates.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern.FilterId = pvFields.fldfilterid
        pvFieldsIntern.FilterName = pvFields.fldfiltername
        pvFieldsIntern.ColumnName = pvFields.fldcolname
        pvFieldsIntern.ColumnSort = pvFields.fldcolsort
        pvFieldsIntern.ColumnOperator = pvFields.fldcoloperator
        pvFieldsIntern.LogicalOperator = pvFields.fldcollogicaloperator
        pvFieldsIntern.ColumnValue = pvFields.fldcolvalue
        ' Flags is cleared first so that bits from the previously read record do not survive into
        ' the write.
        pvFieldsIntern.Flags = 0
        ' CByte(True) is 255, so each mask keeps exactly its own bit. With hidden and standard
        ' True and detailsladen False, the result is 1 Or 2 = 3.
        pvFieldsIntern.Flags = (CByte(pvFields.fldcolhidden) And 1) Or pvFieldsIntern.Flags
        pvFieldsIntern.Flags = (CByte(pvFields.fldstandard) And 2) Or pvFieldsIntern.Flags
        pvFieldsIntern.Flags = (CByte(pvFields.flddetailsladen) And 4) Or pvFieldsIntern.Flags
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Builds NUL-terminated ANSI copies of DataPath and Owner in unmanaged memory and opens the
    ''' file with Mode in the key-number slot. Both buffers are freed afterwards. On success the
    ''' engine fills pvPB, which all later record operations reuse.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId() As Byte) As Int16
        Dim pvPath As String = pvDataPath & Cmmn_GetChar(32)
        ' Example: a 30-byte path plus the appended character is 31 bytes, so pvBufSize is 32. All
        ' 31 bytes are copied, and the zero written at offset 30 cuts off the appended character.
        Dim pvBufSize As Int16 = System.Text.Encoding.Default.GetByteCount(pvPath) + 1
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvOwnerSize As Int16
        Dim pvOwner As IntPtr
        Dim pvRet As Int16
        ' A blank owner goes as a zero pointer with length 0. Any other owner goes as Length + 1
        ' bytes, with the terminator written at offset Length.
        If pvOwnerName.Trim.Length = 0 Then pvOwnerSize = 0 : pvOwner = IntPtr.Zero Else pvOwnerSize = pvOwnerName.Length + 1 : pvOwner = Marshal.AllocHGlobal(pvOwnerSize) : Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwner, pvOwnerSize - 1) : Cmmn_WriteByte(pvOwner, pvOwnerSize - 1, 0)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPath), 0, pvBufPtr, pvBufSize - 1)
        ' The zero goes at offset pvBufSize - 2, the last character of pvPath. It replaces the
        ' character appended on the first line, so the engine sees the bare data path with a
        ' terminator.
        Cmmn_WriteByte(pvBufPtr, pvBufSize - 2, 0)
        pvRet = btrCallId(0, pvPB, pvOwner, pvOwnerSize, pvBufPtr, 255, Mode, ClientId)
        ' Owner memory exists only when pvOwnerSize is above zero, which matches the branch that
        ' allocated it.
        If pvOwnerSize > 0 Then Marshal.FreeHGlobal(pvOwner)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes) As Int16
        Dim pvPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvBufSize As Int16 = System.Text.Encoding.Default.GetByteCount(pvPath) + 1
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvOwnerSize As Int16
        Dim pvOwner As IntPtr
        Dim pvRet As Int16
        If pvOwnerName.Trim.Length = 0 Then pvOwnerSize = 0 : pvOwner = IntPtr.Zero Else pvOwnerSize = pvOwnerName.Length + 1 : pvOwner = Marshal.AllocHGlobal(pvOwnerSize) : Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwner, pvOwnerSize - 1) : Cmmn_WriteByte(pvOwner, pvOwnerSize - 1, 0)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPath), 0, pvBufPtr, pvBufSize - 1)
        Cmmn_WriteByte(pvBufPtr, pvBufSize - 2, 0)
        pvRet = btrCall(0, pvPB, pvOwner, pvOwnerSize, pvBufPtr, 255, Mode)
        If pvOwnerSize > 0 Then Marshal.FreeHGlobal(pvOwner)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Close passes no buffers; pvPB tells the engine which file to close.
    ''' </summary>
    Public Overridable Function btrClose(ClientId() As Byte) As Int16
        Return btrCallId(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClose() As Int16
        Return btrCall(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Serializes the current pvFields into a fresh 1129-byte buffer and inserts it. The engine may
    ''' fill the key buffer, but it is freed without being read. The Try/Finally releases both
    ''' buffers even if marshalling or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        Try
            StructtoDB(pvBufPtr)
            pvRet = btrCallId(2, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr, ClientId)
        Finally
            Marshal.FreeHGlobal(pvKeyPtr)
            Marshal.FreeHGlobal(pvBufPtr)
        End Try
        Return pvRet
    End Function
    Public Overridable Function btrInsert(Key_nr As KeyName) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        Try
            StructtoDB(pvBufPtr)
            pvRet = btrCall(2, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr)
        Finally
            Marshal.FreeHGlobal(pvKeyPtr)
            Marshal.FreeHGlobal(pvBufPtr)
        End Try
        Return pvRet
    End Function
    ''' <summary>
    ''' Writes pvFields over the record current in pvPB, using the same buffer handling and freeing
    ''' as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        Try
            StructtoDB(pvBufPtr)
            pvRet = btrCallId(3, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr, ClientId)
        Finally
            Marshal.FreeHGlobal(pvKeyPtr)
            Marshal.FreeHGlobal(pvBufPtr)
        End Try
        Return pvRet
    End Function
    Public Overridable Function btrUpdate(Key_nr As KeyName) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        Try
            StructtoDB(pvBufPtr)
            pvRet = btrCall(3, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr)
        Finally
            Marshal.FreeHGlobal(pvKeyPtr)
            Marshal.FreeHGlobal(pvBufPtr)
        End Try
        Return pvRet
    End Function
    ''' <summary>
    ''' Deletes the record current in pvPB. Nothing is marshalled in either direction.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId() As Byte) As Int16
        Return btrCallId(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        Return btrCall(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Sends Directory as an ANSI string. The buffer is its byte count plus one, and the terminator
    ''' is written at offset byte count.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId() As Byte) As Int16
        Dim vPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim vRet As Int16

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, vPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(vPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' Set Directory uses no position block, hence Nothing. An empty Directory sends a one-byte
        ' buffer holding only the terminator.
        vRet = btrCallId(17, Nothing, IntPtr.Zero, 0, vPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(vPtr)

        Return vRet
    End Function
    ''' <summary>
    ''' Same as the overload above, but without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim vPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim vRet As Int16

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, vPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(vPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        vRet = btrCall(17, Nothing, IntPtr.Zero, 0, vPtr, 0, 0)
        Marshal.FreeHGlobal(vPtr)

        Return vRet
    End Function
    ''' <summary>
    ''' Disk_Drive_nr travels in the key-number slot. On status 0 the NUL-terminated text in the
    ''' 255-byte buffer replaces Directory; on any other status Directory is left unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Int16, ClientId() As Byte) As Int16
        Dim vPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Int16

        vRet = btrCallId(18, Nothing, IntPtr.Zero, 0, vPtr, pbKBL, Disk_Drive_nr, ClientId)
        If vRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(vPtr)
        Marshal.FreeHGlobal(vPtr)

        Return vRet
    End Function
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Int16) As Int16
        Dim vPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Int16

        vRet = btrCall(18, Nothing, IntPtr.Zero, 0, vPtr, pbKBL, Disk_Drive_nr)
        If vRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(vPtr)
        Marshal.FreeHGlobal(vPtr)

        Return vRet
    End Function
    ''' <summary>
    ''' Position is sent as a 4-byte data buffer. The caller provides at least 4 bytes of memory
    ''' there and reads the position from it after a zero status.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Int16
        Return btrCallId(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Return btrCall(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' These overloads forward to the locking versions with NoRecordLock, so the read operation
    ''' code stays at 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId() As Byte) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The first 4 bytes at Position are copied into the start of the record buffer, because the
    ''' same buffer carries the position in and the record out. On status 0 the record is unpacked
    ''' into pvFields. Example: Multiple_No_Wait_Record_Lock sends operation 400 + 23 = 423.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        Cmmn_WriteInt32(pvBufPtr, 0, Cmmn_ReadInt32(Position, 0))
        pvRet = btrCallId(Lock_Bias + 23, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, Key_nr, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        Cmmn_WriteInt32(pvBufPtr, 0, Cmmn_ReadInt32(Position, 0))
        pvRet = btrCall(Lock_Bias + 23, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, Key_nr)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Steps from the current position in pvPB without using a key. On status 0 the new record
    ''' replaces pvFields; on any other status pvFields still holds the previous record.
    ''' </summary>
    Public Overridable Function btrStepNext(ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation code is Lock_Bias + 24, so NoRecordLock sends 24 and Single_No_Wait_Record_Lock
    ''' sends 224.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCallId(Lock_Bias + 24, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCall(Lock_Bias + 24, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Position = Nothing compares equal to IntPtr.Zero for this structure, so both cases send
    ''' length 0. Any other pointer sends 4 bytes from it, with UnlockKey in the key-number slot.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId() As Byte) As Int16
        Dim pvRet As Int16
        Dim lSize As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then lSize = 0 Else lSize = 4
        pvRet = btrCallId(27, pvPB, Position, lSize, IntPtr.Zero, 0, UnlockKey, ClientId)
        Return pvRet
    End Function
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Int16
        Dim pvRet As Int16
        Dim lSize As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then lSize = 0 Else lSize = 4
        pvRet = btrCall(27, pvPB, Position, lSize, IntPtr.Zero, 0, UnlockKey)
        Return pvRet
    End Function
    ''' <summary>
    ''' No buffers are passed; only pvPB identifies the file.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId() As Byte) As Int16
        Return btrCallId(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        Return btrCall(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Reads the first record in physical order, using operation 33 plus the lock bias. pvFields
    ''' changes only on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCallId(Lock_Bias + 33, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCall(Lock_Bias + 33, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Reads the last record in physical order, using operation 34 plus the lock bias. pvFields
    ''' changes only on status 0.
    ''' </summary>
    Public Overridable Function btrStepLast(ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCallId(Lock_Bias + 34, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCall(Lock_Bias + 34, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Steps back one record from the current position, using operation 35 plus the lock bias.
    ''' pvFields changes only on status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCallId(Lock_Bias + 35, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        pvRet = btrCall(Lock_Bias + 35, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, 0)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Buffer size is 2 bytes plus 1131 per entry of Fields_ext, which is the 1129-byte record plus
    ''' 2 bytes each; VartoDB_ext fills it. After the call, the first two bytes are read as the
    ''' inserted count whatever the status. Example: 3 entries give 3 * 1131 + 2 = 3395 bytes. 28
    ''' entries give 31670, and 29 entries would pass the Int16 maximum of 32767 in this
    ''' calculation.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = (UBound(pvFieldsExtr) + 1) * 1131 + 2
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        VartoDB_ext(pvBufPtr)
        pvRet = btrCallId(40, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr, ClientId)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvBufPtr, 0)
        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Same layout and count readback as the overload above, but without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Int16
        Dim pvBufSize As Int16 = (UBound(pvFieldsExtr) + 1) * 1131 + 2
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        VartoDB_ext(pvBufPtr)
        pvRet = btrCall(40, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvBufPtr, 0)
        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock, so the operation code stays at 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Percentage is written as an Int16 at offset 0 of the record buffer, and on status 0 the
    ''' record returned in that same buffer is unpacked into pvFields.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        Cmmn_WriteInt16(pvBufPtr, 0, Percentage)
        pvRet = btrCallId(Lock_Bias + 44, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, Key_nr, ClientId)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Int16, Lock_Bias As RecordLocks) As Int16
        Dim pvBufSize As Int16 = 1129
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvRet As Int16
        Cmmn_WriteInt16(pvBufPtr, 0, Percentage)
        pvRet = btrCall(Lock_Bias + 44, pvPB, pvBufPtr, pvBufSize, IntPtr.Zero, 0, Key_nr)
        If pvRet = 0 Then DBtoStruct(pvBufPtr, pvBufSize)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Uses a 4-byte data buffer and reads an Int16 from offset 0 into Percentage only on status 0.
    ''' On failure the caller's Percentage is left untouched, and the key buffer is freed without
    ''' being read.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Int16,
                                                  ClientId() As Byte) As Int16
        Dim pvBufSize As Int16 = 4
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        pvRet = btrCallId(45, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr, ClientId)
        If pvRet = 0 Then Percentage = Cmmn_ReadInt16(pvBufPtr, 0)
        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
    ''' <summary>
    ''' Same as the overload above, but without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pvBufSize As Int16 = 4
        Dim pvBufPtr As IntPtr = Marshal.AllocHGlobal(pvBufSize)
        Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim pvRet As Int16
        pvRet = btrCall(45, pvPB, pvBufPtr, pvBufSize, pvKeyPtr, pbKBL, Key_nr)
        If pvRet = 0 Then Percentage = Cmmn_ReadInt16(pvBufPtr, 0)
        Marshal.FreeHGlobal(pvKeyPtr)
        Marshal.FreeHGlobal(pvBufPtr)
        Return pvRet
    End Function
End Class
