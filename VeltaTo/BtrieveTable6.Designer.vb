Partial Public Class BtrieveTable6
 Public Enum KeyName As Integer
  NoKey = 0
  NoCurrencyChange = -1
 End Enum
 Public Enum OpenModes As Integer
  Normal = 0
  Accelerated = -1
  Read_Only = -2
  Verify = -3
  Exclusive = -4
  Single_Engine_File_Sharing = -32
  Multi_Engine_File_Sharing = -64
 End Enum
 Public Enum RecordLocks As Integer
  NoRecordLock = 0
  Single_Wait_Record_Lock = 100
  Single_No_Wait_Record_Lock = 200
  Multiple_Wait_Record_Lock = 300
  Multiple_No_Wait_Record_Lock = 400
 End Enum
 Public Enum Unlock As Integer
  SingleRecordLock = 0
  OneRecordFromMultipleRecordLock = -1
  AllMultipleRecordLocks = -2
 End Enum
End Class
