' Wraps one Btrieve file of fixed 100-byte records behind typed properties. Each public call
' allocates unmanaged buffers, fills them from the current record or key, and calls BTRCALL, or
' BTRCALLID when the caller supplies a client id, passing the shared pvPB array. It then copies a
' successful result back and frees the buffers. Records move between FieldsClass, the managed
' values with change notification, and FieldsClass_priv, the byte-exact layout: StructtoDB
' converts on writes and DBtoStruct on reads, and numeric columns are packed decimal with the sign
' in the last low nibble. Key-searching reads prepare the key buffer through VartoKB before the
' call and pass it to KBtoVar after it, while step, direct-position and percentage reads refresh
' only the record. Every public function returns the engine status, and record or key copies
' happen only when that status is 0.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports LyBtrCom
Imports LyBtrCom.Func
Imports LyBtrCom.Translate

Partial Public Class BtrieveTable15
    ''' <summary>
    ''' 128-byte array passed as the second argument to every file-level engine call, from btrOpen
    ''' through btrClose. This class never reads or writes its bytes itself; it only hands the same
    ''' array to each call. That makes one instance equal one open file, and the calls belong after
    ''' a successful btrOpen on this instance. The directory calls pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size of every key buffer allocated here and the length reported for it to the engine.
    ''' btrOpen also reports 255 as the length of its path buffer, and btrGetDirectory uses it as
    ''' the size of the buffer the directory is read into.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle

    Private pvaBt(51) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Full path that btrOpen sends. The constructors that take a folder keep only the file name of
    ''' this default and place it in that folder, while the DataPath property replaces it whole.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kakasql.mkd"
    ''' <summary>
    ''' Input to btrSetDirectory and output of a successful btrGetDirectory; nothing else reads it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent only by btrOpen, where an empty or all-blank value means no owner buffer is passed at
    ''' all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Read only inside DBtoStruct, so changing it affects the next read, not the values already in
    ''' Fields. Writes pad to full width either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' The current record in managed form. Every successful read overwrites it through DBtoStruct,
    ''' and every insert or update sends all of it through StructtoDB.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Batch for btrInsertExtended. Its Length sizes that call's buffer, so it has to be assigned
    ''' through Fields_ext before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' A Structure value, so its arrays are Nothing until initi sizes them or a read replaces the
    ''' whole value.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Written only by btrInsertExtended.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Written only by a successful btrGetStat; a failed call leaves the previous values in place.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Sequential layout with Pack 1 and Size 100 places the fields back to back with no gaps,
    ''' matching the 100-byte length every data buffer in this class uses. The default ANSI
    ''' character set marshals each Char as one byte, which is what makes the widths add up:
    ''' 4+1+30+1+2+1+1+1+1+1+2+1+1+1+52 = 100.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=100)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' SizeConst fixes the slot width, and the marshaller rejects an embedded array of any
        ''' other length. StructtoDB pads each string to exactly this width for that reason.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ShortNameChars() As Char
        ''' <summary>
        ''' The layout puts ShortNameChars at 0-3, DescriptionChars at 5-34, Line2Packed at 36-37,
        ''' StockCardPacked at 39, PurchaseCardPacked at 41, TigrPacked at 43-44, BlockedPacked at
        ''' 46 and FillerChars at 48-99. Each z_ byte sits at the offset its name gives, directly
        ''' before the next column. StructtoDB always writes these bytes as 0, and DBtoStruct never
        ''' reads them.
        ''' </summary>
        Friend z_004_kabez_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend DescriptionChars() As Char
        Friend z_035_kazeile2_nullable As Byte
        ''' <summary>
        ''' Two bytes of packed decimal: three digit nibbles followed by a sign nibble, so whole
        ''' numbers from -999 to 999 fit.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend Line2Packed() As Byte
        Friend z_038_kalagerkarte_nullable As Byte
        ''' <summary>
        ''' One byte holding a digit in the high nibble and the sign in the low nibble, so only -9
        ''' to 9 survive a write.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend StockCardPacked() As Byte
        Friend z_040_kaekarte_nullable As Byte
        ''' <summary>
        ''' Same one-byte digit-and-sign layout as StockCardPacked, limited to -9 to 9.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend PurchaseCardPacked() As Byte
        Friend z_042_katigr_nullable As Byte
        ''' <summary>
        ''' Same two-byte, three-digit layout as Line2Packed.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend TigrPacked() As Byte
        Friend z_045_kagesperrt_nullable As Byte
        ''' <summary>
        ''' One digit plus sign, like the other single-byte columns.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BlockedPacked() As Byte
        Friend z_047_filler_nullable As Byte
        ''' <summary>
        ''' Plain text again, written space-padded to 52 characters.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=52)> _
        Friend FillerChars() As Char
        ''' <summary>
        ''' Sizes the packed arrays to their SizeConst widths, so that StructtoDB can index them and
        ''' the marshaller accepts them. The char arrays are left alone because StructtoDB always
        ''' replaces them with padded copies. Every constructor calls this, since a fresh Structure
        ''' value holds Nothing arrays.
        ''' </summary>
        Friend Sub initi()
            ReDim Line2Packed(1)
            ReDim StockCardPacked(0)
            ReDim PurchaseCardPacked(0)
            ReDim TigrPacked(1)
            ReDim BlockedPacked(0)
        End Sub
    End Structure

#Region "Deklarierung Fields"
    ''' <summary>
    ''' Values go straight through as the key-number argument of the engine calls.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        ''' <summary>
        ''' Negative, so btrInsert, btrUpdate and btrInsertExtended skip KBtoVar. The engine still
        ''' receives -1 as the key number.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
#End Region

    ''' <summary>
    ''' Managed record. Each setter raises PropertyChanged, named after its own property, only when
    ''' the incoming value differs from the stored one.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

#Region "Deklarierung Fields"

        'ShortName: 4 Zeichen 
        Private fldkakurz_priv As String = String.Empty

        'Description: 30 Zeichen 
        Private fldkabez_priv As String = String.Empty

        ''' <summary>
        ''' A Decimal, but only whole numbers from -999 to 999 come back unchanged after a write and
        ''' a read, because the column is two packed bytes.
        ''' </summary>
        Private fldkazeile2_priv As Decimal = Convert.ToDecimal(0)

        ''' <summary>
        ''' Only -9 to 9 fit the one-byte column behind this value; larger values keep just their
        ''' last digit.
        ''' </summary>
        Private fldkalagerkarte_priv As Decimal = Convert.ToDecimal(0)

        ''' <summary>
        ''' Same one-digit limit as fldkalagerkarte_priv.
        ''' </summary>
        Private fldkaekarte_priv As Decimal = Convert.ToDecimal(0)

        ''' <summary>
        ''' Backed by the two-byte column, so the limit is -999 to 999.
        ''' </summary>
        Private fldkatigr_priv As Decimal = Convert.ToDecimal(0)

        ''' <summary>
        ''' Backed by a one-byte column, so only -9 to 9 round-trip.
        ''' </summary>
        Private fldkagesperrt_priv As Decimal = Convert.ToDecimal(0)

        'fldfiller: 52 Zeichen 
        Private fldfiller_priv As String = String.Empty
#End Region

#Region "Implementierung Klasse Fields"
        Public Property ShortName() As String
            Get
                Return Me.fldkakurz_priv
            End Get
            Set(value As String)
                ' VB string equality treats Nothing and an empty string as equal. Assigning
                ' Nothing over an empty value therefore raises no event and keeps the empty
                ' string.
                If Me.fldkakurz_priv = value Then
                    'Kein change
                Else
                    Me.fldkakurz_priv = value
                    ' The event carries the public property name, which is what bindings match on.
                    Me.OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.fldkabez_priv
            End Get
            Set(value As String)
                ' Description is stored without any length check; the 30-character limit is
                ' enforced only when StructtoDB pads it.
                If Me.fldkabez_priv = value Then
                    'Kein change
                Else
                    Me.fldkabez_priv = value
                    Me.OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Public Property fldkazeile2() As Decimal
            Get
                Return Me.fldkazeile2_priv
            End Get
            Set(value As Decimal)
                ' Decimal equality ignores trailing zeros, so 5 and 5.0 count as the same value
                ' and raise no event.
                If Me.fldkazeile2_priv = value Then
                    'Kein change
                Else
                    Me.fldkazeile2_priv = value
                    Me.OnPropertyChanged("fldkazeile2")
                End If
            End Set
        End Property

        Public Property fldkalagerkarte() As Decimal
            Get
                Return Me.fldkalagerkarte_priv
            End Get
            Set(value As Decimal)
                If Me.fldkalagerkarte_priv = value Then
                    'Kein change
                Else
                    Me.fldkalagerkarte_priv = value
                    Me.OnPropertyChanged("fldkalagerkarte")
                End If
            End Set
        End Property

        Public Property PurchaseCardValue() As Decimal
            Get
                Return Me.fldkaekarte_priv
            End Get
            Set(value As Decimal)
                ' Raises PurchaseCardValue, the property name, rather than the backing field name.
                If Me.fldkaekarte_priv = value Then
                    'Kein change
                Else
                    Me.fldkaekarte_priv = value
                    Me.OnPropertyChanged("PurchaseCardValue")
                End If
            End Set
        End Property

        Public Property fldkatigr() As Decimal
            Get
                Return Me.fldkatigr_priv
            End Get
            Set(value As Decimal)
                If Me.fldkatigr_priv = value Then
                    'Kein change
                Else
                    Me.fldkatigr_priv = value
                    Me.OnPropertyChanged("fldkatigr")
                End If
            End Set
        End Property

        Public Property fldkagesperrt() As Decimal
            Get
                Return Me.fldkagesperrt_priv
            End Get
            Set(value As Decimal)
                If Me.fldkagesperrt_priv = value Then
                    'Kein change
                Else
                    Me.fldkagesperrt_priv = value
                    Me.OnPropertyChanged("fldkagesperrt")
                End If
            End Set
        End Property

        Public Property fldfiller() As String
            Get
                Return Me.fldfiller_priv
            End Get
            Set(value As String)
                ' Same rule as the other strings; StructtoDB later pads this value to 52
                ' characters.
                If Me.fldfiller_priv = value Then
                    'Kein change
                Else
                    Me.fldfiller_priv = value
                    Me.OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so the enclosing class can raise it too. RaiseEvent does nothing when
        ''' no handler is attached.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A class, not a structure, so the Keys property returns the very object pvKeys holds, and
    ''' edits through it change this table's keys directly.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeyZeroSegment

        Public Property idx00_key0() As KeyZeroSegment
            Get
                Return Me.idx00_key0_priv
            End Get
            Set(value As KeyZeroSegment)
                Me.idx00_key0_priv = value
            End Set
        End Property

#Region "Deklarierung KeyItems"

        'Kakurz: 4 Zeichen 
        Public Class KeyZeroSegment
            ''' <summary>
            ''' Key 0 has a single segment, a 4-character text value. Nothing in this type pads or
            ''' trims it.
            ''' </summary>
            Private sgm00_kakurz_priv As String = String.Empty

            Public Property Kakurz() As String
                Get
                    Return Me.sgm00_kakurz_priv
                End Get
                Set(value As String)
                    Me.sgm00_kakurz_priv = value
                End Set
            End Property

        End Class
#End Region

    End Class

    ''' <summary>
    ''' btrOpen sends the chosen mode in the key-number slot. Normal is 0 and every other mode is
    ''' negative.
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' btrUnlock sends this value as the key number, and adds a 4-byte position only when one is
    ''' supplied.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Added to the operation number by every read that takes Lock_Bias. For example, btrGetEqual
    ''' with Multiple_Wait_Record_Lock sends 300 + 5 = 305, while NoRecordLock leaves the number
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Keeps the full default path and no trimming.
    ''' </summary>
    Public Sub New()
        Me.pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Swaps only the folder. For a DataPath of d:\data the result is d:\data followed by the
    ''' default file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same folder swap as the single-argument version, plus the trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub

#Region "Deklarierung Funktionen"

    ''' <summary>
    ''' Forwards to pvFields, so PropertyChanged fires on the FieldsClass object, not on this table.
    ''' </summary>
    Public Property ShortName() As String
        Get
            Return Me.pvFields.ShortName
        End Get
        Set(value As String)
            Me.pvFields.ShortName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.pvFields.Description
        End Get
        Set(value As String)
            Me.pvFields.Description = value
        End Set
    End Property

    ''' <summary>
    ''' Reading returns whatever the last successful read decoded. Writing takes effect only at the
    ''' next insert or update.
    ''' </summary>
    Public Property fldkazeile2() As Decimal
        Get
            Return Me.pvFields.fldkazeile2
        End Get
        Set(value As Decimal)
            Me.pvFields.fldkazeile2 = value
        End Set
    End Property

    Public Property fldkalagerkarte() As Decimal
        Get
            Return Me.pvFields.fldkalagerkarte
        End Get
        Set(value As Decimal)
            Me.pvFields.fldkalagerkarte = value
        End Set
    End Property

    Public Property PurchaseCardValue() As Decimal
        Get
            Return Me.pvFields.PurchaseCardValue
        End Get
        Set(value As Decimal)
            Me.pvFields.PurchaseCardValue = value
        End Set
    End Property

    Public Property fldkatigr() As Decimal
        Get
            Return Me.pvFields.fldkatigr
        End Get
        Set(value As Decimal)
            Me.pvFields.fldkatigr = value
        End Set
    End Property

    Public Property fldkagesperrt() As Decimal
        Get
            Return Me.pvFields.fldkagesperrt
        End Get
        Set(value As Decimal)
            Me.pvFields.fldkagesperrt = value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            Return Me.pvFields.fldfiller
        End Get
        Set(value As String)
            Me.pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the whole path, unlike the folder-taking constructors. Only btrOpen reads it, so a
    ''' change applies from the next open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return Me.pvDataPath
        End Get
        Set(value As String)
            Me.pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' A name that is empty or only blanks is sent as no owner at all.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return Me.pvOwnerName
        End Get
        Set(value As String)
            Me.pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before btrSetDirectory; a successful btrGetDirectory overwrites it.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return Me.pvDirectory
        End Get
        Set(value As String)
            Me.pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects later key-based calls to the new instance.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return Me.pvKeys
        End Get
        Set(value As KeysStruct)
            Me.pvKeys = value
        End Set
    End Property

    Public Property TrimStrings() As Boolean
        Get
            Return Me.pvTrimStrings
        End Get
        Set(value As Boolean)
            Me.pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object redirects every forwarding property, DBtoStruct and StructtoDB to the
    ''' new instance. Handlers attached to the old one stop hearing changes, and Nothing makes the
    ''' next read or write throw.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return Me.pvFields
        End Get
        Set(value As FieldsClass)
            Me.pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Must be non-Nothing before btrInsertExtended, which reads its Length.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return Me.pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            Me.pvFieldsExtr = value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return Me.pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return Me.pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Copies the 100 bytes at pPtr1 into pvFieldsIntern, then rebuilds each pvFields value. Text
    ''' columns become strings, and packed columns are read nibble by nibble into a digit string
    ''' that Decimal.Parse converts. Each value goes through a FieldsClass setter, so
    ''' PropertyChanged fires for every value that differs from the previous record. A negative
    ''' value is set twice, first positive and then negated, and so can raise two events.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim pVal1 As Integer
        Dim pVal2 As Integer
        Dim pStBld As System.Text.StringBuilder
        Dim pVal As Integer

        ' PtrToStructure returns a boxed copy, which Option Strict Off lets this assignment unbox
        ' implicitly. The arrays initi created are replaced by ones of marshalled length.
        Me.pvFieldsIntern = Runtime.InteropServices.Marshal.PtrToStructure( _
                            pPtr1, GetType(FieldsClass_priv))

        ' Without trimming, the string keeps all 4 characters, padding spaces included.
        If Me.pvTrimStrings = True Then
            Me.pvFields.ShortName = New String(Me.pvFieldsIntern.ShortNameChars).Trim
        Else
            Me.pvFields.ShortName = New String(Me.pvFieldsIntern.ShortNameChars)
        End If

        If Me.pvTrimStrings = True Then
            ' Trim removes padding from both ends, so leading spaces stored in the file are lost
            ' as well.
            Me.pvFields.Description = New String(Me.pvFieldsIntern.DescriptionChars).Trim
        Else
            Me.pvFields.Description = New String(Me.pvFieldsIntern.DescriptionChars)
        End If

        ' Digits are inserted at position 0, so the string is built from the last digit backwards.
        pStBld = New System.Text.StringBuilder(2)
        ' The mask leaves a multiple of 16, so the / division, a Double under Option Strict Off,
        ' is exact and converts back to the high nibble without rounding. For example, 0x2D masks
        ' to 0x20, and 0x20 / 16 = 2.
        pVal = (Me.pvFieldsIntern.Line2Packed(1) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        ' Runs once, for the byte before the sign byte. Bytes 0x01 0x2D give the digits 0 and 1 in
        ' front of the 2 already placed, producing "012".
        For pVal2 = 2 To 2
            pVal1 = Me.pvFieldsIntern.Line2Packed(2 - pVal2)
            pVal = pVal1 And &HF
            pStBld.Insert(0, pVal)
            pVal = (pVal1 And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        ' Leading zeros vanish in the parse, so "012" becomes 12.
        Me.pvFields.fldkazeile2 = Decimal.Parse(pStBld.ToString)
        pVal = Me.pvFieldsIntern.Line2Packed(1) And &HF
        ' A sign nibble of 13 (0xD) makes the value negative, so 0x01 0x2D reads as -12. Any other
        ' sign nibble, including the 0xC StructtoDB writes, leaves it positive.
        If pVal = 13 Then Me.pvFields.fldkazeile2 = Decimal.Negate(Me.pvFields.fldkazeile2)

        pStBld = New System.Text.StringBuilder(1)
        ' In a one-byte column the high nibble is the only digit.
        pVal = (Me.pvFieldsIntern.StockCardPacked(0) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        ' The range 2 To 1 is empty, so this loop body never runs for a one-byte column.
        For pVal2 = 2 To 1
            pVal1 = Me.pvFieldsIntern.StockCardPacked(1 - pVal2)
            pVal = pVal1 And &HF
            pStBld.Insert(0, pVal)
            pVal = (pVal1 And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        Me.pvFields.fldkalagerkarte = Decimal.Parse(pStBld.ToString)
        pVal = Me.pvFieldsIntern.StockCardPacked(0) And &HF
        ' For example, 0x7D decodes to 7 and then to -7, while 0x7C stays 7.
        If pVal = 13 Then Me.pvFields.fldkalagerkarte = Decimal.Negate(Me.pvFields.fldkalagerkarte)

        pStBld = New System.Text.StringBuilder(1)
        ' The same single-digit decode as the stock-card column.
        pVal = (Me.pvFieldsIntern.PurchaseCardPacked(0) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        For pVal2 = 2 To 1
            pVal1 = Me.pvFieldsIntern.PurchaseCardPacked(1 - pVal2)
            pVal = pVal1 And &HF
            pStBld.Insert(0, pVal)
            pVal = (pVal1 And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        Me.pvFields.PurchaseCardValue = Decimal.Parse(pStBld.ToString)
        pVal = Me.pvFieldsIntern.PurchaseCardPacked(0) And &HF
        ' Same sign rule: only a low nibble of 13 negates.
        If pVal = 13 Then Me.pvFields.PurchaseCardValue = Decimal.Negate(Me.pvFields.PurchaseCardValue)

        pStBld = New System.Text.StringBuilder(2)
        ' Two-byte column, decoded exactly like Line2Packed: the high nibble of byte 1 is the last
        ' digit.
        pVal = (Me.pvFieldsIntern.TigrPacked(1) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        ' The single pass adds both digits of byte 0 in front of it, so 0x34 0x5C yields "345".
        For pVal2 = 2 To 2
            pVal1 = Me.pvFieldsIntern.TigrPacked(2 - pVal2)
            pVal = pVal1 And &HF
            pStBld.Insert(0, pVal)
            pVal = (pVal1 And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        Me.pvFields.fldkatigr = Decimal.Parse(pStBld.ToString)
        pVal = Me.pvFieldsIntern.TigrPacked(1) And &HF
        ' So 0x34 0x5D becomes -345.
        If pVal = 13 Then Me.pvFields.fldkatigr = Decimal.Negate(Me.pvFields.fldkatigr)

        pStBld = New System.Text.StringBuilder(1)
        ' One-byte column: one digit, then the sign test below.
        pVal = (Me.pvFieldsIntern.BlockedPacked(0) And &HF0) / &H10
        pStBld.Insert(0, pVal)
        For pVal2 = 2 To 1
            pVal1 = Me.pvFieldsIntern.BlockedPacked(1 - pVal2)
            pVal = pVal1 And &HF
            pStBld.Insert(0, pVal)
            pVal = (pVal1 And &HF0) / &H10
            pStBld.Insert(0, pVal)
        Next
        Me.pvFields.fldkagesperrt = Decimal.Parse(pStBld.ToString)
        pVal = Me.pvFieldsIntern.BlockedPacked(0) And &HF
        If pVal = 13 Then Me.pvFields.fldkagesperrt = Decimal.Negate(Me.pvFields.fldkagesperrt)

        ' The 52 filler characters follow the same trimming rule as the other text columns.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerChars).Trim
        Else
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Inverse of DBtoStruct. It fills pvFieldsIntern from pvFields and marshals it as 100 bytes to
    ''' pPtr2, which must point at at least that much memory. Strings are padded to their column
    ''' widths. Each decimal becomes a sign nibble plus digits packed from the right, and digits
    ''' that do not fit are dropped from the left.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim pIdx As Integer
        Dim pPos As Integer
        Dim pValStr As String
        Dim pVal1 As Integer
        Dim pVal2 As Integer
        Dim pVal3 As Integer

        ' PadRight only lengthens. ShortName must be at most 4 characters, or the array no longer
        ' matches its SizeConst and the marshalling below throws.
        Me.pvFieldsIntern.ShortNameChars = Me.pvFields.ShortName.PadRight(4).ToCharArray
        Me.pvFieldsIntern.z_004_kabez_nullable = 0
        ' The same rule holds here with a width of 30 characters.
        Me.pvFieldsIntern.DescriptionChars = Me.pvFields.Description.PadRight(30).ToCharArray
        Me.pvFieldsIntern.z_035_kazeile2_nullable = 0
        ' F0 formats with no decimals, so any fraction is rounded away before packing; 12.6
        ' becomes "13".
        pValStr = Me.pvFields.fldkazeile2.ToString("F0")
        ' 0xD for a leading minus and 0xC otherwise. These are the two sign nibbles, and
        ' DBtoStruct tells them apart by testing for 13.
        If pValStr.Chars(0) = "-" Then pVal3 = &HD Else pVal3 = &HC
        ' Walking backwards keeps the remaining indexes valid while characters are removed, which
        ' strips the minus sign already captured in pVal3.
        For pPos = pValStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pValStr.Chars(pPos)) = False Then
                pValStr = pValStr.Remove(pPos, 1)
            End If
        Next pPos
        ' pIdx starts at the byte before the sign byte, the highest index left for digit pairs in
        ' this two-byte array.
        pIdx = 0
        pVal2 = Cmmn_ChrToInt(pValStr.Chars(pValStr.Length - 1))
        ' The sign byte takes the last digit in its high nibble. For -12, 2 * 16 + 13 = 0x2D.
        Me.pvFieldsIntern.Line2Packed(1) = pVal3 + (pVal2 * &H10)
        pPos = pValStr.Length - 2
        ' Each pass packs two digits into pIdx, the earlier digit high, then moves one byte left.
        ' For 345, byte 0 becomes 3 * 16 + 4 = 0x34. The pPos > 0 test stops once fewer than two
        ' digits remain.
        Do While pPos > 0 And pIdx >= 0
            pVal1 = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pVal2 = Cmmn_ChrToInt(pValStr.Chars(pPos - 1))
            Me.pvFieldsIntern.Line2Packed(pIdx) = pVal1 + (pVal2 * &H10)
            pIdx -= 1
            pPos -= 2
        Loop
        ' A single leftover digit goes alone into the low nibble, so for -12 byte 0 becomes 0x01.
        ' When pIdx is already below 0, remaining leading digits are dropped, so 1234 is stored as
        ' 234.
        If pPos >= 0 AndAlso pIdx >= 0 Then
            Me.pvFieldsIntern.Line2Packed(pIdx) = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pIdx -= 1
        End If
        ' Zeroes any byte not yet written. A value of 5 is stored as 0x00 0x5C instead of keeping
        ' a digit from the previous record.
        For pIdx = pIdx To 0 Step -1
            Me.pvFieldsIntern.Line2Packed(pIdx) = 0
        Next
        Me.pvFieldsIntern.z_038_kalagerkarte_nullable = 0
        pValStr = Me.pvFields.fldkalagerkarte.ToString("F0")
        If pValStr.Chars(0) = "-" Then pVal3 = &HD Else pVal3 = &HC
        For pPos = pValStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pValStr.Chars(pPos)) = False Then
                pValStr = pValStr.Remove(pPos, 1)
            End If
        Next pPos
        ' A one-byte column has no byte before the sign byte, so pIdx starts at -1. Only the last
        ' digit is kept: 47 is stored as 0x7C.
        pIdx = -1
        pVal2 = Cmmn_ChrToInt(pValStr.Chars(pValStr.Length - 1))
        Me.pvFieldsIntern.StockCardPacked(0) = pVal3 + (pVal2 * &H10)
        pPos = pValStr.Length - 2
        ' With pIdx at -1 this condition is always False, so no pairs are packed.
        Do While pPos > 0 And pIdx > 0
            pVal1 = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pVal2 = Cmmn_ChrToInt(pValStr.Chars(pPos - 1))
            Me.pvFieldsIntern.StockCardPacked(pIdx) = pVal1 + (pVal2 * &H10)
            pIdx -= 1
            pPos -= 2
        Loop
        ' Also skipped for a one-byte column, because pIdx is negative.
        If pPos >= 0 AndAlso pIdx >= 0 Then
            Me.pvFieldsIntern.StockCardPacked(pIdx) = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pIdx -= 1
        End If
        ' The range -1 To 0 with Step -1 is empty, so nothing is zeroed; the sign byte already
        ' fills the column.
        For pIdx = pIdx To 0 Step -1
            Me.pvFieldsIntern.StockCardPacked(pIdx) = 0
        Next
        Me.pvFieldsIntern.z_040_kaekarte_nullable = 0
        ' Same one-digit encoding as the stock-card column; -3 packs to 3 * 16 + 13 = 0x3D.
        pValStr = Me.pvFields.PurchaseCardValue.ToString("F0")
        If pValStr.Chars(0) = "-" Then pVal3 = &HD Else pVal3 = &HC
        For pPos = pValStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pValStr.Chars(pPos)) = False Then
                pValStr = pValStr.Remove(pPos, 1)
            End If
        Next pPos
        ' One-byte column again, so only the final digit and the sign are written.
        pIdx = -1
        pVal2 = Cmmn_ChrToInt(pValStr.Chars(pValStr.Length - 1))
        Me.pvFieldsIntern.PurchaseCardPacked(0) = pVal3 + (pVal2 * &H10)
        pPos = pValStr.Length - 2
        Do While pPos > 0 And pIdx > 0
            pVal1 = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pVal2 = Cmmn_ChrToInt(pValStr.Chars(pPos - 1))
            Me.pvFieldsIntern.PurchaseCardPacked(pIdx) = pVal1 + (pVal2 * &H10)
            pIdx -= 1
            pPos -= 2
        Loop
        If pPos >= 0 AndAlso pIdx >= 0 Then
            Me.pvFieldsIntern.PurchaseCardPacked(pIdx) = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pIdx -= 1
        End If
        For pIdx = pIdx To 0 Step -1
            Me.pvFieldsIntern.PurchaseCardPacked(pIdx) = 0
        Next
        Me.pvFieldsIntern.z_042_katigr_nullable = 0
        ' Two-byte column, packed exactly like fldkazeile2 with up to three digits.
        pValStr = Me.pvFields.fldkatigr.ToString("F0")
        If pValStr.Chars(0) = "-" Then pVal3 = &HD Else pVal3 = &HC
        For pPos = pValStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pValStr.Chars(pPos)) = False Then
                pValStr = pValStr.Remove(pPos, 1)
            End If
        Next pPos
        ' Byte 0 is left for the leading digits, and byte 1 holds the last digit and the sign.
        pIdx = 0
        pVal2 = Cmmn_ChrToInt(pValStr.Chars(pValStr.Length - 1))
        Me.pvFieldsIntern.TigrPacked(1) = pVal3 + (pVal2 * &H10)
        pPos = pValStr.Length - 2
        Do While pPos > 0 And pIdx >= 0
            pVal1 = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pVal2 = Cmmn_ChrToInt(pValStr.Chars(pPos - 1))
            Me.pvFieldsIntern.TigrPacked(pIdx) = pVal1 + (pVal2 * &H10)
            pIdx -= 1
            pPos -= 2
        Loop
        ' A single remaining digit, as in 45, lands in the low nibble of byte 0: 0x04 0x5C.
        If pPos >= 0 AndAlso pIdx >= 0 Then
            Me.pvFieldsIntern.TigrPacked(pIdx) = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pIdx -= 1
        End If
        For pIdx = pIdx To 0 Step -1
            Me.pvFieldsIntern.TigrPacked(pIdx) = 0
        Next
        Me.pvFieldsIntern.z_045_kagesperrt_nullable = 0
        ' Single-digit column; 12 is stored as 0x2C.
        pValStr = Me.pvFields.fldkagesperrt.ToString("F0")
        If pValStr.Chars(0) = "-" Then pVal3 = &HD Else pVal3 = &HC
        For pPos = pValStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pValStr.Chars(pPos)) = False Then
                pValStr = pValStr.Remove(pPos, 1)
            End If
        Next pPos
        pIdx = -1
        pVal2 = Cmmn_ChrToInt(pValStr.Chars(pValStr.Length - 1))
        Me.pvFieldsIntern.BlockedPacked(0) = pVal3 + (pVal2 * &H10)
        pPos = pValStr.Length - 2
        Do While pPos > 0 And pIdx > 0
            pVal1 = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pVal2 = Cmmn_ChrToInt(pValStr.Chars(pPos - 1))
            Me.pvFieldsIntern.BlockedPacked(pIdx) = pVal1 + (pVal2 * &H10)
            pIdx -= 1
            pPos -= 2
        Loop
        If pPos >= 0 AndAlso pIdx >= 0 Then
            Me.pvFieldsIntern.BlockedPacked(pIdx) = Cmmn_ChrToInt(pValStr.Chars(pPos))
            pIdx -= 1
        End If
        For pIdx = pIdx To 0 Step -1
            Me.pvFieldsIntern.BlockedPacked(pIdx) = 0
        Next
        Me.pvFieldsIntern.z_047_filler_nullable = 0
        ' Padding to 52 matches FillerChars' SizeConst; a longer value would not fit.
        Me.pvFieldsIntern.FillerChars = Me.pvFields.fldfiller.PadRight(52).ToCharArray

        ' Writes all 100 bytes of the layout into the caller's buffer.
        System.Runtime.InteropServices.Marshal.StructureToPtr( _
            Me.pvFieldsIntern, pPtr2, True)
    End Sub

#End Region

#Region "Implementierung Funktionen"

    ''' <summary>
    ''' Builds an ANSI path and an optional owner name in unmanaged memory, opens the file under the
    ''' caller's client id, frees both buffers and returns the status. The open mode goes in the
    ''' key-number slot, and the path buffer is reported as 255 bytes long.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, _
            ByVal ClientId As Byte()) As Short

        Dim pFLR As String
        Dim pOwPtr As IntPtr
        Dim pOwLen As Short
        Dim pFLRPtr As IntPtr
        Dim pFLRLen As Short
        Dim pOpnRet As Short

        ' A character is appended to the path, and the zero written further down lands on the last
        ' byte of this encoded string.
        pFLR = Me.pvDataPath & Cmmn_GetChar(32)
        ' One byte more than the encoded string. A 10-byte path with a one-byte appended character
        ' gives 11 bytes of string and a 12-byte buffer.
        pFLRLen = System.Text.Encoding.Default.GetByteCount(pFLR) + 1
        pFLRPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pFLRLen)

        ' An owner of only blanks counts as none: zero length and IntPtr.Zero.
        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwLen = 0
            pOwPtr = IntPtr.Zero
        Else
            ' Length plus one leaves a byte after the copied name for the zero written below.
            pOwLen = Me.pvOwnerName.Length + 1
            pOwPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pOwLen)
            Runtime.InteropServices.Marshal.Copy( _
                System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), _
                0, pOwPtr, pOwLen - 1)
            Cmmn_WriteByte(pOwPtr, pOwLen - 1, 0)
        End If

        Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pFLR), _
            0, pFLRPtr, pFLRLen - 1)
        ' Index pFLRLen - 2 is the last copied byte, index 10 in the example above, so the path
        ' reaches the engine zero-terminated.
        Cmmn_WriteByte(pFLRPtr, pFLRLen - 2, 0)

        pOpnRet = BTRCALLID(0, pvPB, _
                            pOwPtr, pOwLen, pFLRPtr, 255, Mode, ClientId)

        ' pOwLen is above 0 exactly when an owner buffer was allocated, so only that buffer is
        ' freed.
        If pOwLen > 0 Then _
            Runtime.InteropServices.Marshal.FreeHGlobal(pOwPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pFLRPtr)

        Return pOpnRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pFLR As String
        Dim pOwPtr As IntPtr
        Dim pOwLen As Short
        Dim pFLRPtr As IntPtr
        Dim pFLRLen As Short
        Dim pOpnRet As Short

        pFLR = Me.pvDataPath & Cmmn_GetChar(32)
        pFLRLen = System.Text.Encoding.Default.GetByteCount(pFLR) + 1
        pFLRPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pFLRLen)

        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwLen = 0
            pOwPtr = IntPtr.Zero
        Else
            pOwLen = Me.pvOwnerName.Length + 1
            pOwPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pOwLen)
            Runtime.InteropServices.Marshal.Copy( _
                System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), _
                0, pOwPtr, pOwLen - 1)
            Cmmn_WriteByte(pOwPtr, pOwLen - 1, 0)
        End If

        Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pFLR), _
            0, pFLRPtr, pFLRLen - 1)
        Cmmn_WriteByte(pFLRPtr, pFLRLen - 2, 0)

        pOpnRet = BTRCALL(0, pvPB, _
                            pOwPtr, pOwLen, pFLRPtr, 255, Mode)

        If pOwLen > 0 Then _
            Runtime.InteropServices.Marshal.FreeHGlobal(pOwPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pFLRPtr)

        Return pOpnRet
    End Function

    ''' <summary>
    ''' Needs no buffers; pvPB alone identifies the file to close.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        Return BTRCALLID(1, pvPB, _
                            IntPtr.Zero, 0, IntPtr.Zero, _
                            0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        Return BTRCALL(1, pvPB, _
                            IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Encodes pvFields into a 100-byte buffer and inserts it. On success with a non-negative key
    ''' number, it passes the returned key buffer to KBtoVar. The key buffer is sent uninitialized
    ''' with length 255.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pInsRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        ' Must come before the call, because the engine receives whatever the data buffer holds.
        Me.StructtoDB(pDBPtr)

        pInsRet = BTRCALLID(2, pvPB, _
                            pDBPtr, pDBLen, pKBPtr, pbKBL, Key_nr, _
                            ClientId)

        ' NoCurrencyChange (-1) skips the key read-back; a failed insert never triggers it either.
        If Key_nr >= 0 Then
            If pInsRet = 0 Then
                KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        ' Both buffers are freed whatever the status, after any KBtoVar has read from them.
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pInsRet
    End Function

    ''' <summary>
    ''' Identical flow to the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pInsRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.StructtoDB(pDBPtr)

        pInsRet = BTRCALL(2, pvPB, _
                            pDBPtr, pDBLen, pKBPtr, pbKBL, Key_nr)

        If Key_nr >= 0 Then
            If pInsRet = 0 Then
                KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pInsRet
    End Function

    ''' <summary>
    ''' Same buffer handling as btrInsert, with the update operation number. All 100 bytes of the
    ''' current pvFields are sent, not just the columns that changed.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, _
            ByVal ClientId() As Byte) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pUpdRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.StructtoDB(pDBPtr)

        pUpdRet = BTRCALLID(3, pvPB, _
                            pDBPtr, pDBLen, pKBPtr, pbKBL, Key_nr, _
                            ClientId)

        ' Key read-back rule as in btrInsert: only for a key number of 0 or more and a zero
        ' status.
        If Key_nr >= 0 Then
            If pUpdRet = 0 Then
                KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pUpdRet
    End Function

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pUpdRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.StructtoDB(pDBPtr)

        pUpdRet = BTRCALL(3, pvPB, _
                            pDBPtr, pDBLen, pKBPtr, pbKBL, Key_nr)

        If Key_nr >= 0 Then
            If pUpdRet = 0 Then
                KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pUpdRet
    End Function

    ''' <summary>
    ''' Sends no data or key buffer; only pvPB and the operation number reach the engine.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        Return BTRCALLID(4, pvPB, _
                IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        Return BTRCALL(4, pvPB, _
                IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Shortcut for a read without a lock.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key search: VartoKB fills the fresh key buffer for Key_nr, and the operation number is
    ''' Lock_Bias + 5. Only a 0 status copies the record into pvFields and passes the key buffer to
    ''' KBtoVar. On any other status, pvFields and Keys keep their previous contents.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetEql As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        ' Runs before the call, so the key buffer carries the search value the engine compares
        ' against.
        Me.VartoKB(pKBPtr, Key_nr)

        pGetEql = BTRCALLID(Lock_Bias + 5, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        ' Record first, then key, both from buffers that are still allocated.
        If pGetEql = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetEql
    End Function

    ''' <summary>
    ''' Same as the ClientId overload but via BTRCALL. With Single_No_Wait_Record_Lock the operation
    ''' number is 200 + 5 = 205.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetEql As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetEql = BTRCALL(Lock_Bias + 5, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetEql = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetEql
    End Function

    ''' <summary>
    ''' Like btrGetEqual, with the operation number Lock_Bias + 6. A key buffer is rebuilt from Keys
    ''' on every call.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetNxt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetNxt = BTRCALLID(Lock_Bias + 6, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetNxt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetNxt
    End Function

    ''' <summary>
    ''' BTRCALL version of the read above.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetNxt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetNxt = BTRCALL(Lock_Bias + 6, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetNxt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetNxt
    End Function

    ''' <summary>
    ''' Lock-free shortcut; a fresh key buffer is built from Keys each time.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a run of reads. When KeyBuffer is IntPtr.Zero it
    ''' is allocated here, filled by VartoKB and handed back through the ByRef parameter. Later
    ''' calls pass it in untouched, so the engine sees the buffer as the previous call left it
    ''' rather than Keys. The caller owns that buffer and must free it, since only the data buffer
    ''' is freed here.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pGetNxt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        ' Only the first call of a run reaches this branch and builds the key from Keys.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            pGetNxt = BTRCALLID(Lock_Bias + 6, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr, ClientId)
            ' Copies only the record; Keys is not refreshed in this variant.
            If pGetNxt = 0 Then DBtoStruct(pDBPtr, pDBLen)
        Else
            ' An existing buffer goes out as it is, without VartoKB.
            pGetNxt = BTRCALLID(Lock_Bias + 6, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr, ClientId)
            If pGetNxt = 0 Then DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetNxt
    End Function

    ''' <summary>
    ''' BTRCALL version with the same buffer-ownership rule: an allocated KeyBuffer stays with the
    ''' caller.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pGetNxt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            pGetNxt = BTRCALL(Lock_Bias + 6, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr)
            If pGetNxt = 0 Then DBtoStruct(pDBPtr, pDBLen)
        Else
            pGetNxt = BTRCALL(Lock_Bias + 6, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr)
            If pGetNxt = 0 Then DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetNxt
    End Function

    ''' <summary>
    ''' Lock-free shortcut that still passes KeyBuffer by reference, so an allocation made inside
    ''' reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like btrGetNext but with the operation number Lock_Bias + 7. VartoKB runs before the call,
    ''' and success refreshes both pvFields and Keys.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetPrv As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetPrv = BTRCALLID(Lock_Bias + 7, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetPrv = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetPrv
    End Function

    ''' <summary>
    ''' BTRCALL version; with Multiple_No_Wait_Record_Lock the number sent is 400 + 7 = 407.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetPrv As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetPrv = BTRCALL(Lock_Bias + 7, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetPrv = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetPrv
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-held key buffer variant of btrGetPrevious. It is allocated and filled from Keys only
    ''' while KeyBuffer is IntPtr.Zero, is never freed here, and Keys is never refreshed from it.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pGetPrv As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            pGetPrv = BTRCALLID(Lock_Bias + 7, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr, ClientId)
            If pGetPrv = 0 Then DBtoStruct(pDBPtr, pDBLen)
        Else
            pGetPrv = BTRCALLID(Lock_Bias + 7, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr, ClientId)
            If pGetPrv = 0 Then DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetPrv
    End Function

    ''' <summary>
    ''' BTRCALL version of the caller-held buffer read; ownership rules are unchanged.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pGetPrv As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, Key_nr)
            pGetPrv = BTRCALL(Lock_Bias + 7, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr)
            If pGetPrv = 0 Then DBtoStruct(pDBPtr, pDBLen)
        Else
            pGetPrv = BTRCALL(Lock_Bias + 7, _
                                pvPB, pDBPtr, pDBLen, KeyBuffer, pbKBL, _
                                Key_nr)
            If pGetPrv = 0 Then DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetPrv
    End Function

    ''' <summary>
    ''' Lock-free shortcut that passes KeyBuffer through by reference.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious( _
            ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the greater-than search.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key search with the operation number Lock_Bias + 8. The key buffer is rebuilt from Keys
    ''' before the call, and record and key are copied back on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetGrt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetGrt = BTRCALLID(Lock_Bias + 8, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetGrt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetGrt
    End Function

    ''' <summary>
    ''' BTRCALL version, with the same buffer handling.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetGrt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetGrt = BTRCALL(Lock_Bias + 8, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetGrt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetGrt
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the greater-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key search with the operation number Lock_Bias + 9; otherwise identical to btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetGrt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetGrt = BTRCALLID(Lock_Bias + 9, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetGrt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetGrt
    End Function

    ''' <summary>
    ''' BTRCALL version of the greater-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetGrt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetGrt = BTRCALL(Lock_Bias + 9, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetGrt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetGrt
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the less-than search.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key search with the operation number Lock_Bias + 10. Success replaces pvFields and passes
    ''' the key buffer to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetLt = BTRCALLID(Lock_Bias + 10, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetLt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLt
    End Function

    ''' <summary>
    ''' BTRCALL version of the less-than search.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetLt = BTRCALL(Lock_Bias + 10, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetLt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLt
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the less-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key search with the operation number Lock_Bias + 11; with Single_Wait_Record_Lock that is
    ''' 111.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetLt = BTRCALLID(Lock_Bias + 11, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetLt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLt
    End Function

    ''' <summary>
    ''' BTRCALL version of the less-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLt As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKBPtr, Key_nr)

        pGetLt = BTRCALL(Lock_Bias + 11, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetLt = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLt
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Unlike the searching reads, no VartoKB runs here, so the key buffer goes out uninitialized.
    ''' On status 0 it still goes to KBtoVar together with the record. The operation number is
    ''' Lock_Bias + 12.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetFst As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        pGetFst = BTRCALLID(Lock_Bias + 12, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetFst = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetFst
    End Function

    ''' <summary>
    ''' BTRCALL version; the key buffer is likewise left unfilled before the call.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetFst As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        pGetFst = BTRCALL(Lock_Bias + 12, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetFst = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetFst
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrGetLast( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast( _
            ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same shape as btrGetFirst, with the operation number Lock_Bias + 13 and no key preparation
    ''' before the call.
    ''' </summary>
    Public Overridable Function btrGetLast( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLst As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        pGetLst = BTRCALLID(Lock_Bias + 13, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr, ClientId)

        If pGetLst = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLst
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrGetLast( _
            ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetLst As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        pGetLst = BTRCALL(Lock_Bias + 13, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                              Key_nr)

        If pGetLst = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
            KBtoVar(pKBPtr, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetLst
    End Function

    ''' <summary>
    ''' Sends operation 15 with key number -1 through BTRCALL only; there is no client-id variant.
    ''' On success it copies five values from fixed offsets of the data buffer: Int16 values at 0
    ''' and 2, single bytes at 4 and 5, and an Int32 at 6.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim pDBLen As Short = 100
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pGetStat As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        pGetStat = BTRCALL(15, _
                              pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, -1)

        ' Each assignment repeats the status test, so a failure leaves all five values as they
        ' were.
        If pGetStat = 0 Then Me.pvStatInfo.RecordLength = Cmmn_ReadInt16(pDBPtr, 0)
        If pGetStat = 0 Then Me.pvStatInfo.PageSize = Cmmn_ReadInt16(pDBPtr, 2)
        If pGetStat = 0 Then Me.pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pDBPtr, 4)
        If pGetStat = 0 Then Me.pvStatInfo.FileVersion = Cmmn_ReadByte(pDBPtr, 5)
        If pGetStat = 0 Then Me.pvStatInfo.RecordCount = Cmmn_ReadInt32(pDBPtr, 6)

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetStat
    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string under the caller's client id. Nothing is
    ''' passed in place of pvPB.
    ''' </summary>
    Public Overridable Function btrSetDirectory( _
            ByVal ClientId As Byte()) As Short

        Dim pFLRPtr As IntPtr
        Dim pStDirRet As Short
        Dim pVal1 As Short

        ' One byte more than the encoded directory; a 7-byte directory gets an 8-byte buffer.
        pFLRPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pvDirectory), _
            0, pFLRPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))

        ' The terminator goes right after the copied bytes, at index 7 in that example.
        Cmmn_WriteByte(pFLRPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        ' pVal1 is never assigned, so the data length argument is 0, as are the key length and key
        ' number.
        pStDirRet = BTRCALLID(17, _
                                Nothing, IntPtr.Zero, pVal1, _
                                pFLRPtr, 0, 0, ClientId)

        Runtime.InteropServices.Marshal.FreeHGlobal(pFLRPtr)

        Return pStDirRet
    End Function

    ''' <summary>
    ''' BTRCALL version with the same buffer layout.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        Dim pFLRPtr As IntPtr
        Dim pStDirRet As Short
        Dim pVal1 As Short

        pFLRPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Runtime.InteropServices.Marshal.Copy( _
            System.Text.Encoding.Default.GetBytes(pvDirectory), _
            0, pFLRPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))

        Cmmn_WriteByte(pFLRPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        pStDirRet = BTRCALL(17, _
                                Nothing, IntPtr.Zero, pVal1, _
                                pFLRPtr, 0, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(pFLRPtr)

        Return pStDirRet
    End Function

    ''' <summary>
    ''' Sends Disk_Drive_nr in the key-number slot with a 255-byte buffer for the reply. On status 0
    ''' the reply is read as a zero-terminated ANSI string into pvDirectory.
    ''' </summary>
    Public Overridable Function btrGetDirectory( _
            ByVal Disk_Drive_nr As Short, _
            ByVal ClientId As Byte()) As Short

        Dim pBufrPtr As IntPtr
        Dim pGetDirRet As Short
        Dim pVal1 As Short

        pBufrPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        pGetDirRet = BTRCALLID(18, _
                                Nothing, IntPtr.Zero, pVal1, _
                                pBufrPtr, pbKBL, Disk_Drive_nr, _
                                ClientId)

        ' A failed call leaves pvDirectory as it was.
        If pGetDirRet = 0 Then
            Me.pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pBufrPtr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pBufrPtr)

        Return pGetDirRet
    End Function

    ''' <summary>
    ''' BTRCALL version; the result also lands in Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory( _
            ByVal Disk_Drive_nr As Short) As Short

        Dim pBufrPtr As IntPtr
        Dim pGetDirRet As Short
        Dim pVal1 As Short

        pBufrPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        pGetDirRet = BTRCALL(18, _
                                Nothing, IntPtr.Zero, pVal1, _
                                pBufrPtr, pbKBL, Disk_Drive_nr)

        If pGetDirRet = 0 Then
            Me.pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pBufrPtr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pBufrPtr)

        Return pGetDirRet
    End Function

    ''' <summary>
    ''' Position must already point at 4 writable bytes owned by the caller, which the engine fills
    ''' directly; nothing is allocated or freed here. Pass the same memory to btrGetDirectRecord or
    ''' btrUnlock afterwards.
    ''' </summary>
    Public Overridable Function btrGetPosition( _
            ByRef Position As IntPtr, _
            ByVal ClientId As Byte()) As Short

        Return BTRCALLID(22, pvPB, _
                            Position, 4, _
                            IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same contract without a client id: the caller supplies and frees the 4 bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition( _
            ByRef Position As IntPtr) As Short

        Return BTRCALL(22, pvPB, _
                            Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
            ByVal Key_nr As KeyName, _
            ByVal Position As IntPtr, _
            ByVal ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord( _
            ByVal Key_nr As KeyName, _
            ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4 bytes at Position into the start of the data buffer before the call, so
    ''' Position must hold a value from btrGetPosition. The operation number is Lock_Bias + 23. A
    ''' key buffer is allocated and sent with Key_nr, but success refreshes only pvFields, not Keys.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
            ByVal Key_nr As KeyName, _
            ByVal Position As IntPtr, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pGetDirRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        Dim pKBPtr As IntPtr
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        ' The engine reads the position from the same buffer that receives the record, so this
        ' write must precede the call.
        Cmmn_WriteInt32(pDBPtr, 0, Cmmn_ReadInt32(Position, 0))

        pGetDirRet = BTRCALLID(Lock_Bias + 23, _
                               pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                               Key_nr, ClientId)

        If pGetDirRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetDirRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
            ByVal Key_nr As KeyName, _
            ByVal Position As IntPtr, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pGetDirRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        Dim pKBPtr As IntPtr
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt32(pDBPtr, 0, Cmmn_ReadInt32(Position, 0))

        pGetDirRet = BTRCALL(Lock_Bias + 23, _
                               pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                               Key_nr)

        If pGetDirRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pGetDirRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step reads pass no key buffer (IntPtr.Zero, with the unassigned pVal1 giving length 0) and
    ''' key number 0, so they depend on neither Key_nr nor Keys. The operation number is Lock_Bias +
    ''' 24; Single_Wait_Record_Lock makes it 124. Success copies only the record.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALLID(Lock_Bias + 24, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0, ClientId)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the step read.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALL(Lock_Bias + 24, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' UnlockKey goes in the key-number slot. With a position, 4 bytes at Position are sent as
    ''' data; without one, the data length is 0. For example, OneRecordFromMultipleRecordLock (-1)
    ''' with memory from btrGetPosition sends length 4.
    ''' </summary>
    Public Overridable Function btrUnlock( _
            ByVal UnlockKey As Unlock, _
            ByVal Position As IntPtr, _
            ByVal ClientId As Byte()) As Short

        Dim pDBLen As Short
        Dim pUnlockRet As Short

        ' For an IntPtr, Nothing is IntPtr.Zero, so both tests check the same thing.
        If Position = Nothing OrElse _
           Position = IntPtr.Zero Then
            pDBLen = 0
        Else
            pDBLen = 4
        End If

        pUnlockRet = BTRCALLID(27, _
                                pvPB, _
                                Position, _
                                pDBLen, _
                                IntPtr.Zero, 0, _
                                UnlockKey, _
                                ClientId)

        Return pUnlockRet
    End Function

    ''' <summary>
    ''' BTRCALL version with the same length rule.
    ''' </summary>
    Public Overridable Function btrUnlock( _
            ByVal UnlockKey As Unlock, _
            ByVal Position As IntPtr) As Short

        Dim pDBLen As Short
        Dim pUnlockRet As Short

        If Position = Nothing OrElse _
           Position = IntPtr.Zero Then
            pDBLen = 0
        Else
            pDBLen = 4
        End If

        pUnlockRet = BTRCALL(27, _
                                pvPB, _
                                Position, _
                                pDBLen, _
                                IntPtr.Zero, 0, _
                                UnlockKey)

        Return pUnlockRet
    End Function

    ''' <summary>
    ''' No buffers are passed, only pvPB and the operation number.
    ''' </summary>
    Public Overridable Function btrClearOwner( _
            ByVal ClientId As Byte()) As Short

        Return BTRCALLID(30, _
                            pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        Return BTRCALL(30, _
                        pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
    ByVal ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same shape as btrStepNext with the operation number Lock_Bias + 33. No key buffer is sent,
    ''' and success refreshes only pvFields.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALLID(Lock_Bias + 33, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0, ClientId)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALL(Lock_Bias + 33, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step read with the operation number Lock_Bias + 34; otherwise the same as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast( _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALLID(Lock_Bias + 34, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0, ClientId)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrStepLast( _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALL(Lock_Bias + 34, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
            ByVal ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step read with the operation number Lock_Bias + 35. A failed step leaves pvFields unchanged.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALLID(Lock_Bias + 35, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0, ClientId)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pDBPtr As IntPtr
        Dim pDBLen As Short = 100
        Dim pStpRet As Short
        Dim pVal1 As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)

        pStpRet = BTRCALL(Lock_Bias + 35, _
                            pvPB, pDBPtr, pDBLen, IntPtr.Zero, _
                            pVal1, 0)

        If pStpRet = 0 Then
            DBtoStruct(pDBPtr, pDBLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pStpRet
    End Function

    ''' <summary>
    ''' Inserts the pvFieldsExtr batch in one call. VartoDB_ext fills the buffer, and a non-negative
    ''' key number with status 0 passes the key buffer to KBtoVar. AmountInserted is then taken from
    ''' the first two bytes of the data buffer.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
            ByVal Key_nr As KeyName, _
            ByVal ClientId() As Byte) As Short

        ' Two bytes plus 102 per entry, which is the 100-byte record and 2 more per record; three
        ' entries need 308 bytes. The result must fit a Short, so more than 321 entries overflow
        ' and throw before anything is allocated. A Nothing pvFieldsExtr throws here as well.
        Dim pDBLen As Short = ((102 * Me.pvFieldsExtr.Length) + 2)
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pInsertExtRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoDB_ext(pDBPtr)

        pInsertExtRet = BTRCALLID(40, _
                                    pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                                   Key_nr, ClientId)

        If Key_nr >= 0 Then
            If pInsertExtRet = 0 Then
                Me.KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        ' Read whatever the status, so after a failure it holds whatever those two bytes contain.
        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBPtr, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pInsertExtRet
    End Function

    ''' <summary>
    ''' BTRCALL version, with the same sizing limit and read-back.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
            ByVal Key_nr As KeyName) As Short

        Dim pDBLen As Short = ((102 * Me.pvFieldsExtr.Length) + 2)
        Dim pDBPtr As IntPtr
        Dim pKBPtr As IntPtr
        Dim pInsertExtRet As Short

        pDBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pDBLen)
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoDB_ext(pDBPtr)

        pInsertExtRet = BTRCALL(40, _
                                    pvPB, pDBPtr, pDBLen, pKBPtr, pbKBL, _
                                   Key_nr)

        If Key_nr >= 0 Then
            If pInsertExtRet = 0 Then
                Me.KBtoVar(pKBPtr, Key_nr)
            End If
        End If

        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pDBPtr, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pDBPtr)

        Return pInsertExtRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
            ByVal Key_nr As KeyName, _
            ByVal Percentage As Short, _
            ByVal ClientId As Byte()) As Short

        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage( _
            ByVal Key_nr As KeyName, _
            ByVal Percentage As Short) As Short

        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer, and on status 0 decodes that
    ''' same buffer as the record. The operation number is Lock_Bias + 44. A key buffer is allocated
    ''' and sent, but it is neither filled before the call nor read after it, so Keys is untouched.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
            ByVal Key_nr As KeyName, _
            ByVal Percentage As Short, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId As Byte()) As Short

        Dim pContPtr As IntPtr
        Dim pContLen As Short = 100
        Dim pGtPcntRet As Short

        pContPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pContLen)
        Dim pKBPtr As IntPtr
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        ' Only the first two bytes are set; the rest of the 100 bytes go out uninitialized.
        Cmmn_WriteInt16(pContPtr, 0, Percentage)

        pGtPcntRet = BTRCALLID(Lock_Bias + 44, _
                                pvPB, pContPtr, pContLen, pKBPtr, _
                                pbKBL, Key_nr, ClientId)

        If pGtPcntRet = 0 Then
            Me.DBtoStruct(pContPtr, pContLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pContPtr)

        Return pGtPcntRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the above.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
            ByVal Key_nr As KeyName, _
            ByVal Percentage As Short, _
            ByVal Lock_Bias As RecordLocks) As Short

        Dim pContPtr As IntPtr
        Dim pContLen As Short = 100
        Dim pGtPcntRet As Short

        pContPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pContLen)
        Dim pKBPtr As IntPtr
        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt16(pContPtr, 0, Percentage)

        pGtPcntRet = BTRCALL(Lock_Bias + 44, _
                                pvPB, pContPtr, pContLen, pKBPtr, _
                                pbKBL, Key_nr)

        If pGtPcntRet = 0 Then
            Me.DBtoStruct(pContPtr, pContLen)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pContPtr)

        Return pGtPcntRet
    End Function

    ''' <summary>
    ''' Works the other way round from btrGetByPercentage. VartoKB fills the key buffer, and a
    ''' 4-byte data buffer receives the answer. On status 0 the Int16 at offset 0 becomes
    ''' Percentage; otherwise the caller's value is left unchanged.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
            ByVal Key_nr As KeyName, _
            ByRef Percentage As Short, _
            ByVal ClientId As Byte()) As Short

        Dim pKBPtr As IntPtr
        ' Four bytes are enough because only the first two are read back.
        Dim pKBLen As Short = 4
        Dim pFndPcntRet As Short
        Dim pKeyPtr As IntPtr

        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pKBLen)
        pKeyPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKeyPtr, Key_nr)

        pFndPcntRet = BTRCALLID(45, _
                                pvPB, pKBPtr, pKBLen, pKeyPtr, _
                                pbKBL, Key_nr, ClientId)

        If pFndPcntRet = 0 Then
            Percentage = Cmmn_ReadInt16(pKBPtr, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)

        Return pFndPcntRet
    End Function

    ''' <summary>
    ''' BTRCALL version, with the same read-back rule.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
            ByVal Key_nr As KeyName, _
            ByRef Percentage As Short) As Short

        Dim pKBPtr As IntPtr
        Dim pKBLen As Short = 4
        Dim pFndPcntRet As Short
        Dim pKeyPtr As IntPtr

        pKBPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pKBLen)
        pKeyPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Me.VartoKB(pKeyPtr, Key_nr)

        pFndPcntRet = BTRCALL(45, _
                                pvPB, pKBPtr, pKBLen, pKeyPtr, _
                                pbKBL, Key_nr)

        If pFndPcntRet = 0 Then
            Percentage = Cmmn_ReadInt16(pKBPtr, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pKeyPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pKBPtr)

        Return pFndPcntRet
    End Function

#End Region

End Class
