' Lets ArticleTable.FieldsClass tell data-bound listeners when a field changes, and defines the
' enums for key numbers, Btrieve open modes, record locking and unlocking. Code in the class calls
' OnPropertyChanged with the changed property's name, which raises PropertyChanged.
Imports System.ComponentModel

Partial Public Class ArticleTable
    Partial Public Class FieldsClass
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets derived classes and code in the same assembly raise the
        ''' notification; pPropName should match a property name exactly for bindings to refresh.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' RaiseEvent does nothing when no handler is attached, so calling it before binding is
            ' harmless.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
    Public Enum KeyName
        ''' <summary>
        ''' Lies outside the 0 to 22 key range, so it cannot collide with a key number.
        ''' </summary>
        NoCurrencyChange = -1
        key0 = 0
        key1 = 1
        key2 = 2
        key3 = 3
        key4 = 4
        key5 = 5
        key6 = 6
        key7 = 7
        key8 = 8
        key9 = 9
        key10 = 10
        key11 = 11
        key12 = 12
        key13 = 13
        key14 = 14
        key15 = 15
        key16 = 16
        key17 = 17
        key18 = 18
        key19 = 19
        key20 = 20
        key21 = 21
        key22 = 22
    End Enum
    'Btrieve open modes.
    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    'Locking constants.
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    'Unlocking constants - SingleRecordLock refers to the single record
    'lock while the other two refer to multiple record locks.
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
End Class
