' Wraps one Btrieve data file whose records are 180 bytes. FieldsClass holds the current record as
' decimals and strings, and FieldsClass_priv mirrors its byte layout. DBtoStruct unpacks a fetched
' buffer into Fields, and StructtoDB packs Fields into a buffer for insert and update. Each btr
' method allocates unmanaged data and key buffers, then calls BTRCALL, or BTRCALLID when a client
' id is supplied, with an operation code plus optional lock bias. On status 0 it decodes the
' record and passes on the key. Every record operation shares the position block pvPB, so btrOpen
' must succeed first and btrClose ends the session.
Option Strict Off

Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class BtrieveTable29

#Region " Nested Class "
    ''' <summary>
    ''' Holds index segment values apart from the record fields. KeyZeroSegments mirrors the first
    ''' four record columns and KeyOneSegments the next three. Every segment starts at zero or an
    ''' empty string. Callers reach the object through Keys and can replace either segment set as a
    ''' whole through idx00_key0 and idx01_key1.
    ''' </summary>
    Public Class KeysStruct

        Private idx01_key1_priv As New KeyOneSegments
        Private idx00_key0_priv As New KeyZeroSegments

        Public Class KeyZeroSegments
            Inherits Object

            Private sgm00_wzbenr_priv As Decimal
            Private sgm01_wzdatum_priv As Decimal
            Private sgm02_wzart_priv As String
            Private sgm03_wzbelegnr_priv As Decimal

            Public Property ReceiptNo() As Decimal
                Get
                    Return sgm00_wzbenr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_wzbenr_priv = value
                End Set
            End Property

            Public Property ReceiptDate() As Decimal
                Get
                    Return sgm01_wzdatum_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_wzdatum_priv = value
                End Set
            End Property

            Public Property sgm02_wzart() As String
                Get
                    Return sgm02_wzart_priv
                End Get
                Set(ByVal value As String)
                    sgm02_wzart_priv = value
                End Set
            End Property

            Public Property VoucherNo() As Decimal
                Get
                    Return sgm03_wzbelegnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm03_wzbelegnr_priv = value
                End Set
            End Property

            ''' <summary>
            ''' Gives every segment a defined starting value, with the string segment set to empty
            ''' rather than Nothing.
            ''' </summary>
            Public Sub New()
                sgm00_wzbenr_priv = 0
                sgm01_wzdatum_priv = 0
                sgm02_wzart_priv = String.Empty
                sgm03_wzbelegnr_priv = 0
            End Sub

        End Class

        Public Class KeyOneSegments
            Inherits Object

            Private sgm00_wzbenr1_priv As Decimal
            Private sgm01_wzlinr_priv As Decimal
            Private sgm02_wzdatum1_priv As Decimal

            Public Property ReceiptRef() As Decimal
                Get
                    Return sgm00_wzbenr1_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_wzbenr1_priv = value
                End Set
            End Property

            Public Property LineNo() As Decimal
                Get
                    Return sgm01_wzlinr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_wzlinr_priv = value
                End Set
            End Property

            Public Property LineDate() As Decimal
                Get
                    Return sgm02_wzdatum1_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm02_wzdatum1_priv = value
                End Set
            End Property

            ''' <summary>
            ''' Starts all three key 1 segments at zero.
            ''' </summary>
            Public Sub New()
                sgm00_wzbenr1_priv = 0
                sgm01_wzlinr_priv = 0
                sgm02_wzdatum1_priv = 0
            End Sub

        End Class

        Public Sub New()
            MyBase.New()

        End Sub

        Public Property idx01_key1() As KeyOneSegments
            Get
                Return idx01_key1_priv
            End Get
            Set(ByVal Value As KeyOneSegments)
                idx01_key1_priv = Value
            End Set
        End Property
        Public Property idx00_key0() As KeyZeroSegments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As KeyZeroSegments)
                idx00_key0_priv = Value
            End Set
        End Property
    End Class
#End Region

#Region " Instanced Class "
    ''' <summary>
    ''' Holds one record as .NET values. DBtoStruct assigns it after each successful read, and
    ''' StructtoDB reads it for insert and update. Each setter compares first and raises
    ''' PropertyChanged with the public property name only on a real change. A binding to Fields
    ''' therefore refreshes only the columns that differ between two fetched records.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldwzbenr_priv As Decimal
        Private fldwzdatum_priv As Decimal
        Private fldwzart_priv As String
        Private fldwzbelegnr_priv As Decimal
        Private fldwzbenr1_priv As Decimal
        Private fldwzlinr_priv As Decimal
        Private fldwzdatum1_priv As Decimal
        Private fldwzliname_priv As String
        Private fldwzrenr_priv As Decimal
        Private fldwztext_priv As String
        Private fldwzzart_priv As String
        Private fldwzfaelligkeitsdatum_priv As Decimal
        Private fldwzzahlungsdatum_priv As Decimal
        Private fldwznetto_priv As Decimal
        Private fldwzsteuer_priv As Decimal
        Private fldwzbrutto_priv As Decimal
        Private fldwzbezahlt_priv As Decimal
        Private fldwzkassendatum_priv As Decimal
        Private fldwzlaumbuvonbetr_priv As Decimal
        Private fldwzlaumbuaufbetr_priv As Decimal
        Private fldwzlanrx_priv As String
        Private fldwzwsnr_priv As Decimal
        Private fldwzumgebuchtaufbetr_priv As Decimal
        Private fldwzbereitsgedruckt_priv As Decimal
        Private fldwzguid_priv As String

        ''' <summary>
        ''' String fields start as String.Empty rather than Nothing because StructtoDB calls
        ''' PadRight on each of them, and a Nothing value would throw there.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            fldwzbenr_priv = 0
            fldwzdatum_priv = 0
            fldwzart_priv = String.Empty
            fldwzbelegnr_priv = 0
            fldwzbenr1_priv = 0
            fldwzlinr_priv = 0
            fldwzdatum1_priv = 0
            fldwzliname_priv = String.Empty
            fldwzrenr_priv = 0
            fldwztext_priv = String.Empty
            fldwzzart_priv = String.Empty
            fldwzfaelligkeitsdatum_priv = 0
            fldwzzahlungsdatum_priv = 0
            fldwznetto_priv = 0
            fldwzsteuer_priv = 0
            fldwzbrutto_priv = 0
            fldwzbezahlt_priv = 0
            fldwzkassendatum_priv = 0
            fldwzlaumbuvonbetr_priv = 0
            fldwzlaumbuaufbetr_priv = 0
            fldwzlanrx_priv = String.Empty
            fldwzwsnr_priv = 0
            fldwzumgebuchtaufbetr_priv = 0
            fldwzbereitsgedruckt_priv = 0
            fldwzguid_priv = String.Empty
        End Sub

#Region " Properties  US Key 0 "

        Public Property ReceiptNo() As Decimal
            Get
                Return fldwzbenr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Reading a record assigns every column through these setters, so an unchanged
                ' column raises no event while a changed one raises exactly one.
                If fldwzbenr_priv <> value Then
                    fldwzbenr_priv = value
                    OnPropertyChanged("ReceiptNo")
                End If
            End Set
        End Property

        Public Property ReceiptDate() As Decimal
            Get
                Return fldwzdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzdatum_priv <> value Then
                    fldwzdatum_priv = value
                    OnPropertyChanged("ReceiptDate")
                End If
            End Set
        End Property

        Public Property fldwzart() As String
            Get
                Return fldwzart_priv
            End Get
            Set(ByVal value As String)
                ' VB's <> treats Nothing and an empty string as equal, so switching between the
                ' two neither stores the new value nor raises an event.
                If fldwzart_priv <> value Then
                    fldwzart_priv = value
                    OnPropertyChanged("fldwzart")
                End If
            End Set
        End Property

        Public Property VoucherNo() As Decimal
            Get
                Return fldwzbelegnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzbelegnr_priv <> value Then
                    fldwzbelegnr_priv = value
                    OnPropertyChanged("VoucherNo")
                End If
            End Set
        End Property

#End Region

#Region " Properties  US Key 1 "

        Public Property ReceiptRef() As Decimal
            Get
                Return fldwzbenr1_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzbenr1_priv <> value Then
                    fldwzbenr1_priv = value
                    OnPropertyChanged("ReceiptRef")
                End If
            End Set
        End Property

        Public Property LineNo() As Decimal
            Get
                Return fldwzlinr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzlinr_priv <> value Then
                    fldwzlinr_priv = value
                    OnPropertyChanged("LineNo")
                End If
            End Set
        End Property

        Public Property LineDate() As Decimal
            Get
                Return fldwzdatum1_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzdatum1_priv <> value Then
                    fldwzdatum1_priv = value
                    OnPropertyChanged("LineDate")
                End If
            End Set
        End Property

#End Region

#Region " Properties  DU Key     "

        Public Property fldwzliname() As String
            Get
                Return fldwzliname_priv
            End Get
            Set(ByVal value As String)
                ' Without TrimStrings a read assigns the value padded to 25 characters. That
                ' padded value differs from a trimmed one already held, so it raises a change.
                If fldwzliname_priv <> value Then
                    fldwzliname_priv = value
                    OnPropertyChanged("fldwzliname")
                End If
            End Set
        End Property

        Public Property InvoiceNo() As Decimal
            Get
                Return fldwzrenr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzrenr_priv <> value Then
                    fldwzrenr_priv = value
                    OnPropertyChanged("InvoiceNo")
                End If
            End Set
        End Property

        Public Property Text() As String
            Get
                Return fldwztext_priv
            End Get
            Set(ByVal value As String)
                If fldwztext_priv <> value Then
                    fldwztext_priv = value
                    OnPropertyChanged("Text")
                End If
            End Set
        End Property

        Public Property fldwzzart() As String
            Get
                Return fldwzzart_priv
            End Get
            Set(ByVal value As String)
                If fldwzzart_priv <> value Then
                    fldwzzart_priv = value
                    OnPropertyChanged("fldwzzart")
                End If
            End Set
        End Property

        Public Property DueDate() As Decimal
            Get
                Return fldwzfaelligkeitsdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzfaelligkeitsdatum_priv <> value Then
                    fldwzfaelligkeitsdatum_priv = value
                    OnPropertyChanged("DueDate")
                End If
            End Set
        End Property

        Public Property PaymentDate() As Decimal
            Get
                Return fldwzzahlungsdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzzahlungsdatum_priv <> value Then
                    fldwzzahlungsdatum_priv = value
                    OnPropertyChanged("PaymentDate")
                End If
            End Set
        End Property

        Public Property NetAmount() As Decimal
            Get
                Return fldwznetto_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwznetto_priv <> value Then
                    fldwznetto_priv = value
                    OnPropertyChanged("NetAmount")
                End If
            End Set
        End Property

        Public Property TaxAmount() As Decimal
            Get
                Return fldwzsteuer_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzsteuer_priv <> value Then
                    fldwzsteuer_priv = value
                    OnPropertyChanged("TaxAmount")
                End If
            End Set
        End Property

        Public Property GrossAmount() As Decimal
            Get
                Return fldwzbrutto_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzbrutto_priv <> value Then
                    fldwzbrutto_priv = value
                    OnPropertyChanged("GrossAmount")
                End If
            End Set
        End Property

        Public Property PaidAmount() As Decimal
            Get
                Return fldwzbezahlt_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzbezahlt_priv <> value Then
                    fldwzbezahlt_priv = value
                    OnPropertyChanged("PaidAmount")
                End If
            End Set
        End Property

        Public Property fldwzkassendatum() As Decimal
            Get
                Return fldwzkassendatum_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzkassendatum_priv <> value Then
                    fldwzkassendatum_priv = value
                    OnPropertyChanged("fldwzkassendatum")
                End If
            End Set
        End Property

        Public Property fldwzlaumbuvonbetr() As Decimal
            Get
                Return fldwzlaumbuvonbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzlaumbuvonbetr_priv <> value Then
                    fldwzlaumbuvonbetr_priv = value
                    OnPropertyChanged("fldwzlaumbuvonbetr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The private field is named after the fldwzlaumbuaufbetr column, but the event reports
        ''' RunningTo so that bindings to the public name update.
        ''' </summary>
        Public Property RunningTo() As Decimal
            Get
                Return fldwzlaumbuaufbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzlaumbuaufbetr_priv <> value Then
                    fldwzlaumbuaufbetr_priv = value
                    OnPropertyChanged("RunningTo")
                End If
            End Set
        End Property

        Public Property LanRef() As String
            Get
                Return fldwzlanrx_priv
            End Get
            Set(ByVal value As String)
                If fldwzlanrx_priv <> value Then
                    fldwzlanrx_priv = value
                    OnPropertyChanged("LanRef")
                End If
            End Set
        End Property

        Public Property WsNo() As Decimal
            Get
                Return fldwzwsnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzwsnr_priv <> value Then
                    fldwzwsnr_priv = value
                    OnPropertyChanged("WsNo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event reports ReversedAmount, the public name, while the storage field carries the
        ''' column name.
        ''' </summary>
        Public Property ReversedAmount() As Decimal
            Get
                Return fldwzumgebuchtaufbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzumgebuchtaufbetr_priv <> value Then
                    fldwzumgebuchtaufbetr_priv = value
                    OnPropertyChanged("ReversedAmount")
                End If
            End Set
        End Property

        Public Property fldwzbereitsgedruckt() As Decimal
            Get
                Return fldwzbereitsgedruckt_priv
            End Get
            Set(ByVal value As Decimal)
                If fldwzbereitsgedruckt_priv <> value Then
                    fldwzbereitsgedruckt_priv = value
                    OnPropertyChanged("fldwzbereitsgedruckt")
                End If
            End Set
        End Property

        Public Property RecordGuid() As String
            Get
                Return fldwzguid_priv
            End Get
            Set(ByVal value As String)
                If fldwzguid_priv <> value Then
                    fldwzguid_priv = value
                    OnPropertyChanged("RecordGuid")
                End If
            End Set
        End Property

#End Region

#Region " PropertiesChanged "

        ''' <summary>
        ''' Implementing INotifyPropertyChanged lets data binding observe each column of the current
        ''' record.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region " OnPropertyChanged "

        ''' <summary>
        ''' Raising the event with no subscribers does nothing, so setters can call this
        ''' unconditionally.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))

        End Sub

#End Region

#End Region

    End Class
#End Region

#Region " Structure "
    ''' <summary>
    ''' Sequential layout with Pack 1 and Size 180 keeps each member at the byte offset the file
    ''' uses, with no padding. Marshal.PtrToStructure and StructureToPtr therefore copy exactly one
    ''' record. CharSet.Ansi makes each Char take one byte. The numbers in the z_ names are those
    ''' byte offsets: 21 = 2+4+1+6+2+2+4 and 47 = 21+1+25.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential,
        Size:=180, CharSet:=CharSet.Ansi, Pack:=1)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Numeric columns are packed decimal: two digits per byte, most significant first. The low
        ''' nibble of the last byte holds the sign, where 13 means negative and StructtoDB writes 12
        ''' otherwise. An n-byte field thus holds 2n-1 digits, which is 3 here and 11 in the
        ''' six-byte fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReceiptNoBytes() As Byte 'num
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReceiptDateBytes() As Byte 'num
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordTypeChars() As Char 'char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VoucherNoBytes() As Byte 'num
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReceiptRefBytes() As Byte 'num
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LineNoBytes() As Byte 'num
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineDateBytes() As Byte 'num
        ''' <summary>
        ''' Every column after the key columns is preceded by one extra byte. DBtoStruct never reads
        ''' these bytes, and StructtoDB always writes 0 into them.
        ''' </summary>
        Friend z_021_wzliname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend LineNameChars() As Char 'char
        Friend z_047_wzrenr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend InvoiceNoBytes() As Byte 'num
        Friend z_054_wztext_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TextChars() As Char 'char
        Friend z_085_wzzart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend KindChars() As Char 'char
        Friend z_088_wzfaelligkeitsdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DueDateBytes() As Byte 'num
        Friend z_093_wzzahlungsdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PaymentDateBytes() As Byte 'num
        Friend z_098_wznetto_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NetAmountBytes() As Byte 'num
        Friend z_105_wzsteuer_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TaxAmountBytes() As Byte 'num
        Friend z_112_wzbrutto_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend GrossAmountBytes() As Byte 'num
        Friend z_119_wzbezahlt_nullable As Byte
        ''' <summary>
        ''' One byte leaves room for a single digit beside the sign nibble; PrintedBytes is the
        ''' same.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PaidAmountBytes() As Byte 'num
        Friend z_121_wzkassendatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CashDateBytes() As Byte 'num
        Friend z_126_wzlaumbuvonbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RunningFromBytes() As Byte 'num
        Friend z_129_wzlaumbuaufbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RunningToBytes() As Byte 'num
        Friend z_132_wzlanrx_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LanRefChars() As Char 'char
        Friend z_135_wzwsnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WsNoBytes() As Byte 'num
        Friend z_138_wzumgebuchtaufbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReversedAmountBytes() As Byte 'num
        Friend z_141_wzbereitsgedruckt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintedBytes() As Byte 'num
        Friend z_143_wzguid_nullable As Byte
        ''' <summary>
        ''' The last member ends at offset 144 + 36 = 180, which matches the declared Size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend RecordGuidChars() As Char 'char

        ''' <summary>
        ''' Each numeric array must exist at its SizeConst length before StructtoDB indexes into it,
        ''' and ReDim with upper bound n-1 yields n elements. Char arrays are skipped because
        ''' StructtoDB assigns fresh arrays to them, and DBtoStruct replaces the whole structure.
        ''' Every constructor calls this, so an insert works even before any record has been read.
        ''' </summary>
        Friend Sub initi()
            ReDim ReceiptNoBytes(1)
            ReDim ReceiptDateBytes(3)
            ReDim VoucherNoBytes(5)
            ReDim ReceiptRefBytes(1)
            ReDim LineNoBytes(1)
            ReDim LineDateBytes(3)
            ReDim InvoiceNoBytes(5)
            ReDim DueDateBytes(3)
            ReDim PaymentDateBytes(3)
            ReDim NetAmountBytes(5)
            ReDim TaxAmountBytes(5)
            ReDim GrossAmountBytes(5)
            ReDim PaidAmountBytes(0)
            ReDim CashDateBytes(3)
            ReDim RunningFromBytes(1)
            ReDim RunningToBytes(1)
            ReDim WsNoBytes(1)
            ReDim ReversedAmountBytes(1)
            ReDim PrintedBytes(0)
        End Sub

    End Structure
#End Region

    ''' <summary>
    ''' Passed as the key number. Insert and update hand the returned key buffer to KBtoVar only
    ''' when this value is 0 or above, so NoCurrencyChange skips that step.
    ''' </summary>
    Public Enum KeyName
        KeyOne = 1
        KeyZero = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Passed as the key number argument of the open operation, where the engine reads it as the
    ''' open mode.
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
    ''' <summary>
    ''' Added to a read's base operation code; for example, Get Equal with
    ''' Single_No_Wait_Record_Lock becomes 5 + 200 = 205. The overloads without a lock argument pass
    ''' 0, which leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' btrUnlock sends this value as the key number of operation 27.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' The 128-byte position block shared by every record operation on this instance. btrOpen fills
    ''' it, and later calls pass it back, so one instance tracks exactly one open file and one
    ''' current position.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' The size of every key buffer allocated here and the key length sent with it; btrGetDirectory
    ''' also uses it as its output buffer size.
    ''' </summary>
    Private pbKBL As Short = 255

#Region " Private fields "
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(35) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
#End Region

    ''' <summary>
    ''' Default full path of the data file. The constructors that take a folder keep only its file
    ''' name and join it to that folder.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kawzsqlumbu.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims each padded string column; otherwise strings come back at their
    ''' full declared width.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It must be assigned through Fields_ext before that call
    ''' because the buffer size is computed from its Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte-level copy of the current record. Each DBtoStruct overwrites it and each StructtoDB
    ''' rebuilds it.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only btrInsertExtended sets this, writing its AmountInserted member.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled by btrGetStat on success; it keeps its previous values when that call fails.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Path.Combine joins the given folder with the default file name, so a caller can relocate the
    ''' file without knowing its name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Unlike the constructors, the setter takes a full file path. Only btrOpen reads it, so a
    ''' change has no effect on a file that is already open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or all-blank value sends no owner buffer and a length
    ''' of 0.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Sent by btrSetDirectory, and replaced by btrGetDirectory when that call succeeds.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing this object redirects DBtoStruct, StructtoDB and the forwarding properties to the
    ''' new instance; assigning Nothing would make all of them fail.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get

    End Property

#Region " DBtoStruct "
    ''' <summary>
    ''' Copies the 180 bytes at pPtr1 into pvFieldsIntern, then decodes each column into pvFields in
    ''' layout order. For numeric columns, Insert(0, ...) builds the digit string right to left:
    ''' first the high nibble of the last byte, then the low and high nibble of each earlier byte.
    ''' For bytes 01 2D the string grows from "2" to "12" to "012", which parses to 12, and sign
    ''' nibble 13 makes it -12.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sbld As StringBuilder

        sbld = New System.Text.StringBuilder(2)
        ' The masked value is a multiple of 16, so dividing with / yields an exact whole number
        ' before Option Strict Off converts it back to Integer.
        k = (pvFieldsIntern.ReceiptNoBytes(1) And 240) / 16
        sbld.Insert(0, k)
        ' For a two-byte field the loop runs once and reads byte (2-1)-1 = 0.
        For i = 2 To 2
            j = pvFieldsIntern.ReceiptNoBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' Only digits reach Parse, so the current culture does not affect whole-number columns.
        pvFields.ReceiptNo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.ReceiptNoBytes(1) And 15
        ' Any sign nibble other than 13, including 12, leaves the value positive.
        If k = 13 Then pvFields.ReceiptNo = -pvFields.ReceiptNo

        sbld = New System.Text.StringBuilder(4)
        k = (pvFieldsIntern.ReceiptDateBytes(3) And 240) / 16
        sbld.Insert(0, k)
        ' As i runs from 2 to 4, the index (4-(i-1))-1 walks from byte 2 down to byte 0. Together
        ' with the first nibble this gives seven digits.
        For i = 2 To 4
            j = pvFieldsIntern.ReceiptDateBytes((4 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.ReceiptDate = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.ReceiptDateBytes(3) And 15
        If k = 13 Then pvFields.ReceiptDate = -pvFields.ReceiptDate

        ' Without trimming, the string keeps the column's full width, so this one-character column
        ' always returns one character.
        If pvTrimStrings Then
            pvFields.fldwzart = New String(pvFieldsIntern.RecordTypeChars).Trim
        Else
            pvFields.fldwzart = New String(pvFieldsIntern.RecordTypeChars)
        End If

        sbld = New System.Text.StringBuilder(6)
        k = (pvFieldsIntern.VoucherNoBytes(5) And 240) / 16
        sbld.Insert(0, k)
        ' As i runs from 2 to 6, the loop visits bytes 4 down to 0, producing the 11 digits of a
        ' six-byte field.
        For i = 2 To 6
            j = pvFieldsIntern.VoucherNoBytes((6 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.VoucherNo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.VoucherNoBytes(5) And 15
        If k = 13 Then pvFields.VoucherNo = -pvFields.VoucherNo

        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.ReceiptRefBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.ReceiptRefBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.ReceiptRef = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.ReceiptRefBytes(1) And 15
        If k = 13 Then pvFields.ReceiptRef = -pvFields.ReceiptRef

        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.LineNoBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.LineNoBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.LineNo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.LineNoBytes(1) And 15
        If k = 13 Then pvFields.LineNo = -pvFields.LineNo

        sbld = New System.Text.StringBuilder(4)
        k = (pvFieldsIntern.LineDateBytes(3) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 4
            j = pvFieldsIntern.LineDateBytes((4 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.LineDate = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.LineDateBytes(3) And 15
        If k = 13 Then pvFields.LineDate = -pvFields.LineDate

        ' LineNameChars is 25 characters wide; without trimming, a short name comes back with
        ' trailing spaces.
        If pvTrimStrings Then
            pvFields.fldwzliname = New String(pvFieldsIntern.LineNameChars).Trim
        Else
            pvFields.fldwzliname = New String(pvFieldsIntern.LineNameChars)
        End If

        sbld = New System.Text.StringBuilder(6)
        k = (pvFieldsIntern.InvoiceNoBytes(5) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 6
            j = pvFieldsIntern.InvoiceNoBytes((6 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.InvoiceNo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.InvoiceNoBytes(5) And 15
        If k = 13 Then pvFields.InvoiceNo = -pvFields.InvoiceNo

        If pvTrimStrings Then
            pvFields.Text = New String(pvFieldsIntern.TextChars).Trim
        Else
            pvFields.Text = New String(pvFieldsIntern.TextChars)
        End If

        If pvTrimStrings Then
            pvFields.fldwzzart = New String(pvFieldsIntern.KindChars).Trim
        Else
            pvFields.fldwzzart = New String(pvFieldsIntern.KindChars)
        End If


        sbld = New System.Text.StringBuilder(4)
        k = (pvFieldsIntern.DueDateBytes(3) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 4
            j = pvFieldsIntern.DueDateBytes((4 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.DueDate = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.DueDateBytes(3) And 15
        If k = 13 Then pvFields.DueDate = -pvFields.DueDate

        sbld = New System.Text.StringBuilder(4)
        k = (pvFieldsIntern.PaymentDateBytes(3) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 4
            j = pvFieldsIntern.PaymentDateBytes((4 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.PaymentDate = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.PaymentDateBytes(3) And 15
        If k = 13 Then pvFields.PaymentDate = -pvFields.PaymentDate

        sbld = New System.Text.StringBuilder(6)
        k = (pvFieldsIntern.NetAmountBytes(5) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 6
            j = pvFieldsIntern.NetAmountBytes((6 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' The 11 digits carry three implied decimals. Inserting the current culture's decimal
        ' separator after the eighth digit turns "00000012500" into "00000012.500", which parses
        ' as 12.5 and matches StructtoDB's F3 formatting.
        pvFields.NetAmount = Decimal.Parse(sbld.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        k = pvFieldsIntern.NetAmountBytes(5) And 15
        If k = 13 Then pvFields.NetAmount = -pvFields.NetAmount

        sbld = New System.Text.StringBuilder(6)
        k = (pvFieldsIntern.TaxAmountBytes(5) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 6
            j = pvFieldsIntern.TaxAmountBytes((6 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' Uses the same three-decimal layout and culture-dependent separator as NetAmount.
        pvFields.TaxAmount = Decimal.Parse(sbld.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        k = pvFieldsIntern.TaxAmountBytes(5) And 15
        If k = 13 Then pvFields.TaxAmount = -pvFields.TaxAmount

        sbld = New System.Text.StringBuilder(6)
        k = (pvFieldsIntern.GrossAmountBytes(5) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 6
            j = pvFieldsIntern.GrossAmountBytes((6 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' GrossAmount follows the same eight-plus-three digit split as the other two amount
        ' columns.
        pvFields.GrossAmount = Decimal.Parse(sbld.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        k = pvFieldsIntern.GrossAmountBytes(5) And 15
        If k = 13 Then pvFields.GrossAmount = -pvFields.GrossAmount

        sbld = New System.Text.StringBuilder(1)
        k = (pvFieldsIntern.PaidAmountBytes(0) And 240) / 16
        sbld.Insert(0, k)
        ' From 2 To 1 never executes, so a one-byte column yields only its high-nibble digit, a
        ' value from -9 to 9.
        For i = 2 To 1
            j = pvFieldsIntern.PaidAmountBytes((1 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.PaidAmount = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.PaidAmountBytes(0) And 15
        If k = 13 Then pvFields.PaidAmount = -pvFields.PaidAmount

        sbld = New System.Text.StringBuilder(4)
        k = (pvFieldsIntern.CashDateBytes(3) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 4
            j = pvFieldsIntern.CashDateBytes((4 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' The four-byte CashDateBytes column decodes to seven digits, like the other date-sized
        ' fields.
        pvFields.fldwzkassendatum = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.CashDateBytes(3) And 15
        If k = 13 Then pvFields.fldwzkassendatum = -pvFields.fldwzkassendatum

        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.RunningFromBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.RunningFromBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' The three-digit value of RunningFromBytes is stored in the fldwzlaumbuvonbetr column.
        pvFields.fldwzlaumbuvonbetr = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.RunningFromBytes(1) And 15
        If k = 13 Then pvFields.fldwzlaumbuvonbetr = -pvFields.fldwzlaumbuvonbetr

        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.RunningToBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.RunningToBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' RunningToBytes feeds the property named RunningTo.
        pvFields.RunningTo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.RunningToBytes(1) And 15
        If k = 13 Then pvFields.RunningTo = -pvFields.RunningTo

        If pvTrimStrings Then
            pvFields.LanRef = New String(pvFieldsIntern.LanRefChars).Trim
        Else
            pvFields.LanRef = New String(pvFieldsIntern.LanRefChars)
        End If


        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.WsNoBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.WsNoBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.WsNo = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.WsNoBytes(1) And 15
        If k = 13 Then pvFields.WsNo = -pvFields.WsNo

        sbld = New System.Text.StringBuilder(2)
        k = (pvFieldsIntern.ReversedAmountBytes(1) And 240) / 16
        sbld.Insert(0, k)
        For i = 2 To 2
            j = pvFieldsIntern.ReversedAmountBytes((2 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        ' ReversedAmount has no implied decimals, unlike the three amount columns above.
        pvFields.ReversedAmount = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.ReversedAmountBytes(1) And 15
        If k = 13 Then pvFields.ReversedAmount = -pvFields.ReversedAmount

        sbld = New System.Text.StringBuilder(1)
        k = (pvFieldsIntern.PrintedBytes(0) And 240) / 16
        sbld.Insert(0, k)
        ' As with PaidAmount, this empty loop leaves a single digit.
        For i = 2 To 1
            j = pvFieldsIntern.PrintedBytes((1 - (i - 1)) - 1)
            k = (j And 15)
            sbld.Insert(0, k)
            k = (j And 240) / 16
            sbld.Insert(0, k)
        Next
        pvFields.fldwzbereitsgedruckt = Decimal.Parse(sbld.ToString)
        k = pvFieldsIntern.PrintedBytes(0) And 15
        If k = 13 Then pvFields.fldwzbereitsgedruckt = -pvFields.fldwzbereitsgedruckt


        ' Last column; a GUID text of 36 characters fills the field exactly, so trimming only
        ' matters for shorter values.
        If pvTrimStrings Then
            pvFields.RecordGuid = New String(pvFieldsIntern.RecordGuidChars).Trim
        Else
            pvFields.RecordGuid = New String(pvFieldsIntern.RecordGuidChars)
        End If

    End Sub
#End Region

#Region " StructtoDB "
    ''' <summary>
    ''' Encodes every pvFields value into pvFieldsIntern and marshals it to pPtr2, which must point
    ''' to at least 180 writable bytes. For each numeric column it formats with F0, or F3 for the
    ''' three amounts, and picks the sign nibble. It then drops non-digits and puts the last digit
    ''' in the high nibble of the last byte beside the sign. Pairs of digits go into earlier bytes
    ''' right to left, a leftover single digit goes into a low nibble, and any remaining leading
    ''' bytes are zeroed. Only the lowest 2n-1 digits fit an n-byte field.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim adr, lp2 As Integer
        Dim ptr, i2, i1 As Integer
        Dim str1 As String

        ' Example: 345 puts 12 + 5*16 = 0x5C into byte 1. With lp2 = 1 the loop then packs 3 and 4
        ' into byte 0 as 4 + 3*16 = 0x34. No digit or byte is left afterwards, so nothing is
        ' zeroed.
        str1 = pvFields.ReceiptNo.ToString("F0")
        ' The sign is captured here before the minus character is removed below.
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        ' The loop walks from the end, so Remove never shifts characters that have not been
        ' visited yet.
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        ' adr starts at the byte just before the sign byte, which is index n-2 for an n-byte
        ' field.
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.ReceiptNoBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        ' The loop stops once fewer than two unpacked digits remain (lp2 at 0 or below) or the
        ' field is full (adr below 0).
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.ReceiptNoBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        ' This runs when an odd number of digits is left after the sign digit. For 12, lp2 is 0
        ' here, so byte 0 gets 1 in its low nibble and the high nibble is 0.
        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.ReceiptNoBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        ' Zeroes the leading bytes of short numbers, so a record buffer reused between calls never
        ' keeps digits from an earlier value.
        While adr >= 0
            pvFieldsIntern.ReceiptNoBytes(adr) = 0
            adr = adr - 1
        End While

        str1 = pvFields.ReceiptDate.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        ' Example: 1234567 fills all four bytes exactly as 12 34 56 7C, and the zeroing loop then
        ' has nothing left to do.
        adr = 2
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.ReceiptDateBytes(3) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.ReceiptDateBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.ReceiptDateBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.ReceiptDateBytes(adr) = 0
            adr = adr - 1
        End While

        ' PadRight(1) guarantees at least the one declared character, so an empty value becomes a
        ' single space. A Nothing value would throw here.
        pvFieldsIntern.RecordTypeChars = pvFields.fldwzart.PadRight(1).ToCharArray

        str1 = pvFields.VoucherNo.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        ' For the six-byte fields, packing starts at byte 4, just before the sign byte.
        adr = 4
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.VoucherNoBytes(5) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.VoucherNoBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.VoucherNoBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.VoucherNoBytes(adr) = 0
            adr = adr - 1
        End While

        str1 = pvFields.ReceiptRef.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.ReceiptRefBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.ReceiptRefBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.ReceiptRefBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.ReceiptRefBytes(adr) = 0
            adr = adr - 1
        End While

        str1 = pvFields.LineNo.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.LineNoBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.LineNoBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.LineNoBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.LineNoBytes(adr) = 0
            adr = adr - 1
        End While

        str1 = pvFields.LineDate.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 2
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.LineDateBytes(3) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.LineDateBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.LineDateBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.LineDateBytes(adr) = 0
            adr = adr - 1
        End While

        ' The byte before each non-key column is always written as 0.
        pvFieldsIntern.z_021_wzliname_nullable = 0
        ' Padding to 25 fills the declared width, so short names reach the file with trailing
        ' spaces.
        pvFieldsIntern.LineNameChars = pvFields.fldwzliname.PadRight(25).ToCharArray

        pvFieldsIntern.z_047_wzrenr_nullable = 0
        str1 = pvFields.InvoiceNo.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 4
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.InvoiceNoBytes(5) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.InvoiceNoBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.InvoiceNoBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.InvoiceNoBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_054_wztext_nullable = 0
        pvFieldsIntern.TextChars = pvFields.Text.PadRight(30).ToCharArray

        pvFieldsIntern.z_085_wzzart_nullable = 0
        pvFieldsIntern.KindChars = pvFields.fldwzzart.PadRight(2).ToCharArray

        pvFieldsIntern.z_088_wzfaelligkeitsdatum_nullable = 0
        str1 = pvFields.DueDate.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 2
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.DueDateBytes(3) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.DueDateBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.DueDateBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.DueDateBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_093_wzzahlungsdatum_nullable = 0
        str1 = pvFields.PaymentDate.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 2
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.PaymentDateBytes(3) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.PaymentDateBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.PaymentDateBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.PaymentDateBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_098_wznetto_nullable = 0
        ' Example: 12.5 formats as "12.500" and strips to "12500", giving bytes 00 00 00 12 50 0C.
        ' F3 rounds to three decimals first, and a negative value ends in 0D instead.
        str1 = pvFields.NetAmount.ToString("F3")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 4
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.NetAmountBytes(5) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.NetAmountBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.NetAmountBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.NetAmountBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_105_wzsteuer_nullable = 0
        ' F3 scales the value by 1000 in effect, matching the separator DBtoStruct inserts after
        ' the eighth digit.
        str1 = pvFields.TaxAmount.ToString("F3")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 4
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.TaxAmountBytes(5) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.TaxAmountBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.TaxAmountBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.TaxAmountBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_112_wzbrutto_nullable = 0
        str1 = pvFields.GrossAmount.ToString("F3")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 4
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.GrossAmountBytes(5) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.GrossAmountBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.GrossAmountBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.GrossAmountBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_119_wzbezahlt_nullable = 0
        str1 = pvFields.PaidAmount.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        ' adr = -1 because the single byte is also the sign byte. Only the last digit is placed,
        ' so 7 becomes 0x7C, and the loops below do not run.
        adr = -1
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.PaidAmountBytes(0) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.PaidAmountBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.PaidAmountBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.PaidAmountBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_121_wzkassendatum_nullable = 0
        str1 = pvFields.fldwzkassendatum.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 2
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.CashDateBytes(3) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.CashDateBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.CashDateBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.CashDateBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_126_wzlaumbuvonbetr_nullable = 0
        str1 = pvFields.fldwzlaumbuvonbetr.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.RunningFromBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.RunningFromBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.RunningFromBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.RunningFromBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_129_wzlaumbuaufbetr_nullable = 0
        str1 = pvFields.RunningTo.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.RunningToBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.RunningToBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.RunningToBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.RunningToBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_132_wzlanrx_nullable = 0
        pvFieldsIntern.LanRefChars = pvFields.LanRef.PadRight(2).ToCharArray

        pvFieldsIntern.z_135_wzwsnr_nullable = 0
        str1 = pvFields.WsNo.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.WsNoBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.WsNoBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.WsNoBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.WsNoBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_138_wzumgebuchtaufbetr_nullable = 0
        str1 = pvFields.ReversedAmount.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        adr = 0
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.ReversedAmountBytes(1) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.ReversedAmountBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.ReversedAmountBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.ReversedAmountBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_141_wzbereitsgedruckt_nullable = 0
        str1 = pvFields.fldwzbereitsgedruckt.ToString("F0")
        If str1.Chars(0) = "-" Then
            ptr = 13
        Else
            ptr = 12
        End If
        For lp2 = str1.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(str1.Chars(lp2)) Then
                str1 = str1.Remove(lp2, 1)
            End If
        Next
        ' Same one-byte handling as PaidAmount.
        adr = -1
        i2 = Cmmn_ChrToInt(str1.Chars(str1.Length - 1))
        pvFieldsIntern.PrintedBytes(0) = ptr + (i2 * 16)
        lp2 = str1.Length - 2
        While lp2 > 0 And adr >= 0
            i1 = Cmmn_ChrToInt(str1.Chars(lp2))
            i2 = Cmmn_ChrToInt(str1.Chars(lp2 - 1))
            pvFieldsIntern.PrintedBytes(adr) = i1 + (i2 * 16)
            adr = adr - 1
            lp2 = lp2 - 2
        End While

        If lp2 >= 0 AndAlso adr >= 0 Then
            pvFieldsIntern.PrintedBytes(adr) = Cmmn_ChrToInt(str1.Chars(lp2))
            adr = adr - 1
        End If

        While adr >= 0
            pvFieldsIntern.PrintedBytes(adr) = 0
            adr = adr - 1
        End While

        pvFieldsIntern.z_143_wzguid_nullable = 0
        ' Padding to 36 matches the declared width, so shorter values reach the file with trailing
        ' spaces.
        pvFieldsIntern.RecordGuidChars = pvFields.RecordGuid.PadRight(36).ToCharArray

        ' Copies the structure in declared order, so pPtr2 receives the 180-byte layout with the
        ' zero bytes set above.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region

#Region " btrOpen "
    ''' <summary>
    ''' Builds null-terminated ANSI copies of the path and the owner in unmanaged memory. It then
    ''' calls operation 0 with Mode in the key-number slot and frees both buffers. On success pvPB
    ''' holds the position block that later record calls on this instance rely on. This overload
    ''' sends ClientId through BTRCALLID; the one below omits it.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        ' One extra character is appended to the path; the terminator written below replaces the
        ' byte it produces.
        Dim iDLLpath As String = pvDataPath + Cmmn_GetChar(32)

        Dim pDLLpath As IntPtr
        Dim iDLLpath_length As Short
        Dim pOwner As IntPtr
        Dim iOwner_length As Short

        ' If the path encodes to P bytes, the appended character adds 1 and the + 1 adds another,
        ' so P + 2 bytes are allocated.
        iDLLpath_length = CShort(System.Text.Encoding.Default.GetByteCount(iDLLpath) + 1)
        pDLLpath = Marshal.AllocHGlobal(iDLLpath_length)

        If pvOwnerName.Trim.Length = 0 Then
            iOwner_length = 0
            pOwner = IntPtr.Zero
        Else
            ' Length counts characters, so the buffer matches the encoded owner only when each
            ' character encodes to one byte.
            iOwner_length = CShort(pvOwnerName.Length + 1)
            pOwner = Marshal.AllocHGlobal(iOwner_length)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, iOwner_length - 1)
            Cmmn_WriteByte(pOwner, iOwner_length - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(iDLLpath), 0, pDLLpath, iDLLpath_length - 1)
        ' Writes 0 at index P, over the byte of the appended character, so the path ends right
        ' after pvDataPath; the last allocated byte is never written.
        Cmmn_WriteByte(pDLLpath, iDLLpath_length - 2, CType(0, Byte))

        bErg = BTRCALLID(CType(0, Short), pvPB, pOwner, iOwner_length, pDLLpath, CType(255, Short), CType(Mode, Short), ClientId)
        ' The owner buffer is freed only when it was allocated; the blank-owner branch passes
        ' IntPtr.Zero.
        If iOwner_length > 0 Then Marshal.FreeHGlobal(pOwner)

        Marshal.FreeHGlobal(pDLLpath)

        Return bErg
    End Function
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim bErg As Short
        Dim iDLLpath As String = pvDataPath + Cmmn_GetChar(32)

        Dim pDLLpath As IntPtr
        Dim iDLLpath_length As Short
        Dim pOwner As IntPtr
        Dim iOwner_length As Short

        iDLLpath_length = CShort(System.Text.Encoding.Default.GetByteCount(iDLLpath) + 1)
        pDLLpath = Marshal.AllocHGlobal(iDLLpath_length)

        If pvOwnerName.Trim.Length = 0 Then
            iOwner_length = 0
            pOwner = IntPtr.Zero
        Else
            iOwner_length = CShort(pvOwnerName.Length + 1)
            pOwner = Marshal.AllocHGlobal(iOwner_length)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, iOwner_length - 1)
            Cmmn_WriteByte(pOwner, iOwner_length - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(iDLLpath), 0, pDLLpath, iDLLpath_length - 1)
        Cmmn_WriteByte(pDLLpath, iDLLpath_length - 2, CType(0, Byte))

        bErg = BTRCALL(CType(0, Short), pvPB, pOwner, iOwner_length, pDLLpath, CType(255, Short), CType(Mode, Short))
        If iOwner_length > 0 Then Marshal.FreeHGlobal(pOwner)

        Marshal.FreeHGlobal(pDLLpath)

        Return bErg
    End Function
#End Region

#Region " btrClose "
    ''' <summary>
    ''' Operation 1 needs no data or key buffer, only the position block filled by btrOpen.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = BTRCALLID(CType(1, Short), pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrClose() As Short
        Dim bErg As Short
        bErg = BTRCALL(CType(1, Short), pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short))
        Return bErg
    End Function
#End Region

#Region " btrInsert "

    ''' <summary>
    ''' Operation 2 inserts the record packed from Fields. StructtoDB runs inside Try so that both
    ''' buffers are freed even if packing throws, for example on a string column set to Nothing.
    ''' When the call succeeds and Key_nr is 0 or above, the key buffer for that index is passed to
    ''' KBtoVar.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pData1)

            bErg = BTRCALLID(CType(2, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

            If CType(Key_nr, Short) >= 0 Then
                If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData1)
        End Try
        Return bErg
    End Function
    ''' <summary>
    ''' Same as the overload above but without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pData1)

            bErg = BTRCALL(CType(2, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

            If CType(Key_nr, Short) >= 0 Then
                If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData1)
        End Try
        Return bErg
    End Function

#End Region

#Region " btrUpdate "

    ''' <summary>
    ''' Operation 3 rewrites the record at the current position, so an earlier read must have
    ''' positioned the file. The packing, cleanup and KBtoVar rules match btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pData1)

            bErg = BTRCALLID(CType(3, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

            If CType(Key_nr, Short) >= 0 Then If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData1)
        End Try
        Return bErg
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(pData1)

            bErg = BTRCALL(CType(3, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

            If CType(Key_nr, Short) >= 0 Then If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        Finally
            Marshal.FreeHGlobal(pKeyBuf)
            Marshal.FreeHGlobal(pData1)
        End Try
        Return bErg
    End Function

#End Region

#Region " btrDelete "
    ''' <summary>
    ''' Operation 4 removes the record at the current position, which an earlier read must have
    ''' established.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = BTRCALLID(CType(4, Short), pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrDelete() As Short
        Dim bErg As Short
        bErg = BTRCALL(CType(4, Short), pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short))
        Return bErg
    End Function
#End Region

#Region " btrGetEqual "
    ''' <summary>
    ''' Delegates with lock value 0, which leaves operation 5 unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetEqual(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetEqual(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function
    ''' <summary>
    ''' VartoKB fills the key buffer for Key_nr before the call, and the engine finds the matching
    ''' record. On status 0 the record is decoded into Fields and the key buffer passed to KBtoVar;
    ''' on any other status Fields keeps its previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(5, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(5, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetNext "
    ''' <summary>
    ''' Operation 6 moves forward in the order of Key_nr from the current position. VartoKB rewrites
    ''' the key buffer each call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetNext(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetNext(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function
    ''' <summary>
    ''' When KeyBuffer is IntPtr.Zero, this allocates one, fills it through VartoKB and returns it
    ''' to the caller. The caller then owns that buffer and must free it with Marshal.FreeHGlobal. A
    ''' non-zero buffer is passed as is, so the engine continues from the key left by the previous
    ''' call. These overloads never call KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            bErg = BTRCALLID(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        Else
            bErg = BTRCALLID(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        End If

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            bErg = BTRCALL(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        Else
            bErg = BTRCALL(CType(CType(6, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        End If

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    ''' <summary>
    ''' Passes the caller's key buffer through unchanged, so the ownership rule above applies.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetNext(Key_nr, KeyBuffer, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Dim bErg As Short
        bErg = btrGetNext(Key_nr, KeyBuffer, CType(0, RecordLocks))
        Return bErg
    End Function
#End Region

#Region " btrGetPrevious "


    ''' <summary>
    ''' Operation 7 moves backward in the order of Key_nr; otherwise it behaves like btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetPrevious(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetPrevious(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' The caller's key buffer follows the same allocate-once, caller-frees rule as the matching
    ''' btrGetNext overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            bErg = BTRCALLID(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        Else
            bErg = BTRCALLID(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        End If

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))
            bErg = BTRCALL(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        Else
            bErg = BTRCALL(CType(CType(7, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If bErg = 0 Then
                Call DBtoStruct(pData1, KBLns)
            End If
        End If

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetPrevious(Key_nr, KeyBuffer, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Dim bErg As Short
        bErg = btrGetPrevious(Key_nr, KeyBuffer, CType(0, RecordLocks))
        Return bErg
    End Function

#End Region

#Region " btrGetGreater "
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetGreater(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetGreater(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' Operation 8 fetches the first record whose key is strictly greater than the one VartoKB
    ''' writes.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(8, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(8, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetGreaterThanOrEqual "
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetGreaterThanOrEqual(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetGreaterThanOrEqual(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' Operation 9 also accepts an exact match, unlike btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(9, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(9, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetLessThan "
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetLessThan(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetLessThan(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' Operation 10 fetches the nearest record whose key is strictly less than the given one.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(10, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(10, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetLessThanOrEqual "
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetLessThanOrEqual(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetLessThanOrEqual(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' Operation 11 also accepts an exact match, unlike btrGetLessThan.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(CType(11, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(CType(11, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetFirst "
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetFirst(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetFirst(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function
    ''' <summary>
    ''' Operation 12 ignores the key buffer's input, so no VartoKB call is made. The engine fills
    ''' the buffer with the key of the first record, which then goes to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALLID(CType(CType(12, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALL(CType(CType(12, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetLast "
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetLast(Key_nr, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Dim bErg As Short
        bErg = btrGetLast(Key_nr, CType(0, RecordLocks))
        Return bErg
    End Function
    ''' <summary>
    ''' Operation 13 mirrors btrGetFirst from the other end of the index.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALLID(CType(CType(13, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALL(CType(CType(13, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then
            Call DBtoStruct(pData1, KBLns)
            Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrGetStat "
    ''' <summary>
    ''' Operation 15 returns statistics in the data buffer. The method reads the record length as
    ''' Int16 at offset 0, page size as Int16 at 2, index count as a byte at 4, file version as a
    ''' byte at 5 and record count as Int32 at 6. There is no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALL(CType(15, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(-1, Short))
        If bErg = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pData1, 0)
        If bErg = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pData1, 2)
        If bErg = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pData1, 4)
        If bErg = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pData1, 5)
        If bErg = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pData1, 6)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrSetDirectory "
    ''' <summary>
    ''' Operation 17 takes the directory in the key-buffer slot and uses no position block, so it
    ''' works without an open file.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        Dim pDirectory As IntPtr

        ' The encoded bytes plus the terminator written right after them.
        pDirectory = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        bErg = BTRCALLID(CType(17, Short), Nothing, IntPtr.Zero, CType(0, Short), pDirectory, CType(0, Short), CType(0, Short), ClientId)

        Marshal.FreeHGlobal(pDirectory)
        Return bErg
    End Function
    Public Overridable Function btrSetDirectory() As Short
        Dim bErg As Short
        Dim pDirectory As IntPtr

        pDirectory = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pDirectory, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        bErg = BTRCALL(CType(17, Short), Nothing, IntPtr.Zero, CType(0, Short), pDirectory, CType(0, Short), CType(0, Short))

        Marshal.FreeHGlobal(pDirectory)
        Return bErg
    End Function
#End Region

#Region " btrGetDirectory "
    ''' <summary>
    ''' Operation 18 passes Disk_Drive_nr in the key-number slot. On success the buffer is read as
    ''' an ANSI string up to its first zero byte and stored for the Directory property.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        Dim pBuffer As IntPtr

        pBuffer = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALLID(CType(18, Short), Nothing, IntPtr.Zero, CType(0, Short), pBuffer, pbKBL, Disk_Drive_nr, ClientId)
        If bErg = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pBuffer)

        Marshal.FreeHGlobal(pBuffer)
        Return bErg
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim bErg As Short
        Dim pBuffer As IntPtr

        pBuffer = Marshal.AllocHGlobal(pbKBL)

        bErg = BTRCALL(CType(18, Short), Nothing, IntPtr.Zero, CType(0, Short), pBuffer, pbKBL, Disk_Drive_nr)
        If bErg = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pBuffer)

        Marshal.FreeHGlobal(pBuffer)
        Return bErg
    End Function
#End Region

#Region " btrGetPosition "
    ''' <summary>
    ''' Operation 22 writes the 4-byte position of the current record to Position. The caller must
    ''' supply at least 4 bytes of unmanaged memory there and free it afterwards.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = BTRCALLID(CType(22, Short), pvPB, Position, 4, IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim bErg As Short
        bErg = BTRCALL(CType(22, Short), pvPB, Position, 4, IntPtr.Zero, CType(0, Short), CType(0, Short))
        Return bErg
    End Function
#End Region

#Region " btrGetDirectRecord "
    ''' <summary>
    ''' Position must point to a 4-byte position, such as one filled by btrGetPosition. Only the
    ''' record is decoded; the key buffer is not passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetDirectRecord(Key_nr, Position, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Dim bErg As Short
        bErg = btrGetDirectRecord(Key_nr, Position, CType(0, RecordLocks))
        Return bErg
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        ' The position occupies the first four bytes of the data buffer, which the engine then
        ' overwrites with the record.
        Cmmn_WriteInt32(pData1, 0, Cmmn_ReadInt32(Position, 0))

        bErg = BTRCALLID(CType(CType(23, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(pData1, 0, Cmmn_ReadInt32(Position, 0))

        bErg = BTRCALL(CType(CType(23, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrStepNext "
    ''' <summary>
    ''' Operation 24 steps through records without a key, so no key buffer is allocated.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrStepNext(CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrStepNext() As Short
        Dim bErg As Short
        bErg = btrStepNext(CType(0, RecordLocks))
        Return bErg
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALLID(CType(CType(24, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALL(CType(CType(24, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrUnlock "
    ''' <summary>
    ''' Operation 27 with UnlockKey in the key-number slot. Position = Nothing and Position =
    ''' IntPtr.Zero test the same value. With no position the data length is 0; otherwise the 4
    ''' bytes at Position identify the record.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        Dim iPosLen As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then iPosLen = 0 Else iPosLen = 4

        bErg = BTRCALLID(CType(27, Short), pvPB, Position, iPosLen, IntPtr.Zero, CType(0, Short), CType(UnlockKey, Short), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short
        Dim bErg As Short
        Dim iPosLen As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then iPosLen = 0 Else iPosLen = 4

        bErg = BTRCALL(CType(27, Short), pvPB, Position, iPosLen, IntPtr.Zero, CType(0, Short), CType(UnlockKey, Short))
        Return bErg
    End Function
#End Region

#Region " btrClearOwner "
    ''' <summary>
    ''' Operation 30 needs only the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = BTRCALLID(CType(30, Short), pvPB, IntPtr.Zero, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)
        Return bErg
    End Function

    Public Overridable Function btrClearOwner() As Short
        Dim bErg As Short
        bErg = BTRCALL(CType(30, Short), pvPB, IntPtr.Zero, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short))
        Return bErg
    End Function
#End Region

#Region " btrStepFirst "

    ''' <summary>
    ''' Operation 33 fetches a record without a key; like the other step methods it never touches
    ''' the key buffer.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrStepFirst(CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrStepFirst() As Short
        Dim bErg As Short
        bErg = btrStepFirst(CType(0, RecordLocks))
        Return bErg
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALLID(CType(CType(33, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALL(CType(CType(33, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

#End Region

#Region " btrStepLast "

    ''' <summary>
    ''' Operation 34 is the key-independent counterpart of btrGetLast.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrStepLast(CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrStepLast() As Short
        Dim bErg As Short
        bErg = btrStepLast(CType(0, RecordLocks))
        Return bErg
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALLID(CType(CType(34, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALL(CType(CType(34, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

#End Region

#Region " btrStepPrevious "

    ''' <summary>
    ''' Operation 35 steps backward from the current position without a key.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrStepPrevious(CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Dim bErg As Short
        bErg = btrStepPrevious(CType(0, RecordLocks))
        Return bErg
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALLID(CType(CType(35, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1 As IntPtr
        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)

        bErg = BTRCALL(CType(CType(35, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, IntPtr.Zero, CType(0, Short), CType(0, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
#End Region

#Region " btrInsertExtended "

    ''' <summary>
    ''' Operation 40 inserts all records in Fields_ext in one call. The buffer reserves 182 bytes
    ''' per record plus 2; for 3 records that is 548 bytes. The conversion to Short throws
    ''' OverflowException above 180 records because 182 * 181 + 2 = 32944. AmountInserted is read
    ''' from the first two bytes whatever the status.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = CType((182 * pvFieldsExtr.Length) + 2, Short) : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pData1)

        bErg = BTRCALLID(CType(40, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If CType(Key_nr, Short) >= 0 Then If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData1, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

    ''' <summary>
    ''' Same sizing and count read as the overload above, but without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr
        KBLns = CType((182 * pvFieldsExtr.Length) + 2, Short) : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pData1)

        bErg = BTRCALL(CType(40, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If CType(Key_nr, Short) >= 0 Then If bErg = 0 Then Call KBtoVar(pKeyBuf, CType(Key_nr, Short))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pData1, 0)
        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

#End Region

#Region " btrGetByPercentage "

    ''' <summary>
    ''' Delegates with lock value 0, which leaves operation 44 unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim bErg As Short
        bErg = btrGetByPercentage(Key_nr, Percentage, CType(0, RecordLocks), ClientId)
        Return bErg
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Dim bErg As Short
        bErg = btrGetByPercentage(Key_nr, Percentage, CType(0, RecordLocks))
        Return bErg
    End Function

    ''' <summary>
    ''' Operation 44 reads the Percentage value written as Int16 at offset 0 of the data buffer. On
    ''' success the engine replaces those bytes with the record, which is decoded into Fields.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pData1, 0, Percentage)

        bErg = BTRCALLID(CType(CType(44, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 180 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pData1, 0, Percentage)

        bErg = BTRCALL(CType(CType(44, Short) + CType(Lock_Bias, Short), Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then Call DBtoStruct(pData1, KBLns)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

#End Region

#Region " btrFindPercentage "

    ''' <summary>
    ''' Operation 45 works the other way round. VartoKB supplies the key, the engine writes an Int16
    ''' percentage into a 4-byte data buffer, and Percentage is set only on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 4 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALLID(CType(45, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short), ClientId)

        If bErg = 0 Then Percentage = Cmmn_ReadInt16(pData1, 0)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim KBLns, bErg As Short
        Dim pData1, pKeyBuf As IntPtr

        KBLns = 4 : pData1 = Marshal.AllocHGlobal(KBLns)
        pKeyBuf = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pKeyBuf, CType(Key_nr, Short))

        bErg = BTRCALL(CType(45, Short), pvPB, pData1, KBLns, pKeyBuf, pbKBL, CType(Key_nr, Short))

        If bErg = 0 Then Percentage = Cmmn_ReadInt16(pData1, 0)

        Marshal.FreeHGlobal(pKeyBuf)
        Marshal.FreeHGlobal(pData1)
        Return bErg
    End Function

#End Region

End Class
