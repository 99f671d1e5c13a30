' Holds the remaining value fields of the nested FieldsClass inside BtrieveTable10 as
' change-notifying properties, and defines the enumerations the table class uses for open modes,
' key selection, unlocking and record locks. Each property setter compares the incoming value with
' its private backing field. Only when the two differ does it store the value and call
' OnPropertyChanged with the property's public name, which raises PropertyChanged with a fresh
' PropertyChangedEventArgs. Subscribers therefore get one notification per actual change and none
' when an equal value is assigned again. The enumerations carry fixed integer values, so any code
' that passes them on as numbers depends on those exact values.
Imports System.ComponentModel
Imports System.Text.Encoding
Imports VB = Microsoft.VisualBasic

Partial Public Class BtrieveTable10
    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Decimal equality ignores scale, so assigning 1.00 when the field holds 1.0 counts as
        ''' equal. The stored 1.0 keeps its single decimal place and no event fires, which matters
        ''' if the value is later formatted or written out with its scale.
        ''' </summary>
        Public Property fldfapschankwallaeurom As Decimal
            Get
                Return fldfapschankwallaeurom_priv
            End Get
            Set(value As Decimal)
                ' This guard is what suppresses redundant notifications. Without it,
                ' PropertyChanged would fire on every assignment, even when the value is
                ' unchanged.
                If fldfapschankwallaeurom_priv <> value Then
                    ' The field is assigned before the event is raised, so handlers that read the
                    ' property back see the new value.
                    fldfapschankwallaeurom_priv = value
                    ' The compiler does not check this string literal. If the property is renamed
                    ' without updating it, subscribers are still notified under the old name and
                    ' will not match the new one.
                    OnPropertyChanged("fldfapschankwallaeurom")
                End If
            End Set
        End Property
        Public Property fldfapschankwallawvs As Decimal
            Get
                Return fldfapschankwallawvs_priv
            End Get
            Set(value As Decimal)
                ' The comparison is against whatever the field currently holds. If it still holds
                ' 0, assigning 0 stores nothing and raises nothing, so a listener waiting for an
                ' initial notification will not receive one.
                If fldfapschankwallawvs_priv <> value Then
                    fldfapschankwallawvs_priv = value
                    OnPropertyChanged("fldfapschankwallawvs")
                End If
            End Set
        End Property
        Public Property fldfapziaktualisieren As Decimal
            Get
                Return fldfapziaktualisieren_priv
            End Get
            Set(value As Decimal)
                ' Code inside FieldsClass that writes a _priv field directly bypasses this guard
                ' and raises no event. Only assignments through the property notify subscribers.
                If fldfapziaktualisieren_priv <> value Then
                    fldfapziaktualisieren_priv = value
                    OnPropertyChanged("fldfapziaktualisieren")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The public name here differs from its backing field, fldfapfilialverwtcp_priv.
        ''' Subscribers that look properties up by name will find FilialVerwTcp, not the field-style
        ''' name used by the neighbouring properties.
        ''' </summary>
        Public Property FilialVerwTcp As Decimal
            Get
                Return fldfapfilialverwtcp_priv
            End Get
            Set(value As Decimal)
                If fldfapfilialverwtcp_priv <> value Then
                    fldfapfilialverwtcp_priv = value
                    ' The argument must be the property name FilialVerwTcp rather than the backing
                    ' field name. Passing the field name would notify under a name no property
                    ' has.
                    OnPropertyChanged("FilialVerwTcp")
                End If
            End Set
        End Property
        Public Property fldfapschanktisch As Decimal
            Get
                Return fldfapschanktisch_priv
            End Get
            Set(value As Decimal)
                If fldfapschanktisch_priv <> value Then
                    fldfapschanktisch_priv = value
                    OnPropertyChanged("fldfapschanktisch")
                End If
            End Set
        End Property
        Public Property fldfapschanktischaddbd As Decimal
            Get
                Return fldfapschanktischaddbd_priv
            End Get
            Set(value As Decimal)
                If fldfapschanktischaddbd_priv <> value Then
                    fldfapschanktischaddbd_priv = value
                    OnPropertyChanged("fldfapschanktischaddbd")
                End If
            End Set
        End Property
        Public Property fldfapschankbdan As Decimal
            Get
                Return fldfapschankbdan_priv
            End Get
            Set(value As Decimal)
                If fldfapschankbdan_priv <> value Then
                    fldfapschankbdan_priv = value
                    OnPropertyChanged("fldfapschankbdan")
                End If
            End Set
        End Property
        Public Property fldfapschankbdab As Decimal
            Get
                Return fldfapschankbdab_priv
            End Get
            Set(value As Decimal)
                If fldfapschankbdab_priv <> value Then
                    fldfapschankbdab_priv = value
                    OnPropertyChanged("fldfapschankbdab")
                End If
            End Set
        End Property
        Public Property fldfaptransferminimize As Decimal
            Get
                Return fldfaptransferminimize_priv
            End Get
            Set(value As Decimal)
                If fldfaptransferminimize_priv <> value Then
                    fldfaptransferminimize_priv = value
                    OnPropertyChanged("fldfaptransferminimize")
                End If
            End Set
        End Property
        Public Property fldfaptransferpruefen As Decimal
            Get
                Return fldfaptransferpruefen_priv
            End Get
            Set(value As Decimal)
                If fldfaptransferpruefen_priv <> value Then
                    fldfaptransferpruefen_priv = value
                    OnPropertyChanged("fldfaptransferpruefen")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Like its neighbours, this is a plain Decimal with no range check in the setter. Any
        ''' Decimal, including negatives or fractions, is stored as given.
        ''' </summary>
        Public Property fldfaptransferstart As Decimal
            Get
                Return fldfaptransferstart_priv
            End Get
            Set(value As Decimal)
                If fldfaptransferstart_priv <> value Then
                    fldfaptransferstart_priv = value
                    OnPropertyChanged("fldfaptransferstart")
                End If
            End Set
        End Property
        Public Property fldfaptransferpause As Decimal
            Get
                Return fldfaptransferpause_priv
            End Get
            Set(value As Decimal)
                If fldfaptransferpause_priv <> value Then
                    fldfaptransferpause_priv = value
                    OnPropertyChanged("fldfaptransferpause")
                End If
            End Set
        End Property
        Public Property fldfaparuebertrdate As Decimal
            Get
                Return fldfaparuebertrdate_priv
            End Get
            Set(value As Decimal)
                If fldfaparuebertrdate_priv <> value Then
                    fldfaparuebertrdate_priv = value
                    OnPropertyChanged("fldfaparuebertrdate")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The setter performs no validation or rounding, so the value read back is exactly the
        ''' last value accepted.
        ''' </summary>
        Public Property fldfaparuebertrtime As Decimal
            Get
                Return fldfaparuebertrtime_priv
            End Get
            Set(value As Decimal)
                If fldfaparuebertrtime_priv <> value Then
                    fldfaparuebertrtime_priv = value
                    OnPropertyChanged("fldfaparuebertrtime")
                End If
            End Set
        End Property
        Public Property fldfapbduebertrdate As Decimal
            Get
                Return fldfapbduebertrdate_priv
            End Get
            Set(value As Decimal)
                If fldfapbduebertrdate_priv <> value Then
                    fldfapbduebertrdate_priv = value
                    OnPropertyChanged("fldfapbduebertrdate")
                End If
            End Set
        End Property
        Public Property fldfapbduebertrtime As Decimal
            Get
                Return fldfapbduebertrtime_priv
            End Get
            Set(value As Decimal)
                If fldfapbduebertrtime_priv <> value Then
                    fldfapbduebertrtime_priv = value
                    OnPropertyChanged("fldfapbduebertrtime")
                End If
            End Set
        End Property
        Public Property fldfapgauebertrdate As Decimal
            Get
                Return fldfapgauebertrdate_priv
            End Get
            Set(value As Decimal)
                If fldfapgauebertrdate_priv <> value Then
                    fldfapgauebertrdate_priv = value
                    OnPropertyChanged("fldfapgauebertrdate")
                End If
            End Set
        End Property
        Public Property fldfapgauebertrtime As Decimal
            Get
                Return fldfapgauebertrtime_priv
            End Get
            Set(value As Decimal)
                If fldfapgauebertrtime_priv <> value Then
                    fldfapgauebertrtime_priv = value
                    OnPropertyChanged("fldfapgauebertrtime")
                End If
            End Set
        End Property
        Public Property fldfapkostimpmittagdate As Decimal
            Get
                Return fldfapkostimpmittagdate_priv
            End Get
            Set(value As Decimal)
                If fldfapkostimpmittagdate_priv <> value Then
                    fldfapkostimpmittagdate_priv = value
                    OnPropertyChanged("fldfapkostimpmittagdate")
                End If
            End Set
        End Property
        Public Property fldfapkostimpabenddate As Decimal
            Get
                Return fldfapkostimpabenddate_priv
            End Get
            Set(value As Decimal)
                If fldfapkostimpabenddate_priv <> value Then
                    fldfapkostimpabenddate_priv = value
                    OnPropertyChanged("fldfapkostimpabenddate")
                End If
            End Set
        End Property
        Public Property fldfapkreditloeschdatum As Decimal
            Get
                Return fldfapkreditloeschdatum_priv
            End Get
            Set(value As Decimal)
                If fldfapkreditloeschdatum_priv <> value Then
                    fldfapkreditloeschdatum_priv = value
                    OnPropertyChanged("fldfapkreditloeschdatum")
                End If
            End Set
        End Property
        Public Property fldfapdellogfiles As Decimal
            Get
                Return fldfapdellogfiles_priv
            End Get
            Set(value As Decimal)
                If fldfapdellogfiles_priv <> value Then
                    fldfapdellogfiles_priv = value
                    OnPropertyChanged("fldfapdellogfiles")
                End If
            End Set
        End Property
        Public Property fldfapladeanzimpulse As Decimal
            Get
                Return fldfapladeanzimpulse_priv
            End Get
            Set(value As Decimal)
                If fldfapladeanzimpulse_priv <> value Then
                    fldfapladeanzimpulse_priv = value
                    OnPropertyChanged("fldfapladeanzimpulse")
                End If
            End Set
        End Property
        Public Property fldfaphandycc As Decimal
            Get
                Return fldfaphandycc_priv
            End Get
            Set(value As Decimal)
                If fldfaphandycc_priv <> value Then
                    fldfaphandycc_priv = value
                    OnPropertyChanged("fldfaphandycc")
                End If
            End Set
        End Property
        Public Property fldfapelpayclient As Decimal
            Get
                Return fldfapelpayclient_priv
            End Get
            Set(value As Decimal)
                If fldfapelpayclient_priv <> value Then
                    fldfapelpayclient_priv = value
                    OnPropertyChanged("fldfapelpayclient")
                End If
            End Set
        End Property
        Public Property fldfapreportkommentardr As Decimal
            Get
                Return fldfapreportkommentardr_priv
            End Get
            Set(value As Decimal)
                If fldfapreportkommentardr_priv <> value Then
                    fldfapreportkommentardr_priv = value
                    OnPropertyChanged("fldfapreportkommentardr")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Gibt die Ip-Adresse des Kartenlesegerätes an
        ''' </summary>
        Public Property fldfapccip As String
            Get
                ' This getter returns the String field as stored. If the field has never been
                ' given a value, callers can receive Nothing.
                Return fldfapccip_priv
            End Get
            Set(value As String)
                ' VB's <> on strings treats Nothing and an empty string as equal. Switching
                ' between the two neither stores the new value nor raises the event. With the
                ' default Option Compare Binary the comparison is case-sensitive, so replacing "a"
                ' with "A" does count as a change.
                If fldfapccip_priv <> value Then
                    fldfapccip_priv = value
                    OnPropertyChanged("fldfapccip")
                End If
            End Set
        End Property
        Public Property fldfappepperterminaltyp As Decimal
            Get
                Return fldfappepperterminaltyp_priv
            End Get
            Set(value As Decimal)
                If fldfappepperterminaltyp_priv <> value Then
                    fldfappepperterminaltyp_priv = value
                    OnPropertyChanged("fldfappepperterminaltyp")
                End If
            End Set
        End Property
        Public Property fldfapchiphks As Decimal
            Get
                Return fldfapchiphks_priv
            End Get
            Set(value As Decimal)
                If fldfapchiphks_priv <> value Then
                    fldfapchiphks_priv = value
                    OnPropertyChanged("fldfapchiphks")
                End If
            End Set
        End Property
        Public Property fldfapspart As Decimal
            Get
                Return fldfapspart_priv
            End Get
            Set(value As Decimal)
                If fldfapspart_priv <> value Then
                    fldfapspart_priv = value
                    OnPropertyChanged("fldfapspart")
                End If
            End Set
        End Property
        Public Property fldfapgutschein As Decimal
            Get
                Return fldfapgutschein_priv
            End Get
            Set(value As Decimal)
                If fldfapgutschein_priv <> value Then
                    fldfapgutschein_priv = value
                    OnPropertyChanged("fldfapgutschein")
                End If
            End Set
        End Property
        Public Property fldfapchipordercardart As Decimal
            Get
                Return fldfapchipordercardart_priv
            End Get
            Set(value As Decimal)
                If fldfapchipordercardart_priv <> value Then
                    fldfapchipordercardart_priv = value
                    OnPropertyChanged("fldfapchipordercardart")
                End If
            End Set
        End Property
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                ' The same string comparison rules apply here: Nothing and "" are treated as
                ' equal. Assigning one over the other leaves the field untouched and raises no
                ' event.
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Ereignis das auftritt, wenn ein Feld seinen Wert geändert hat
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Methode zum Auslösen des PropertyChanged-Ereignisses
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' A new args object carrying only the property name is created for each call. The
            ' sender is Me, so handlers read the new value back from this FieldsClass instance.
            Dim e As PropertyChangedEventArgs = New System.ComponentModel.PropertyChangedEventArgs(pPropName)
            ' RaiseEvent does nothing when no handler is attached, so setters work before any
            ' subscriber exists. Handlers run synchronously on the setter's thread. A handler that
            ' throws propagates out of the property setter after the new value has already been
            ' stored.
            RaiseEvent PropertyChanged(Me, e)
        End Sub
    End Class
    ''' <summary>
    ''' OpenModes: Modi zum Öffnen der Datei
    ''' Normal=0, Accelerated=-1, Read_Only=-2, Verify=-3, Exclusive=-4,
    ''' Single_Engine_File_Sharing=-32, Multi_Engine_File_Sharing=-64
    ''' </summary>
    Public Enum OpenModes
        ''' <summary>
        ''' Normal is 0, the value an uninitialised OpenModes variable holds. A mode that is never
        ''' set therefore behaves as Normal.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        ''' <summary>
        ''' These values cannot be combined with Or and told apart afterwards. For example, -32 Or
        ''' -64 is -32, identical to Single_Engine_File_Sharing, and -1 Or -2 is -1, identical to
        ''' Accelerated.
        ''' </summary>
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' Keyname
    ''' </summary>
    Public Enum KeyName
        ''' <summary>
        ''' DefaultKey is 0, so an unset KeyName variable means DefaultKey. NoCurrencyChange at -1
        ''' is the only other member.
        ''' </summary>
        DefaultKey = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Unlock
    ''' </summary>
    Public Enum Unlock
        ''' <summary>
        ''' SingleRecordLock is 0, so an Unlock variable that is never assigned selects the
        ''' single-record unlock.
        ''' </summary>
        SingleRecordLock = 0                                'Einen Lock aufheben
        OneRecordFromMultipleRecordLock = -1                'Lock eines Datensatzes aus einer Multiple Record Lock Reihe aufheben
        ''' <summary>
        ''' The three members run 0, -1, -2. Combining them with Or gives -1 or -2 back, so
        ''' combinations cannot be told apart from single choices.
        ''' </summary>
        AllMultipleRecordLocks = -2                         'Alle Multiple Record Locks unlocken
    End Enum
    ''' <summary>
    ''' RecordLocks
    ''' </summary>
    Public Enum RecordLocks
        ''' <summary>
        ''' The members step by 100, starting at 0. An uninitialised RecordLocks variable is
        ''' NoRecordLock and requests no lock.
        ''' </summary>
        NoRecordLock = 0                                    'Datensatz nicht sperren
        ''' <summary>
        ''' Waiting and not waiting are separate members rather than a flag. Switching between
        ''' blocking and immediate failure means passing a different constant: 100 versus 200 for a
        ''' single lock, 300 versus 400 for multiple locks.
        ''' </summary>
        Single_Wait_Record_Lock = 100                       'Sperrt Datensatz; wartet bei Scheitern
        Single_No_Wait_Record_Lock = 200                    'Sperrt Datensatz; wartet nicht bei Scheitern
        Multiple_Wait_Record_Lock = 300                     'Sperrt mehrere Datensätze; wartet bei Scheitern
        ''' <summary>
        ''' Multiple_No_Wait_Record_Lock at 400 is the largest value. Code that checks these
        ''' constants by numeric range depends on this ordering.
        ''' </summary>
        Multiple_No_Wait_Record_Lock = 400                  'Sperrt mehrere Datensätze; wartet nicht bei Scheitern
    End Enum
End Class
