Imports System.ComponentModel
Partial Public Class BtrieveFile3
#Region "Enumeration: RecordLocks - start"
    ''' <summary>
    ''' Every member has an explicit value, so its number does not depend on its position. New
    ''' members must not reuse 0, 100, 200, 300 or 400, and existing values must stay as they are
    ''' wherever the number itself is passed on.
    ''' </summary>
    Enum RecordLocks As Integer
        '''<field name="NoRecordLock">No record locking; the record can be read if another process is not holding an exclusive lock.</field>
        NoRecordLock = 0 '0 (0H) No record lock; the record can be read if another process is not holding an exclusive lock.
        '''<field name="Single_Wait_Record_Lock">Single record wait lock; the record can be read only if there are no other locks; otherwise, the operation waits until the current locks on the record are released.</field>
        Single_Wait_Record_Lock = 100 '100 (64H) Single record wait lock; the record can be read only if there are no other locks; otherwise, the operation waits until the current locks on the record are released.
        '''<field name="Single_No_Wait_Record_Lock">Single record no wait lock; the record can be read only if there are no other locks; otherwise, the operation immediately returns a status code.</field>
        Single_No_Wait_Record_Lock = 200 '200 (C8H) Single record no wait lock; the record can be read only if there are no other locks; otherwise, the operation immediately returns a status code.
        '''<field name="Multiple_Wait_Record_Lock">Multiple record wait lock; the record can be read only if there are no other locks; otherwise, the operation waits until the current locks on the record are released. Once the lock is acquired, the record is locked until a subsequent unlock is issued.</field>
        Multiple_Wait_Record_Lock = 300 '300 (12CH) Multiple record wait lock; the record can be read only if there are no other locks; otherwise, the operation waits until the current locks on the record are released. Once the lock is acquired, the record is locked until a subsequent unlock is issued.
        '''<field name="Multiple_No_Wait_Record_Lock">Multiple record no wait lock; the record can be read only if there are no other locks; otherwise, the operation immediately returns a status code. Once the lock is acquired, the record is locked until a subsequent unlock is issued.</field>
        Multiple_No_Wait_Record_Lock = 400 '400 (190H) Multiple record no wait lock; the record can be read only if there are no other locks; otherwise, the operation immediately returns a status code. Once the lock is acquired, the record is locked until a subsequent unlock is issued.
    End Enum
#End Region '"Enumeration: RecordLocks - end"
    
#Region "Enumeration: Open Modes - start"
    ''' <summary>
    ''' The hex forms in the comments show the low 16 bits of each value. As a 32-bit Integer, -1 is
    ''' FFFFFFFFH and -32 is FFFFFFE0H. Only the low word matches the comment text, and -4 has no
    ''' hex form given.
    ''' </summary>
    Enum OpenModes As Integer
        '''<field name="Normal">Normal processing</field>
        Normal = 0 '0 (0H) Normal processing
        '''<field name="Accelerated">Accelerated mode processing. This mode is used when the file is opened for reading only.  Sequential reads and reads by the current key directly fetch the data buffer without additional overhead such as file status checks. For efficient use of the buffer, the record size should be smaller than the buffer, and a multiple of the buffer size should equal the buffer size (preset at 1024 bytes). During sequential processing, the next record is usually in the buffer, thus increasing performance.</field>
        Accelerated = -1 '-1 (FFFFH) Accelerated mode processing. This mode is used when the file is opened for reading only.  Sequential reads and reads by the current key directly fetch the data buffer without additional overhead such as file status checks. For efficient use of the buffer, the record size should be smaller than the buffer, and a multiple of the buffer size should equal the buffer size (preset at 1024 bytes). During sequential processing, the next record is usually in the buffer, thus increasing performance.
        '''<field name="Read_Only">Read-Only Open. In this mode, the file is treated as read-only and cannot be changed.</field>
        Read_Only = -2 '-2 (FFFEH) Read-Only Open. In this mode, the file is treated as read-only and cannot be changed.
        '''<field name="Verify">State Verify mode.</field>
        Verify = -3 '-3 (FFFDH) State Verify mode.
        '''<field name="Exclusive">Exclusive Open. In this mode, the file is opened for exclusive access. The file cannot be used by other processes.</field>
        Exclusive = -4 '-4  Exclusive Open. In this mode, the file is opened for exclusive access. The file cannot be used by other processes.
        '''<field name="Single_Engine_File_Sharing">Single-Engine File Sharing open. In this mode, the file is opened for use by several processes running within the same driver, for example the same Server-Requester.</field>
        Single_Engine_File_Sharing = -32 '-32 (FFE0H) Single-Engine File Sharing open. In this mode, the file is opened for use by several processes running within the same driver, for example the same Server-Requester.
        '''<field name="Multi_Engine_File_Sharing">Multi-Engine File Sharing open. In this mode, the file is opened for exclusive use by several processes running on a local area or wide area network; for example many remote, single-position applications running on client workstations. With this usage, the Server/Requester database engine prevents file contention problems that occur when conventional file sharing is used.</field>
        Multi_Engine_File_Sharing = -64 '-64 (FFC0H) Multi-Engine File Sharing open. In this mode, the file is opened for exclusive use by several processes running on a local area or wide area network; for example many remote, single-position applications running on client workstations. With this usage, the Server/Requester database engine prevents file contention problems that occur when conventional file sharing is used.
    End Enum
#End Region '"Enumeration: Open Modes - end"
    
    ''' <summary>
    ''' Key numbers are zero-based. key0 is the first key of the file.
    ''' </summary>
    Enum KeyName As Integer
        key0 = 0
        ''' <summary>
        ''' A negative key number is a flag rather than a key position, so it must never be used to
        ''' index a key list. key0 is the only real key named here.
        ''' </summary>
        NoCurrencyChange = -1 '"Enumeration for Find Next/Previous (Step) and Get Next/Previous (Step)
        'so no currency change will occur on the return from these calls.See reference manual."
    End Enum
    
#Region "Enumeration: Unlock Types - start"
    ''' <summary>
    ''' The values count down from 0, and each one names the scope of the unlock rather than a
    ''' record. Multiple-record unlocks pair with the Multiple_*_Record_Lock members of RecordLocks,
    ''' and SingleRecordLock pairs with the Single_* members.
    ''' </summary>
    Public Enum Unlock As Integer
        '''<field name="SingleRecordLock">Unlock a single record lock</field>
        SingleRecordLock = 0
        '''<field name="OneRecordFromMultipleRecordLock">Unlock one record from a set of multiple locks</field>
        OneRecordFromMultipleRecordLock = -1
        '''<field name="AllMultipleRecordLocks">Unlock all multiple record locks</field>
        AllMultipleRecordLocks = -2
    End Enum
#End Region '"Enumeration: Unlock Types - end"
    
    Partial Public Class FieldsClass
        Inherits Object
        Implements INotifyPropertyChanged
        
        Public Property fldfamodulcc_elpay() As Decimal
            Get
                Return Me.fldfamodulcc_elpay_priv
            End Get
            Set
                ' Decimal equality ignores scale, so 1.0 and 1.00 compare equal. Setting 1.00 over
                ' a stored 1.0 keeps 1.0 and raises no event. Every Decimal setter below behaves
                ' the same way.
                If Not (Me.fldfamodulcc_elpay_priv = value) Then
                    Me.fldfamodulcc_elpay_priv = value
                    ' The literal passed here must match the property name exactly. Bound views
                    ' look the value up by that string, so renaming a property without changing
                    ' its literal silently stops their updates. The same rule applies to every
                    ' setter in this class.
                    Me.OnPropertyChanged("fldfamodulcc_elpay")
                End If
            End Set
        End Property
        
        Public Property fldfafilenamelogo() As String
            Get
                Return Me.fldfafilenamelogo_priv
            End Get
            Set
                ' VB compares strings with = so that Nothing equals the empty string. Setting ""
                ' on a fresh instance therefore stores nothing and raises no event, and the field
                ' stays Nothing. The same holds for fldfatischplanaenderung and fldfiller1, so
                ' callers must allow for Nothing when they read these values.
                If Not (Me.fldfafilenamelogo_priv = value) Then
                    Me.fldfafilenamelogo_priv = value
                    ' The field is assigned before the event is raised, so a handler that reads
                    ' the property back sees the new value. Keep this order in every setter.
                    Me.OnPropertyChanged("fldfafilenamelogo")
                End If
            End Set
        End Property
        
        Public Property fldfamodulimportga() As Decimal
            Get
                Return Me.fldfamodulimportga_priv
            End Get
            Set
                If Not (Me.fldfamodulimportga_priv = value) Then
                    Me.fldfamodulimportga_priv = value
                    Me.OnPropertyChanged("fldfamodulimportga")
                End If
            End Set
        End Property
        
        Public Property fldfaimportga() As Decimal
            Get
                Return Me.fldfaimportga_priv
            End Get
            Set
                If Not (Me.fldfaimportga_priv = value) Then
                    Me.fldfaimportga_priv = value
                    Me.OnPropertyChanged("fldfaimportga")
                End If
            End Set
        End Property
        
        Public Property fldfamodulhot_hs3() As Decimal
            Get
                Return Me.fldfamodulhot_hs3_priv
            End Get
            Set
                If Not (Me.fldfamodulhot_hs3_priv = value) Then
                    Me.fldfamodulhot_hs3_priv = value
                    Me.OnPropertyChanged("fldfamodulhot_hs3")
                End If
            End Set
        End Property
        
        Public Property fldfamodulfunk_spwp() As Decimal
            Get
                Return Me.fldfamodulfunk_spwp_priv
            End Get
            Set
                If Not (Me.fldfamodulfunk_spwp_priv = value) Then
                    Me.fldfamodulfunk_spwp_priv = value
                    Me.OnPropertyChanged("fldfamodulfunk_spwp")
                End If
            End Set
        End Property
        
        Public Property fldfamodulchip_gantner2() As Decimal
            Get
                Return Me.fldfamodulchip_gantner2_priv
            End Get
            Set
                If Not (Me.fldfamodulchip_gantner2_priv = value) Then
                    Me.fldfamodulchip_gantner2_priv = value
                    Me.OnPropertyChanged("fldfamodulchip_gantner2")
                End If
            End Set
        End Property
        
        Public Property fldfatibar989formular() As Decimal
            Get
                Return Me.fldfatibar989formular_priv
            End Get
            Set
                If Not (Me.fldfatibar989formular_priv = value) Then
                    Me.fldfatibar989formular_priv = value
                    Me.OnPropertyChanged("fldfatibar989formular")
                End If
            End Set
        End Property
        
        Public Property fldfamodulgutschein() As Decimal
            Get
                Return Me.fldfamodulgutschein_priv
            End Get
            Set
                If Not (Me.fldfamodulgutschein_priv = value) Then
                    Me.fldfamodulgutschein_priv = value
                    Me.OnPropertyChanged("fldfamodulgutschein")
                End If
            End Set
        End Property
        
        Public Property fldfamodulgutsch_eguma() As Decimal
            Get
                Return Me.fldfamodulgutsch_eguma_priv
            End Get
            Set
                If Not (Me.fldfamodulgutsch_eguma_priv = value) Then
                    Me.fldfamodulgutsch_eguma_priv = value
                    Me.OnPropertyChanged("fldfamodulgutsch_eguma")
                End If
            End Set
        End Property
        
        Public Property fldfafilialverwexportbd() As Decimal
            Get
                Return Me.fldfafilialverwexportbd_priv
            End Get
            Set
                If Not (Me.fldfafilialverwexportbd_priv = value) Then
                    Me.fldfafilialverwexportbd_priv = value
                    Me.OnPropertyChanged("fldfafilialverwexportbd")
                End If
            End Set
        End Property
        
        Public Property fldfamodulmarketing() As Decimal
            Get
                Return Me.fldfamodulmarketing_priv
            End Get
            Set
                If Not (Me.fldfamodulmarketing_priv = value) Then
                    Me.fldfamodulmarketing_priv = value
                    Me.OnPropertyChanged("fldfamodulmarketing")
                End If
            End Set
        End Property
        
        Public Property fldfamarketing() As Decimal
            Get
                Return Me.fldfamarketing_priv
            End Get
            Set
                If Not (Me.fldfamarketing_priv = value) Then
                    Me.fldfamarketing_priv = value
                    Me.OnPropertyChanged("fldfamarketing")
                End If
            End Set
        End Property
        
        Public Property fldfatischplanaenderung() As String
            Get
                Return Me.fldfatischplanaenderung_priv
            End Get
            Set
                If Not (Me.fldfatischplanaenderung_priv = value) Then
                    Me.fldfatischplanaenderung_priv = value
                    Me.OnPropertyChanged("fldfatischplanaenderung")
                End If
            End Set
        End Property
        
        Public Property fldfaprotmengekomma() As Decimal
            Get
                Return Me.fldfaprotmengekomma_priv
            End Get
            Set
                If Not (Me.fldfaprotmengekomma_priv = value) Then
                    Me.fldfaprotmengekomma_priv = value
                    Me.OnPropertyChanged("fldfaprotmengekomma")
                End If
            End Set
        End Property
        
        Public Property fldfaprotbetragkomma() As Decimal
            Get
                Return Me.fldfaprotbetragkomma_priv
            End Get
            Set
                If Not (Me.fldfaprotbetragkomma_priv = value) Then
                    Me.fldfaprotbetragkomma_priv = value
                    Me.OnPropertyChanged("fldfaprotbetragkomma")
                End If
            End Set
        End Property
        
        Public Property fldfiller1() As String
            Get
                Return Me.fldfiller1_priv
            End Get
            Set
                If Not (Me.fldfiller1_priv = value) Then
                    Me.fldfiller1_priv = value
                    Me.OnPropertyChanged("fldfiller1")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' This is the single change event for all properties. The argument names which property
        ''' changed, and it is raised only when the value actually differs.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' RaiseEvent does nothing when no handler is attached, so setting a value on an
            ' unbound instance needs no extra check. Handlers run synchronously on the calling
            ' thread, before the setter returns.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
End Class
