Imports System.Runtime.InteropServices
Imports lybtrcom
Imports lybtrcom.Func
Partial Public Class tblkagasqlanreden

#Region "Structure Fields"
	''' <summary>
	''' KeysStruct holds one key, idx00_key0, with the single segment sgm00_anredeid.
	''' </summary>
	Public Class KeysStruct
		Public Class KeySegment
			Public Property sgm00_anredeid As String = String.Empty
		End Class
		Public Property idx00_key0 As New KeySegment
	End Class

	''' <summary>
	''' This holds the typed values exchanged with the caller. DBtoStruct and StructtoDB map it to
	''' and from the 255-byte record.
	''' </summary>
	Public Class FieldsClass
		Implements System.ComponentModel.INotifyPropertyChanged
		Private fldanredeid_priv As String = String.Empty
		Private fldbriefkopf_priv As String = String.Empty
		Private fldbriefanrede_priv As String = String.Empty
		Private fldfiller_priv As String = String.Empty

		''' 2
		Public Property fldanredeid As String
			Get
				Return fldanredeid_priv
			End Get
			Set(value As String)
				' VB string comparison treats Nothing and an empty string as equal. Setting
				' Nothing over an empty value therefore changes nothing and raises no event. Over
				' a non-empty value, Nothing is stored, and StructtoDB would then fail on
				' PadRight.
				If fldanredeid_priv <> value Then
					fldanredeid_priv = value
					OnPropertyChanged("fldanredeid")
				End If
			End Set
		End Property
		''' 60
		Public Property LetterHead As String
			Get
				Return fldbriefkopf_priv
			End Get
			Set(value As String)
				If fldbriefkopf_priv <> value Then
					fldbriefkopf_priv = value
					' The event carries the property name LetterHead, not the backing field name,
					' because bindings match on the property name.
					OnPropertyChanged("LetterHead")
				End If
			End Set
		End Property
		''' 60
		Public Property fldbriefanrede As String
			Get
				Return fldbriefanrede_priv
			End Get
			Set(value As String)
				If fldbriefanrede_priv <> value Then
					fldbriefanrede_priv = value
					OnPropertyChanged("fldbriefanrede")
				End If
			End Set
		End Property
		''' 130
		Public Property fldfiller As String
			Get
				Return fldfiller_priv
			End Get
			Set(value As String)
				If fldfiller_priv <> value Then
					fldfiller_priv = value
					OnPropertyChanged("fldfiller")
				End If
			End Set
		End Property
		Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' The event is raised synchronously on the thread that sets the value, so handlers run
		''' inside DBtoStruct during a read.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(pPropName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub
	End Class

	''' <summary>
	''' The record is 255 bytes with no padding between fields. The id takes 2 bytes at offset 0 and
	''' a null byte sits at 2. The heading takes 60 bytes at 3 and a null byte sits at 63. The
	''' salutation takes 60 bytes at 64 and a null byte sits at 124. The filler takes 130 bytes at
	''' 125. 2 + 1 + 60 + 1 + 60 + 1 + 130 = 255. The z_ names carry these offsets. Changing any
	''' width moves every later offset and has to stay in step with Size and with the 255 passed as
	''' data length by every call.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, Size:=255, CharSet:=CharSet.Ansi)>
	Friend Structure FieldsClass_priv
		''' <summary>
		''' With CharSet Ansi each Char is marshalled as one byte, so a width given in characters is
		''' also the width in bytes within the record.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalutationIdRaw() As Char
		Friend z_002_briefkopf_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LetterHeadRaw() As Char
		Friend z_063_briefanrede_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LetterSalutationRaw() As Char
		Friend z_124_filler_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=130)> Friend FillerRaw() As Char

		Friend Sub initi()
		End Sub
	End Structure

#End Region

#Region "Private Properties"
	''' <summary>
	''' Only the file name of this default is kept by the folder constructors. The constructors
	''' without a folder use the whole path as it stands.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kagasqlanreden.mkd"
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty
	Private pvKeys As New KeysStruct
	Private pvTrimStrings As Boolean = False
	Private pvFields As New FieldsClass
	Private pvFieldsExtr() As FieldsClass
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' btrInsertExtended sets AmountInserted after every call, failed ones included.
	''' </summary>
	Private pvStatExt As lybtrcom.Globals.StatExtended
	''' <summary>
	''' btrGetStat updates this only when it returns 0.
	''' </summary>
	Private pvStatInfo As lybtrcom.Globals.StatInfo
#End Region

#Region "Constructors"
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub

	''constractor with trimming option
	Public Sub New(Trim_Strings As Boolean)
		' TrimStrings affects reads only; writes always pad each field to its full width.
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	''constractor with Filename
	Public Sub New(DataPath As String)
		' Only the file name of the default path is joined to the given folder, so New(x) points
		' at kagasqlanreden.mkd inside folder x. A full file path passed here would be treated as
		' a folder.
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub

	''constractor with Filename and trimming option
	Public Sub New(DataPath As String, Trim_Strings As Boolean)
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

#End Region

#Region "Public Property"
	''' <summary>
	''' The outer properties forward to whatever object Fields holds at the time of the call.
	''' </summary>
	Public Property fldanredeid As String
		Get
			Return pvFields.fldanredeid
		End Get
		Set(value As String)
			pvFields.fldanredeid = value
		End Set
	End Property

	Public Property LetterHead As String
		Get
			Return pvFields.LetterHead
		End Get
		Set(value As String)
			pvFields.LetterHead = value
		End Set
	End Property

	Public Property fldbriefanrede As String
		Get
			Return pvFields.fldbriefanrede
		End Get
		Set(value As String)
			pvFields.fldbriefanrede = value
		End Set
	End Property

	Public Property fldfiller As String
		Get
			Return pvFields.fldfiller
		End Get
		Set(value As String)
			pvFields.fldfiller = value
		End Set
	End Property

	''' returns or sets a Data_Path (foldername or filename+Drive+Pfad or servername)
	Public Property DataPath As String
		Get
			Return pvDataPath
		End Get
		Set(value As String)
			' Unlike the constructors, this replaces the whole path, file name included. It takes
			' effect at the next btrOpen.
			pvDataPath = value
		End Set
	End Property

	''' returns or sets the Owner name for all Actions that follow
	Public Property Owner As String
		Get
			Return pvOwnerName
		End Get
		Set(value As String)
			' The owner name is read only by btrOpen, so it has to be set before the open that
			' needs it.
			pvOwnerName = value
		End Set
	End Property

	''' returns or sets a directory to be set before an action (to change the data_path)
	Public Property Directory As String
		Get
			Return pvDirectory
		End Get
		Set(value As String)
			' The directory is read by btrSetDirectory and written by btrGetDirectory on success.
			pvDirectory = value
		End Set
	End Property

	''' returns or sets the used Keys for Transactions
	Public Property Keys As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(value As KeysStruct)
			pvKeys = value
		End Set
	End Property

	''' enables or disables the Triming of Spaces read by the FieldsClass
	Public Property TrimStrings As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(value As Boolean)
			pvTrimStrings = value
		End Set
	End Property
	''' used to communicate with the user program and the class
	Public Property Fields As FieldsClass
		Get
			Return pvFields
		End Get
		Set(value As FieldsClass)
			' Replacing Fields moves reads and writes to the new object. Handlers attached to the
			' old object get no further events.
			pvFields = value
		End Set
	End Property
	''' used to communicate with the user program and to fill the database with arrays
	Public Property Fields_ext As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(value As FieldsClass())
			' This must be set before btrInsertExtended, with at most 127 entries.
			pvFieldsExtr = value
		End Set
	End Property

	''' returns back the cached status response 
	''' after a btrGetStat action
	''' with more detailed informations
	Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
		Get
			Return pvStatExt
		End Get
	End Property

	''' returns back the cached status response 
	''' after a btrGetStat action
	Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property

#End Region

#Region "Private functions"
	''' <summary>
	''' This copies the 255-byte data buffer into the structure and then into Fields through their
	''' setters, so PropertyChanged fires only for values that differ from the last read. Without
	''' TrimStrings every value keeps its full width, so LetterHead is always 60 characters, padding
	''' included. The nullable bytes are read but not used.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
		''Lesen Daten
		pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
		If pvTrimStrings Then
			' Trim removes leading as well as trailing whitespace, so a value stored with leading
			' spaces reads back without them.
			pvFields.fldanredeid = New String(pvFieldsIntern.SalutationIdRaw).Trim
		Else
			pvFields.fldanredeid = New String(pvFieldsIntern.SalutationIdRaw)
		End If
		If pvTrimStrings Then
			pvFields.LetterHead = New String(pvFieldsIntern.LetterHeadRaw).Trim
		Else
			pvFields.LetterHead = New String(pvFieldsIntern.LetterHeadRaw)
		End If
		If pvTrimStrings Then
			pvFields.fldbriefanrede = New String(pvFieldsIntern.LetterSalutationRaw).Trim
		Else
			pvFields.fldbriefanrede = New String(pvFieldsIntern.LetterSalutationRaw)
		End If
		If pvTrimStrings Then
			pvFields.fldfiller = New String(pvFieldsIntern.FillerRaw).Trim
		Else
			pvFields.fldfiller = New String(pvFieldsIntern.FillerRaw)
		End If
	End Sub

	''' <summary>
	''' Each field is padded with spaces on the right to its width. PadRight never shortens a
	''' string, so values must stay within 2, 60, 60 and 130 characters to fit the widths declared
	''' in FieldsClass_priv. Any field set to Nothing makes PadRight throw.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		''Schreiben Datei
		pvFieldsIntern.SalutationIdRaw = pvFields.fldanredeid.PadRight(2).ToCharArray
		' The null indicator bytes are always written as 0, so every field is stored as non-null.
		pvFieldsIntern.z_002_briefkopf_nullable = 0
		pvFieldsIntern.LetterHeadRaw = pvFields.LetterHead.PadRight(60).ToCharArray
		pvFieldsIntern.z_063_briefanrede_nullable = 0
		pvFieldsIntern.LetterSalutationRaw = pvFields.fldbriefanrede.PadRight(60).ToCharArray
		pvFieldsIntern.z_124_filler_nullable = 0
		pvFieldsIntern.FillerRaw = pvFields.fldfiller.PadRight(130).ToCharArray
		' The structure holds only inline arrays and single bytes. The True flag for releasing old
		' contents therefore has nothing to free inside the fresh buffer.
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub

#End Region

#Region "Override Functions"
	''btrOpen with Mode and Owner of Transaction
	Public Overridable Overloads Function btrOpen(ByVal Mode As OpenModes, ClientId() As Byte) As Int16
		' A space is appended here and later overwritten by the 0 terminator. For a 10-character
		' path, pOpenPath has 11 characters and dl is 12. Bytes 0 to 10 are copied, and byte 10,
		' the space, is then set to 0.
		Dim pOpenPath As String = pvDataPath & Translate.Cmmn_GetChar(32)

		Dim dl As Int16
		Dim pnt As IntPtr
		Dim pOwner As IntPtr
		Dim ol As Int16
		''copy Filename in Database Buffer
		dl = System.Text.Encoding.Default.GetByteCount(pOpenPath) + 1
		' dl counts the encoded bytes plus one.
		pnt = Marshal.AllocHGlobal(dl)

		''copy OwnerName in Database Buffer
		If pvOwnerName.Trim.Length = 0 Then
			''no OwnerName given
			ol = 0
			' An owner name of only spaces counts as none. No buffer is allocated, the length
			' stays 0 and IntPtr.Zero is passed. Because ol stays 0, the free after the call is
			' skipped as well.
			pOwner = IntPtr.Zero
		Else
			' A non-blank name is sent as given, spaces included. ol adds one byte for the 0
			' terminator written at offset ol - 1. For example, a 6-character name gives ol = 7,
			' bytes 0 to 5 copied and byte 6 set to 0.
			ol = pvOwnerName.Length + 1
			pOwner = Marshal.AllocHGlobal(ol)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, ol - 1)
			Translate.Cmmn_WriteByte(pOwner, ol - 1, 0)
		End If

		' The path is copied including the trailing space, which the next step replaces with 0 at
		' offset dl - 2. The open call passes the owner buffer as data buffer, the path as key
		' buffer and Mode as key number. pvPB then holds the position block that every later call
		' on this instance uses, so only one file is open per instance.
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pOpenPath), 0, pnt, dl - 1)
		''set end of String to 0x0
		Translate.Cmmn_WriteByte(pnt, dl - 2, 0)

		''call Open Function
		Dim RC As Short = BTRCALLID(0, pvPB, pOwner, ol, pnt, 255, Mode, ClientId)
		''free Buffers
		If ol > 0 Then Marshal.FreeHGlobal(pOwner)
		' The path buffer is always allocated and so always freed. The owner buffer exists only
		' when ol > 0.
		Marshal.FreeHGlobal(pnt)

		''return the result
		Return RC
	End Function

	''btrOpen with Mode
	Public Overridable Overloads Function btrOpen(ByVal Mode As OpenModes) As Int16
		' The path is handled the same way as in the ClientId overload: the appended space becomes
		' the 0 terminator at offset dl - 2.
		Dim pOpenPath As String = pvDataPath & Translate.Cmmn_GetChar(32)

		Dim dl As Int16
		Dim pnt As IntPtr
		Dim pOwner As IntPtr
		Dim ol As Int16
		''copy Filename in Database Buffer
		dl = System.Text.Encoding.Default.GetByteCount(pOpenPath) + 1
		pnt = Marshal.AllocHGlobal(dl)

		''copy OwnerName in Database Buffer
		If pvOwnerName.Trim.Length = 0 Then
			''no OwnerName given
			ol = 0
			pOwner = IntPtr.Zero
		Else
			' The owner is handled the same way as in the ClientId overload: a blank name sends
			' nothing, and any other name gets a 0 terminator at offset ol - 1.
			ol = pvOwnerName.Length + 1
			pOwner = Marshal.AllocHGlobal(ol)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, ol - 1)
			Translate.Cmmn_WriteByte(pOwner, ol - 1, 0)
		End If

		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pOpenPath), 0, pnt, dl - 1)
		''set end of String to 0x0
		Translate.Cmmn_WriteByte(pnt, dl - 2, 0)

		''call Open Function
		Dim RC As Short = BTRCALL(0, pvPB, pOwner, ol, pnt, 255, Mode)
		''free Buffers
		If ol > 0 Then Marshal.FreeHGlobal(pOwner)
		' The path buffer is freed on every path through this method; the owner buffer only when
		' one was allocated.
		Marshal.FreeHGlobal(pnt)

		''return the result
		Return RC
	End Function

	''btrClose Transaction with last client id
	Public Overridable Overloads Function btrClose(ClientId() As Byte) As Int16
		' After close, pvPB no longer refers to an open file. Record calls on this instance need a
		' new btrOpen first.
		Return BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''btrClose last Transaction Position
	Public Overridable Overloads Function btrClose() As Int16
		Return BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''beendet das insert für die aktuelle Transactionsposition
	Public Overridable Overloads Function btrInsert(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		' 255 matches the Size of FieldsClass_priv, and StructtoDB fills all of it before the
		' call.
		Dim pDBL As Int16 = 255
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' The key buffer receives the key of the inserted record for Key_nr.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		Try
			''move structure to dbBuffer
			StructtoDB(pPtr2)

			''Call Database Function
			Dim RC As Short = BTRCALLID(2, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
			' A negative Key_nr (NoCurrencyChange) asks for an insert that sets no current key, so
			' there is nothing to read back. KBtoVar runs only for a key number of 0 or more and only
			' after success.
			If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)

			''return the result
			Return RC
		Finally
			Marshal.FreeHGlobal(pKBuffer)
			Marshal.FreeHGlobal(pPtr2)
		End Try

	End Function

	''beendet das insert für die aktuelle Transactionsposition
	Public Overridable Overloads Function btrInsert(ByVal Key_nr As KeyName) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		Try
			''move structure to dbBuffer
			StructtoDB(pPtr2)

			''Call Database Function
			Dim RC As Short = BTRCALL(2, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr)
			' This works as in the ClientId overload: key values are read back only for a non-negative
			' Key_nr and RC 0.
			If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)
			''return the result
			Return RC
		Finally
			Marshal.FreeHGlobal(pKBuffer)
			Marshal.FreeHGlobal(pPtr2)
		End Try

	End Function

	''beendet den Update für die aktuelle Transactionsposition
	Public Overridable Overloads Function btrUpdate(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		Try
			''move structure to dbBuffer
			StructtoDB(pPtr2)

			''Call Database Function
			Dim RC As Short = BTRCALLID(3, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
			' Update writes over the record at the current position of pvPB, so a successful get
			' through this instance must come first. A negative Key_nr skips reading the key back.
			If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)

			''return the result
			Return RC
		Finally
			Marshal.FreeHGlobal(pKBuffer)
			Marshal.FreeHGlobal(pPtr2)
		End Try

	End Function

	''beendet den Update für die aktuelle Transactionsposition
	Public Overridable Overloads Function btrUpdate(ByVal Key_nr As KeyName) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		Try
			''move structure to dbBuffer
			StructtoDB(pPtr2)

			''Call Database Function
			Dim RC As Short = BTRCALL(3, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr)
			' This works as in the ClientId overload; the record written is built from Fields by
			' StructtoDB.
			If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)

			''return the result
			Return RC
		Finally
			Marshal.FreeHGlobal(pKBuffer)
			Marshal.FreeHGlobal(pPtr2)
		End Try

	End Function

	''btrDelete a record for the last Transaction Position
	Public Overridable Overloads Function btrDelete(ClientId() As Byte) As Int16
		' This deletes the record at the current position of pvPB. No buffers are passed, so a
		' prior successful read through this instance is required.
		Return BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''btrDelete a record for the last Transaction Position
	Public Overridable Overloads Function btrDelete() As Int16
		Return BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''Diese Methode führt die Funktion 5 aus. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Der bias-Argument muss in der Tabelle enthalten sein.
	Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode führt die Funktion 5 aus. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Der bias-Argument muss in der Tabelle enthalten sein.
	Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode führt die Funktion 5 aus. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Der bias-Argument muss in der Tabelle enthalten sein.
	Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The lock bias is added to the operation code. For example, 5 + 100 = 105 is a get-equal
		' with a single wait lock, and 5 + 400 = 405 uses a multiple no-wait lock. A lock taken
		' this way stays until btrUnlock or another operation releases it.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' The key buffer is filled from the current key values before the call, because get-equal
		' searches for exactly that value.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Int16 = BTRCALLID(5 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		' The record and the key are copied back only on success. On any other RC, Fields keep the
		' values of the last successful read.
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode führt die Funktion 5 aus. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Der bias-Argument muss in der Tabelle enthalten sein.
	Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' This is the same as the ClientId overload, but through BTRCALL; the operation code is 5
		' plus the bias.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Int16 = BTRCALL(5 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		' Fields and key values are updated only when RC is 0.
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 6 plus the bias, for example 106 for a single wait lock. The key
		' buffer is rebuilt from the current key values, so the next record follows the last key
		' that was read or set.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(6 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		' Only a successful step copies the record and its key back.
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 6 plus the bias; the key buffer is rebuilt from the key values on
		' every call.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(6 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)

		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName) As Int16
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim RC As Short

		' When KeyBuffer is IntPtr.Zero, a 255-byte key buffer is allocated, filled from the
		' current key values and handed back through the ByRef argument, even if the call fails.
		' The caller then owns it. It has to be passed back unchanged to keep moving through the
		' index, and freed with Marshal.FreeHGlobal when done, because this method frees only the
		' data buffer.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			''move structure to keybuffer
			VartoKB(KeyBuffer, Key_nr)
			''Call Database Function
			RC = BTRCALLID(6 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
				''keep keybuffer for faster response
			End If
		Else
			' The key left in KeyBuffer by the previous call is reused as is, so each call moves
			' one step further along Key_nr. KBtoVar is not called on either branch, so only the
			' record fields change, not the key values.
			RC = BTRCALLID(6 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
			End If
		End If


		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim RC As Short

		' A zero KeyBuffer gets a new 255-byte buffer that is returned to the caller, whatever RC
		' turns out to be. The caller frees it with Marshal.FreeHGlobal after the last step.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			''move structure to keybuffer
			VartoKB(KeyBuffer, Key_nr)
			''Call Database Function
			RC = BTRCALL(6 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
				''keep keybuffer for faster response
			End If
		Else
			' The key from the previous step is reused without VartoKB or KBtoVar, so the key
			' values of the instance stay as they were before the first step.
			RC = BTRCALL(6 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
			End If
		End If


		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Int16
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 6. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz
	''dem Index zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 7 plus the bias, for example 107. The key buffer is built from the
		' current key values before the call.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(7 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)

		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 7 plus the bias; a failed call leaves fields and keys as they
		' were.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(7 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)

		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim RC As Short

		' The buffer handling works as in btrGetNext. A zero KeyBuffer gets a new 255-byte buffer
		' returned to the caller, who owns and frees it; this method frees only the data buffer.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			''move structure to keybuffer
			VartoKB(KeyBuffer, Key_nr)
			''Call Database Function
			RC = BTRCALLID(7 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
				''keep keybuffer for faster response
			End If
		Else
			' The engine's key from the previous step is reused unchanged, and KBtoVar is not
			' called, so only the fields are refreshed.
			RC = BTRCALLID(7 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim RC As Short

		' A zero KeyBuffer is replaced by a new 255-byte buffer that stays allocated after the
		' method returns, even when RC is not 0.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			''move structure to keybuffer
			VartoKB(KeyBuffer, Key_nr)
			''Call Database Function
			RC = BTRCALL(7 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
				''keep keybuffer for faster response
			End If
		Else
			' The key buffer keeps its position from the previous call; the instance's key values
			' are not updated on this path.
			RC = BTRCALL(7 + Lock_Bias, pvPB, pPtr1, pDBL, KeyBuffer, pbKBL, Key_nr)
			If RC = 0 Then
				''move answer data to structure
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 7. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem vorherigen Datensatz in der
	''Datei zu suchen. Der Zuhaltungswert wird ausgewertet. Das bias-Argument ohne 
	''record-unlock wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 
	''in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 8. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um eine Schlüsselsuche für den nächsten
	''Datensatz durchzuführen, dessen Schlüsselwert größer als der Wert des letzten zurückgegebenen
	''Datensatzes ist. Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer
	''Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 8. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um eine Schlüsselsuche für den nächsten
	''Datensatz durchzuführen, dessen Schlüsselwert größer als der Wert des letzten zurückgegebenen
	''Datensatzes ist. Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer
	''Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 8. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um eine Schlüsselsuche für den nächsten
	''Datensatz durchzuführen, dessen Schlüsselwert größer als der Wert des letzten zurückgegebenen
	''Datensatzes ist. Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer
	''Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 8 plus the bias. The search starts from the key values as they
		' stand when this is called.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(8 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 8. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um eine Schlüsselsuche für den nächsten
	''Datensatz durchzuführen, dessen Schlüsselwert größer als der Wert des letzten zurückgegebenen
	''Datensatzes ist. Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer
	''Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 8 plus the bias; fields change only when RC is 0.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(8 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 9 übereinstimmen. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um einen Schlüssel für den nächsten Datensatz
	''das entspricht oder größer als der Wert des letzten zurückgegebenen ist. Das Verriegelungsargument
	''wird verarbeitet. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null
	''oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 9 übereinstimmen. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um einen Schlüssel für den nächsten Datensatz
	''das entspricht oder größer als der Wert des letzten zurückgegebenen ist. Das Verriegelungsargument
	''wird verarbeitet. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null
	''oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 9 übereinstimmen. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um einen Schlüssel für den nächsten Datensatz
	''das entspricht oder größer als der Wert des letzten zurückgegebenen ist. Das Verriegelungsargument
	''wird verarbeitet. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null
	''oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 9 plus the bias, for example 109 for a single wait lock.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(9 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 9 übereinstimmen. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um einen Schlüssel für den nächsten Datensatz
	''das entspricht oder größer als der Wert des letzten zurückgegebenen ist. Das Verriegelungsargument
	''wird verarbeitet. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null
	''oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 9 plus the bias; the key buffer is filled before the call.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(9 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 10. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner als der Wert des letzten zurückgegebenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen,
	''ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 10. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner als der Wert des letzten zurückgegebenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen,
	''ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 10. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner als der Wert des letzten zurückgegebenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen,
	''ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 10 plus the bias. The key values set before the call are the upper
		' bound of the search.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(10 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 10. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner als der Wert des letzten zurückgegebenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen,
	''ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 10 plus the bias; fields and keys are updated only on success.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(10 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 11. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner oder gleich dem Wert des letzten gefundenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen, ob es 
	''ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 11. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner oder gleich dem Wert des letzten gefundenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen, ob es 
	''ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 11. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner oder gleich dem Wert des letzten gefundenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen, ob es 
	''ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 11 plus the bias, for example 111.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALLID(11 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 11. Sie verwendet den Schlüsselwert aus dem 
	''letzten Datensatz, der von der Datei gezogen wurde, um nach dem nächsten Datensatz in der Datei zu suchen, 
	''dessen Schlüsselwert kleiner oder gleich dem Wert des letzten gefundenen Datensatzes ist. 
	''Der Zuhaltungswert wird ausgewertet. Das bias-Argument wird ausgewertet, um festzustellen, ob es 
	''ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 11 plus the bias; a failed call changes nothing in the fields.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''move structure to keybuffer
		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Short = BTRCALL(11 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 12. Sie verwendet den Partitionswert, um eine Schlüsselsuche 
	''nach dem ersten Datensatz aufgrund eines bias-Wertes von null in der Tabelle ausführen. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 12. Sie verwendet den Partitionswert, um eine Schlüsselsuche 
	''nach dem ersten Datensatz aufgrund eines bias-Wertes von null in der Tabelle ausführen. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 12. Sie verwendet den Partitionswert, um eine Schlüsselsuche 
	''nach dem ersten Datensatz aufgrund eines bias-Wertes von null in der Tabelle ausführen. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' There is no VartoKB here. Get-first does not read the key buffer; it only receives the
		' lowest key value of Key_nr, which KBtoVar then copies out.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''Call Database Function
		Dim RC As Short = BTRCALLID(12 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 12. Sie verwendet den Partitionswert, um eine Schlüsselsuche 
	''nach dem ersten Datensatz aufgrund eines bias-Wertes von null in der Tabelle ausführen. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' The key buffer goes in unfilled; the operation code is 12 plus the bias.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''Call Database Function
		Dim RC As Short = BTRCALL(12 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 13. Sie führt dieselben Funktionen wie btrGetFirst aus, aber anstelle
	''von Werten auf der low-order-Endseite beginnt die Suche mit high-order values.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 13. Sie führt dieselben Funktionen wie btrGetFirst aus, aber anstelle
	''von Werten auf der low-order-Endseite beginnt die Suche mit high-order values.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 13. Sie führt dieselben Funktionen wie btrGetFirst aus, aber anstelle
	''von Werten auf der low-order-Endseite beginnt die Suche mit high-order values.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' There is no VartoKB here. Get-last only returns the highest key of Key_nr in the key
		' buffer.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''Call Database Function
		Dim RC As Short = BTRCALLID(13 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 13. Sie führt dieselben Funktionen wie btrGetFirst aus, aber anstelle
	''von Werten auf der low-order-Endseite beginnt die Suche mit high-order values.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock (Methode 27) verwendet.
	Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		' The key buffer goes in unfilled; the operation code is 13 plus the bias.
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''Call Database Function
		Dim RC As Short = BTRCALL(13 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		If RC = 0 Then
			''move answer data to structure
			DBtoStruct(pPtr1, pDBL)
			''move answer key to class fields
			KBtoVar(pKBuffer, Key_nr)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Der btrGetStat ruft die Datei-Statistik der Datei ab.
	Public Overridable Overloads Function btrGetStat() As Int16
		' The data buffer receives the layout read below: record length at offset 0 (2 bytes),
		' page size at 2 (2 bytes), index count at 4 (1 byte), file version at 5 (1 byte) and
		' record count at 6 (4 bytes). The key number -1 is passed with a 255-byte key buffer.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''Call Database Function
		Dim RC As Short = BTRCALL(15, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, -1)
		' On failure pvStatInfo keeps the values of the last successful call. All five checks test
		' the same RC.
		If RC = 0 Then
			pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(pPtr1, 0)
		End If
		If RC = 0 Then
			pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(pPtr1, 2)
		End If
		If RC = 0 Then
			pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(pPtr1, 4)
		End If
		If RC = 0 Then
			pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(pPtr1, 5)
		End If
		If RC = 0 Then
			pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(pPtr1, 6)
		End If
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''sets the System directory to the pvDirectory String
	Public Overridable Overloads Function btrSetDirectory(ClientId() As Byte) As Int16
		' The buffer holds the encoded text plus a 0 terminator after it. An empty Directory gives
		' a 1-byte buffer holding only the terminator.
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(pPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), Nothing)
		Dim RC As Int16
		' No position block is passed, so this works without an open file. The path travels in the
		' key buffer.
		RC = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pPtr2, 0, 0, ClientId)
		Marshal.FreeHGlobal(pPtr2)

		''return the result
		Return RC
	End Function

	''sets the System directory to the pvDirectory String
	Public Overridable Overloads Function btrSetDirectory() As Int16
		' The sizing is the same as in the ClientId overload: the text plus one terminator byte.
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(pPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), Nothing)
		Dim RC As Int16
		RC = BTRCALL(17, Nothing, IntPtr.Zero, 0, pPtr2, 0, 0)
		Marshal.FreeHGlobal(pPtr2)

		''return the result
		Return RC
	End Function

	''copies the System directory to the pvDirectory String
	Public Overridable Overloads Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ClientId() As Byte) As Int16
		' A 255-byte key buffer receives the 0-terminated path, and PtrToStringAnsi reads up to
		' that 0. Disk_Drive_nr goes in the key number slot.
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim RC As Int16
		RC = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pPtr1, pbKBL, Disk_Drive_nr, ClientId)
		' pvDirectory changes only when RC is 0.
		If RC = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pPtr1)
		Marshal.FreeHGlobal(pPtr1)
		''return the result
		Return RC
	End Function

	''Copies the current Directory into the pvDirectory String
	Public Overridable Overloads Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
		' Disk_Drive_nr is passed as the key number; the path comes back in the 255-byte key
		' buffer.
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim RC As Int16
		RC = BTRCALL(18, Nothing, IntPtr.Zero, 0, pPtr1, pbKBL, Disk_Drive_nr)
		If RC = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pPtr1)
		Marshal.FreeHGlobal(pPtr1)
		''return the result
		Return RC
	End Function

	''This function obtains the physical address of the current record. 
	''This address can be used later to access the record directly
	''Mode = 22
	Public Overridable Overloads Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Int16
		' A record position is 4 bytes, so 4 is passed as the data length. Ask for it right after
		' a successful read, so it refers to the record just read through pvPB.
		Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''This function obtains the physical address of the current record. 
	''This address can be used later to access the record directly
	''Mode = 22
	Public Overridable Overloads Function btrGetPosition(ByRef Position As IntPtr) As Int16
		Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
	End Function

	''Diese Methode entspricht der Funktion 23. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Die Daten und die Schlüsselwerte von dem gegebenen Index 
	''werden gezogen. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert 
	''von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ClientId() As Byte) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 23. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Die Daten und die Schlüsselwerte von dem gegebenen Index 
	''werden gezogen. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert 
	''von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 23. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Die Daten und die Schlüsselwerte von dem gegebenen Index 
	''werden gezogen. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert 
	''von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' Position must point to at least four readable bytes holding a value from btrGetPosition.
		' Those four bytes are copied to the start of the data buffer, where the engine expects
		' the position and then writes the record over it.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''the Position is given, not copied !
		Translate.Cmmn_WriteInt32(pPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))

		''Call Database Function
		Dim RC As Int16 = BTRCALLID(23 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		' The key buffer receives the key, but KBtoVar is not called and the key values stay as they were.
		' Key_nr only selects the index used by the next keyed step.
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 23. Die Datensatznummer ist die Letzte, die über eine
	''Schlüsselsuche gefunden wurde. Die Daten und die Schlüsselwerte von dem gegebenen Index 
	''werden gezogen. Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert 
	''von null oder 100 in der Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		' The four bytes at Position are copied into the data buffer before the call; the record
		' replaces them on success.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''the Position is given, not copied !
		Translate.Cmmn_WriteInt32(pPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))

		''Call Database Function
		Dim RC As Int16 = BTRCALL(23 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 24 und kopiert anhand von Daten aus der letzten 
	''Transaction-Position, um auf den nächsten Datensatz in der Datei, die, wenn eingebraucht, 
	''logischer als der letzte Datensatz wäre, zuzugreifen. Der Schlüssel wird nicht benötigt.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der 
	''Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepNext(ClientId() As Byte) As Int16
		Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 24 und kopiert anhand von Daten aus der letzten 
	''Transaction-Position, um auf den nächsten Datensatz in der Datei, die, wenn eingebraucht, 
	''logischer als der letzte Datensatz wäre, zuzugreifen. Der Schlüssel wird nicht benötigt.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der 
	''Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepNext() As Int16
		Return btrStepNext(RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 24 und kopiert anhand von Daten aus der letzten 
	''Transaction-Position, um auf den nächsten Datensatz in der Datei, die, wenn eingebraucht, 
	''logischer als der letzte Datensatz wäre, zuzugreifen. Der Schlüssel wird nicht benötigt.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der 
	''Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' Step operations follow the physical order of the file and take no key buffer, so the key
		' values are not updated. The bias still adds to 24, for example 124 for a single wait
		' lock.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALLID(24 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 24 und kopiert anhand von Daten aus der letzten 
	''Transaction-Position, um auf den nächsten Datensatz in der Datei, die, wenn eingebraucht, 
	''logischer als der letzte Datensatz wäre, zuzugreifen. Der Schlüssel wird nicht benötigt.
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der 
	''Tabelle ist. Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 24 plus the bias; only the fields are refreshed.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALL(24 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entsperrt eine oder alle Sperren und Festlegung der reclock-Argumentum
	''in den unlock key-Wert (Bsp. aus der Them.btrGetEqual Funktion auf 300). 
	''Die Records bleiben gesperrt, bis ein Unlock feststellt.
	Public Overridable Overloads Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ClientId() As Byte) As Int16
		Dim dl As Int16
		' A position is sent only when one is given: 4 bytes for the record position, otherwise no
		' data buffer at all. UnlockKey goes in the key number slot: 0 for a single lock, -1 for
		' one record of a multiple lock, -2 for all multiple locks.
		If Position = IntPtr.Zero Then
			dl = 0
		Else
			dl = 4
		End If
		Return BTRCALLID(27, pvPB, Position, dl, IntPtr.Zero, 0, UnlockKey, ClientId)
	End Function

	''Diese Methode entsperrt eine oder alle Sperren und Festlegung der reclock-Argumentum
	''in den unlock key-Wert (Bsp. aus der Them.btrGetEqual Funktion auf 300). 
	''Die Records bleiben gesperrt, bis ein Unlock feststellt.
	Public Overridable Overloads Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
		Dim dl As Int16
		' With IntPtr.Zero the data length is 0, so the engine reads no position.
		If Position = IntPtr.Zero Then
			dl = 0
		Else
			dl = 4
		End If
		Return BTRCALL(27, pvPB, Position, dl, IntPtr.Zero, 0, UnlockKey)
	End Function

	''Diese Methode entfernt den Owner-Namen der Datei.
	''Mode = 30
	Public Overridable Overloads Function btrClearOwner(ClientId() As Byte) As Int16
		' This acts on the file open through pvPB and passes no owner; btrOpen then needs no Owner
		' for that file.
		Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''Diese Methode entfernt den Owner-Namen der Datei.
	''Mode = 30
	Public Overridable Overloads Function btrClearOwner() As Int16
		Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''Diese Methode entspricht der Funktion 33. Sie bewegt sich auf den ersten Datensatz, basierend
	''auf den letzten Daten, die in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepFirst(ClientId() As Byte) As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 33. Sie bewegt sich auf den ersten Datensatz, basierend
	''auf den letzten Daten, die in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepFirst() As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 33. Sie bewegt sich auf den ersten Datensatz, basierend
	''auf den letzten Daten, die in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 33 plus the bias. No key buffer is passed, so only Fields change.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALLID(33 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 33. Sie bewegt sich auf den ersten Datensatz, basierend
	''auf den letzten Daten, die in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 33 plus the bias, through BTRCALL.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALL(33 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 34. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den letzten Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepLast(ClientId() As Byte) As Int16
		Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 34. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den letzten Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepLast() As Int16
		Return btrStepLast(RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 34. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den letzten Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 34 plus the bias; key values stay untouched.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALLID(34 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 34. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den letzten Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. Die Datensatznummer 
	''ist die letzte, die durch eine Schlüsselsuche gefunden wurde. Das bias-Argument wird ausgewertet,
	''um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben einer 
	''Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 34 plus the bias, through BTRCALL.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALL(34 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 35. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den vorherigen Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. 
	''Die Datensatznummer ist die letzte, die durch eine Schlüsselsuche gefunden wurde. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepPrevious(ClientId() As Byte) As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Methode entspricht der Funktion 35. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den vorherigen Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. 
	''Die Datensatznummer ist die letzte, die durch eine Schlüsselsuche gefunden wurde. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepPrevious() As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock)
	End Function

	''Diese Methode entspricht der Funktion 35. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den vorherigen Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. 
	''Die Datensatznummer ist die letzte, die durch eine Schlüsselsuche gefunden wurde. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The operation code is 35 plus the bias; the step needs a current position from an
		' earlier read on pvPB.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALLID(35 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 35. Sie bewegt sich, basierend 
	''auf den letzten Daten, auf den vorherigen Datensatz in der Tabelle ihrem Index bzgl. gefunden wurden. 
	''Die Datensatznummer ist die letzte, die durch eine Schlüsselsuche gefunden wurde. 
	''Das bias-Argument wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist.
	''Zum Aufheben einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
		' The operation code is 35 plus the bias, through BTRCALL.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)

		Dim RC As Int16 = BTRCALL(35 + Lock_Bias, pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 40. Sie versucht, die Daten in der Datentabelle einfügen.
	''Wenn das Einfügen erfolgreich durchgeführt wurde, versucht er, alle Schlüsselwerte für die einzufügenden
	''Daten auszuwerten. Die Daten und Schlüsselwerte werden mit der längeren Länge der Schlüsselwerte und
	''der Daten in jede Tabelle geschrieben. Um dieses zu erreichen, werden die Daten zuerst mit der
	''Funktion 2 eingefügt. Dann werden die Schlüsselwerte, einer nach dem anderen, zusammen mit den Daten verwendet,
	''um einen Vorgang der Funktion 40 auszuführen.
	Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName, ClientId() As Byte) As Int16
		' The buffer is 2 bytes plus 257 bytes for each entry of Fields_ext, which gives room for
		' one 255-byte record and two more bytes per entry. For 3 entries that is 2 + 3 * 257 =
		' 773 bytes. The result has to fit in Int16, which allows up to 127 entries (32641 bytes);
		' 128 entries would need 32898. Fields_ext must be set before this call because its Length
		' is read here.
		Dim pDBL As Int16 = 257 * pvFieldsExtr.Length + 2
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''create a DB-Buffer to get the Extended Status
		VartoDB_ext(pPtr2)

		Dim RC As Int16 = BTRCALLID(40, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)

		' The first two bytes are read whether or not RC is 0, so AmountInserted is overwritten by
		' every call, including failed ones.
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pPtr2, 0)

		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr2)

		''return the result
		Return RC
	End Function

	''Diese Methode entspricht der Funktion 40. Sie versucht, die Daten in der Datentabelle einfügen.
	''Wenn das Einfügen erfolgreich durchgeführt wurde, versucht er, alle Schlüsselwerte für die einzufügenden
	''Daten auszuwerten. Die Daten und Schlüsselwerte werden mit der längeren Länge der Schlüsselwerte und
	''der Daten in jede Tabelle geschrieben. Um dieses zu erreichen, werden die Daten zuerst mit der
	''Funktion 2 eingefügt. Dann werden die Schlüsselwerte, einer nach dem anderen, zusammen mit den Daten verwendet,
	''um einen Vorgang der Funktion 40 auszuführen.
	Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
		' The buffer is sized the same way as in the ClientId overload: 2 + 257 per entry of
		' Fields_ext, at most 127 entries within Int16.
		Dim pDBL As Int16 = 257 * pvFieldsExtr.Length + 2
		Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''create a DB-Buffer to get the Extended Status
		VartoDB_ext(pPtr2)

		Dim RC As Int16 = BTRCALL(40, pvPB, pPtr2, pDBL, pKBuffer, pbKBL, Key_nr)
		If Key_nr >= 0 AndAlso RC = 0 Then KBtoVar(pKBuffer, Key_nr)

		' AmountInserted is read regardless of RC, as in the ClientId overload.
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pPtr2, 0)

		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr2)

		''return the result
		Return RC
	End Function

	''Diese Funktion enspricht der Funktion 44 und zieht Records auf der Basis einer logischerweise
	''angeordneten skalierbaren Anzahl aus der Datei, indem man die Verschiebung der Prozent
	''des nächsten Datensatzes vom Anfang oder Ende der Datei (Funktion 12 für die Anfangseinstellung,
	''Funktion 13 für die Endeeinstellungs)-Verschiebung bei einer berechneten absoluten Anzahl des Ziels
	''Datenaufzeichnung in einer Datei berechnet. Das Ergebnis dieser Funktion hängt nicht von irgendeinem
	''Schlüssel ab. Die Datei wird als eine Datentabelle von 1.000 Aufzeichnungen angesehen. Die Person,
	''die das btrGetByPercentage aufruft, bestimmt das Prozent zu einer willkürlichen Aufzeichnung in der
	''Datei. Der angebotene relative Prozentsatz des Gesamtbetriebs in der Datei (d.h. ein größeres Prozent
	''bedeutet mehr Einsatz) wächst in dieselbe Richtung wie die Reihenfolge der Datei. Das andere können
	''die Leute auf ihrer Erkenntnis über die Geschäftprozesse für die Datei anwenden, um zu bestimmen,
	''welches Prozent hinsichtlich der Datei, zu der ein Datensatz gelesen wird, verbunden wird. Das bias-Argument
	''wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben 
	''einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ClientId() As Byte) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function

	''Diese Funktion enspricht der Funktion 44 und zieht Records auf der Basis einer logischerweise
	''angeordneten skalierbaren Anzahl aus der Datei, indem man die Verschiebung der Prozent
	''des nächsten Datensatzes vom Anfang oder Ende der Datei (Funktion 12 für die Anfangseinstellung,
	''Funktion 13 für die Endeeinstellungs)-Verschiebung bei einer berechneten absoluten Anzahl des Ziels
	''Datenaufzeichnung in einer Datei berechnet. Das Ergebnis dieser Funktion hängt nicht von irgendeinem
	''Schlüssel ab. Die Datei wird als eine Datentabelle von 1.000 Aufzeichnungen angesehen. Die Person,
	''die das btrGetByPercentage aufruft, bestimmt das Prozent zu einer willkürlichen Aufzeichnung in der
	''Datei. Der angebotene relative Prozentsatz des Gesamtbetriebs in der Datei (d.h. ein größeres Prozent
	''bedeutet mehr Einsatz) wächst in dieselbe Richtung wie die Reihenfolge der Datei. Das andere können
	''die Leute auf ihrer Erkenntnis über die Geschäftprozesse für die Datei anwenden, um zu bestimmen,
	''welches Prozent hinsichtlich der Datei, zu der ein Datensatz gelesen wird, verbunden wird. Das bias-Argument
	''wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben 
	''einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function

	''Diese Funktion enspricht der Funktion 44 und zieht Records auf der Basis einer logischerweise
	''angeordneten skalierbaren Anzahl aus der Datei, indem man die Verschiebung der Prozent
	''des nächsten Datensatzes vom Anfang oder Ende der Datei (Funktion 12 für die Anfangseinstellung,
	''Funktion 13 für die Endeeinstellungs)-Verschiebung bei einer berechneten absoluten Anzahl des Ziels
	''Datenaufzeichnung in einer Datei berechnet. Das Ergebnis dieser Funktion hängt nicht von irgendeinem
	''Schlüssel ab. Die Datei wird als eine Datentabelle von 1.000 Aufzeichnungen angesehen. Die Person,
	''die das btrGetByPercentage aufruft, bestimmt das Prozent zu einer willkürlichen Aufzeichnung in der
	''Datei. Der angebotene relative Prozentsatz des Gesamtbetriebs in der Datei (d.h. ein größeres Prozent
	''bedeutet mehr Einsatz) wächst in dieselbe Richtung wie die Reihenfolge der Datei. Das andere können
	''die Leute auf ihrer Erkenntnis über die Geschäftprozesse für die Datei anwenden, um zu bestimmen,
	''welches Prozent hinsichtlich der Datei, zu der ein Datensatz gelesen wird, verbunden wird. Das bias-Argument
	''wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben 
	''einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ClientId() As Byte) As Int16
		' The percentage is written as an Int16 at offset 0 of the data buffer. On success the
		' engine has replaced it with the record, which DBtoStruct then reads.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''values to data Buffer
		Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)

		''call Database Function
		Dim RC As Int16 = BTRCALLID(44 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)

		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)
		''return the result
		Return RC
	End Function

	''Diese Funktion enspricht der Funktion 44 und zieht Records auf der Basis einer logischerweise
	''angeordneten skalierbaren Anzahl aus der Datei, indem man die Verschiebung der Prozent
	''des nächsten Datensatzes vom Anfang oder Ende der Datei (Funktion 12 für die Anfangseinstellung,
	''Funktion 13 für die Endeeinstellungs)-Verschiebung bei einer berechneten absoluten Anzahl des Ziels
	''Datenaufzeichnung in einer Datei berechnet. Das Ergebnis dieser Funktion hängt nicht von irgendeinem
	''Schlüssel ab. Die Datei wird als eine Datentabelle von 1.000 Aufzeichnungen angesehen. Die Person,
	''die das btrGetByPercentage aufruft, bestimmt das Prozent zu einer willkürlichen Aufzeichnung in der
	''Datei. Der angebotene relative Prozentsatz des Gesamtbetriebs in der Datei (d.h. ein größeres Prozent
	''bedeutet mehr Einsatz) wächst in dieselbe Richtung wie die Reihenfolge der Datei. Das andere können
	''die Leute auf ihrer Erkenntnis über die Geschäftprozesse für die Datei anwenden, um zu bestimmen,
	''welches Prozent hinsichtlich der Datei, zu der ein Datensatz gelesen wird, verbunden wird. Das bias-Argument
	''wird ausgewertet, um festzustellen, ob es ein Wert von null oder 100 in der Tabelle ist. Zum Aufheben 
	''einer Sperre wird die btrUnlock verwendet.
	Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
		' The percentage goes in the first two bytes; the record comes back in the same buffer.
		Dim pDBL As Int16 = 255
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer As IntPtr = Marshal.AllocHGlobal(pbKBL)

		''values to data Buffer
		Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)

		''call Database Function
		Dim RC As Int16 = BTRCALL(44 + Lock_Bias, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		''move answer data to structure
		If RC = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)

		''return the result
		Return RC
	End Function

	''Diese Funktion enspricht der Funktion 45. Die Funktion sucht die Percents zu einem vorhandenen 
	''Schlüsselstranig. Die Percentage-Information wird benutzt, um die Nummer der Records zu bestimmen, 
	''die in einer logischerweise angeordneten Datei oberhalb des angegebenen Schlüsselstrangs sind. 
	''Der Prozentmesswert ist relativ: 1 läge niedriger als 99. Der Prozentsatz liegt immer zwischen eins 
	''und neunundneuzig. Funktion 77, 78 oder 79 müssen für die aktuelle Datei vor dem Funktion 45 Aufruf 
	''aktiv gewesen sein. Bias-Werte werden ignoriert.
	Public Overridable Overloads Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ClientId() As Byte) As Int16

		' Only 4 bytes are needed. The percentage comes back in the first two bytes, read below
		' only on success, so Percentage is left unchanged on failure.
		Dim pDBL As Int16 = 4
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer = Marshal.AllocHGlobal(pbKBL)

		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Int16 = BTRCALLID(45, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr, ClientId)
		''move answer data to Percentage
		If RC = 0 Then Percentage = Translate.Cmmn_ReadInt16(pPtr1, 0)

		Marshal.FreeHGlobal(pKBuffer)
		Marshal.FreeHGlobal(pPtr1)
		''return the result
		Return RC
	End Function

	''Diese Funktion enspricht der Funktion 45. Die Funktion sucht die Percents zu einem vorhandenen 
	''Schlüsselstranig. Die Percentage-Information wird benutzt, um die Nummer der Records zu bestimmen, 
	''die in einer logischerweise angeordneten Datei oberhalb des angegebenen Schlüsselstrangs sind. 
	''Der Prozentmesswert ist relativ: 1 läge niedriger als 99. Der Prozentsatz liegt immer zwischen eins 
	''und neunundneuzig. Funktion 77, 78 oder 79 müssen für die aktuelle Datei vor dem Funktion 45 Aufruf 
	''aktiv gewesen sein. Bias-Werte werden ignoriert.
	Public Overridable Overloads Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16

		' A 4-byte data buffer is enough; the key buffer is filled from the key values first,
		' because the percentage is found for that key.
		Dim pDBL As Int16 = 4
		Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(pDBL)
		Dim pKBuffer = Marshal.AllocHGlobal(pbKBL)

		VartoKB(pKBuffer, Key_nr)

		''Call Database Function
		Dim RC As Int16 = BTRCALL(45, pvPB, pPtr1, pDBL, pKBuffer, pbKBL, Key_nr)
		''move answer data to Percentage
		If RC = 0 Then Percentage = Translate.Cmmn_ReadInt16(pPtr1, 0)
		Marshal.FreeHGlobal(pKBuffer)

		Marshal.FreeHGlobal(pPtr1)
		''return the result
		Return RC
	End Function
#End Region
End Class
