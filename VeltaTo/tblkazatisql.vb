' Wraps one record file of the record engine reached through lybtrcom.Func.BTRCALL and BTRCALLID,
' and exposes each engine operation as a btr method that returns the engine's status code, where 0
' is the only value that leads to decoding. Every file operation hands the engine the same
' 128-byte pvPB array, so one instance serves one opened file from btrOpen to btrClose. Record
' data moves between the public Fields object and a 60-byte unmanaged buffer. StructtoDB packs
' Fields into that buffer before inserts and updates, and DBtoStruct unpacks it after each
' successful read. Key buffers of pbKBL bytes are given to VartoKB before keyed reads and to
' KBtoVar after successful ones.
Partial Public Class tblkazatisql
    ''' <summary>
    ''' Every operation except the two directory calls receives this same array, so the engine state
    ''' between calls lives here; replacing it between btrOpen and btrClose would hand the engine a
    ''' different block.
    ''' </summary>
    Private pvPB(127) As Byte           'Must be 128 bytes long.
    ''' <summary>
    ''' Size of every key buffer allocated with AllocHGlobal and the key length passed to the
    ''' engine; btrGetDirectory also reads its directory text from a buffer of this size.
    ''' </summary>
    Private pbKBL As Short = 255        'Length of KeyBuffer.
    Private pvStBld As New System.Text.StringBuilder

    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle

    Private pvaBt(33) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Full path used by btrOpen. The DataPath constructors keep only the file name of this default
    ''' and put it in the given folder, while the DataPath property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse01\psql\kazatisql.mkd"
    ''' <summary>
    ''' Written by btrGetDirectory only on success and sent by btrSetDirectory as a zero-terminated
    ''' ANSI string; neither method touches pvDataPath.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent with btrOpen only when it holds non-blank text; an empty or whitespace-only name sends
    ''' a zero pointer and a length of 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Exposed through Keys; KeysStruct is a class, so changes made through the object Keys returns
    ''' affect this instance directly.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct, so it affects values read from the file; StructtoDB always pads
    ''' text to its fixed width whatever this flag says.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record: refreshed by DBtoStruct after every successful read and read by StructtoDB
    ''' before btrInsert and btrUpdate; the public field properties of the outer class forward to
    ''' it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; its Length sizes that method's buffer, so it must be assigned
    ''' through Fields_ext before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Unmanaged image of one record. A structure declared with New still has Nothing in its array
    ''' fields, which is why every constructor calls initi.
    ''' </summary>
    Private pvFieldsIntern As New FieldsClass_priv
    ''' <summary>
    ''' Its AmountInserted is set by btrInsertExtended after every call, whatever the return code.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled only by btrGetStat and only when that call succeeds; after a failure the earlier
    ''' values remain.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    'Constructors.
    Public Sub New()
        ' initi sizes the three BCD arrays; StructtoDB writes into them by index, so a write made
        ' before any read would fail on Nothing arrays without this call.
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        ' Sets whether DBtoStruct trims text; the data path stays at the default.
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        ' Keeps the default file name and swaps its folder: a DataPath of C:\data gives C:\data
        ' followed by a separator and that file name. An empty DataPath leaves just the bare file
        ' name, since Path.Combine returns the second part unchanged.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        ' Same path rule as the single-argument DataPath constructor, plus the trim setting; the
        ' order of these two assignments does not matter.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' A class despite its name: the Keys property returns a reference, so assigning
    ''' Keys.idx00_key0.ShortName changes this instance's key values without going through the Keys
    ''' setter.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As Key0Segments = New Key0Segments

        Public Property idx00_key0() As Key0Segments
            Get
                Return Me.idx00_key0_priv
            End Get
            Set(ByVal value As Key0Segments)
                Me.idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Two segments of key 0, a text part and a Decimal part, carrying the same zatikurz and
        ''' zatizeilennr names as the first two record fields.
        ''' </summary>
        Public Class Key0Segments
            Private sgm00_zatikurz_priv As String = String.Empty
            Private sgm01_zatizeilennr_priv As Decimal = Convert.ToDecimal(0)

            Public Property ShortName() As String
                Get
                    Return Me.sgm00_zatikurz_priv
                End Get
                Set(ByVal value As String)
                    Me.sgm00_zatikurz_priv = value
                End Set
            End Property

            Public Property sgm01_zatizeilennr() As Decimal
                Get
                    Return Me.sgm01_zatizeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm01_zatizeilennr_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Pack 1 with Size 60 fixes the byte image exchanged with the engine: NameChars at 0,
    ''' LineNumberBcd at 2, a null byte at 5, TinVBcd at 6, a null byte at 15, TinBBcd at 16, a null
    ''' byte at 25 and FillerChars from 26 to 59. The z_ prefixes carry those offsets. The Char
    ''' arrays marshal as one byte per character here, which is what makes the parts add up to
    ''' exactly 60.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=60)> _
    Friend Structure FieldsClass_priv
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend NameChars() As Char                                               'zatikurz               CA2
        ''' <summary>
        ''' Packed decimal with two digits per byte and the sign in the low nibble of the last byte,
        ''' so three bytes give five digits; StructtoDB writes 12 there for positive values and 13
        ''' for negative ones.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend LineNumberBcd() As Byte
        ''' <summary>
        ''' Written as 0 by StructtoDB before its field and never read by DBtoStruct, so a null
        ''' marker stored by another writer is ignored on read.
        ''' </summary>
        Friend z_005_zatitinrv_nullable As Byte                                  'zatitinrv              NF09.2
        ''' <summary>
        ''' Nine bytes hold 17 digits plus the sign nibble; the last two digits are the fraction, so
        ''' the largest magnitude is fifteen nines followed by .99.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
        Friend TinVBcd() As Byte
        Friend z_015_zatitinrb_nullable As Byte                                  'zatitinrb              NF09.2
        ''' <summary>
        ''' Same nine-byte layout and two implied decimals as TinVBcd.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
        Friend TinBBcd() As Byte
        Friend z_025_filler_nullable As Byte                                     'filler                 CA34
        ''' <summary>
        ''' Thirty-four one-byte characters, space-padded by StructtoDB.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=34)> _
        Friend FillerChars() As Char

        ''' <summary>
        ''' ReDim with upper bounds 2 and 8 yields exactly the 3 and 9 elements that SizeConst
        ''' declares; embedded arrays whose length differs from SizeConst cannot be marshaled by
        ''' StructureToPtr.
        ''' </summary>
        Friend Sub initi()
            ReDim LineNumberBcd(2)
            ReDim TinVBcd(8)
            ReDim TinBBcd(8)
        End Sub
    End Structure

    ''' <summary>
    ''' Managed view of one record with change notification. Each setter stores and raises
    ''' PropertyChanged only when the value really differs, so decoding an unchanged record into it
    ''' raises no events at all, and one changed field raises exactly one event.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldzatikurz_priv As String = String.Empty                   'zatikurz               CA2
        Private fldzatizeilennr_priv As Decimal = Convert.ToDecimal(0)      'zatizeilennr           NF09.0
        Private fldzatitinrv_priv As Decimal = Convert.ToDecimal(0)         'zatitinrv              NF09.2
        Private fldzatitinrb_priv As Decimal = Convert.ToDecimal(0)         'zatitinrb              NF09.2
        Private fldfiller_priv As String = String.Empty                     'filler                 CA34


        Public Property ShortName() As String                               'zatikurz               CA2
            Get
                Return Me.fldzatikurz_priv
            End Get

            Set(ByVal value As String)
                ' VB's string inequality treats Nothing and an empty string as equal, so assigning
                ' Nothing over an empty name neither stores it nor raises an event.
                If Me.fldzatikurz_priv <> value Then
                    Me.fldzatikurz_priv = value
                    Me.OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Held as Decimal, but StructtoDB stores only a rounded whole number in five packed
        ''' digits: 123.6 is written as 124, and 1234567 keeps only its last five digits, 34567.
        ''' </summary>
        Public Property fldzatizeilennr() As Decimal                        'zatizeilennr           NF09.0
            Get
                Return Me.fldzatizeilennr_priv
            End Get

            Set(ByVal value As Decimal)
                If Me.fldzatizeilennr_priv <> value Then
                    Me.fldzatizeilennr_priv = value
                    Me.OnPropertyChanged("fldzatizeilennr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored with two decimals: StructtoDB formats with F2, so 12.3456 is written as 12.35 and
        ''' reads back as 12.35.
        ''' </summary>
        Public Property fldzatitinrv() As Decimal                           'zatitinrv              NF09.2
            Get
                Return Me.fldzatitinrv_priv
            End Get

            Set(ByVal value As Decimal)
                If Me.fldzatitinrv_priv <> value Then
                    Me.fldzatitinrv_priv = value
                    Me.OnPropertyChanged("fldzatitinrv")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Packed and decoded exactly like fldzatitinrv, but in TinBBcd.
        ''' </summary>
        Public Property fldzatitinrb() As Decimal                           'zatitinrb              NF09.2
            Get
                Return Me.fldzatitinrb_priv
            End Get

            Set(ByVal value As Decimal)
                If Me.fldzatitinrb_priv <> value Then
                    Me.fldzatitinrb_priv = value
                    Me.OnPropertyChanged("fldzatitinrb")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Written padded to 34 characters; read back trimmed only when TrimStrings is True, so an
        ''' untrimmed read of a stored "ab" returns "ab" followed by 32 spaces.
        ''' </summary>
        Public Property fldfiller() As String                               'filler                 CA34
            Get
                Return Me.fldfiller_priv
            End Get

            Set(ByVal value As String)
                If Me.fldfiller_priv <> value Then
                    Me.fldfiller_priv = value
                    Me.OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property


        'Property changed implementaion.
        Public Event PropertyChanged(ByVal obj As Object, ByVal PropName As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The sender is always this FieldsClass instance, never the outer table object, and the
        ''' name passed is the property name exactly as the setters spell it.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    'Extradata.
    Public Property ShortName() As String                                   'zatikurz               CA2
        Get
            ' Forwards to whatever object Fields currently holds; once Fields is replaced, these
            ' properties read and write the new object, and handlers attached to the old one hear
            ' nothing more.
            Return Me.pvFields.ShortName
        End Get
        Set(ByVal value As String)
            Me.pvFields.ShortName = value
        End Set
    End Property

    Public Property fldzatizeilennr() As Decimal                            'zatizeilennr           NF09.0
        Get
            Return Me.pvFields.fldzatizeilennr
        End Get
        Set(ByVal value As Decimal)
            ' Assigning here is how a caller prepares a record for btrInsert or btrUpdate; the
            ' value is packed into bytes only when those methods call StructtoDB.
            Me.pvFields.fldzatizeilennr = value
        End Set
    End Property

    Public Property fldzatitinrv() As Decimal                               'zatitinrv              NF09.2
        Get
            Return Me.pvFields.fldzatitinrv
        End Get
        Set(ByVal value As Decimal)
            ' Any Decimal is accepted here; rounding to two decimals and dropping digits beyond
            ' seventeen happen only later, when StructtoDB packs the record.
            Me.pvFields.fldzatitinrv = value
        End Set
    End Property

    Public Property fldzatitinrb() As Decimal                               'zatitinrb              NF09.2
        Get
            Return Me.pvFields.fldzatitinrb
        End Get
        Set(ByVal value As Decimal)
            Me.pvFields.fldzatitinrb = value
        End Set
    End Property

    Public Property fldfiller() As String                                   'filler                 CA34
        Get
            Return Me.pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            ' No length check here; padding to 34 characters happens only when StructtoDB packs
            ' the record.
            Me.pvFields.fldfiller = value
        End Set
    End Property


    'Propperties.
    Public Property DataPath() As String
        Get
            ' Read by btrOpen each time it builds the path buffer, so a change takes effect at the
            ' next open, not for a file already open.
            Return Me.pvDataPath
        End Get
        Set(ByVal value As String)
            Me.pvDataPath = value
        End Set
    End Property

    Public Property Owner() As String
        Get
            Return Me.pvOwnerName
        End Get
        Set(ByVal value As String)
            ' Takes effect at the next btrOpen; the name is not kept by any other method.
            Me.pvOwnerName = value
        End Set
    End Property

    Public Property Directory() As String
        Get
            ' Holds the result of btrGetDirectory and is the input of btrSetDirectory.
            Return Me.pvDirectory
        End Get
        Set(ByVal value As String)
            Me.pvDirectory = value
        End Set
    End Property

    Public Property Keys() As KeysStruct
        Get
            ' Returns the live object, not a copy, so callers can set key segments through it
            ' directly.
            Return Me.pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            Me.pvKeys = value
        End Set
    End Property

    Public Property TrimStrings() As Boolean
        Get
            ' Affects only later reads; values already in Fields keep whatever trimming they got
            ' when they were read.
            Return Me.pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            Me.pvTrimStrings = value
        End Set
    End Property

    Public Property Fields() As FieldsClass
        Get
            ' Assigning Nothing makes the next read or write fail with a NullReferenceException
            ' inside DBtoStruct or StructtoDB.
            Return Me.pvFields
        End Get
        Set(ByVal value As FieldsClass)
            Me.pvFields = value
        End Set
    End Property

    Public Property Fields_ext() As FieldsClass()
        Get
            ' Must hold the records to send before btrInsertExtended is called, because that
            ' method reads its Length to size the buffer.
            Return Me.pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            Me.pvFieldsExtr = value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ' Only AmountInserted is set anywhere in this class, by btrInsertExtended.
            Return Me.pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            ' Populated by btrGetStat; read it only after that call returned 0.
            Return Me.pvStatInfo
        End Get
    End Property


    'Methods.
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure builds a new structure with fresh arrays from the 60 bytes and replaces
        ' pvFieldsIntern; every field of Fields is then rebuilt from it. Every caller runs this
        ' only after a return code of 0, so the buffer holds a record image rather than leftover
        ' memory.
        Me.pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' With trimming on, both leading and trailing spaces go, so a name stored as " a" reads
        ' back as "a".
        If Me.pvTrimStrings = True Then
            Me.pvFields.ShortName = New String(pvFieldsIntern.NameChars).Trim                  'type CA 2
        Else
            Me.pvFields.ShortName = New String(pvFieldsIntern.NameChars)                       'type CA 2
        End If
        Dim lStBld As System.Text.StringBuilder
        Dim lBt As Integer
        Dim lNtg As Integer
        Dim i As Integer

        'Field: zatizeilennr               NF09.0
        lStBld = New System.Text.StringBuilder(3)
        ' Digits are built from right to left: the high nibble of the last byte is the final
        ' digit, then each earlier byte adds its low and then its high nibble at the front. The /
        ' operator yields a Double, but after masking with 240 the division by 16 is exact.
        lNtg = ((pvFieldsIntern.LineNumberBcd(2) And 240) / 16)
        lStBld.Insert(0, lNtg)
        ' For bytes 00 12 3C the string becomes "00123", which Decimal.Parse reads as 123; leading
        ' zeros are harmless.
        For i = 2 To 3 Step +1
            lBt = pvFieldsIntern.LineNumberBcd(3 - i)
            lNtg = (lBt And 15)
            lStBld.Insert(0, lNtg)
            lNtg = ((lBt And 240) / 16)
            lStBld.Insert(0, lNtg)
        Next
        Me.pvFields.fldzatizeilennr = Decimal.Parse(lStBld.ToString())
        ' Only a sign nibble of 13 negates; any other value, including 12 and 15, leaves the
        ' number positive, so 00 12 3D reads as -123.
        lNtg = (pvFieldsIntern.LineNumberBcd(2) And 15)
        If lNtg = 13 Then
            Me.pvFields.fldzatizeilennr = Decimal.Negate(Me.pvFields.fldzatizeilennr)
        End If
        'Field: zatitinrv              NF09.2
        lStBld = New System.Text.StringBuilder(9)
        ' Same scheme over nine bytes gives 17 digits. With bytes 6 to 8 holding 01 23 4C and the
        ' rest 0, the string is "00000000000001234"; inserting the separator after 15 characters
        ' gives "000000000000012.34", read back as 12.34.
        lNtg = ((pvFieldsIntern.TinVBcd(8) And 240) / 16)
        lStBld.Insert(0, lNtg)
        For i = 2 To 9 Step +1
            lBt = pvFieldsIntern.TinVBcd(9 - i)
            lNtg = (lBt And 15)
            lStBld.Insert(0, lNtg)
            lNtg = ((lBt And 240) / 16)
            lStBld.Insert(0, lNtg)
        Next
        ' The separator comes from the current culture because Decimal.Parse also uses the current
        ' culture; a fixed period would be taken as a group separator where the decimal mark is a
        ' comma, turning 12.34 into 1234.
        Me.pvFields.fldzatitinrv = Decimal.Parse(lStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lNtg = (pvFieldsIntern.TinVBcd(8) And 15)
        If lNtg = 13 Then
            Me.pvFields.fldzatitinrv = Decimal.Negate(Me.pvFields.fldzatitinrv)
        End If
        'Field: zatitinrb              NF09.2
        lStBld = New System.Text.StringBuilder(9)
        ' Identical decoding for TinBBcd; both blocks must change together if the layout of either
        ' field changes.
        lNtg = ((pvFieldsIntern.TinBBcd(8) And 240) / 16)
        lStBld.Insert(0, lNtg)
        For i = 2 To 9 Step +1
            lBt = pvFieldsIntern.TinBBcd(9 - i)
            lNtg = (lBt And 15)
            lStBld.Insert(0, lNtg)
            lNtg = ((lBt And 240) / 16)
            lStBld.Insert(0, lNtg)
        Next
        Me.pvFields.fldzatitinrb = Decimal.Parse(lStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lNtg = (pvFieldsIntern.TinBBcd(8) And 15)
        If lNtg = 13 Then
            Me.pvFields.fldzatitinrb = Decimal.Negate(Me.pvFields.fldzatitinrb)
        End If
        ' Filler follows the same trim rule as ShortName.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim                'type CA 34
        Else
            Me.pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)                     'type CA 34
        End If
    End Sub

    ''' <summary>
    ''' Packs Fields into pvFieldsIntern and marshals it into the buffer at pPtr2, which must hold
    ''' at least 60 bytes. Each numeric field is formatted as text, its sign noted, every non-digit
    ''' removed and the remaining digits packed two per byte from the right.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight guarantees at least two characters; a shorter name is space-filled so that the
        ' array fills the two-byte slot.
        pvFieldsIntern.NameChars = Me.pvFields.ShortName.PadRight(2).ToCharArray()          'type CA 2
        'Field: zatizeilennr               NF09.0
        Dim lStBld As String = Me.pvFields.fldzatizeilennr.ToString("F0")
        Dim i As Integer
        Dim j As Integer
        Dim lNtg As Integer
        Dim lNtg2 As Integer
        Dim lVrz As Integer
        If lStBld.Chars(0) = "-" Then
            lVrz = 13
        Else
            lVrz = 12
        End If
        ' Walks backward so that removing a character does not shift the characters still to be
        ' checked; this drops the minus sign and any separators that Cmmn_IsDigit rejects.
        For i = lStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(lStBld(i)) = False Then lStBld = lStBld.Remove(i, 1)
        Next
        ' Packing 1234: byte 2 gets 4 in the high nibble with sign 12 (0x4C), the loop puts "23"
        ' into byte 1 (0x23), the remaining single "1" goes alone into byte 0 (0x01), giving 01 23
        ' 4C.
        j = 1
        lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(lStBld.Length - 1))
        pvFieldsIntern.LineNumberBcd(2) = CType((lVrz + (lNtg * 16)), Byte)
        i = lStBld.Length - 2
        ' Stops when fewer than two digits remain or every byte is used; once j passes 0 any
        ' further leading digits are dropped, so 1234567 is stored as 34 56 7C, which reads back
        ' as 34567.
        Do While i > 0 And j >= 0
            lNtg2 = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i))
            lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i - 1))
            pvFieldsIntern.LineNumberBcd(j) = CType((lNtg2 + (lNtg * 16)), Byte)
            j -= 1
            i -= 2
        Loop
        ' Covers an odd number of remaining digits: the last leading digit goes alone into the low
        ' nibble of byte j, leaving its high nibble 0.
        If i >= 0 And j >= 0 Then
            pvFieldsIntern.LineNumberBcd(j) = CType(lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i)), Byte)
            j -= 1
        End If
        ' Clears the unused leading bytes; pvFieldsIntern survives between calls, so without this
        ' a short value would keep digits from the record written or read before it. For the value
        ' 0, byte 2 becomes 0x0C and bytes 0 and 1 are cleared here.
        For i = j To 0 Step -1
            pvFieldsIntern.LineNumberBcd(i) = 0
        Next
        'Field: zatitinrv              NF09.2
        pvFieldsIntern.z_005_zatitinrv_nullable = 0
        ' F2 keeps two decimals, so once the separator is stripped the digits form an integer in
        ' hundredths: 12.34 becomes "1234" and the two final digits are the implied fraction.
        lStBld = Me.pvFields.fldzatitinrv.ToString("F2")
        If lStBld.Chars(0) = "-" Then
            lVrz = 13
        Else
            lVrz = 12
        End If
        For i = lStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(lStBld(i)) = False Then lStBld = lStBld.Remove(i, 1)
        Next
        ' j starts at 7 because byte 8 holds the last digit and the sign. 12.34 packs to 01 23 4C
        ' in bytes 6 to 8 with bytes 0 to 5 cleared, exactly the input of the decoding example in
        ' DBtoStruct.
        j = 7
        lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(lStBld.Length - 1))
        pvFieldsIntern.TinVBcd(8) = CType((lVrz + (lNtg * 16)), Byte)
        i = lStBld.Length - 2
        ' Digits beyond the seventeenth are dropped from the left once j passes 0, just as for the
        ' line number.
        Do While i > 0 And j >= 0
            lNtg2 = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i))
            lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i - 1))
            pvFieldsIntern.TinVBcd(j) = CType((lNtg2 + (lNtg * 16)), Byte)
            j -= 1
            i -= 2
        Loop
        If i >= 0 And j >= 0 Then
            pvFieldsIntern.TinVBcd(j) = CType(lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i)), Byte)
            j -= 1
        End If
        For i = j To 0 Step -1
            pvFieldsIntern.TinVBcd(i) = 0
        Next
        'Field: zatitinrb              NF09.2
        pvFieldsIntern.z_015_zatitinrb_nullable = 0
        ' Same packing into TinBBcd, with the same 17-digit limit and the same clearing of unused
        ' leading bytes.
        lStBld = Me.pvFields.fldzatitinrb.ToString("F2")
        If lStBld.Chars(0) = "-" Then
            lVrz = 13
        Else
            lVrz = 12
        End If
        For i = lStBld.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(lStBld(i)) = False Then lStBld = lStBld.Remove(i, 1)
        Next
        j = 7
        lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(lStBld.Length - 1))
        pvFieldsIntern.TinBBcd(8) = CType((lVrz + (lNtg * 16)), Byte)
        i = lStBld.Length - 2
        Do While i > 0 And j >= 0
            lNtg2 = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i))
            lNtg = lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i - 1))
            pvFieldsIntern.TinBBcd(j) = CType((lNtg2 + (lNtg * 16)), Byte)
            j -= 1
            i -= 2
        Loop
        If i >= 0 And j >= 0 Then
            pvFieldsIntern.TinBBcd(j) = CType(lybtrcom.Translate.Cmmn_ChrToInt(lStBld.Chars(i)), Byte)
            j -= 1
        End If
        For i = j To 0 Step -1
            pvFieldsIntern.TinBBcd(i) = 0
        Next
        'Field: filler                 CA34
        pvFieldsIntern.z_025_filler_nullable = 0
        ' PadRight only fills shorter text with spaces up to 34 characters.
        pvFieldsIntern.FillerChars = Me.pvFields.fldfiller.PadRight(34).ToCharArray()      'type CA 34
        ' Copies the whole 60-byte image, including the three zeroed null bytes, into the caller's
        ' buffer.
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Sends the data path and the optional owner name as zero-terminated byte buffers together
    ''' with operation 0 and Mode in the key-number slot, through BTRCALLID so that ClientId goes
    ''' along. Both buffers are freed after the call whatever it returns, and the return code is
    ''' passed through unchanged.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short
        ' The appended character is overwritten by the zero written at lFilePathLen - 2, so the
        ' engine sees the path ending in a zero byte.
        Dim lFilePath As String = Me.pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)
        Dim lFilePtr As IntPtr
        ' Counts bytes in the system default encoding, not characters, so a path with multi-byte
        ' characters still gets a large enough buffer.
        Dim lFilePathLen As Short = CType(System.Text.Encoding.Default.GetByteCount(lFilePath) + 1, Short)
        lFilePtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lFilePathLen)

        Dim lOwnerPtr As IntPtr
        Dim lOwnerNameLen As Short

        ' Trim is used only to test for a blank name; a non-blank name is sent as it stands,
        ' spaces included.
        If Me.pvOwnerName.Trim.Length = 0 Then
            lOwnerNameLen = 0
            lOwnerPtr = IntPtr.Zero
        Else
            lOwnerNameLen = CType(Me.pvOwnerName.Length + 1, Short)
            lOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lOwnerNameLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, lOwnerPtr, lOwnerNameLen - 1)
            ' Terminating zero placed directly after the copied name bytes.
            lybtrcom.Translate.Cmmn_WriteByte(lOwnerPtr, lOwnerNameLen - 1, 0)
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilePath), 0, lFilePtr, lFilePathLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(lFilePtr, lFilePathLen - 2, 0)

        ' Mode goes in the key-number slot, so OpenModes values such as Read_Only (-2) reach the
        ' engine unchanged.
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(0, Me.pvPB, lOwnerPtr, lOwnerNameLen, lFilePtr, 255, CType(Mode, Short), ClientId)

        ' Only a non-blank owner allocated memory, so the free is gated on its length and the zero
        ' pointer is never freed.
        If lOwnerNameLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(lOwnerPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lFilePtr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload but through BTRCALL, which takes no client identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim lFilePath As String = Me.pvDataPath + lybtrcom.Translate.Cmmn_GetChar(32)
        Dim lFilePtr As IntPtr
        Dim lFilePathLen As Short = CType(System.Text.Encoding.Default.GetByteCount(lFilePath) + 1, Short)
        lFilePtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lFilePathLen)

        Dim lOwnerPtr As IntPtr
        Dim lOwnerNameLen As Short

        If Me.pvOwnerName.Trim.Length = 0 Then
            lOwnerNameLen = 0
            lOwnerPtr = IntPtr.Zero
        Else
            lOwnerNameLen = CType(Me.pvOwnerName.Length + 1, Short)
            lOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lOwnerNameLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, lOwnerPtr, lOwnerNameLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(lOwnerPtr, lOwnerNameLen - 1, 0)
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilePath), 0, lFilePtr, lFilePathLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(lFilePtr, lFilePathLen - 2, 0)

        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(0, Me.pvPB, lOwnerPtr, lOwnerNameLen, lFilePtr, 255, CType(Mode, Short))

        If lOwnerNameLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(lOwnerPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lFilePtr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 1 with no data or key buffer; pvPB is the only link to the open file, so it must
    ''' be the same block that btrOpen used.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(1, Me.pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same close through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(1, Me.pvPB, Nothing, 0, Nothing, 0, 0)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Packs Fields into a fresh 60-byte buffer through StructtoDB and calls operation 2; on
    ''' success with a non-negative key number the key buffer goes to KBtoVar. The Try/Finally frees
    ''' both buffers even when StructtoDB throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            Me.StructtoDB(lDtaBfr)
            Dim lRtrnCd As Short
            lRtrnCd = lybtrcom.Func.BTRCALLID(2, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
            ' KeyName.NoCurrencyChange is -1, so the >= 0 test skips KBtoVar for it; a failed call
            ' also skips it and leaves Keys as they were.
            If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
            Return lRtrnCd
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        End Try
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            Me.StructtoDB(lDtaBfr)
            Dim lRtrnCd As Short
            lRtrnCd = lybtrcom.Func.BTRCALL(2, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
            Return lRtrnCd
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as btrInsert with operation 3; no position or record number is passed, so the
    ''' target record comes only from the state held in pvPB.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            Me.StructtoDB(lDtaBfr)
            Dim lRtrnCd As Short
            lRtrnCd = lybtrcom.Func.BTRCALLID(3, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
            Return lRtrnCd
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        End Try
    End Function

    ''' <summary>
    ''' Same update through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            Me.StructtoDB(lDtaBfr)
            Dim lRtrnCd As Short
            lRtrnCd = lybtrcom.Func.BTRCALL(3, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
            If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
            Return lRtrnCd
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 passes only pvPB; like btrUpdate it names no record itself and relies on the
    ''' state in that block.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(4, Me.pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
        Return lRtrnCd
    End Function

    Public Overridable Function btrDelete() As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(4, Me.pvPB, Nothing, 0, Nothing, 0, 0)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' No-lock shortcut: forwards with RecordLocks.NoRecordLock, so the operation code stays plain
    ''' 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read: VartoKB receives the key buffer and Key_nr before the call, and the operation
    ''' code is 5 plus the lock bias, for example 105 with Single_Wait_Record_Lock or 405 with
    ''' Multiple_No_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 5), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        ' Both helpers run only on success, so after any non-zero code Fields and Keys keep their
        ' previous values.
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same keyed read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 5), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 6 plus lock bias. A fresh key buffer is allocated and handed to VartoKB on every
    ''' call; the ByRef KeyBuffer overloads instead keep one buffer across calls.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, giving plain operation 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer: pass IntPtr.Zero first and the method allocates pbKBL bytes, hands
    ''' them to VartoKB and returns the pointer through KeyBuffer; later calls pass it back
    ''' unchanged, so the engine sees whatever the previous call left in it. The method never frees
    ''' KeyBuffer, so the caller must release it with Marshal.FreeHGlobal, and KBtoVar is never run,
    ''' so Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        ' A non-zero pointer must point to at least pbKBL bytes, because that length is passed to
        ' the engine.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        Else
            lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same buffer contract through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        Else
            lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 6), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock; a KeyBuffer allocated inside still comes back to the caller
    ''' through the ByRef.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus lock bias; otherwise identical to the matching btrGetNext overload,
    ''' including the fresh key buffer per call.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same buffer contract as the KeyBuffer overloads of btrGetNext: a zero pointer is allocated
    ''' and filled here and returned, any other pointer is reused as it is, and freeing it is the
    ''' caller's job.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        Else
            lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same buffer contract through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            Me.VartoKB(KeyBuffer, CType(Key_nr, Short))
            lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        Else
            lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 7), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If lRtrnCd = 0 Then
                Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, so the operation code is plain 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus lock bias; for example Single_No_Wait_Record_Lock (200) gives 208.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 8), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 8), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus lock bias, with the same VartoKB before and KBtoVar after success as
    ''' btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 9), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 9), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus lock bias; on failure neither Fields nor Keys change.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 10), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 10), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus lock bias. The keyed reads use base codes 5 to 13, all below 100, so
    ''' adding a lock bias that is a multiple of 100 never mixes the two.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 11), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 11), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus lock bias; unlike the reads from btrGetEqual to btrGetLessThanOrEqual it
    ''' skips VartoKB, so the key buffer only carries the result that KBtoVar receives after
    ''' success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 12), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 12), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus lock bias, with the same output-only key buffer as btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 13), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 13), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then
            Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
            Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1 and no ClientId overload. On success it reads fixed offsets
    ''' of the data buffer: an Int16 record length at 0, an Int16 page size at 2, one byte each for
    ''' index count and file version at 4 and 5, and an Int32 record count at 6; on failure
    ''' pvStatInfo keeps its previous values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(15, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, (-1))
        If lRtrnCd = 0 Then Me.pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 0)                                'RecordLength
        If lRtrnCd = 0 Then Me.pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 2)                                    'PageSize
        If lRtrnCd = 0 Then Me.pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(lDtaBfr, 4)                                  'NrOfIndexes
        If lRtrnCd = 0 Then Me.pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(lDtaBfr, 5)                                  'FileVersion
        If lRtrnCd = 0 Then Me.pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(lDtaBfr, 6)                                 'RecordCount
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated byte string in the key-buffer slot with operation 17.
    ''' It passes Nothing for the position block, so it uses none of this instance's file state.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        ' The buffer holds the encoded bytes plus one for the terminator; an empty Directory sends
        ' a single zero byte.
        Dim lBfrLen As Integer = System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1
        Dim lBfrPtr As IntPtr
        lBfrPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lBfrLen)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, lBfrPtr, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(lBfrPtr, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, lBfrPtr, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lBfrPtr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim lBfrLen As Integer = System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1
        Dim lBfrPtr As IntPtr
        lBfrPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lBfrLen)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, lBfrPtr, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(lBfrPtr, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, lBfrPtr, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lBfrPtr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot; on success the zero-terminated
    ''' ANSI text left in the pbKBL-byte key buffer becomes Directory, and on failure Directory is
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short
        Dim lKey As IntPtr
        lKey = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, lKey, Me.pbKBL, Disk_Drive_nr, ClientId)
        If lRtrnCd = 0 Then Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(lKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKey)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim lKey As IntPtr
        lKey = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, lKey, Me.pbKBL, Disk_Drive_nr)
        If lRtrnCd = 0 Then Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(lKey)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKey)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 22 with a data length of 4 and no key buffer; the result travels through the ByRef
    ''' Position argument. btrGetDirectRecord reads an Int32 at offset 0 of a Position pointer, so a
    ''' Position meant for it must point to at least four readable bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        Return lybtrcom.Func.BTRCALLID(22, Me.pvPB, Position, 4, Nothing, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return lybtrcom.Func.BTRCALL(22, Me.pvPB, Position, 4, Nothing, 0, 0)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, giving plain operation 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the four bytes at Position into the start of the data buffer before calling operation
    ''' 23 plus lock bias, so the same buffer carries the position into the call and, on success, is
    ''' decoded as a record. The key buffer is passed but neither filled before nor read after, so
    ''' Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(lDtaBfr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 23), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(lDtaBfr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 23), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, giving plain operation 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus lock bias with no key buffer and key number 0; Keys stays untouched and
    ''' only Fields is refreshed on success.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 24), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0, ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 24), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 27 with UnlockKey in the key-number slot. A zero Position sends data length 0, and
    ''' any other pointer is sent with length 4.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim lPositionLen As Short
        ' Nothing for an IntPtr is IntPtr.Zero, so both tests check the same zero pointer.
        If Position = Nothing OrElse Position = IntPtr.Zero Then lPositionLen = 0 Else lPositionLen = 4
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(27, Me.pvPB, Position, lPositionLen, Nothing, 0, CType(UnlockKey, Short), ClientId)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same unlock through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim lPositionLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then lPositionLen = 0 Else lPositionLen = 4
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(27, Me.pvPB, Position, lPositionLen, Nothing, 0, CType(UnlockKey, Short))
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Operation 30 with only pvPB; no owner name is sent, unlike btrOpen.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALLID(30, Me.pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Dim lRtrnCd As Short = lybtrcom.Func.BTRCALL(30, Me.pvPB, Nothing, 0, Nothing, 0, 0)
        Return lRtrnCd
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus lock bias; like the other step methods it passes no key buffer and
    ''' refreshes only Fields.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 33), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0, ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 33), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus lock bias; Fields keeps its previous values on a non-zero return.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 34), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0, ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 34), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus lock bias, the step-method counterpart of btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 35), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0, ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same step through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 35), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, Nothing, 0, 0)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Sizes the buffer at 62 bytes per entry of Fields_ext plus 2, hands it to VartoDB_ext and
    ''' calls operation 40. For 10 entries that is 622 bytes; the size must fit a Short, which
    ''' allows up to 528 entries (32738 bytes). If Fields_ext was never set, reading Length fails on
    ''' Nothing.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 62 * Me.pvFieldsExtr.Length + 2
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoDB_ext(lDtaBfr)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(40, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        ' KBtoVar follows the same rule as btrInsert: success and a non-negative key number.
        If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        ' AmountInserted is read from the first two bytes even when the call fails, so it is
        ' meaningful only after a return code of 0.
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim lDtaBfrLen As Short = 62 * Me.pvFieldsExtr.Length + 2
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoDB_ext(lDtaBfr)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(40, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If CType(Key_nr, Integer) >= 0 AndAlso lRtrnCd = 0 Then Me.KBtoVar(lKeyBfr, CType(Key_nr, Short))
        Me.pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer and calls operation 44 plus
    ''' lock bias; on success the same buffer holds a record and is decoded. Keys are not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(lDtaBfr, 0, Percentage)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(CType((CType(Lock_Bias, Short) + 44), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same read through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim lDtaBfrLen As Short = 60
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(lDtaBfr, 0, Percentage)
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(CType((CType(Lock_Bias, Short) + 44), Short), Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then Me.DBtoStruct(lDtaBfr, lDtaBfrLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' VartoKB receives the key buffer, operation 45 runs with a 4-byte data buffer, and on success
    ''' the Int16 at offset 0 is returned through Percentage; on failure Percentage keeps the value
    ''' the caller passed in.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short
        Dim lDtaBfrLen As Short = 4
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALLID(45, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short), ClientId)
        If lRtrnCd = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Same call through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim lDtaBfrLen As Short = 4
        Dim lDtaBfr As IntPtr
        lDtaBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lDtaBfrLen)
        Dim lKeyBfr As IntPtr
        lKeyBfr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Me.VartoKB(lKeyBfr, CType(Key_nr, Short))
        Dim lRtrnCd As Short
        lRtrnCd = lybtrcom.Func.BTRCALL(45, Me.pvPB, lDtaBfr, lDtaBfrLen, lKeyBfr, Me.pbKBL, CType(Key_nr, Short))
        If lRtrnCd = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(lDtaBfr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lKeyBfr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lDtaBfr)
        Return lRtrnCd
    End Function

    ''' <summary>
    ''' Passed in the key-number slot of operation 0; Normal is 0 and every other mode is negative.
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = 0
        Accelerated = (-1)
        Read_Only = (-2)
        Verify = (-3)
        Exclusive = (-4)
        Single_Engine_File_Sharing = (-32)
        Multi_Engine_File_Sharing = (-64)
    End Enum

    ''' <summary>
    ''' Added to the base operation code and never passed on its own; the multiples of 100 keep base
    ''' and lock apart, so Multiple_Wait_Record_Lock with btrGetLast gives 313.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Key0 is the only index named here; NoCurrencyChange is -1, which makes btrInsert, btrUpdate
    ''' and btrInsertExtended skip KBtoVar.
    ''' </summary>
    Public Enum KeyName As Integer
        Key0 = 0
        NoCurrencyChange = (-1)
    End Enum

    ''' <summary>
    ''' Passed as the key number of operation 27; SingleRecordLock is 0 and the multiple-lock forms
    ''' are negative.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = (-1)
        AllMultipleRecordLocks = (-2)
    End Enum
End Class
