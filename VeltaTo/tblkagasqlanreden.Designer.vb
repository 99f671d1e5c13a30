Imports System.Runtime.InteropServices


Partial Public Class tblkagasqlanreden
	Private pvPB(127) As Byte
	Private pbKBL As Int16 = 255
	Dim pvPtr As IntPtr
	Dim pvStBld As New System.Text.StringBuilder
	Dim pvPtr2 As IntPtr
	Dim pvGC As GCHandle


	''Vorbereitung für die Umlaute
	Private pvaBt(129) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double


	Public Enum KeyName
		key0 = 0
		NoCurrencyChange = -1
	End Enum

	''' Locking Modes
	Public Enum RecordLocks
		NoRecordLock = 0000
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	Public Enum OpenModes
		''' Normal Open
		Normal = 0
		''' Accelerated Open
		Accelerated = -1
		''' Read-Only Open
		Read_Only = -2
		''' Verify Open
		Verify = -3
		''' Exclusive Open
		Exclusive = -4
		''' Single Engine File Sharing
		Single_Engine_File_Sharing = -32
		''' Multi-Engine File Sharing
		Multi_Engine_File_Sharing = -64
	End Enum

	''' Unlock modes
	Public Enum Unlock
		''' Unlock a single record
		SingleRecordLock = 0
		''' Unless the last record with a LockBias of 100 is unlocked. 
		''' If the argument is -1, all records locked with a lock 
		''' bias of 100 are unlocked except the last record which is unlocked 
		''' after the next keyed get operation with a bias of 100. When the 
		''' position block argument is specified, the record specified is excluded.
		OneRecordFromMultipleRecordLock = -1
		''' All records locked with a lock bias of 100 are unlocked. When the 
		''' position block argument is specified, the record specified is excluded.
		AllMultipleRecordLocks = -2
	End Enum
End Class
