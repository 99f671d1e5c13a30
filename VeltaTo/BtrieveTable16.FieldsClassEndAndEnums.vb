' Completes the nested FieldsClass of BtrieveTable16 with change-notifying properties for the last
' fields of the record, and declares the enums for choosing a key, an open mode, a record lock and
' an unlock scope. Each property keeps its value in a private backing field. Its setter compares
' the incoming value first and, only on a real change, stores it and calls OnPropertyChanged,
' which raises INotifyPropertyChanged.PropertyChanged with the property's public name. The enums
' hold the integer codes the Btrieve API uses for these choices, so their numbers matter more than
' their names.
Imports Btrieve
Imports BtrApi = Btrieve.SoftCraft.BtrApiNet
Imports BtrApiW = Btrieve.SoftCraft.BtrApiNetW
Imports ms.Winlib
Imports CL5Con
Partial Public Class BtrieveTable16
    Partial Public Class FieldsClass
        Implements ComponentModel.INotifyPropertyChanged


#Region "Properties"
        ''' <summary>
        ''' Like every property below, the setter stores and notifies only on a real change. Under
        ''' VB string equality, Nothing and an empty string compare equal, so replacing one with the
        ''' other keeps the old value and raises no event.
        ''' </summary>
        Public Property fldlktextgebinde() As String ' "TEXT-GEBINDE "
            Get
                Return fldlktextgebinde_priv
            End Get
            Set(ByVal value As String)
                If Not fldlktextgebinde_priv = value Then
                    ' The field is assigned before the event is raised. Handlers therefore run
                    ' synchronously, before the setter returns, and already read the new value
                    ' through the getter.
                    fldlktextgebinde_priv = value
                    OnPropertyChanged("fldlktextgebinde")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal equality ignores scale. Setting 2.50 while 2.5 is stored compares equal, so
        ''' nothing is assigned, no event fires, and the stored value keeps its single decimal
        ''' digit.
        ''' </summary>
        Public Property fldlkekeinhprogebinde() As Decimal ' "EK-EINH-PRO-GEBINDE "
            Get
                Return fldlkekeinhprogebinde_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkekeinhprogebinde_priv = value Then
                    fldlkekeinhprogebinde_priv = value
                    OnPropertyChanged("fldlkekeinhprogebinde")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This property has a readable name but is backed by fldlkekme_priv. The notification
        ''' passes "UnitOfMeasure", the public name, because data binding matches on the property
        ''' name and would not react to the backing field's name.
        ''' </summary>
        Public Property UnitOfMeasure() As String ' "EK-ME "
            Get
                Return fldlkekme_priv
            End Get
            Set(ByVal value As String)
                If Not fldlkekme_priv = value Then
                    fldlkekme_priv = value
                    ' If this property is renamed, change this string too, or bound views stop
                    ' refreshing for this field.
                    OnPropertyChanged("UnitOfMeasure")
                End If
            End Set
        End Property
        Public Property fldlkeinheitoffen() As String ' "EINHEIT-OFFEN "
            Get
                Return fldlkeinheitoffen_priv
            End Get
            Set(ByVal value As String)
                If Not fldlkeinheitoffen_priv = value Then
                    fldlkeinheitoffen_priv = value
                    OnPropertyChanged("fldlkeinheitoffen")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The value is held exactly as assigned. No property here derives or checks one field from
        ''' another, so keeping related amounts consistent is up to the code that sets them.
        ''' </summary>
        Public Property fldlkbestandaltgebinde() As Decimal ' "BESTAND-ALT-GEBINDE "
            Get
                Return fldlkbestandaltgebinde_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandaltgebinde_priv = value Then
                    fldlkbestandaltgebinde_priv = value
                    OnPropertyChanged("fldlkbestandaltgebinde")
                End If
            End Set
        End Property
        Public Property fldlkbestandaltganze() As Decimal ' "BESTAND-ALT-GANZE "
            Get
                Return fldlkbestandaltganze_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandaltganze_priv = value Then
                    fldlkbestandaltganze_priv = value
                    OnPropertyChanged("fldlkbestandaltganze")
                End If
            End Set
        End Property
        Public Property fldlkbestandaltoffen() As Decimal ' "BESTAND-ALT-OFFEN "
            Get
                Return fldlkbestandaltoffen_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandaltoffen_priv = value Then
                    fldlkbestandaltoffen_priv = value
                    OnPropertyChanged("fldlkbestandaltoffen")
                End If
            End Set
        End Property
        Public Property fldlkbestandaltinkle() As Decimal ' "BESTAND-ALT-INKLE "
            Get
                Return fldlkbestandaltinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandaltinkle_priv = value Then
                    fldlkbestandaltinkle_priv = value
                    OnPropertyChanged("fldlkbestandaltinkle")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Like its neighbours, this property adds no rounding or range check. Any Decimal,
        ''' including negatives and zero, is accepted and reported.
        ''' </summary>
        Public Property fldlkbestveraendgeb() As Decimal ' "BEST-VERAEND-GEB "
            Get
                Return fldlkbestveraendgeb_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestveraendgeb_priv = value Then
                    fldlkbestveraendgeb_priv = value
                    OnPropertyChanged("fldlkbestveraendgeb")
                End If
            End Set
        End Property
        Public Property fldlkbestveraendganze() As Decimal ' "BEST-VERAEND-GANZE "
            Get
                Return fldlkbestveraendganze_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestveraendganze_priv = value Then
                    fldlkbestveraendganze_priv = value
                    OnPropertyChanged("fldlkbestveraendganze")
                End If
            End Set
        End Property
        Public Property fldlkbestveraendoffen() As Decimal ' "BEST-VERAEND-OFFEN "
            Get
                Return fldlkbestveraendoffen_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestveraendoffen_priv = value Then
                    fldlkbestveraendoffen_priv = value
                    OnPropertyChanged("fldlkbestveraendoffen")
                End If
            End Set
        End Property
        Public Property fldlkbestveraendinkle() As Decimal ' "BEST-VERAEND-INKLE "
            Get
                Return fldlkbestveraendinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestveraendinkle_priv = value Then
                    fldlkbestveraendinkle_priv = value
                    OnPropertyChanged("fldlkbestveraendinkle")
                End If
            End Set
        End Property
        Public Property fldlkbestandneugebinde() As Decimal ' "BESTAND-NEU-GEBINDE "
            Get
                Return fldlkbestandneugebinde_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandneugebinde_priv = value Then
                    fldlkbestandneugebinde_priv = value
                    OnPropertyChanged("fldlkbestandneugebinde")
                End If
            End Set
        End Property
        Public Property fldlkbestandneuganze() As Decimal ' "BESTAND-NEU-GANZE "
            Get
                Return fldlkbestandneuganze_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandneuganze_priv = value Then
                    fldlkbestandneuganze_priv = value
                    OnPropertyChanged("fldlkbestandneuganze")
                End If
            End Set
        End Property
        Public Property fldlkbestandneuoffen() As Decimal ' "BESTAND-NEU-OFFEN "
            Get
                Return fldlkbestandneuoffen_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandneuoffen_priv = value Then
                    fldlkbestandneuoffen_priv = value
                    OnPropertyChanged("fldlkbestandneuoffen")
                End If
            End Set
        End Property
        Public Property fldlkbestandneuinkle() As Decimal ' "BESTAND-NEU-INKLE "
            Get
                Return fldlkbestandneuinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandneuinkle_priv = value Then
                    fldlkbestandneuinkle_priv = value
                    OnPropertyChanged("fldlkbestandneuinkle")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The property name does not follow the trailing field label word for word. Bindings and
        ''' the notification both use the property name shown here.
        ''' </summary>
        Public Property fldlkbestandaltinanteil() As Decimal ' "BESTAND-ALT-INANT "
            Get
                Return fldlkbestandaltinanteil_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandaltinanteil_priv = value Then
                    fldlkbestandaltinanteil_priv = value
                    OnPropertyChanged("fldlkbestandaltinanteil")
                End If
            End Set
        End Property
        Public Property fldlkbestveraendinant() As Decimal ' "BEST-VERAEND-INANT "
            Get
                Return fldlkbestveraendinant_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestveraendinant_priv = value Then
                    fldlkbestveraendinant_priv = value
                    OnPropertyChanged("fldlkbestveraendinant")
                End If
            End Set
        End Property
        Public Property fldlkbestandneuinanteil() As Decimal ' "BESTAND-NEU-INANT "
            Get
                Return fldlkbestandneuinanteil_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldlkbestandneuinanteil_priv = value Then
                    fldlkbestandneuinanteil_priv = value
                    OnPropertyChanged("fldlkbestandneuinanteil")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This property notifies under its own name like the rest. Because of the equality check
        ''' in front, assigning the same text twice raises PropertyChanged only once.
        ''' </summary>
        Public Property fldfiller() As String ' "FILLER "
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If Not fldfiller_priv = value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
#End Region

        ''' <summary>
        ''' This is a plain event with no handlers until a binding or caller attaches one. Because
        ''' it implements the interface member, code that knows only INotifyPropertyChanged can
        ''' subscribe to changes on any FieldsClass instance.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' it's possible to specify a property_name is to be raised from outside of this class. 
        ''' This is useful when a property value is change outside of this class.
        ''' </summary>
        ''' <param name="pPropName"></param>
        ''' <remarks></remarks>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            'only occur if a handles has been attached to avoid error
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub


    End Class

    ''' <summary>
    ''' Key numbers as the Btrieve API counts them, starting at 0 for the first key. key0 is listed
    ''' last, which does not change any value. A variable of this type left unassigned is key0.
    ''' </summary>
    Public Enum KeyName As Integer
        key1 = 1
        key2 = 2
        key3 = 3
        key0 = 0
        ''' <summary>
        ''' Btrieve treats key number -1 on insert and update as a request to keep the current
        ''' position instead of moving it to the written record.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Btrieve open-mode codes. Normal is 0 and every special mode is negative, so a variable of
    ''' this type left at its default opens the file in the ordinary mode.
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        ''' <summary>
        ''' The two file-sharing modes use much larger magnitudes than the other modes. They are
        ''' distinct codes, not flags to be combined with the values above.
        ''' </summary>
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Lock biases in steps of 100. In the Btrieve API a bias is added to the operation code of a
    ''' read, so an operation code n with Single_No_Wait_Record_Lock becomes n + 200. NoRecordLock
    ''' adds nothing and leaves the read unlocked.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        ''' <summary>
        ''' The wait and no-wait variants differ only by 100. Switching between them changes whether
        ''' a locked record makes the call wait or return at once with a status.
        ''' </summary>
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Values used as the key number for a Btrieve unlock. 0 releases a single-record lock, and the
    ''' negative values address records held under a multiple lock. A default-initialized value is
    ''' SingleRecordLock.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        ''' <summary>
        ''' Releases every record the caller holds under multiple locks in one call, so no record
        ''' position has to be supplied.
        ''' </summary>
        AllMultipleRecordLocks = -2
    End Enum


End Class
