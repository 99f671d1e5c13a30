' Enumerations passed as open modes, key numbers, lock offsets and unlock codes to the btr*
' methods of BtrieveTable18.
Partial Public Class BtrieveTable18



#Region "Open modes"

Public Enum OpenModes
	Normal = 0
	Accelerated = -1
	Read_Only = -2
	Verify = -3
	Exclusive = -4
	Single_Engine_File_Sharing = -32
	Multi_Engine_File_Sharing = -64
End Enum	'OpenModes

#End Region	'Open modes

#Region "Unlock method"

Public Enum Unlock
	SingleRecordLock = 0
	OneRecordFromMultipleRecordLock = -1
	AllMultipleRecordLocks = -2
End Enum	'Unlock

#End Region	'Unlock method

#Region "KeyNames"

''' <summary>
''' Negative values, such as NoCurrencyChange, make btrInsert and btrUpdate skip KBtoVar.
''' </summary>
Public Enum KeyName
	Primary = 0
	NoCurrencyChange = -1
End Enum	'KeyNames

#End Region	'KeyNames

#Region "Lock Methods"

''' <summary>
''' Added to a read's operation number, e.g. Single_Wait_Record_Lock turns 5 into 105.
''' </summary>
Public Enum RecordLocks
	NoRecordLock = 0
	Single_Wait_Record_Lock = 100
	Single_No_Wait_Record_Lock = 200
	Multiple_Wait_Record_Lock = 300
	Multiple_No_Wait_Record_Lock = 400
End Enum	'RecordLocks

#End Region	'Lock Methods


End Class	'BtrieveTable18
