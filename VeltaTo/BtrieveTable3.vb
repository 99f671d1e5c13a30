' Wraps one file of 74-byte records reached through BTRCALL and BTRCALLID, copying each record
' between unmanaged buffers and the observable FieldsClass held in pvFields. On reads, the engine
' fills a 74-byte buffer. DBtoStruct marshals it into FieldsClass_priv, unpacks the two-byte
' packed-decimal number and turns the char arrays into strings, and KBtoVar decodes any returned
' key into pvKeys. On writes, btrInsert and btrUpdate run StructtoDB in the other direction before
' the call. The same pvPB array is passed from btrOpen through btrClose and every operation
' between, so one instance works with one open file at a time. Each operation comes as a pair that
' differs only in whether a ClientId array is routed through BTRCALLID, lock-taking reads add a
' RecordLocks value to the operation code, and results are copied back only when the returned
' status is 0.
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class BtrieveTable3

#Region "Fields Structure"

    ''' <summary>
    ''' Byte-exact image of one record. Pack 1 stops padding between members, and CharSet.Ansi
    ''' marshals each Char as a single byte, so 2 + 1 + 20 + 1 + 50 adds up to exactly 74. That
    ''' matches Size and the iDataLen of 74 used by every single-record call. Reordering or resizing
    ''' any member shifts every later field in the buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=74)> _
    Friend Structure FieldsClass_priv
#Region "add fields"
        ''' <summary>
        ''' Two bytes of packed decimal: byte 0 holds two digit nibbles and byte 1 holds the last
        ''' digit in its high nibble and the sign in its low nibble. DBtoStruct decodes this layout
        ''' and StructtoDB encodes it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend PackedTransactionNumber As Byte()
        ''' <summary>
        ''' One-byte marker in front of the 20-character text; StructtoDB always writes 0 here and
        ''' DBtoStruct never reads it.
        ''' </summary>
        Friend z_002_arscbez_nullable As Byte
        ''' <summary>
        ''' Fixed 20 characters. StructtoDB space-pads shorter text to this width, so reads return
        ''' the trailing spaces unless pvTrimStrings is set.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend DescriptionChars As Char()
        ''' <summary>
        ''' One-byte marker in front of the 50-character text, written as 0 by StructtoDB and
        ''' ignored when reading.
        ''' </summary>
        Friend z_023_filler_nullable As Byte
        ''' <summary>
        ''' Fixed 50 characters, padded and trimmed by the same rules as DescriptionChars.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend FillerChars As Char()
#Region "initializations"
        ''' <summary>
        ''' Only the packed array needs sizing: ReDim with upper bound 1 gives the two elements that
        ''' StructtoDB indexes directly at 0 and 1. Without this call the array is Nothing and the
        ''' first encode throws. The char arrays are replaced wholesale by StructtoDB, and the whole
        ''' struct is replaced by PtrToStructure on each read, so they need no setup here.
        ''' </summary>
        Friend Sub initi()
            ReDim PackedTransactionNumber(1)
        End Sub
#End Region
#End Region
    End Structure

    ''' <summary>
    ''' Managed copy of one record that raises PropertyChanged for data binding. DBtoStruct fills it
    ''' through the setters, so loading a record raises one event for each property whose value
    ''' differs from the record that was there before.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "get/set fields"
        ''' <summary>
        ''' Decimal holder for the packed field; StructtoDB stores only its rounded whole part and
        ''' only its last three digits.
        ''' </summary>
        Private fldarsctransnr_priv As Decimal = 0
        Public Property fldarsctransnr() As Decimal
            Get
                Return fldarsctransnr_priv
            End Get
            Set(ByVal value As Decimal)
                ' The event fires only on a real change, so rereading an identical record raises
                ' nothing and leaves the backing field untouched.
                If value <> fldarsctransnr_priv Then
                    fldarsctransnr_priv = value
                    OnPropertyChanged("fldarsctransnr")
                End If
            End Set
        End Property
        Private fldarscbez_priv As String = String.Empty
        Public Property fldarscbez() As String
            Get
                Return fldarscbez_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so switching
                ' between the two neither stores the new value nor raises the event.
                If value <> fldarscbez_priv Then
                    fldarscbez_priv = value
                    OnPropertyChanged("fldarscbez")
                End If
            End Set
        End Property
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                ' Same change test as fldarscbez; a Nothing stored here reaches StructtoDB, which
                ' calls PadRight on it.
                If value <> fldfiller_priv Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
#End Region

#Region "OnPropertyChanged"

        ''' <summary>
        ''' Bound views listen here; the event carries the property name as text, so the names
        ''' passed to OnPropertyChanged must match the property names exactly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend so code in the assembly can raise the event for a name without going
        ''' through a setter; the setters above use it only after storing the new value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

#End Region

    End Class

#End Region

#Region "Keys"

    ''' <summary>
    ''' Holds the key value last returned by the engine. KBtoVar writes it after successful keyed
    ''' reads, inserts and updates, and the Keys property hands out this same instance.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' One segment of the primary key, holding a Decimal decoded from the same two-byte packed
        ''' layout as the record's number.
        ''' </summary>
        Public Class KeySegment
            Private sgm00_arsctransnr_priv As Decimal = 0
            Public Property sgm00_arsctransnr() As Decimal
                Get
                    Return Me.sgm00_arsctransnr_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm00_arsctransnr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created with the instance so KBtoVar can write into it without a null check; replacing
        ''' it through the setter or through Keys changes where later key values land.
        ''' </summary>
        Private idx00_key0_priv As New KeySegment
        Public Property idx00_key0() As KeySegment
            Get
                Return Me.idx00_key0_priv
            End Get
            Set(ByVal value As KeySegment)
                Me.idx00_key0_priv = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Decodes the key buffer the engine returned into pvKeys for the given key number. Only
    ''' PrimaryKey is handled; any other number falls through the Select and leaves pvKeys
    ''' unchanged. The decoding matches DBtoStruct but reads unmanaged memory directly instead of a
    ''' marshalled array.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        Select Case pKey

            Case KeyName.PrimaryKey

                Dim ptmp As Integer
                Dim jcount As Integer
                Dim istr As New StringBuilder(2)
                Dim itmp As Integer

                ' The high nibble of byte 1 is the last digit. Each digit is inserted at index 0,
                ' so the string is built from right to left. The division is exact because the
                ' mask leaves a multiple of 16.
                itmp = (Cmmn_ReadByte(pPtr4, 1) And &HF0) / 16
                istr.Insert(0, itmp)
                ' A single pass over byte 0 pushes its low nibble and then its high nibble to the
                ' front, giving all three digits in reading order. Example: bytes hex 12 3D yield
                ' 3, then 2, then 1, which builds "123".
                For jcount = 2 To 2
                    ptmp = Marshal.ReadByte(pPtr4, 2 - jcount)
                    itmp = ptmp And &HF
                    istr.Insert(0, itmp)
                    itmp = (ptmp And &HF0) / 16
                    istr.Insert(0, itmp)
                Next
                ' Each nibble is inserted as its decimal text, so for nibbles 0 to 9 the string is
                ' exactly three digit characters and Parse yields a value from 0 to 999.
                Me.pvKeys.idx00_key0.sgm00_arsctransnr = Decimal.Parse(istr.ToString)
                ' Only a sign nibble of 13 (hex D) negates the value; C or any other sign reads as
                ' positive. Example: hex 12 3D decodes to -123, while 12 3C decodes to 123.
                itmp = Cmmn_ReadByte(pPtr4, 1) And &HF
                If itmp = 13 Then
                    Me.pvKeys.idx00_key0.sgm00_arsctransnr = Decimal.Negate(Me.pvKeys.idx00_key0.sgm00_arsctransnr)
                End If

        End Select
    End Sub

#End Region

#Region "DBtoStruct"

    ''' <summary>
    ''' Turns a record buffer from the engine into pvFields. The whole buffer is marshalled into
    ''' pvFieldsIntern, the packed number is unpacked, and both char arrays become strings. Callers
    ''' run it only after a status of 0, because on failure the freshly allocated buffer holds no
    ''' record. Every assignment goes through a FieldsClass setter, so bound views see each changed
    ''' field.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' Replaces the whole internal struct, so the array sized by initi is superseded by a fresh
        ' two-element array from the marshaller. The layout, not the buffer length, decides that
        ' 74 bytes are read.
        Me.pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim ptmp As Integer
        Dim jcount As Integer
        Dim istr As New StringBuilder(2)
        Dim itmp As Integer

        ' Same nibble walk as KBtoVar, applied to the marshalled packed array: the high nibble of
        ' byte 1 is placed first, and byte 0's nibbles are then pushed in front of it.
        itmp = (Me.pvFieldsIntern.PackedTransactionNumber(1) And &HF0) / 16
        istr.Insert(0, itmp)
        For jcount = 2 To 2
            ptmp = pvFieldsIntern.PackedTransactionNumber(2 - jcount)
            itmp = ptmp And &HF
            istr.Insert(0, itmp)
            itmp = (ptmp And &HF0) / 16
            istr.Insert(0, itmp)
        Next
        ' Set through the property so a value different from the previous record raises
        ' PropertyChanged.
        Me.pvFields.fldarsctransnr = Decimal.Parse(istr.ToString)
        ' A sign nibble of 13 makes the value negative, mirroring the D that StructtoDB writes for
        ' negative numbers.
        itmp = Me.pvFieldsIntern.PackedTransactionNumber(1) And &HF
        If itmp = 13 Then
            Me.pvFields.fldarsctransnr = Decimal.Negate(Me.pvFields.fldarsctransnr)
        End If

        ' Trim removes whitespace at both ends, so leading spaces in the stored text are lost too
        ' when trimming is on. With trimming off the result is always exactly 20 characters,
        ' trailing padding included.
        If (Me.pvTrimStrings) Then
            Me.pvFields.fldarscbez = New String(Me.pvFieldsIntern.DescriptionChars).Trim
        Else
            Me.pvFields.fldarscbez = New String(Me.pvFieldsIntern.DescriptionChars)
        End If

        ' The 50-character field follows the same trimming rule, giving exactly 50 characters when
        ' trimming is off.
        If (Me.pvTrimStrings) Then
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerChars).Trim
        Else
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerChars)
        End If
    End Sub

#End Region

#Region "StructtoDB"

    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and marshals it into the unmanaged buffer at pPtr2,
    ''' which must hold at least 74 bytes. btrInsert and btrUpdate call it before handing that
    ''' buffer to the engine.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim ptmp As Integer
        Dim jcount As Integer
        Dim istr As String
        Dim itmp As Integer
        Dim iVorz As Integer
        Dim iValue As Integer

        ' The F0 format rounds to a whole number, so fractions never reach the packed field. The
        ' sign is read from this text before the digit filter removes it.
        istr = Me.pvFields.fldarsctransnr.ToString("F0")
        ' D marks a negative number and C anything else, matching DBtoStruct, which treats only D
        ' as negative.
        If istr(0) = "-" Then
            iVorz = &HD
        Else
            iVorz = &HC
        End If
        ' Walking from the end lets Remove drop the minus sign and any other non-digit without
        ' shifting the indexes still to be visited.
        jcount = istr.Length - 1
        Do While jcount >= 0
            If Cmmn_IsDigit(istr(jcount)) = False Then
                istr = istr.Remove(jcount, 1)
            End If
            jcount -= 1
        Loop
        ptmp = 0
        ' The last digit goes into the high nibble of byte 1, beside the sign. Example: 123 gives
        ' 3 × 16 + 12 = 60, hex 3C.
        iValue = Cmmn_ChrToInt(istr(istr.Length - 1))
        Me.pvFieldsIntern.PackedTransactionNumber(1) = CType(CType(iVorz, Integer) + (CType(iValue, Integer) * 16), Byte)
        ' The remaining digits are paired from the right into earlier bytes. With only byte 0
        ' left, the loop body runs at most once. Example: for "123" the digits 2 and 1 give 1 × 16
        ' + 2 = hex 12 in byte 0, so 123 is stored as 12 3C.
        jcount = istr.Length - 2
        ' ptmp drops to -1 after the first pair, which ends the loop. Example: for 1234, byte 0
        ' becomes hex 23 and the leading 1 is not stored, so a later read returns 234; only the
        ' last three digits fit.
        Do While (jcount > 0) And (ptmp >= 0)
            itmp = Cmmn_ChrToInt(istr(jcount))
            iValue = Cmmn_ChrToInt(istr(jcount - 1))
            Me.pvFieldsIntern.PackedTransactionNumber(ptmp) = CType(CType(itmp, Integer) + (CType(iValue, Integer) * 16), Byte)
            ptmp -= 1
            jcount -= 2
        Loop
        ' An odd leftover digit fills byte 0 alone, in its low nibble. Example: 45 skips the loop
        ' because jcount is 0, then byte 0 gets 4, so 45 is stored as hex 04 5C.
        If jcount >= 0 And ptmp >= 0 Then
            Me.pvFieldsIntern.PackedTransactionNumber(ptmp) = CType(Cmmn_ChrToInt(istr(jcount)), Byte)
            ptmp -= 1
        End If
        ptmp = ptmp
        ' pvFieldsIntern persists between calls, so any byte the steps above did not reach is
        ' zeroed here; otherwise a digit from an earlier value would remain. Example: 7 sets only
        ' byte 1 to hex 7C, and this loop clears byte 0 to give 00 7C.
        Do While ptmp >= 0
            Me.pvFieldsIntern.PackedTransactionNumber(ptmp) = 0
            ptmp -= 1
        Loop

        ' Both one-byte markers are always written as 0, whatever was read earlier.
        Me.pvFieldsIntern.z_002_arscbez_nullable = 0
        ' PadRight only lengthens, so text shorter than 20 characters is filled with spaces to the
        ' fixed width. fldarscbez must not be Nothing here, because PadRight is called on it
        ' directly.
        Me.pvFieldsIntern.DescriptionChars = Me.pvFields.fldarscbez.PadRight(20).ToCharArray

        Me.pvFieldsIntern.z_023_filler_nullable = 0
        ' The 50-character field is filled with spaces the same way and has the same rule against
        ' Nothing.
        Me.pvFieldsIntern.FillerChars = Me.pvFields.fldfiller.PadRight(50).ToCharArray

        ' Writes the finished 74-byte layout into the caller's buffer. pvFieldsIntern keeps the
        ' encoded values until the next read replaces it.
        Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub

#End Region

#Region "internal data"

    ''' <summary>
    ''' The same 128-byte array is passed to btrOpen and to every later file operation, so whatever
    ''' the engine writes there on one call is seen by the next. One instance therefore works with
    ''' one open file at a time.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length given for every key buffer and directory buffer, and the size allocated for each of
    ''' them.
    ''' </summary>
    Private pbKBL As Short = 255S
    Private pvStBld As New StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default file location. The DataPath constructors keep only its file-name part, and btrOpen
    ''' reads the field again on every call.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kaarscsql.mkd"
    ''' <summary>
    ''' Directory text sent by btrSetDirectory and replaced by btrGetDirectory on success.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen; an empty or all-space value means no owner buffer is sent.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Affects reads only: DBtoStruct trims when it is True, while StructtoDB pads whatever its
    ''' value.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Record object filled by every single-record read and encoded by every single-record write;
    ''' replacing it through Fields changes which object later reads update and which raises the
    ''' events.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended, which sizes its buffer from this array's Length; it stays
    ''' Nothing until set through Fields_ext.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Working copy of the raw layout that persists between calls, which is why StructtoDB zeroes
    ''' the packed bytes it does not fill.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Updated only by btrInsertExtended, after each call whatever its status.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Updated only by btrGetStat, and only on success; otherwise the earlier values remain.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

#Region "initializations"
    ''' <summary>
    ''' Every constructor calls initi, because StructtoDB indexes PackedTransactionNumber directly
    ''' and would throw on a Nothing array.
    ''' </summary>
    Public Sub New()
        Me.pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Trim_Strings only sets the read-time trimming flag, which TrimStrings can change later.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String)
        ' Path.Combine joins the given directory with the default file name. Example: a directory
        ' "data" and a default name "t.mkd" give data\t.mkd. If DataPath is Nothing, Combine
        ' throws.
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal DataPath As String, _
                   ByVal Trim_Strings As Boolean)
        ' Same path rule as the one-argument DataPath constructor, with trimming set as well.
        Me.pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(Me.pvDataPath))
        Me.pvTrimStrings = Trim_Strings
        Me.pvFieldsIntern.initi()
    End Sub
#End Region

#End Region

#Region "public properties"

    ''' <summary>
    ''' Key number passed to the engine. The negative NoCurrencyChange makes btrInsert, btrUpdate
    ''' and btrInsertExtended skip KBtoVar, and KBtoVar decodes only PrimaryKey.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Sent unchanged, converted to Short, in the key-number slot of the open call.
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
    ''' Sent as the key-number argument of btrUnlock.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Added to a read's operation code. Example: btrGetEqual with Single_No_Wait_Record_Lock sends
    ''' 5 + 200 = 205, while NoRecordLock leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passes straight through to pvFields, so reading and writing here or through Fields reaches
    ''' the same object and raises the same events.
    ''' </summary>
    Public Property fldarsctransnr() As Decimal
        Get
            Return pvFields.fldarsctransnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsctransnr = value
        End Set
    End Property
    Public Property fldarscbez() As String
        Get
            Return pvFields.fldarscbez
        End Get
        Set(ByVal value As String)
            pvFields.fldarscbez = value
        End Set
    End Property
    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Read at each btrOpen; changing it after the file is open does not affect the open file,
    ''' because no other operation uses it.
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
    ''' Used only by btrOpen.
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
    ''' Input to btrSetDirectory and output of btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live instance that KBtoVar writes, so holding it and reading it after a call
    ''' shows the newest key.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live record object that every single-record read updates.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before btrInsertExtended, which reads its Length to size the buffer.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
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

#End Region

#Region "Btrieve functions"

    ''' <summary>
    ''' Opens pvDataPath with operation 0. The path and an optional owner are copied into
    ''' zero-terminated unmanaged buffers and passed with pvPB, the path buffer sitting in the
    ''' key-buffer slot with a stated length of 255 and the mode in the key-number slot. Both
    ''' buffers are freed after the call.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes _
                                        , ByVal ClientId() As Byte) As Short
        ' One character from Cmmn_GetChar is appended to the path before it is encoded.
        Dim DBName As String = pvDataPath + Cmmn_GetChar(32I)
        Dim iOwnChr As Short
        Dim iDBChr As Short
        Dim gHOwn As IntPtr
        Dim oDbNamePtr As IntPtr

        ' The buffer holds the encoded path plus one byte. Encoding.Default counts bytes, so
        ' multi-byte characters are included in the size. The sum is narrowed to Short, so an
        ' encoded path above 32766 bytes throws OverflowException.
        iDBChr = System.Text.Encoding.Default.GetByteCount(DBName) + 1S
        oDbNamePtr = Marshal.AllocHGlobal(iDBChr)
        ' An empty or all-space owner sends a null pointer with length 0, and the free after the
        ' call is skipped for it.
        If Me.pvOwnerName.Trim().Length = 0S Then
            iOwnChr = 0S
            gHOwn = IntPtr.Zero
        Else
            ' The owner length counts characters, with one extra byte for the terminator written
            ' at index iOwnChr - 1. Example: "abc" gives a 4-byte buffer with 3 copied bytes and a
            ' zero at offset 3.
            iOwnChr = Me.pvOwnerName.Length + 1S
            gHOwn = Marshal.AllocHGlobal(iOwnChr)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, gHOwn, iOwnChr - 1S)
            Cmmn_WriteByte(gHOwn, iOwnChr - 1S, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(DBName), 0, oDbNamePtr, iDBChr - 1S)
        ' The zero goes at iDBChr - 2, over the last copied byte, which is the appended character
        ' when that character encodes to one byte. Example: a 9-character ANSI path plus the
        ' appended character encodes to 10 bytes, iDBChr is 11, and the zero lands at offset 9.
        Cmmn_WriteByte(oDbNamePtr, iDBChr - 2S, 0)

        ' The mode is passed in the key-number slot as a Short, so every OpenModes value travels
        ' as its plain negative or zero number.
        Dim iRet As Short = BTRCALLID(0S, Me.pvPB, gHOwn, iOwnChr, oDbNamePtr, 255S, CType(Mode, Short), ClientId)

        'free marshal variables
        If iOwnChr > 0S Then Marshal.FreeHGlobal(gHOwn)
        Marshal.FreeHGlobal(oDbNamePtr)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim DBName As String = pvDataPath + Cmmn_GetChar(32I)
        Dim iOwnChr As Short
        Dim iDBChr As Short
        Dim gHOwn As IntPtr
        Dim oDbNamePtr As IntPtr

        iDBChr = System.Text.Encoding.Default.GetByteCount(DBName) + 1S
        oDbNamePtr = Marshal.AllocHGlobal(iDBChr)
        If Me.pvOwnerName.Trim().Length = 0S Then
            iOwnChr = 0S
            gHOwn = IntPtr.Zero
        Else
            iOwnChr = Me.pvOwnerName.Length + 1S
            gHOwn = Marshal.AllocHGlobal(iOwnChr)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, gHOwn, iOwnChr - 1S)
            Cmmn_WriteByte(gHOwn, iOwnChr - 1S, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(DBName), 0, oDbNamePtr, iDBChr - 1S)
        Cmmn_WriteByte(oDbNamePtr, iDBChr - 2S, 0)

        Dim iRet As Short = BTRCALL(0S, Me.pvPB, gHOwn, iOwnChr, oDbNamePtr, 255S, CType(Mode, Short))

        'free marshal variables
        If iOwnChr > 0S Then Marshal.FreeHGlobal(gHOwn)
        Marshal.FreeHGlobal(oDbNamePtr)

        Return iRet
    End Function

    ''' <summary>
    ''' Operation 1 with pvPB only; no data or key buffer is sent.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(1S, Me.pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Operation 1 through BTRCALL, with the same empty buffers.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Return BTRCALL(1S, Me.pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Encodes pvFields with StructtoDB into a 74-byte buffer and sends operation 2. On success
    ''' with a non-negative key number, the returned key is decoded into pvKeys. Finally frees both
    ''' buffers even if encoding or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName _
                                          , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        ' Nothing is written into the key buffer before the call; its contents are read only
        ' afterwards, by KBtoVar.
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Try
            StructtoDB(gHData)

            Dim iRet As Short = BTRCALLID(2S _
                                   , Me.pvPB _
                                   , gHData _
                                   , iDataLen _
                                   , gHkey _
                                   , Me.pbKBL _
                                   , CType(Key_nr, Short) _
                                   , ClientId)
            ' NoCurrencyChange skips decoding, so pvKeys keeps its previous value, and a non-zero
            ' status leaves it untouched too.
            If (CType(Key_nr, Short) >= 0S) _
                    AndAlso iRet = 0S Then
                KBtoVar(gHkey, CType(Key_nr, Short))
            End If

            Return iRet
        Finally
            Marshal.FreeHGlobal(gHkey)
            Marshal.FreeHGlobal(gHData)
        End Try

    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Try
            StructtoDB(gHData)

            Dim iRet As Short = BTRCALL(2S _
                                   , Me.pvPB _
                                   , gHData _
                                   , iDataLen _
                                   , gHkey _
                                   , Me.pbKBL _
                                   , CType(Key_nr, Short))
            If (CType(Key_nr, Short) >= 0S) _
                    AndAlso iRet = 0S Then
                KBtoVar(gHkey, CType(Key_nr, Short))
            End If

            Return iRet
        Finally
            Marshal.FreeHGlobal(gHkey)
            Marshal.FreeHGlobal(gHData)
        End Try

    End Function

    ''' <summary>
    ''' Same shape as btrInsert, with operation 3: the record image comes from StructtoDB, and the
    ''' key buffer is decoded only on success with a non-negative key number.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName _
                                          , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Try
            StructtoDB(gHData)

            Dim iRet As Short = BTRCALLID(3S _
                                   , Me.pvPB _
                                   , gHData _
                                   , iDataLen _
                                   , gHkey _
                                   , Me.pbKBL _
                                   , CType(Key_nr, Short) _
                                   , ClientId)
            If (CType(Key_nr, Short) >= 0S) _
                    AndAlso iRet = 0S Then
                KBtoVar(gHkey, CType(Key_nr, Short))
            End If

            Return iRet
        Finally
            Marshal.FreeHGlobal(gHkey)
            Marshal.FreeHGlobal(gHData)
        End Try

    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Try
            StructtoDB(gHData)

            Dim iRet As Short = BTRCALL(3S _
                                   , Me.pvPB _
                                   , gHData _
                                   , iDataLen _
                                   , gHkey _
                                   , Me.pbKBL _
                                   , CType(Key_nr, Short))
            If (CType(Key_nr, Short) >= 0S) _
                    AndAlso iRet = 0S Then
                KBtoVar(gHkey, CType(Key_nr, Short))
            End If

            Return iRet
        Finally
            Marshal.FreeHGlobal(gHkey)
            Marshal.FreeHGlobal(gHData)
        End Try

    End Function

    ''' <summary>
    ''' Operation 4 sends pvPB alone, with no record data and no key.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(4S, Me.pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Operation 4 through BTRCALL, with the same empty buffers.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Return BTRCALL(4S, Me.pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Shortcut using NoRecordLock, so the code sent stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName _
                                            , ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed lookup. VartoKB prepares the key buffer for the key number, and the engine receives 5
    ''' plus the lock bias. On success the record is decoded into pvFields and the returned key into
    ''' pvKeys; on a non-zero status both keep their earlier values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName _
                                            , ByVal Lock_Bias As RecordLocks _
                                            , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        ' Example: Multiple_Wait_Record_Lock sends 5 + 300 = 305.
        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 5S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        ' Decoding has to happen before the frees below, because DBtoStruct and KBtoVar read
        ' straight from these buffers.
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName _
                                            , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 5S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias. As in btrGetEqual, the key buffer is allocated fresh and
    ''' filled by VartoKB on every call, so nothing from the previous call's key buffer is carried
    ''' over. The KeyBuffer overloads keep one buffer across calls instead.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByVal Lock_Bias As RecordLocks _
                                           , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 6S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 6S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut for the fresh-buffer form.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keeps one key buffer across calls. If KeyBuffer is IntPtr.Zero, a 255-byte buffer is
    ''' allocated, filled by VartoKB and handed back through the ByRef parameter; otherwise the
    ''' existing buffer is sent as the previous call left it. The method never frees KeyBuffer, so
    ''' the caller owns it and must release it with Marshal.FreeHGlobal. pvKeys is not updated; the
    ''' key stays only in KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByRef KeyBuffer As IntPtr _
                                           , ByVal Lock_Bias As RecordLocks _
                                           , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim iRetVal As Short
        ' Only the first call of a sequence allocates; later calls pass back the pointer this
        ' branch stored.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

            VartoKB(KeyBuffer, CType(Key_nr, Short))
            iRetVal = CType(BTRCALLID(CType(Lock_Bias, Short) + 6S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short) _
                             , ClientId), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        Else
            ' Reused buffer: VartoKB is not called, so whatever the previous call left in the
            ' buffer is sent unchanged.
            iRetVal = CType(BTRCALLID(CType(Lock_Bias, Short) + 6S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short) _
                             , ClientId), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        End If

        ' Only the data buffer is freed here; KeyBuffer outlives the call.
        Marshal.FreeHGlobal(gHData)

        Return iRetVal
    End Function

    ''' <summary>
    ''' Same ownership rules as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByRef KeyBuffer As IntPtr _
                                           , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim iRetVal As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

            VartoKB(KeyBuffer, CType(Key_nr, Short))
            iRetVal = CType(BTRCALL(CType(Lock_Bias, Short) + 6S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short)), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        Else
            iRetVal = CType(BTRCALL(CType(Lock_Bias, Short) + 6S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short)), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        End If

        Marshal.FreeHGlobal(gHData)

        Return iRetVal
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut. KeyBuffer is passed on ByRef, so a new allocation still reaches the
    ''' caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByRef KeyBuffer As IntPtr _
                                           , ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut through BTRCALL, passing KeyBuffer on ByRef in the same way.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
                                           , ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias, with a fresh key buffer filled by VartoKB, decoded into
    ''' pvFields and pvKeys on success.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByVal Lock_Bias As RecordLocks _
                                               , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 7S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 7S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut for the fresh-buffer form.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' KeyBuffer form of operation 7, with the same allocation and ownership rules as the matching
    ''' btrGetNext and no update to pvKeys.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByRef KeyBuffer As IntPtr _
                                               , ByVal Lock_Bias As RecordLocks _
                                               , ByVal ClientId() As Byte) As Short
        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim iRetVal As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

            VartoKB(KeyBuffer, CType(Key_nr, Short))
            iRetVal = CType(BTRCALLID(CType(Lock_Bias, Short) + 7S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short) _
                             , ClientId), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        Else
            iRetVal = CType(BTRCALLID(CType(Lock_Bias, Short) + 7S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short) _
                             , ClientId), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        End If

        Marshal.FreeHGlobal(gHData)

        Return iRetVal
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByRef KeyBuffer As IntPtr _
                                               , ByVal Lock_Bias As RecordLocks) As Short
        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim iRetVal As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

            VartoKB(KeyBuffer, CType(Key_nr, Short))
            iRetVal = CType(BTRCALL(CType(Lock_Bias, Short) + 7S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short)), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        Else
            iRetVal = CType(BTRCALL(CType(Lock_Bias, Short) + 7S _
                             , pvPB _
                             , gHData _
                             , iDataLen _
                             , KeyBuffer _
                             , Me.pbKBL _
                             , CType(Key_nr, Short)), Short)

            If iRetVal = 0S Then
                DBtoStruct(gHData, iDataLen)
            End If
        End If

        Marshal.FreeHGlobal(gHData)

        Return iRetVal
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, passing KeyBuffer on ByRef so an allocation reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByRef KeyBuffer As IntPtr _
                                               , ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
                                               , ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName _
                                              , ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias, with the same key preparation and decoding as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName _
                                              , ByVal Lock_Bias As RecordLocks _
                                              , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 8S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName _
                                              , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 8S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName _
                                                         , ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias; the record and key are decoded only when the status is 0.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName _
                                                         , ByVal Lock_Bias As RecordLocks _
                                                         , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 9S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName _
                                                         , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 9S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName _
                                               , ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias, prepared with VartoKB and decoded like btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName _
                                               , ByVal Lock_Bias As RecordLocks _
                                               , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 10S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName _
                                               , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 10S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName _
                                                      , ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same buffer handling as the other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName _
                                                      , ByVal Lock_Bias As RecordLocks _
                                                      , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 11S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName _
                                                      , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 11S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName _
                                            , ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. Unlike the searching reads it does not call VartoKB, so the
    ''' key buffer goes out uninitialized, and KBtoVar reads back what the engine wrote only on
    ''' success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName _
                                            , ByVal Lock_Bias As RecordLocks _
                                            , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 12S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName _
                                            , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 12S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName _
                                           , ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst, it prepares no key and decodes the
    ''' returned key only on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName _
                                           , ByVal Lock_Bias As RecordLocks _
                                           , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 13S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName _
                                           , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 13S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Operation 15 with -1 in the key-number slot. On success it reads fixed offsets of the data
    ''' buffer into pvStatInfo: an Int16 record length at 0, an Int16 page size at 2, one byte each
    ''' for the index count and file version at 4 and 5, and an Int32 record count at 6. On failure
    ''' pvStatInfo keeps its earlier values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        Dim gHkey As IntPtr
        gHdat = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        Dim iret As Short = BTRCALL(15S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , -1S)

        If iret = 0S Then
            Me.pvStatInfo.RecordLength = Cmmn_ReadInt16(gHdat, 0)
        End If
        If iret = 0S Then
            Me.pvStatInfo.PageSize = Cmmn_ReadInt16(gHdat, 2)
        End If
        If iret = 0S Then
            Me.pvStatInfo.NrOfIndexes = Cmmn_ReadByte(gHdat, 4)
        End If
        If iret = 0S Then
            Me.pvStatInfo.FileVersion = Cmmn_ReadByte(gHdat, 5)
        End If
        If iret = 0S Then
            Me.pvStatInfo.RecordCount = Cmmn_ReadInt32(gHdat, 6)
        End If


        ' The key buffer is allocated for the call but never read; both buffers are freed whatever
        ' the status.
        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHdat)

        Return iret
    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string. An empty Directory sends a one-byte
    ''' buffer holding only the terminator; a Directory of Nothing throws.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        Dim gHDir As IntPtr

        ' The buffer is the encoded byte count plus one. The bytes fill offsets 0 to count - 1,
        ' and the zero goes at offset count. Example: a directory that encodes to 5 bytes gives a
        ' 6-byte buffer with the terminator at offset 5.
        gHDir = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, gHDir, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        Cmmn_WriteByte(gHDir, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)

        ' Operation 17 sends no position block and no data buffer; the path travels in the
        ' key-buffer slot with length 0.
        Dim iRet As Short = BTRCALLID(17S _
                               , Nothing _
                               , IntPtr.Zero _
                               , 0S _
                               , gHDir _
                               , 0S _
                               , 0S _
                               , ClientId)

        Marshal.FreeHGlobal(gHDir)

        Return iRet
    End Function

    Public Overridable Function btrSetDirectory() As Short

        Dim gHDir As IntPtr

        ' Same zero-terminated layout as the ClientId overload, with the same Nothing rule.
        gHDir = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, gHDir, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        Cmmn_WriteByte(gHDir, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)

        ' Operation 17 through BTRCALL, with the same empty position block and data slots.
        Dim iRet As Short = BTRCALL(17S _
                               , Nothing _
                               , IntPtr.Zero _
                               , 0S _
                               , gHDir _
                               , 0S _
                               , 0S)

        Marshal.FreeHGlobal(gHDir)

        Return iRet
    End Function

    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot. The engine fills the 255-byte key
    ''' buffer, and on success its zero-terminated ANSI text replaces pvDirectory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short _
                                                , ByVal ClientId() As Byte) As Short


        Dim gHDir As IntPtr

        gHDir = Marshal.AllocHGlobal(Me.pbKBL)
        Dim iRet As Short = BTRCALLID(18S _
                               , Nothing _
                               , IntPtr.Zero _
                               , 0S _
                               , gHDir _
                               , Me.pbKBL _
                               , Disk_Drive_nr _
                               , ClientId)
        If iRet = 0S Then
            ' PtrToStringAnsi reads up to the first zero byte, so the text stored in pvDirectory
            ' never includes the terminator.
            Me.pvDirectory = Marshal.PtrToStringAnsi(gHDir)
        End If

        Marshal.FreeHGlobal(gHDir)

        Return iRet
    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short


        Dim gHDir As IntPtr

        ' Same 255-byte buffer handling as the ClientId overload, sent through BTRCALL.
        gHDir = Marshal.AllocHGlobal(Me.pbKBL)
        Dim iRet As Short = BTRCALL(18S _
                               , Nothing _
                               , IntPtr.Zero _
                               , 0S _
                               , gHDir _
                               , Me.pbKBL _
                               , Disk_Drive_nr)
        If iRet = 0S Then
            Me.pvDirectory = Marshal.PtrToStringAnsi(gHDir)
        End If

        Marshal.FreeHGlobal(gHDir)

        Return iRet
    End Function

    ''' <summary>
    ''' Operation 22. The engine writes a 4-byte position into the memory Position points to, so the
    ''' caller must pass at least 4 bytes of unmanaged memory that it allocated and later frees.
    ''' That memory is what btrGetDirectRecord and btrUnlock read.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr _
                                               , ByVal ClientId() As Byte) As Short
        Return BTRCALLID(22S _
                          , Me.pvPB _
                          , Position _
                          , 4S _
                          , IntPtr.Zero _
                          , 0S _
                          , 0S _
                          , ClientId)
    End Function

    ''' <summary>
    ''' Same 4-byte contract as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return BTRCALL(22S _
                          , Me.pvPB _
                          , Position _
                          , 4S _
                          , IntPtr.Zero _
                          , 0S _
                          , 0S)
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName _
                                                   , ByVal Position As IntPtr _
                                                   , ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName _
                                                   , ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches a record by a stored position. The 4 bytes at Position are copied to the start of
    ''' the data buffer, and 23 plus the lock bias is sent. On success the buffer, now holding the
    ''' record, is decoded into pvFields. pvKeys is not updated, even though a key buffer is passed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName _
                                                   , ByVal Position As IntPtr _
                                                   , ByVal Lock_Bias As RecordLocks _
                                                   , ByVal ClientId() As Byte) As Short


        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)
        Dim gHkey As IntPtr
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)
        ' Position must point to 4 readable bytes, such as the memory filled by btrGetPosition;
        ' only those bytes are sent, not the pointer itself.
        Cmmn_WriteInt32(gHdat, 0, Cmmn_ReadInt32(Position, 0))

        Dim iRet As Short = BTRCALLID(CType(Lock_Bias, Short) + 23S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName _
                                                   , ByVal Position As IntPtr _
                                                   , ByVal Lock_Bias As RecordLocks) As Short


        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)
        Dim gHkey As IntPtr
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt32(gHdat, 0, Cmmn_ReadInt32(Position, 0))

        Dim iRet As Short = BTRCALL(CType(Lock_Bias, Short) + 23S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short))
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias, with no key buffer (a null pointer and length 0). pvKeys is
    ''' therefore never changed, and on success the record lands in pvFields.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks _
                                            , ByVal ClientId() As Byte) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALLID(CType(Lock_Bias, Short) + 24S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S _
                               , ClientId)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALL(CType(Lock_Bias, Short) + 24S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Operation 27 with the unlock kind in the key-number slot. A non-null Position is sent as a
    ''' 4-byte data buffer, and a null one with length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock _
                                          , ByVal Position As IntPtr _
                                          , ByVal ClientId() As Byte) As Short

        ' Both tests check for the null pointer. Example: OneRecordFromMultipleRecordLock with
        ' memory filled by btrGetPosition sends code 27, key number -1 and 4 data bytes.
        Dim iDataLen As Short = If(Position = New IntPtr(0S) OrElse Position = IntPtr.Zero, 0S, 4S)

        Return BTRCALLID(27S _
                          , Me.pvPB _
                          , Position _
                          , iDataLen _
                          , IntPtr.Zero _
                          , 0S _
                          , CType(UnlockKey, Short) _
                          , ClientId)
    End Function

    ''' <summary>
    ''' Same length rule as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock _
                                          , ByVal Position As IntPtr) As Short

        Dim iDataLen As Short = If(Position = New IntPtr(0S) OrElse Position = IntPtr.Zero, 0S, 4S)

        Return BTRCALL(27S _
                          , Me.pvPB _
                          , Position _
                          , iDataLen _
                          , IntPtr.Zero _
                          , 0S _
                          , CType(UnlockKey, Short))
    End Function

    ''' <summary>
    ''' Operation 30 with pvPB only; no data or key buffer is sent.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(30S _
                          , Me.pvPB _
                          , IntPtr.Zero _
                          , 0S _
                          , IntPtr.Zero _
                          , 0S _
                          , 0S _
                          , ClientId)
    End Function

    ''' <summary>
    ''' Operation 30 through BTRCALL, with the same empty buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Return BTRCALL(30S _
                          , Me.pvPB _
                          , IntPtr.Zero _
                          , 0S _
                          , IntPtr.Zero _
                          , 0S _
                          , 0S)
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias, without a key buffer; on success only pvFields changes.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks _
                                             , ByVal ClientId() As Byte) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALLID(CType(Lock_Bias, Short) + 33S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S _
                               , ClientId)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALL(CType(Lock_Bias, Short) + 33S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias, with the same keyless buffer handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks _
                                            , ByVal ClientId() As Byte) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALLID(CType(Lock_Bias, Short) + 34S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S _
                               , ClientId)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALL(CType(Lock_Bias, Short) + 34S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias; as with the other step calls, pvKeys is left unchanged.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks _
                                                , ByVal ClientId() As Byte) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALLID(CType(Lock_Bias, Short) + 35S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S _
                               , ClientId)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim gHdat As IntPtr
        Dim iDataLen As Short = 74S
        gHdat = Marshal.AllocHGlobal(iDataLen)

        Dim iRet As Short = BTRCALL(CType(Lock_Bias, Short) + 35S _
                               , Me.pvPB _
                               , gHdat _
                               , iDataLen _
                               , IntPtr.Zero _
                               , 0S _
                               , 0S)
        If iRet = 0S Then
            DBtoStruct(gHdat, iDataLen)
        End If

        Marshal.FreeHGlobal(gHdat)

        Return iRet
    End Function

    ''' <summary>
    ''' Sends all records of pvFieldsExtr in one operation 40. The buffer is sized at 76 bytes per
    ''' record plus 2 and filled by VartoDB_ext. After the call, the Int16 at offset 0 is stored as
    ''' AmountInserted whatever the status. On success with a non-negative key number, the key
    ''' buffer is decoded into pvKeys.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName _
                                                  , ByVal ClientId() As Byte) As Short
        Dim gHData As IntPtr
        ' Fields_ext must be set first, or Length throws NullReferenceException. Example: 3
        ' records need 76 × 3 + 2 = 230 bytes. The product is an Integer narrowed to Short, so 432
        ' or more records (76 × 432 + 2 = 32834) throw OverflowException before anything is
        ' allocated.
        Dim iDataLen As Short = CType((76S * Me.pvFieldsExtr.Length) + 2S, Short)
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoDB_ext(gHData)

        Dim iRet As Short = BTRCALLID(40S _
                               , Me.pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId)
        If (CType(Key_nr, Short) >= 0S) _
                AndAlso iRet = 0S Then
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If
        ' Read regardless of iRet, so AmountInserted is replaced after every call.
        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(gHData, 0S)

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iRet
    End Function
    ''' <summary>
    ''' Same sizing and read-back rules as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim gHData As IntPtr
        Dim iDataLen As Short = CType((76S * Me.pvFieldsExtr.Length) + 2S, Short)
        Dim gHkey As IntPtr

        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoDB_ext(gHData)

        Dim iRet As Short = BTRCALL(40S _
                               , Me.pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short))
        If (CType(Key_nr, Short) >= 0S) _
                AndAlso iRet = 0S Then
            KBtoVar(gHkey, CType(Key_nr, Short))
        End If
        Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(gHData, 0S)

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iRet
    End Function

    ''' <summary>
    ''' NoRecordLock shortcut, so the code sent stays 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName _
                                                   , ByVal Percentage As Short _
                                                   , ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName _
                                                   , ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus the lock bias. Percentage is written as an Int16 at offset 0 of the data
    ''' buffer, which then receives the record that DBtoStruct decodes on success. Neither VartoKB
    ''' nor KBtoVar is called, so pvKeys stays as it was.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName _
                                                   , ByVal Percentage As Short _
                                                   , ByVal Lock_Bias As RecordLocks _
                                                   , ByVal ClientId() As Byte) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim gHkey As IntPtr
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)
        ' The percentage shares the data buffer with the record that comes back, so on success
        ' DBtoStruct overwrites nothing of the caller's; only the engine's reply is decoded.
        Cmmn_WriteInt16(gHData, 0, Percentage)

        Dim iret As Short = CType(BTRCALLID(CType(Lock_Bias, Short) + 44S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName _
                                                   , ByVal Percentage As Short _
                                                   , ByVal Lock_Bias As RecordLocks) As Short

        Dim gHData As IntPtr
        Dim iDataLen As Short = 74S

        gHData = Marshal.AllocHGlobal(iDataLen)
        Dim gHkey As IntPtr
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt16(gHData, 0, Percentage)

        Dim iret As Short = CType(BTRCALL(CType(Lock_Bias, Short) + 44S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short)), Short)
        If iret = 0S Then
            DBtoStruct(gHData, iDataLen)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Operation 45 prepares the key with VartoKB and uses a 4-byte data buffer. On success the
    ''' Int16 at offset 0 is returned through Percentage; otherwise Percentage keeps the caller's
    ''' value. pvFields is not touched.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName _
                                                  , ByRef Percentage As Short _
                                                  , ByVal ClientId() As Byte) As Short
        Dim gHData As IntPtr
        Dim iDataLen As Short = 4S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))
        Dim iret As Short = BTRCALLID(45S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short) _
                               , ClientId)
        If iret = 0S Then
            Percentage = Cmmn_ReadInt16(gHData, 0S)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName _
                                                  , ByRef Percentage As Short) As Short
        Dim gHData As IntPtr
        Dim iDataLen As Short = 4S
        Dim gHkey As IntPtr
        gHData = Marshal.AllocHGlobal(iDataLen)
        gHkey = Marshal.AllocHGlobal(Me.pbKBL)

        VartoKB(gHkey, CType(Key_nr, Short))
        Dim iret As Short = BTRCALL(45S _
                               , pvPB _
                               , gHData _
                               , iDataLen _
                               , gHkey _
                               , Me.pbKBL _
                               , CType(Key_nr, Short))
        If iret = 0S Then
            Percentage = Cmmn_ReadInt16(gHData, 0S)
        End If

        Marshal.FreeHGlobal(gHkey)
        Marshal.FreeHGlobal(gHData)

        Return iret
    End Function
#End Region

End Class
