' Maps one 107-byte record of a Btrieve file to typed .NET properties, and wraps the Btrieve
' operations that read, write and position on that file. Callers set or read values through the
' properties, which forward to a FieldsClass instance. Before btrInsert or btrUpdate, StructtoDB
' packs those values into the fixed-layout FieldsClass_priv and marshals it into an unmanaged
' buffer; after a successful get or step, DBtoStruct unpacks the returned buffer back into the
' properties. Numbers are stored as packed decimal with a trailing sign nibble, and text as
' fixed-width one-byte characters. Every file call shares this instance's position block, so
' btrOpen must succeed first; most operations come in pairs that differ only in sending a client
' id through BTRCALLID instead of BTRCALL.
Imports LyBtrCom
Imports LyBtrCom.Func
Imports LyBtrCom.Translate
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel


Partial Public Class BtrieveTable27
    
    ''' <summary>
    ''' Position block passed to every file-bound call of this instance. The opened file and the
    ''' current record position live in these 128 bytes, so records are read and written only
    ''' through the same object whose btrOpen succeeded. The directory calls pass Nothing instead.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size of every key buffer the record methods allocate, and the key length they pass with it.
    ''' The same 255 bytes are reserved whichever index is used, and btrGetDirectory reads its
    ''' answer from a buffer of this size too.
    ''' </summary>
    Private pbKBL As Short = 255

    Private pvStBld As New StringBuilder

    Private pvPtr, pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(48) As Byte
    Private pva16(0) As UInt16, pva32(0) As UInt32, pva64(0) As UInt64, pvaSng(0) As Single, pvaDbl(0) As Double

    ''' <summary>
    ''' Full path that btrOpen sends. The DataPath constructors keep only the file name of this
    ''' default and put it under the given directory, while the DataPath property replaces the whole
    ''' string.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse01\psql\kawpsqlumbu.mkd"
    ''' <summary>
    ''' Shared by two calls: btrSetDirectory sends this value, and a successful btrGetDirectory
    ''' overwrites it with the engine's answer.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or whitespace-only value means no owner buffer is
    ''' passed at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Key values for the two indexes. The record methods hand their key buffers to VartoKB before
    ''' a call and to KBtoVar after a successful one.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Lock biases are added to the operation code of the read and step calls. For example,
    ''' btrGetEqual with Single_No_Wait_Record_Lock sends 5 + 200 = 205, while NoRecordLock leaves
    ''' the code unchanged.
    ''' </summary>
    Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Sent as the key number of operation 27. btrUnlock passes a 4-byte position only when it is
    ''' given a non-zero pointer.
    ''' </summary>
    Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Sent as the key number of the open call. Normal is 0 and every other mode is negative.
    ''' </summary>
    Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Affects reading only. When True, DBtoStruct trims the three text fields, so the 49-character
    ''' filler comes back without its trailing spaces; StructtoDB pads them back to full width
    ''' either way.
    ''' </summary>
    Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' The record callers see. DBtoStruct writes into it after a successful read, and StructtoDB
    ''' reads from it before insert and update.
    ''' </summary>
    Private pvFields As New FieldsClass

    ''' <summary>
    ''' Replacing the object changes what both the read and write paths use. PropertyChanged
    ''' handlers attached to the old object no longer see updates.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Each wrapper forwards to pvFields, so a change made through it raises PropertyChanged on the
    ''' FieldsClass object, not on this class. Stored in 2 packed bytes, which hold 3 digits (up to
    ''' 999).
    ''' </summary>
    Public Property EntryNumber As Decimal
        Get
            Return pvFields.EntryNumber
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.EntryNumber = pValue
        End Set
    End Property
    ''' <summary>
    ''' Stored in 4 packed bytes, so up to 7 digits survive a save.
    ''' </summary>
    Public Property EntryDate As Decimal
        Get
            Return pvFields.EntryDate
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.EntryDate = pValue
        End Set
    End Property
    ''' <summary>
    ''' One character wide on disk. StructtoDB pads an empty value with a space.
    ''' </summary>
    Public Property fldwpart As String
        Get
            Return pvFields.fldwpart
        End Get
        Set(ByVal pValue As String)
            pvFields.fldwpart = pValue
        End Set
    End Property
    ''' <summary>
    ''' Stored in 6 packed bytes, which hold up to 11 digits.
    ''' </summary>
    Public Property VoucherNumber As Decimal
        Get
            Return pvFields.VoucherNumber
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.VoucherNumber = pValue
        End Set
    End Property
    ''' <summary>
    ''' Stored in 3 packed bytes, which hold up to 5 digits.
    ''' </summary>
    Public Property ArticleNumber As Decimal
        Get
            Return pvFields.ArticleNumber
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.ArticleNumber = pValue
        End Set
    End Property
    ''' <summary>
    ''' Same layout as EntryNumber: 2 bytes holding 3 digits.
    ''' </summary>
    Public Property SecondaryEntryNumber As Decimal
        Get
            Return pvFields.SecondaryEntryNumber
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.SecondaryEntryNumber = pValue
        End Set
    End Property
    ''' <summary>
    ''' One character wide on disk, like fldwpart.
    ''' </summary>
    Public Property fldwpart1 As String
        Get
            Return pvFields.fldwpart1
        End Get
        Set(ByVal pValue As String)
            pvFields.fldwpart1 = pValue
        End Set
    End Property
    ''' <summary>
    ''' 3 packed bytes, which hold up to 5 digits.
    ''' </summary>
    Public Property SecondaryArticleNumber As Decimal
        Get
            Return pvFields.SecondaryArticleNumber
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.SecondaryArticleNumber = pValue
        End Set
    End Property
    ''' <summary>
    ''' 4 packed bytes, which hold up to 7 digits.
    ''' </summary>
    Public Property SecondaryEntryDate As Decimal
        Get
            Return pvFields.SecondaryEntryDate
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.SecondaryEntryDate = pValue
        End Set
    End Property
    ''' <summary>
    ''' 2 packed bytes holding 3 digits, with a z_ byte written as 0 in front of them.
    ''' </summary>
    Public Property fldwplinr As Decimal
        Get
            Return pvFields.fldwplinr
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.fldwplinr = pValue
        End Set
    End Property
    ''' <summary>
    ''' Kept to three decimal places: StructtoDB formats it with F3, and DBtoStruct reads 9 digits
    ''' as 6 integer and 3 decimal places.
    ''' </summary>
    Public Property fldwpmengeinant As Decimal
        Get
            Return pvFields.fldwpmengeinant
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.fldwpmengeinant = pValue
        End Set
    End Property
    ''' <summary>
    ''' Three decimal places, with 11 digits split 8 + 3 on disk.
    ''' </summary>
    Public Property NetAmount As Decimal
        Get
            Return pvFields.NetAmount
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.NetAmount = pValue
        End Set
    End Property
    ''' <summary>
    ''' Two decimal places, with 5 digits split 3 + 2 on disk. For example, 19 is stored as the
    ''' digits 01900.
    ''' </summary>
    Public Property VatRate As Decimal
        Get
            Return pvFields.VatRate
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.VatRate = pValue
        End Set
    End Property
    ''' <summary>
    ''' Same layout as NetAmount: 11 digits, 3 of them decimals.
    ''' </summary>
    Public Property TaxAmount As Decimal
        Get
            Return pvFields.TaxAmount
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.TaxAmount = pValue
        End Set
    End Property
    ''' <summary>
    ''' One packed byte holds a single digit plus sign, so only -9 to 9 round-trip.
    ''' </summary>
    Public Property fldwpuebernommen As Decimal
        Get
            Return pvFields.fldwpuebernommen
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.fldwpuebernommen = pValue
        End Set
    End Property
    ''' <summary>
    ''' Single digit plus sign, like fldwpuebernommen.
    ''' </summary>
    Public Property fldwpetikettegedruckt As Decimal
        Get
            Return pvFields.fldwpetikettegedruckt
        End Get
        Set(ByVal pValue As Decimal)
            pvFields.fldwpetikettegedruckt = pValue
        End Set
    End Property
    ''' <summary>
    ''' 49 characters on disk. It is padded with spaces when written and trimmed on read only when
    ''' TrimStrings is True.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal pValue As String)
            pvFields.fldfiller = pValue
        End Set
    End Property
    ''' <summary>
    ''' Byte image of one record. Pack 1 and Size 107 fix the layout, and the Ansi char set makes
    ''' each Char one byte. The first nine fields fill offsets 0 to 25; after that, each field is
    ''' preceded by a one-byte z_ field whose name number is its own offset: z_026 at 26, z_029 at
    ''' 29, up to z_057 at 57, followed by 49 filler bytes ending at offset 106.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1, Size:=107)> _
            Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Packed fields hold two decimal digits per byte, with the last digit in the high nibble
        ''' and the sign in the low nibble of the final byte. An n-byte field therefore carries 2n -
        ''' 1 digits.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EntryNumberPacked() As Byte

        'wpbenr

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EntryDatePacked() As Byte

        'wpdatum

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ArticleCodeChars() As Char

        'wpart

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VoucherNumberPacked() As Byte

        'wpbelegnr

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ArticleNumberPacked() As Byte

        'wparnr

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SecondaryEntryNumberPacked() As Byte

        'wpbenr1

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SecondaryArticleCodeChars() As Char

        'wpart1

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend SecondaryArticleNumberPacked() As Byte

        'wparnr1

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SecondaryEntryDatePacked() As Byte

        'wpdatum1

        Friend z_026_wplinr_nullable As System.Byte

        'wplinr

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LineNumberPacked() As Byte

        ''' <summary>
        ''' Every z_ byte is written as 0 by StructtoDB on each save and is never read by
        ''' DBtoStruct. The quantity field after this one has 5 bytes and 9 digits.
        ''' </summary>
        Friend z_029_wpmengeinant_nullable As System.Byte

        'wpmengeinant

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend QuantityPacked() As Byte

        ''' <summary>
        ''' The net amount that follows, like the tax amount further down, has 6 bytes: 11 digits
        ''' read back as 8 integer and 3 decimal places.
        ''' </summary>
        Friend z_035_wpnetto_nullable As System.Byte

        'wpnetto

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NetAmountPacked() As Byte

        ''' <summary>
        ''' The VAT rate that follows has 3 bytes: 5 digits read as 3 integer and 2 decimal places.
        ''' </summary>
        Friend z_042_wpmwpr_nullable As System.Byte

        'wpmwpr

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VatRatePacked() As Byte

        ''' <summary>
        ''' Tax amount: the same 6-byte, 3-decimal layout as the net amount.
        ''' </summary>
        Friend z_046_wpsteuer_nullable As System.Byte

        'wpsteuer

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TaxAmountPacked() As Byte

        ''' <summary>
        ''' The one-byte field that follows carries only a digit in its high nibble and the sign in
        ''' its low nibble.
        ''' </summary>
        Friend z_053_wpuebernommen_nullable As System.Byte

        'wpuebernommen

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TransferredFlagPacked() As Byte

        ''' <summary>
        ''' Same single-digit layout as the preceding flag.
        ''' </summary>
        Friend z_055_wpetikettegedruckt_nullable As System.Byte

        'wpetikettegedruckt

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LabelPrintedPacked() As Byte

        ''' <summary>
        ''' The filler takes the remaining 49 bytes, bringing the total to 107.
        ''' </summary>
        Friend z_057_filler_nullable As System.Byte

        'filler
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=49)> Friend FillerChars() As Char

        '107 Bytes
        Friend Sub initi()
            ' Gives every packed array its marshalled length before StructtoDB writes into it by
            ' index; the arrays would otherwise still be Nothing. The three Char arrays are not
            ' sized here because StructtoDB assigns them whole with PadRight(...).ToCharArray().
            ReDim EntryNumberPacked(1)

            ReDim EntryDatePacked(3)

            ReDim VoucherNumberPacked(5)

            ReDim ArticleNumberPacked(2)

            ReDim SecondaryEntryNumberPacked(1)

            ReDim SecondaryArticleNumberPacked(2)

            ReDim SecondaryEntryDatePacked(3)

            ReDim LineNumberPacked(1)

            ReDim QuantityPacked(4)

            ReDim NetAmountPacked(5)

            ReDim VatRatePacked(2)

            ReDim TaxAmountPacked(5)

            ReDim TransferredFlagPacked(0)

            ReDim LabelPrintedPacked(0)

        End Sub
    End Structure

    ''' <summary>
    ''' Bindable record values. Each setter stores the new value and raises PropertyChanged only
    ''' when it differs from the old one, so DBtoStruct announces just the fields a read actually
    ''' changed.
    ''' </summary>
    Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Backing values start at zero and empty strings, so a fresh record packs as zeros with a
        ''' positive sign nibble and as space-padded text.
        ''' </summary>
        Private EntryNumber_priv As Decimal = Convert.ToDecimal(0)
        Private EntryDate_priv As Decimal = Convert.ToDecimal(0)
        Private fldwpart_priv As String = String.Empty
        Private VoucherNumber_priv As Decimal = Convert.ToDecimal(0)
        Private ArticleNumber_priv As Decimal = Convert.ToDecimal(0)
        Private SecondaryEntryNumber_priv As Decimal = Convert.ToDecimal(0)
        Private fldwpart1_priv As String = String.Empty
        Private SecondaryArticleNumber_priv As Decimal = Convert.ToDecimal(0)
        Private SecondaryEntryDate_priv As Decimal = Convert.ToDecimal(0)
        Private fldwplinr_priv As Decimal = Convert.ToDecimal(0)
        Private fldwpmengeinant_priv As Decimal = Convert.ToDecimal(0)
        Private NetAmount_priv As Decimal = Convert.ToDecimal(0)
        Private VatRate_priv As Decimal = Convert.ToDecimal(0)
        Private TaxAmount_priv As Decimal = Convert.ToDecimal(0)
        Private fldwpuebernommen_priv As Decimal = Convert.ToDecimal(0)
        Private fldwpetikettegedruckt_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' Numeric setters compare with Decimal.Compare, so 1.5 and 1.500 count as equal: neither
        ''' is stored nor announced, and the old scale is kept.
        ''' </summary>
        Public Property EntryNumber As Decimal
            Get
                Return EntryNumber_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(EntryNumber_priv, value) <> 0 Then
                    EntryNumber_priv = value
                    OnPropertyChanged("EntryNumber")
                End If
            End Set
        End Property

        'wpbenr

        Public Property EntryDate As Decimal
            Get
                Return EntryDate_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(EntryDate_priv, value) <> 0 Then
                    EntryDate_priv = value
                    OnPropertyChanged("EntryDate")
                End If
            End Set
        End Property

        'wpdatum

        Public Property fldwpart As String
            Get
                Return fldwpart_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing like an empty string, so assigning Nothing
                ' over an empty value neither stores it nor raises the event.
                If fldwpart_priv <> value Then
                    fldwpart_priv = value
                    OnPropertyChanged("fldwpart")
                End If
            End Set
        End Property

        'wpart

        Public Property VoucherNumber As Decimal
            Get
                Return VoucherNumber_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(VoucherNumber_priv, value) <> 0 Then
                    VoucherNumber_priv = value
                    OnPropertyChanged("VoucherNumber")
                End If
            End Set
        End Property

        'wpbelegnr

        Public Property ArticleNumber As Decimal
            Get
                Return ArticleNumber_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(ArticleNumber_priv, value) <> 0 Then
                    ArticleNumber_priv = value
                    OnPropertyChanged("ArticleNumber")
                End If
            End Set
        End Property

        'wparnr

        Public Property SecondaryEntryNumber As Decimal
            Get
                Return SecondaryEntryNumber_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(SecondaryEntryNumber_priv, value) <> 0 Then
                    SecondaryEntryNumber_priv = value
                    OnPropertyChanged("SecondaryEntryNumber")
                End If
            End Set
        End Property

        'wpbenr1

        Public Property fldwpart1 As String
            Get
                Return fldwpart1_priv
            End Get
            Set(ByVal value As String)
                If fldwpart1_priv <> value Then
                    fldwpart1_priv = value
                    OnPropertyChanged("fldwpart1")
                End If
            End Set
        End Property

        'wpart1

        Public Property SecondaryArticleNumber As Decimal
            Get
                Return SecondaryArticleNumber_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(SecondaryArticleNumber_priv, value) <> 0 Then
                    SecondaryArticleNumber_priv = value
                    OnPropertyChanged("SecondaryArticleNumber")
                End If
            End Set
        End Property

        'wparnr1

        Public Property SecondaryEntryDate As Decimal
            Get
                Return SecondaryEntryDate_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(SecondaryEntryDate_priv, value) <> 0 Then
                    SecondaryEntryDate_priv = value
                    OnPropertyChanged("SecondaryEntryDate")
                End If
            End Set
        End Property

        'wpdatum1

        Public Property fldwplinr As Decimal
            Get
                Return fldwplinr_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldwplinr_priv, value) <> 0 Then
                    fldwplinr_priv = value
                    OnPropertyChanged("fldwplinr")
                End If
            End Set
        End Property

        'wplinr
        Public Property fldwpmengeinant As Decimal
            Get
                Return fldwpmengeinant_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldwpmengeinant_priv, value) <> 0 Then
                    fldwpmengeinant_priv = value
                    OnPropertyChanged("fldwpmengeinant")
                End If
            End Set
        End Property

        'wpmengeinant
        Public Property NetAmount As Decimal
            Get
                Return NetAmount_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(NetAmount_priv, value) <> 0 Then
                    NetAmount_priv = value
                    OnPropertyChanged("NetAmount")
                End If
            End Set
        End Property

        'wpnetto
        Public Property VatRate As Decimal
            Get
                Return VatRate_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(VatRate_priv, value) <> 0 Then
                    VatRate_priv = value
                    OnPropertyChanged("VatRate")
                End If
            End Set
        End Property

        'wpmwpr
        Public Property TaxAmount As Decimal
            Get
                Return TaxAmount_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(TaxAmount_priv, value) <> 0 Then
                    TaxAmount_priv = value
                    OnPropertyChanged("TaxAmount")
                End If
            End Set
        End Property

        'wpsteuer
        Public Property fldwpuebernommen As Decimal
            Get
                Return fldwpuebernommen_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldwpuebernommen_priv, value) <> 0 Then
                    fldwpuebernommen_priv = value
                    OnPropertyChanged("fldwpuebernommen")
                End If
            End Set
        End Property

        'wpuebernommen
        Public Property fldwpetikettegedruckt As Decimal
            Get
                Return fldwpetikettegedruckt_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldwpetikettegedruckt_priv, value) <> 0 Then
                    fldwpetikettegedruckt_priv = value
                    OnPropertyChanged("fldwpetikettegedruckt")
                End If
            End Set
        End Property

        'wpetikettegedruckt
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        'filler
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' RaiseEvent runs the handlers synchronously on the calling thread. During DBtoStruct they
        ''' therefore fire one by one, while later fields of the same record are still unchanged.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

    ''' <summary>
    ''' Replacing the whole key object is allowed. The record methods hand the key number to VartoKB
    ''' and KBtoVar, not a KeysStruct reference.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Holds one nested object per index: idx00_key0 with five segments and idx01_key1 with four.
    ''' The trailing comments name the record fields each segment belongs to.
    ''' </summary>
    Public Class KeysStruct

        ''' <summary>
        ''' Segments of the second index, in the order entry number, article code, article number
        ''' and date.
        ''' </summary>
        Public Class SecondaryKeyFields

            Public Property SecondaryEntryNumber As Decimal = Convert.ToDecimal(0)

            'wpbenr1

            Public Property sgm01_wpart1 As String = String.Empty

            'wpart1

            Public Property sgm02_wparnr1 As Decimal = Convert.ToDecimal(0)

            'wparnr1

            Public Property sgm03_wpdatum1 As Decimal = Convert.ToDecimal(0)

            'wpdatum1

        End Class
        ''' <summary>
        ''' Setting Nothing is not checked here.
        ''' </summary>
        Public Property idx01_key1 As SecondaryKeyFields
            Get
                Return idx01_key1_priv
            End Get
            Set(ByVal value As SecondaryKeyFields)
                idx01_key1_priv = value
            End Set
        End Property
        Private idx01_key1_priv As New SecondaryKeyFields
        ''' <summary>
        ''' Segments of the first index: entry number, date, article code, voucher number and
        ''' article number.
        ''' </summary>
        Public Class PrimaryKeyFields

            Public Property EntryNumber As Decimal = Convert.ToDecimal(0)

            'wpbenr

            Public Property sgm01_wpdatum As Decimal = Convert.ToDecimal(0)

            'wpdatum

            Public Property sgm02_wpart As String = String.Empty

            'wpart

            Public Property VoucherNumber As Decimal = Convert.ToDecimal(0)

            'wpbelegnr

            Public Property sgm04_wparnr As Decimal = Convert.ToDecimal(0)

            'wparnr

        End Class
        Public Property idx00_key0 As PrimaryKeyFields
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As PrimaryKeyFields)
                idx00_key0_priv = value
            End Set
        End Property
        Private idx00_key0_priv As New PrimaryKeyFields
    End Class

    ''' <summary>
    ''' Passed as the key number of each call. The insert and update methods call KBtoVar only for
    ''' numbers of 0 or more, so NoCurrencyChange skips it.
    ''' </summary>
    Enum KeyName
        SecondaryKey = 1
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Unpacks a 107-byte record buffer into pvFields in field order. Each packed number is rebuilt
    ''' as a digit string: first the high nibble of the last byte, then for each earlier byte,
    ''' walking backwards, its low and high nibbles are put in front. The string is parsed, a
    ''' decimal separator is inserted first for the three fractional fields, and only a sign nibble
    ''' of D negates; any other sign value reads as positive.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim lp As Integer, i_ As Integer, i As Integer
        Dim hsTr As System.Text.StringBuilder, lTm As Integer, pdTm As Integer
        ' PtrToStructure builds a fresh structure, so the arrays sized by initi are replaced by
        ' ones read from the buffer.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        'wpbenr
        hsTr = New Text.StringBuilder(2)
        '1. Stelle
        pdTm = (pvFieldsIntern.EntryNumberPacked(1) And &HF0) / 16
        ' Masking with F0 leaves a multiple of 16, so the division is exact. Example: the bytes 01
        ' 2C give 2 here, then the loop puts 1 and 0 in front, producing 012, which parses as 12;
        ' a last byte of 2D would make it -12.
        hsTr.Insert(0, pdTm)
        ' lp counts from 2 so that 2 - lp starts at the byte before the sign byte and ends at byte
        ' 0. For this two-byte field it runs once.
        For lp = 2 To 2
            i_ = pvFieldsIntern.EntryNumberPacked(2 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.EntryNumber = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.EntryNumberPacked(1) And &HF
        ' Negation is applied after parsing, so the digit string itself never contains a minus
        ' sign.
        If lTm = &HD Then
            pvFields.EntryNumber = Decimal.Negate(pvFields.EntryNumber)
        End If
        'wpdatum
        hsTr = New Text.StringBuilder(4)
        '1. Stelle
        pdTm = (pvFieldsIntern.EntryDatePacked(3) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Four bytes: 4 - lp walks bytes 2, 1 and 0, giving 1 + 6 = 7 digits.
        For lp = 2 To 4
            i_ = pvFieldsIntern.EntryDatePacked(4 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.EntryDate = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.EntryDatePacked(3) And &HF
        If lTm = &HD Then
            pvFields.EntryDate = Decimal.Negate(pvFields.EntryDate)
        End If
        'wpart
        If pvTrimStrings Then
            ' The char array has one element, so the value is one character, or empty after
            ' trimming a space.
            pvFields.fldwpart = New String(pvFieldsIntern.ArticleCodeChars).Trim
        Else
            pvFields.fldwpart = New String(pvFieldsIntern.ArticleCodeChars)
        End If
        'wpbelegnr
        hsTr = New Text.StringBuilder(6)
        '1. Stelle
        pdTm = (pvFieldsIntern.VoucherNumberPacked(5) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Six bytes give 11 digits, which Decimal.Parse handles without loss.
        For lp = 2 To 6
            i_ = pvFieldsIntern.VoucherNumberPacked(6 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.VoucherNumber = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.VoucherNumberPacked(5) And &HF
        If lTm = &HD Then
            pvFields.VoucherNumber = Decimal.Negate(pvFields.VoucherNumber)
        End If
        'wparnr
        hsTr = New Text.StringBuilder(3)
        '1. Stelle
        pdTm = (pvFieldsIntern.ArticleNumberPacked(2) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Three bytes give 5 digits: the bytes 01 23 4C read as 01234, which is 1234.
        For lp = 2 To 3
            i_ = pvFieldsIntern.ArticleNumberPacked(3 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.ArticleNumber = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.ArticleNumberPacked(2) And &HF
        If lTm = &HD Then
            pvFields.ArticleNumber = Decimal.Negate(pvFields.ArticleNumber)
        End If
        'wpbenr1
        hsTr = New Text.StringBuilder(2)
        '1. Stelle
        pdTm = (pvFieldsIntern.SecondaryEntryNumberPacked(1) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Same two-byte, 3-digit decoding as EntryNumber.
        For lp = 2 To 2
            i_ = pvFieldsIntern.SecondaryEntryNumberPacked(2 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.SecondaryEntryNumber = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.SecondaryEntryNumberPacked(1) And &HF
        If lTm = &HD Then
            pvFields.SecondaryEntryNumber = Decimal.Negate(pvFields.SecondaryEntryNumber)
        End If
        'wpart1
        If pvTrimStrings Then
            ' Trimming here only happens when TrimStrings is set, as with the first article code.
            pvFields.fldwpart1 = New String(pvFieldsIntern.SecondaryArticleCodeChars).Trim
        Else
            pvFields.fldwpart1 = New String(pvFieldsIntern.SecondaryArticleCodeChars)
        End If
        'wparnr1
        hsTr = New Text.StringBuilder(3)
        '1. Stelle
        pdTm = (pvFieldsIntern.SecondaryArticleNumberPacked(2) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        For lp = 2 To 3
            i_ = pvFieldsIntern.SecondaryArticleNumberPacked(3 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.SecondaryArticleNumber = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.SecondaryArticleNumberPacked(2) And &HF
        If lTm = &HD Then
            pvFields.SecondaryArticleNumber = Decimal.Negate(pvFields.SecondaryArticleNumber)
        End If
        'wpdatum1
        hsTr = New Text.StringBuilder(4)
        '1. Stelle
        pdTm = (pvFieldsIntern.SecondaryEntryDatePacked(3) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Four bytes, 7 digits, decoded like EntryDate.
        For lp = 2 To 4
            i_ = pvFieldsIntern.SecondaryEntryDatePacked(4 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.SecondaryEntryDate = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.SecondaryEntryDatePacked(3) And &HF
        If lTm = &HD Then
            pvFields.SecondaryEntryDate = Decimal.Negate(pvFields.SecondaryEntryDate)
        End If
        'wplinr
        hsTr = New Text.StringBuilder(2)
        '1. Stelle
        pdTm = (pvFieldsIntern.LineNumberPacked(1) And &HF0) / 16
        hsTr.Insert(0, pdTm)
        ' Line number: 2 bytes, 3 digits. The z_ byte in front of it is not part of this array.
        For lp = 2 To 2
            i_ = pvFieldsIntern.LineNumberPacked(2 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.fldwplinr = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.LineNumberPacked(1) And &HF
        If lTm = &HD Then
            pvFields.fldwplinr = Decimal.Negate(pvFields.fldwplinr)
        End If
        'wpmengeinant
        hsTr = New Text.StringBuilder(5)
        '1. Stelle
        pdTm = (pvFieldsIntern.QuantityPacked(4) And &HF0) / 16
        ' The quantity's 9 digits get the current culture's decimal separator after the sixth.
        ' Decimal.Parse uses that same culture, so 000001500 reads as 1.500 whether the separator
        ' is a point or a comma.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 5
            i_ = pvFieldsIntern.QuantityPacked(5 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.fldwpmengeinant = Decimal.Parse(hsTr.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.QuantityPacked(4) And &HF
        If lTm = &HD Then
            pvFields.fldwpmengeinant = Decimal.Negate(pvFields.fldwpmengeinant)
        End If
        'wpnetto
        hsTr = New Text.StringBuilder(6)
        '1. Stelle
        pdTm = (pvFieldsIntern.NetAmountPacked(5) And &HF0) / 16
        ' Eleven digits split 8 + 3: the digits 00000012345 become 00000012.345, which is 12.345.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 6
            i_ = pvFieldsIntern.NetAmountPacked(6 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.NetAmount = Decimal.Parse(hsTr.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.NetAmountPacked(5) And &HF
        If lTm = &HD Then
            pvFields.NetAmount = Decimal.Negate(pvFields.NetAmount)
        End If
        'wpmwpr
        hsTr = New Text.StringBuilder(3)
        '1. Stelle
        pdTm = (pvFieldsIntern.VatRatePacked(2) And &HF0) / 16
        ' Five digits split 3 + 2: 01900 becomes 019.00, which is 19.00.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 3
            i_ = pvFieldsIntern.VatRatePacked(3 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.VatRate = Decimal.Parse(hsTr.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.VatRatePacked(2) And &HF
        If lTm = &HD Then
            pvFields.VatRate = Decimal.Negate(pvFields.VatRate)
        End If
        'wpsteuer
        hsTr = New Text.StringBuilder(6)
        '1. Stelle
        pdTm = (pvFieldsIntern.TaxAmountPacked(5) And &HF0) / 16
        ' Same 8 + 3 split as the net amount.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 6
            i_ = pvFieldsIntern.TaxAmountPacked(6 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.TaxAmount = Decimal.Parse(hsTr.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.TaxAmountPacked(5) And &HF
        If lTm = &HD Then
            pvFields.TaxAmount = Decimal.Negate(pvFields.TaxAmount)
        End If
        'wpuebernommen
        hsTr = New Text.StringBuilder(1)
        '1. Stelle
        pdTm = (pvFieldsIntern.TransferredFlagPacked(0) And &HF0) / 16
        ' For this one-byte field the loop runs from 2 to 1 and never executes, so only the high
        ' nibble becomes the digit: 1C reads as 1 and 1D as -1.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 1
            i_ = pvFieldsIntern.TransferredFlagPacked(1 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.fldwpuebernommen = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.TransferredFlagPacked(0) And &HF
        If lTm = &HD Then
            pvFields.fldwpuebernommen = Decimal.Negate(pvFields.fldwpuebernommen)
        End If
        'wpetikettegedruckt
        hsTr = New Text.StringBuilder(1)
        '1. Stelle
        pdTm = (pvFieldsIntern.LabelPrintedPacked(0) And &HF0) / 16
        ' Same single-nibble decoding as the flag above.
        hsTr.Insert(0, pdTm)
        For lp = 2 To 1
            i_ = pvFieldsIntern.LabelPrintedPacked(1 - lp)
            pdTm = i_ And &HF
            hsTr.Insert(0, pdTm)
            pdTm = (i_ And &HF0) / 16
            hsTr.Insert(0, pdTm)
        Next
        'rechtes Vorzeichen
        pvFields.fldwpetikettegedruckt = Decimal.Parse(hsTr.ToString)
        '100ersystem=13 negativ
        lTm = pvFieldsIntern.LabelPrintedPacked(0) And &HF
        If lTm = &HD Then
            pvFields.fldwpetikettegedruckt = Decimal.Negate(pvFields.fldwpetikettegedruckt)
        End If
        'filler
        If pvTrimStrings Then
            ' Without trimming, all 49 characters come back, including padding.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If
    End Sub

    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals it to pPtr2, which must point to at least
    ''' 107 writable bytes. Each number is formatted with its field's decimal places, the sign is
    ''' taken from a leading minus, and every character that Cmmn_IsDigit rejects is removed before
    ''' the digits are packed from the right. Text fields are padded with spaces to their width.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim lp As Integer, lPPt As Integer, hsTr As String, ei As Integer, i_ As Integer, i As Integer
        Dim hsWert As String, ss As StringBuilder, li As Integer, dWrt As Integer

        'wpbenr
        hsTr = pvFields.EntryNumber.ToString("F0")

        ' Sign nibble: D for negative and C otherwise, so zero is stored with C.
        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        ' Walking from the end keeps the remaining indices valid while characters are removed. For
        ' example, -12 becomes 12 after its sign was recorded above.
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' lPPt always starts at the field length minus two, the byte just before the sign byte.
        ' For this two-byte field it is 0, so the loop body below runs at most once, for byte 0.
        lPPt = 0
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        ' The last digit goes in the high nibble and the sign in the low nibble. For a positive 12
        ' this is 2 * 16 + 12 = 44, the byte 2C.
        pvFieldsIntern.EntryNumberPacked(2 - 1) = li + (i_ * 16)
        ' i starts at the second-to-last digit, because the last one already sits in the sign
        ' byte.
        i = hsTr.Length - 2
        ' Fills bytes right to left, two digits per byte, with the later digit in the low nibble.
        ' The loop stops once byte 0 is filled or fewer than two digits are left.
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.EntryNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        ' A leftover single digit, when i ends at 0, lands in the low nibble with a zero high
        ' nibble. For 12, byte 0 becomes 01, giving 01 2C, which DBtoStruct turns back into 12.
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.EntryNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        ' Bytes not reached are zeroed, because pvFieldsIntern keeps the previous record's bytes
        ' between calls. Digits beyond capacity are dropped from the left: 1234 in this 3-digit
        ' field is stored as 234.
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.EntryNumberPacked(lPPt) = 0
        Next


        'wpdatum
        hsTr = pvFields.EntryDate.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Date: 4 bytes, so lPPt starts at 2 and the field holds 7 digits.
        lPPt = 2
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.EntryDatePacked(4 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.EntryDatePacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.EntryDatePacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.EntryDatePacked(lPPt) = 0
        Next


        'wpart
        pvFieldsIntern.ArticleCodeChars = pvFields.fldwpart.PadRight(1).ToCharArray()

        'wpbelegnr
        hsTr = pvFields.VoucherNumber.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Voucher number: 6 bytes, so lPPt starts at 4 and the field holds 11 digits.
        lPPt = 4
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.VoucherNumberPacked(6 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.VoucherNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.VoucherNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.VoucherNumberPacked(lPPt) = 0
        Next


        'wparnr
        hsTr = pvFields.ArticleNumber.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Article number: 3 bytes, so lPPt starts at 1. For 1234 the result is 01 23 4C.
        lPPt = 1
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.ArticleNumberPacked(3 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.ArticleNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.ArticleNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.ArticleNumberPacked(lPPt) = 0
        Next


        'wpbenr1
        hsTr = pvFields.SecondaryEntryNumber.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Same 2-byte packing as EntryNumber, so lPPt starts at 0.
        lPPt = 0
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.SecondaryEntryNumberPacked(2 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.SecondaryEntryNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.SecondaryEntryNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.SecondaryEntryNumberPacked(lPPt) = 0
        Next


        'wpart1
        pvFieldsIntern.SecondaryArticleCodeChars = pvFields.fldwpart1.PadRight(1).ToCharArray()

        'wparnr1
        hsTr = pvFields.SecondaryArticleNumber.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Same 3-byte packing as the first article number.
        lPPt = 1
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.SecondaryArticleNumberPacked(3 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.SecondaryArticleNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.SecondaryArticleNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.SecondaryArticleNumberPacked(lPPt) = 0
        Next


        'wpdatum1
        hsTr = pvFields.SecondaryEntryDate.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Same 4-byte packing as the first date.
        lPPt = 2
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.SecondaryEntryDatePacked(4 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.SecondaryEntryDatePacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.SecondaryEntryDatePacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.SecondaryEntryDatePacked(lPPt) = 0
        Next


        'wplinr
        pvFieldsIntern.z_026_wplinr_nullable = 0

        ' From this field on, each packed value is preceded by a z_ byte that is cleared to 0 on
        ' every save.
        hsTr = pvFields.fldwplinr.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        lPPt = 0
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.LineNumberPacked(2 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.LineNumberPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.LineNumberPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.LineNumberPacked(lPPt) = 0
        Next


        'wpmengeinant
        pvFieldsIntern.z_029_wpmengeinant_nullable = 0

        ' F3 turns three decimals into packed digits, rounding any further ones. For example, 1.5
        ' becomes 1.500, then 1500, which with lPPt at 3 packs as 00 00 01 50 0C.
        hsTr = pvFields.fldwpmengeinant.ToString("F3")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        lPPt = 3
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.QuantityPacked(5 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.QuantityPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.QuantityPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.QuantityPacked(lPPt) = 0
        Next


        'wpnetto
        pvFieldsIntern.z_035_wpnetto_nullable = 0

        ' F3 here too: 12.345 packs its 5 digits into the right end of the 11-digit field, and
        ' leading bytes are zeroed.
        hsTr = pvFields.NetAmount.ToString("F3")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        lPPt = 4
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.NetAmountPacked(6 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.NetAmountPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.NetAmountPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.NetAmountPacked(lPPt) = 0
        Next


        'wpmwpr
        pvFieldsIntern.z_042_wpmwpr_nullable = 0

        ' F2 for two decimals: 19 becomes 19.00, then 1900, packed as 01 90 0C.
        hsTr = pvFields.VatRate.ToString("F2")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        lPPt = 1
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.VatRatePacked(3 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.VatRatePacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.VatRatePacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.VatRatePacked(lPPt) = 0
        Next


        'wpsteuer
        pvFieldsIntern.z_046_wpsteuer_nullable = 0

        ' Same F3 packing as the net amount.
        hsTr = pvFields.TaxAmount.ToString("F3")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        lPPt = 4
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.TaxAmountPacked(6 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.TaxAmountPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.TaxAmountPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.TaxAmountPacked(lPPt) = 0
        Next


        'wpuebernommen
        pvFieldsIntern.z_053_wpuebernommen_nullable = 0

        hsTr = pvFields.fldwpuebernommen.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' lPPt is -1 for a one-byte field, so the loop, the leftover branch and the zero fill are
        ' all skipped. Only the last digit and the sign are written: 1 becomes 1C, and 10 is
        ' stored as 0C.
        lPPt = -1
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.TransferredFlagPacked(1 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.TransferredFlagPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.TransferredFlagPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.TransferredFlagPacked(lPPt) = 0
        Next


        'wpetikettegedruckt
        pvFieldsIntern.z_055_wpetikettegedruckt_nullable = 0

        hsTr = pvFields.fldwpetikettegedruckt.ToString("F0")

        If hsTr(0) = "-" Then
            li = &HD
        Else
            li = &HC
        End If
        For lp = hsTr.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(hsTr.Chars(lp)) Then
                hsTr = hsTr.Remove(lp, 1)
            End If
        Next
        ' Same one-byte packing as the flag above.
        lPPt = -1
        'RECHTES Vorzeichen 
        i_ = Cmmn_ChrToInt(hsTr.Chars(hsTr.Length - 1))

        pvFieldsIntern.LabelPrintedPacked(1 - 1) = li + (i_ * 16)
        i = hsTr.Length - 2
        Do While (i > 0) And (lPPt >= 0)
            ei = Cmmn_ChrToInt(hsTr.Chars(i))
            dWrt = ei
            i_ = Cmmn_ChrToInt(hsTr.Chars(i - 1))
            dWrt = dWrt + (i_ * 16)
            pvFieldsIntern.LabelPrintedPacked(lPPt) = dWrt

            lPPt -= 1
            i -= 2
        Loop
        If i >= 0 And lPPt >= 0 Then
            dWrt = Cmmn_ChrToInt(hsTr.Chars(i))
            pvFieldsIntern.LabelPrintedPacked(lPPt) = dWrt
            lPPt -= 1
        End If
        For lPPt = lPPt To 0 Step -1
            pvFieldsIntern.LabelPrintedPacked(lPPt) = 0
        Next


        'filler
        pvFieldsIntern.z_057_filler_nullable = 0
        ' Text shorter than 49 characters is padded with spaces to the full width.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(49).ToCharArray()


        '107 Bytes
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Working copy shared by DBtoStruct and StructtoDB. It keeps its bytes between calls, which is
    ''' why StructtoDB zero-fills unused packed bytes.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Holds the inserted count from the last btrInsertExtended call.
    ''' </summary>
    ReadOnly Property ExtendedStatInfo As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled by a successful btrGetStat; a failed call leaves it as it was.
    ''' </summary>
    ReadOnly Property StatInformation As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    Private pvStatInfo As Globals.StatInfo
    ''' <summary>
    ''' Records for btrInsertExtended, which sizes its buffer from this array's length, so it must
    ''' be set before that call.
    ''' </summary>
    Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    Private pvFieldsExtr() As FieldsClass


    ''' <summary>
    ''' Every constructor calls initi so that the packed arrays exist before the first StructtoDB.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only sets the read-side trimming; the path stays at its default.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the default file name and swaps in the given directory, so New("d:\data") opens that
    ''' file name under d:\data.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Replaces the whole path, directory and file name, unlike the DataPath constructors.
    ''' </summary>
    Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Read by both btrOpen overloads when they build the owner buffer.
    ''' </summary>
    Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before btrSetDirectory.
    ''' </summary>
    Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Open (operation 0): the file name goes in the key buffer, the owner name in the data buffer,
    ''' and the mode as the key number. The owner buffer length is taken from the string, so each
    ''' owner character must encode to one byte in Encoding.Default.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' A space is appended to the path before encoding. After the copy, offset lPBl - 2, where
        ' that space landed, is given 0 through Cmmn_WriteByte, so the path ends in a terminator.
        ' For a 5-byte path, lPBl is 7, the copy fills offsets 0 to 5, and offset 5 becomes 0.
        Dim lPth As String = pvDataPath & Cmmn_GetChar(32)
        Dim lPthBt() As Byte = System.Text.Encoding.Default.GetBytes(lPth)
        Dim lPBl As Short = CType(lPthBt.Length + 1, Int16)
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(lPBl)
        Dim lOwnBt() As Byte = System.Text.Encoding.Default.GetBytes(pvOwnerName)
        Dim lOBl As Short, lOPt As IntPtr
        ' An owner made only of spaces counts as none: no buffer is allocated, length 0 is sent,
        ' and nothing is freed afterwards.
        If (pvOwnerName.Trim.Length = 0) Then
            lOBl = 0
            lOPt = IntPtr.Zero
        Else
            lOBl = CType(pvOwnerName.Length + 1, Int16)
            lOPt = Marshal.AllocHGlobal(lOBl)
            Marshal.Copy(lOwnBt, 0, lOPt, lOBl - 1)
            Cmmn_WriteByte(lOPt, lOBl - 1, 0)
        End If
        Marshal.Copy(lPthBt, 0, lPtr, lPBl - 1)
        Cmmn_WriteByte(lPtr, lPBl - 2, 0)
        ' Operation 0 goes out with this instance's position block, which from now on stands for
        ' the opened file.
        btrOpen = BTRCALLID(0, pvPB, lOPt, lOBl, lPtr, 255, CType(Mode, Short), ClientId)
        If (lOBl > 0) Then Marshal.FreeHGlobal(lOPt)
        Marshal.FreeHGlobal(lPtr)
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but sent through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim lPth As String = pvDataPath & Cmmn_GetChar(32)
        Dim lPthBt() As Byte = System.Text.Encoding.Default.GetBytes(lPth)
        Dim lPBl As Short = CType(lPthBt.Length + 1, Int16)
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(lPBl)
        Dim lOwnBt() As Byte = System.Text.Encoding.Default.GetBytes(pvOwnerName)
        Dim lOBl As Short, lOPt As IntPtr
        If (pvOwnerName.Trim.Length = 0) Then
            lOBl = 0
            lOPt = IntPtr.Zero
        Else
            lOBl = CType(pvOwnerName.Length + 1, Int16)
            lOPt = Marshal.AllocHGlobal(lOBl)
            Marshal.Copy(lOwnBt, 0, lOPt, lOBl - 1)
            Cmmn_WriteByte(lOPt, lOBl - 1, 0)
        End If
        Marshal.Copy(lPthBt, 0, lPtr, lPBl - 1)
        Cmmn_WriteByte(lPtr, lPBl - 2, 0)
        btrOpen = BTRCALL(0, pvPB, lOPt, lOBl, lPtr, 255, CType(Mode, Short))
        If (lOBl > 0) Then Marshal.FreeHGlobal(lOPt)
        Marshal.FreeHGlobal(lPtr)
    End Function
    ''' <summary>
    ''' Operation 1 uses only the position block; it sends no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function
    ''' <summary>
    ''' Operation 2. StructtoDB fills a 107-byte data buffer from the current field values. On
    ''' status 0 with a key number of 0 or more, the key buffer the engine returned goes to KBtoVar.
    ''' The Finally block frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lkAdr)
            btrInsert = BTRCALLID(2, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
            ' NoCurrencyChange is -1 and skips this block.
            If (Key_nr >= 0) Then
                If (btrInsert = 0) Then
                    KBtoVar(lPtr, Key_nr)
                End If
            End If

        Finally
            Marshal.FreeHGlobal(lPtr)
            Marshal.FreeHGlobal(lkAdr)
        End Try
    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lkAdr)
            btrInsert = BTRCALL(2, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
            If (Key_nr >= 0) Then
                If (btrInsert = 0) Then
                    KBtoVar(lPtr, Key_nr)
                End If
            End If

        Finally
            Marshal.FreeHGlobal(lPtr)
            Marshal.FreeHGlobal(lkAdr)
        End Try
    End Function
    ''' <summary>
    ''' Operation 3, with the same flow as btrInsert. It acts on the record the position block
    ''' currently points at, so a get or step has to come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lkAdr)
            btrUpdate = BTRCALLID(3, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0) Then
                If (btrUpdate = 0) Then
                    KBtoVar(lPtr, Key_nr)
                End If
            End If

        Finally
            Marshal.FreeHGlobal(lPtr)
            Marshal.FreeHGlobal(lkAdr)
        End Try
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(lkAdr)
            btrUpdate = BTRCALL(3, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
            If (Key_nr >= 0) Then
                If (btrUpdate = 0) Then
                    KBtoVar(lPtr, Key_nr)
                End If
            End If

        Finally
            Marshal.FreeHGlobal(lPtr)
            Marshal.FreeHGlobal(lkAdr)
        End Try
    End Function
    ''' <summary>
    ''' Operation 4 removes the record the position block currently points at; nothing is packed or
    ''' unpacked.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, 0)
    End Function
    ''' <summary>
    ''' Shortcuts like this one pass NoRecordLock, so the plain operation code is sent.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 5 plus the lock bias. VartoKB fills the key buffer before the call. On status 0,
    ''' the record is unpacked and the key buffer goes to KBtoVar; on any other status pvFields
    ''' keeps its previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetEqual = BTRCALLID(CType(Lock_Bias, Short) + 5, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetEqual = BTRCALL(CType(Lock_Bias, Short) + 5, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Operation 6 plus the bias. The key buffer is rebuilt by VartoKB on every call of this
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetNext = BTRCALLID(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetNext = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetNext = BTRCALL(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetNext = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets a loop reuse one key buffer. On the first call, with KeyBuffer zero, it is allocated
    ''' with pbKBL bytes, filled by VartoKB and handed back. Later calls send the engine's buffer
    ''' unchanged. This method never frees it, so the caller owns it and must release it with
    ''' Marshal.FreeHGlobal. KBtoVar is not called here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALLID(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If
        Else
            btrGetNext = BTRCALLID(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If

        End If

        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Same buffer-reuse flow as above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALL(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If
        Else
            btrGetNext = BTRCALL(CType(Lock_Bias, Short) + 6, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If

        End If

        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 plus the bias, with the same key-buffer handling as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetPrevious = BTRCALLID(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetPrevious = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetPrevious = BTRCALL(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetPrevious = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer as the btrGetNext counterpart, but with operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALLID(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If
        Else
            btrGetPrevious = BTRCALLID(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If

        End If

        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALL(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If
        Else
            btrGetPrevious = BTRCALL(CType(Lock_Bias, Short) + 7, pvPB, lkAdr, lLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(lkAdr, lLen)
            End If

        End If

        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The greater-than search runs with operation 8 plus the bias.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' VartoKB supplies the search key. On success, the found record and key replace the current
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetGreater = BTRCALLID(CType(Lock_Bias, Short) + 8, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetGreater = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetGreater = BTRCALL(CType(Lock_Bias, Short) + 8, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetGreater = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALLID(CType(Lock_Bias, Short) + 9, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetGreaterThanOrEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALL(CType(Lock_Bias, Short) + 9, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetGreaterThanOrEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetLessThan = BTRCALLID(CType(Lock_Bias, Short) + 10, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetLessThan = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetLessThan = BTRCALL(CType(Lock_Bias, Short) + 10, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetLessThan = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetLessThanOrEqual = BTRCALLID(CType(Lock_Bias, Short) + 11, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetLessThanOrEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrGetLessThanOrEqual = BTRCALL(CType(Lock_Bias, Short) + 11, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetLessThanOrEqual = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the bias. No VartoKB is needed: the key buffer starts unfilled and is read
    ''' back only after success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALLID(CType(Lock_Bias, Short) + 12, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetFirst = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALL(CType(Lock_Bias, Short) + 12, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetFirst = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the bias, without VartoKB, like btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALLID(CType(Lock_Bias, Short) + 13, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetLast = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetLast = BTRCALL(CType(Lock_Bias, Short) + 13, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetLast = 0) Then
            DBtoStruct(lkAdr, lLen)
            KBtoVar(lPtr, Key_nr)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Operation 15 with key number -1 and a 32767-byte data buffer. On status 0, fixed offsets are
    ''' read: 0 record length (2 bytes), 2 page size (2), 4 index count (1), 5 file version (1) and
    ''' 6 record count (4).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = Short.MaxValue
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetStat = BTRCALL(15, pvPB, lkAdr, lLen, lPtr, pbKBL, -1)

        ' Each read checks the status again. A failed call leaves every pvStatInfo member
        ' unchanged.
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lkAdr, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lkAdr, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lkAdr, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lkAdr, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lkAdr, 6)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Set Directory (operation 17) needs no position block. The terminator goes right after the
    ''' last byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' An empty pvDirectory allocates one byte and sends only the terminator.
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, lPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(lPtr)
    End Function
    Public Overridable Function btrSetDirectory() As Short
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, lPtr, 0, 0)
        Marshal.FreeHGlobal(lPtr)
    End Function
    ''' <summary>
    ''' Operation 18 passes the drive number as the key number. On status 0, the key buffer is read
    ''' as ANSI text up to the first zero and stored in pvDirectory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, lPtr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lPtr)
        End If

        Marshal.FreeHGlobal(lPtr)
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim lPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, lPtr, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(lPtr)
        End If

        Marshal.FreeHGlobal(lPtr)
    End Function
    ''' <summary>
    ''' Operation 22. Position must already point to at least 4 caller-owned bytes, which receive
    ''' the position; the pointer itself is not replaced.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 23 plus the bias. The 4-byte position is copied from Position into the start of
    ''' the data buffer. On success the engine's record replaces those bytes and is unpacked; the
    ''' key buffer is freed without being read.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        ' Position must point to at least 4 readable bytes, for example a buffer filled by
        ' btrGetPosition.
        Cmmn_WriteInt32(lkAdr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALLID(CType(Lock_Bias, Short) + 23, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrGetDirectRecord = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lkAdr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALL(CType(Lock_Bias, Short) + 23, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrGetDirectRecord = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the bias steps through physical order, so no key buffer is sent:
    ''' IntPtr.Zero, length 0, key 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepNext = BTRCALLID(CType(Lock_Bias, Short) + 24, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0, ClientId)

        If (btrStepNext = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepNext = BTRCALL(CType(Lock_Bias, Short) + 24, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0)

        If (btrStepNext = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Operation 27, with the key number taken from UnlockKey. A non-zero Position sends a 4-byte
    ''' data length and a zero one sends length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim lLen As Short
        If ((Position = IntPtr.Zero) Or (Position.Equals(IntPtr.Zero))) Then
            lLen = 0
        Else
            lLen = 4
        End If
        btrUnlock = BTRCALLID(27, pvPB, Position, lLen, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim lLen As Short
        If ((Position = IntPtr.Zero) Or (Position.Equals(IntPtr.Zero))) Then
            lLen = 0
        Else
            lLen = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, lLen, IntPtr.Zero, 0, UnlockKey)
    End Function
    ''' <summary>
    ''' Operation 30 uses only the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the bias, without a key buffer, like btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepFirst = BTRCALLID(CType(Lock_Bias, Short) + 33, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0, ClientId)

        If (btrStepFirst = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepFirst = BTRCALL(CType(Lock_Bias, Short) + 33, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0)

        If (btrStepFirst = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the bias.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepLast = BTRCALLID(CType(Lock_Bias, Short) + 34, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0, ClientId)

        If (btrStepLast = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepLast = BTRCALL(CType(Lock_Bias, Short) + 34, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0)

        If (btrStepLast = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the bias.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepPrevious = BTRCALLID(CType(Lock_Bias, Short) + 35, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0, ClientId)

        If (btrStepPrevious = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107

        lkAdr = Marshal.AllocHGlobal(lLen)

        btrStepPrevious = BTRCALL(CType(Lock_Bias, Short) + 35, pvPB, lkAdr, lLen, IntPtr.Zero, 0, 0)

        If (btrStepPrevious = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Operation 40. Each record takes 109 bytes (107 plus 2), and 2 more bytes lead the buffer, so
    ''' 3 records need 329. Fields_ext must be set. From 301 records on, 109 * n + 2 no longer fits
    ''' in a Short. VartoDB_ext fills the buffer.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 109 * pvFieldsExtr.Length + 2

        lkAdr = Marshal.AllocHGlobal(lLen)

        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lkAdr)
        btrInsertExtended = BTRCALLID(40, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0) Then
            If (btrInsertExtended = 0) Then
                KBtoVar(lPtr, Key_nr)
            End If
        End If

        ' This read happens whatever the status: the first 2 bytes of the returned buffer become
        ' AmountInserted.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lkAdr, 0)

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 109 * pvFieldsExtr.Length + 2

        lkAdr = Marshal.AllocHGlobal(lLen)

        Dim lPtr As IntPtr

        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(lkAdr)
        btrInsertExtended = BTRCALL(40, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (Key_nr >= 0) Then
            If (btrInsertExtended = 0) Then
                KBtoVar(lPtr, Key_nr)
            End If
        End If

        pvStatExt.AmountInserted = Cmmn_ReadInt16(lkAdr, 0)

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the bias. No key value is sent; the percentage goes as a 2-byte value at
    ''' offset 0 of the data buffer.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)

        ' The engine's record overwrites this value, and it is unpacked only on status 0.
        Cmmn_WriteInt16(lkAdr, 0, Percentage)

        btrGetByPercentage = BTRCALLID(CType(Lock_Bias, Short) + 44, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)

        If (btrGetByPercentage = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 107
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lkAdr, 0, Percentage)

        btrGetByPercentage = BTRCALL(CType(Lock_Bias, Short) + 44, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)

        If (btrGetByPercentage = 0) Then
            DBtoStruct(lkAdr, lLen)
        End If
        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    ''' <summary>
    ''' Operation 45. VartoKB supplies the key. On status 0, the first 2 bytes of the 4-byte data
    ''' buffer become Percentage; otherwise Percentage keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 4
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrFindPercentage = BTRCALLID(45, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr, ClientId)
        If (btrFindPercentage = 0) Then
            Percentage = Cmmn_ReadInt16(lkAdr, 0)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim lkAdr As IntPtr, lkBLen As Short, lLen As Short = 4
        lkAdr = Marshal.AllocHGlobal(lLen)
        Dim lPtr As IntPtr
        lPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(lPtr, Key_nr)
        btrFindPercentage = BTRCALL(45, pvPB, lkAdr, lLen, lPtr, pbKBL, Key_nr)
        If (btrFindPercentage = 0) Then
            Percentage = Cmmn_ReadInt16(lkAdr, 0)
        End If

        Marshal.FreeHGlobal(lPtr)
        Marshal.FreeHGlobal(lkAdr)
    End Function
End Class
