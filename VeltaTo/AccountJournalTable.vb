Imports System.Text
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Globalization

Partial Public Class AccountJournalTable

#Region " BTrieve Variables "
    ''' <summary>
    ''' Position block filled by the engine on open; it must reach every later call on that file
    ''' unchanged.
    ''' </summary>
    Private pvPB(127) As Byte                                           ' Positionblock
    ''' <summary>
    ''' Size of every key buffer allocated here; also passed as the key length.
    ''' </summary>
    Private pbKBL As Int16 = 255                                        ' Keybufferlength

    Private pvStBld As New StringBuilder()
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    Private pvaBt(199) As Byte
    Private pva16(0) As UInt16                                          ' Array for Integer 16 conversion
    Private pva32(0) As UInt32                                          ' Array for Integer 32 conversion
    Private pva64(0) As UInt64                                          ' Array for Integer 64 conversion
    Private pvaSng(0) As Single                                         ' Array for Float conversion
    Private pvaDbl(0) As Double                                         ' Array for Double conversion
    ''' <summary>
    ''' Default file location. The two constructors that take DataPath keep only the file name of
    ''' this value and place it in the directory they are given. The DataPath property replaces the
    ''' whole string instead.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedev\psql\kacctjsql.mkd"  ' Datapath and filename
    ''' <summary>
    ''' btrSetDirectory sends this string, and a successful btrGetDirectory overwrites it with the
    ''' path the engine returns.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' btrOpen reads this owner name. An empty or blank name opens the file with no owner. Trim is
    ''' called on it, so it must not be Nothing when btrOpen runs.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Holds the last key-0 values decoded by KBtoVar. Assigning through the Keys property swaps in
    ''' another object, and later keyed reads then update that object.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct                       ' Keys
    ''' <summary>
    ''' When True, DBtoStruct trims the two text fields after each read. StructtoDB pads them back
    ''' to full width on every write either way, so the stored bytes do not depend on this flag.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' The current record. StructtoDB encodes it before inserts and updates, and DBtoStruct
    ''' overwrites its properties after each successful read. Only values that differ raise
    ''' PropertyChanged.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass
    ''' <summary>
    ''' Stays Nothing until Fields_ext is set. btrInsertExtended reads its Length first, so calling
    ''' it before then throws NullReferenceException.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Byte-level image of one record. As a Structure it is copied on assignment. Its arrays are
    ''' Nothing until initi runs, which all four constructors call.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ' Statistic info
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' btrGetStat fills this one field at a time. A failed call leaves the values from the previous
    ''' successful call.
    ''' </summary>
    Private pvStatInfo As StatInfo
#End Region

#Region " Public Constructors "
    ''' <summary>
    ''' Keeps the default data path, and text fields are not trimmed after reads.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the default constructor, but also sets whether DBtoStruct trims the journal text and
    ''' filler.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' For example, DataPath "d:\kasse" gives "d:\kasse\kacctjsql.mkd". Path.Combine throws
    ''' ArgumentNullException when DataPath is Nothing.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        ' Keeps only the file name of the default path and places it in the given directory.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines both constructors above: the directory for the default file name and the trimming
    ''' flag.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Maps to the date field, which is segment 0 of key 0. It is stored as 7 packed digits plus a
    ''' sign nibble. Fractions are rounded on write, and an eighth leading digit is dropped.
    ''' </summary>
    Public Property JournalDate As Decimal
        Get
            Return pvFields.fldcctjdatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcctjdatum = Value
        End Set
    End Property

    ''' <summary>
    ''' Sort number and second key segment. Its 6 packed bytes hold 11 digits plus a sign nibble,
    ''' and fractions are rounded on write.
    ''' </summary>
    Public Property SortKey As Decimal
        Get
            Return pvFields.fldcctjsort
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcctjsort = Value
        End Set
    End Property

    ''' <summary>
    ''' Time field, 3 packed bytes, so at most 5 digits plus a sign. 12345 fits and 123456 loses its
    ''' leading 1.
    ''' </summary>
    Public Property JournalTime As Decimal
        Get
            Return pvFields.fldcctjuhrz
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcctjuhrz = Value
        End Set
    End Property

    ''' <summary>
    ''' Journal text, fixed at 200 characters on disk. StructtoDB pads shorter text with spaces and
    ''' keeps only the first 200 characters of longer text.
    ''' </summary>
    Public Property JournalEntry As String
        Get
            Return pvFields.fldcctjjournalsatz
        End Get
        Set(ByVal Value As String)
            pvFields.fldcctjjournalsatz = Value
        End Set
    End Property

    ''' <summary>
    ''' Filler text, 50 characters on disk. It is padded with spaces on write.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect at the next btrOpen; a file already open stays as it is.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' btrOpen reads this value only while opening. Changing it later has no effect on a file
    ''' already open.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the directory for btrSetDirectory. A successful btrGetDirectory overwrites it.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' After each successful keyed read, insert or update on key 0, this holds that record's key
    ''' values. Step reads, direct reads and the KeyBuffer overloads leave it unchanged.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' A change applies to later reads only. Records already decoded keep their trimmed or padded
    ''' form.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the record object. Handlers attached to the old object's
    ''' PropertyChanged then receive nothing from later reads, because DBtoStruct writes to the new
    ''' object.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = DirectCast(Value, FieldsClass)
        End Set
    End Property

    ''' <summary>
    ''' Records for btrInsertExtended; must be set before calling it.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = DirectCast(Value, FieldsClass())
        End Set
    End Property

    ''' <summary>
    ''' Holds the count the engine reported in the last btrInsertExtended call, whether that call
    ''' succeeded or not.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Values from the last successful btrGetStat call. Before the first such call they are the
    ''' defaults.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#End Region

#Region " Public Enumerations "

    ''' <summary>
    ''' Key number passed to the engine. -1 makes insert and update leave currency unchanged and
    ''' return no key.
    ''' </summary>
    Enum KeyName
        ''' <summary>
        ''' Only key 0 is declared. KBtoVar decodes key 0 alone, so any other key number leaves Keys
        ''' untouched.
        ''' </summary>
        Primary = 0
        NoCurrencyChange = -1
    End Enum

    Enum OpenModes
        ''' <summary>
        ''' Passed in the key-number argument of the open call, operation 0, by both btrOpen
        ''' overloads.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Added to the operation code of a read to request a record lock.
    ''' </summary>
    Enum RecordLocks
        ''' <summary>
        ''' Example: btrGetNext with Single_No_Wait_Record_Lock sends operation 6 + 200 = 206, and
        ''' btrGetFirst with Multiple_Wait_Record_Lock sends 12 + 300 = 312.
        ''' </summary>
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' btrUnlock passes this value in the key-number argument of operation 27, together with a
    ''' position buffer when one is given.
    ''' </summary>
    Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region

#Region " Typdefinitions structured datafile "

    ''' <summary>
    ''' Mirrors the two segments of key 0, date then sort number. KBtoVar refreshes it after
    ''' successful keyed calls.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' Two segments of key 0, both Decimal and starting at 0. KBtoVar writes them with the
        ''' decoded packed values.
        ''' </summary>
        Public Class PrimaryKeyStruct
            Public Property sgm00_cctjdatum As Decimal = 0
            Public Property sgm01_cctjsort As Decimal = 0
        End Class
        ''' <summary>
        ''' Created together with the outer object, so idx00_key0 is not Nothing unless a caller
        ''' replaces it.
        ''' </summary>
        Property idx00_key0() As PrimaryKeyStruct = New PrimaryKeyStruct
    End Class


    ''' <summary>
    ''' Byte layout of one 266-byte record, packed with no gaps. Date is bytes 0-3 and sort number
    ''' 4-9, then null byte 10 and time 11-13. Null byte 14 comes next, journal text 15-214, null
    ''' byte 215 and filler 216-265 (4+6+1+3+1+200+1+50 = 266). No CharSet is given, so the Char
    ''' arrays marshal as ANSI, one byte per character; changing that would change the size and
    ''' shift every following field. Every 266-byte data buffer in this class depends on this total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, size:=266)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Date, 4 packed bytes: 7 digits in the first 7 nibbles and the sign in the last nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DateBytes() As Byte
        ''' <summary>
        ''' Sort number, 6 packed bytes: 11 digits and one sign nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend SortBytes() As Byte
        Friend z_010_cctjuhrz_nullable As Byte
        ''' <summary>
        ''' Time, 3 packed bytes: 5 digits and one sign nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend TimeBytes() As Byte
        Friend z_014_cctjjournalsatz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=200)> _
        Friend JournalEntryChars() As Char
        Friend z_215_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend FillerChars() As Char
        ''' <summary>
        ''' Allocates the packed-decimal arrays at their field widths. StructtoDB writes into them
        ''' by index, so every constructor calls this first. After a read, PtrToStructure replaces
        ''' them with arrays taken from the record.
        ''' </summary>
        Friend Sub initi()
            ' The number in parentheses is the upper bound, so (3) gives 4 bytes, matching
            ' SizeConst 4. Likewise (5) gives 6 bytes and (2) gives 3 bytes.
            DateBytes = New [Byte](3) {}
            SortBytes = New [Byte](5) {}
            TimeBytes = New [Byte](2) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Managed copy of one record. Setters store and raise PropertyChanged only on an actual
    ''' change.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Numbers start at 0 and strings empty, so a fresh record can be encoded by StructtoDB
        ''' without a Nothing check.
        ''' </summary>
        Private fldcctjdatum_priv As Decimal = 0
        Private fldcctjsort_priv As Decimal = 0
        Private fldcctjuhrz_priv As Decimal = 0
        Private fldcctjjournalsatz_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' Decimal comparison ignores scale, so assigning 1.0 when 1 is stored raises no
        ''' PropertyChanged, and the stored value keeps its old scale.
        ''' </summary>
        Public Property fldcctjdatum As Decimal
            Get
                Return fldcctjdatum_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldcctjdatum_priv <> Value Then
                    fldcctjdatum_priv = Value
                    OnPropertyChanged("fldcctjdatum")
                End If
            End Set
        End Property

        Public Property fldcctjsort As Decimal
            Get
                Return fldcctjsort_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldcctjsort_priv <> Value Then
                    fldcctjsort_priv = Value
                    OnPropertyChanged("fldcctjsort")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the other numeric properties. DBtoStruct assigns through this setter, so
        ''' reading a record with an unchanged time raises no event.
        ''' </summary>
        Public Property fldcctjuhrz As Decimal
            Get
                Return fldcctjuhrz_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldcctjuhrz_priv <> Value Then
                    fldcctjuhrz_priv = Value
                    OnPropertyChanged("fldcctjuhrz")
                End If
            End Set
        End Property

        Public Property fldcctjjournalsatz As String
            Get
                Return fldcctjjournalsatz_priv
            End Get
            Set(ByVal Value As String)
                ' VB's <> treats Nothing and an empty string as equal, so assigning Nothing while
                ' the value is empty changes nothing and raises no event.
                If fldcctjjournalsatz_priv <> Value Then
                    fldcctjjournalsatz_priv = Value
                    OnPropertyChanged("fldcctjjournalsatz")
                End If
            End Set
        End Property

        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If fldfiller_priv <> Value Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers run synchronously inside the setter that raises the event. A handler therefore
        ''' already sees the new value, and one that throws aborts the remaining decoding in
        ''' DBtoStruct.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Called by each setter with its own property name. Protected Friend makes it callable
        ''' from this assembly and from derived classes.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged( _
           ByVal pPropName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#End Region

#Region " Private Procedures "
    ''' <summary>
    ''' Decodes the key buffer returned by the engine into Keys, for key 0 only; any other key
    ''' number leaves Keys unchanged. Key 0 is the date in bytes 0-3 followed by the sort number in
    ''' bytes 4-9, both in the same packed-decimal form as the record.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        If pKey = 0 Then
            Dim mByte, lNibbleL, lNibbleH As Int32
            ' This local builder hides the field of the same name. The capacity given is only a
            ' starting size, and inserting digits grows it as needed.
            Dim pvStBld As New StringBuilder(6)
            ' Sort segment first, from key bytes 4-9. The high nibble of byte 9 is the last digit,
            ' and the loop prepends bytes 8 down to 4, two digits each, for 11 digits.
            lNibbleH = CInt((Cmmn_ReadByte(pPtr4, 9) And 240) / 16)
            pvStBld.Insert(0, lNibbleH)
            For lCnt1 As Int32 = 2 To 6
                ' lCnt1 from 2 to 6 reads key offsets 8, 7, 6, 5 and 4. In each byte the low
                ' nibble is inserted before the high nibble, so the high nibble ends up first.
                mByte = Marshal.ReadByte(pPtr4, 10 - lCnt1)
                lNibbleL = mByte And 15
                pvStBld.Insert(0, lNibbleL)
                lNibbleH = CInt((mByte And 240) / 16)
                pvStBld.Insert(0, lNibbleH)
            Next
            ' Example: key bytes 4-9 of 00 00 00 01 23 4C give "00000001234", which parses as
            ' 1234. Decimal.Parse drops the leading zeros.
            pvKeys.idx00_key0.sgm01_cctjsort = Decimal.Parse(pvStBld.ToString())
            lNibbleL = Cmmn_ReadByte(pPtr4, 9) And 15
            ' Only a sign nibble of 13 (D) negates. C, or any other value, leaves the number
            ' positive.
            If lNibbleL = 13 Then
                pvKeys.idx00_key0.sgm01_cctjsort = Decimal.Negate(pvKeys.idx00_key0.sgm01_cctjsort)
            End If

            pvStBld = New StringBuilder(4)
            ' Date segment next, from key bytes 0-3. The last digit comes from the high nibble of
            ' byte 3, then bytes 2, 1 and 0 are prepended, for 7 digits.
            lNibbleH = CInt((Cmmn_ReadByte(pPtr4, 3) And 240) / 16)
            pvStBld.Insert(0, lNibbleH)
            For lCnt1 As Int32 = 2 To 4
                ' lCnt1 from 2 to 4 reads key offsets 2, 1 and 0.
                mByte = Marshal.ReadByte(pPtr4, 4 - lCnt1)
                lNibbleL = mByte And 15
                pvStBld.Insert(0, lNibbleL)
                lNibbleH = CInt((mByte And 240) / 16)
                pvStBld.Insert(0, lNibbleH)
            Next
            pvKeys.idx00_key0.sgm00_cctjdatum = Decimal.Parse(pvStBld.ToString())
            lNibbleL = Cmmn_ReadByte(pPtr4, 3) And 15
            If lNibbleL = 13 Then
                pvKeys.idx00_key0.sgm00_cctjdatum = Decimal.Negate(pvKeys.idx00_key0.sgm00_cctjdatum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes a 266-byte record buffer into pvFields. For each numeric field the high nibble of
    ''' the last byte is the final digit and its low nibble the sign; the remaining bytes are read
    ''' back toward byte 0, inserting each digit at the front. Example: 00 12 34 5C gives "0012345",
    ''' parsed as 12345. A sign nibble of 13 negates the value; any other sign value leaves it
    ''' positive. The null-indicator bytes are not consulted.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        ' Copies the raw 266 bytes into pvFieldsIntern. Everything below reads only this managed
        ' copy, so the caller may free the buffer as soon as this returns.
        pvFieldsIntern = DirectCast(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        Dim lNibbleL, lNibbleH, lByte, lCnt1 As Int32
        Dim pvStBld As New StringBuilder(4)

        ' Masking with 240 leaves a multiple of 16, so the division is exact and CInt does not
        ' round.
        lNibbleH = CInt((pvFieldsIntern.DateBytes(3) And 240) / 16)
        pvStBld.Insert(0, lNibbleH)
        For lCnt1 = 2 To 4
            ' lCnt1 from 2 to 4 reads DateBytes 2, 1 and 0. Each byte adds its low digit and then
            ' its high digit at the front of the string.
            lByte = pvFieldsIntern.DateBytes(4 - lCnt1)
            lNibbleL = lByte And 15
            pvStBld.Insert(0, lNibbleL)
            lNibbleH = CInt((lByte And 240) / 16)
            pvStBld.Insert(0, lNibbleH)
        Next
        ' Assigning through the property raises PropertyChanged only when the value differs from
        ' the one already held.
        pvFields.fldcctjdatum = Decimal.Parse(pvStBld.ToString())
        lNibbleL = pvFieldsIntern.DateBytes(3) And 15
        If lNibbleL = 13 Then
            ' Assigning the negated value goes through the setter again, so a negative date can
            ' raise PropertyChanged twice in one read: once for the positive value, once for the
            ' sign.
            pvFields.fldcctjdatum = Decimal.Negate(pvFields.fldcctjdatum)
        End If

        ' Sort number: SortBytes(5) holds the last digit and the sign, and bytes 4 down to 0 hold
        ' the other 10 digits.
        pvStBld = New StringBuilder(6)
        lNibbleH = CInt((pvFieldsIntern.SortBytes(5) And 240) / 16)
        pvStBld.Insert(0, lNibbleH)
        For lCnt1 = 2 To 6
            ' lCnt1 from 2 to 6 reads SortBytes 4, 3, 2, 1 and 0.
            lByte = pvFieldsIntern.SortBytes(6 - lCnt1)
            lNibbleL = lByte And 15
            pvStBld.Insert(0, lNibbleL)
            lNibbleH = CInt((lByte And 240) / 16)
            pvStBld.Insert(0, lNibbleH)
        Next
        pvFields.fldcctjsort = Decimal.Parse(pvStBld.ToString())
        lNibbleL = pvFieldsIntern.SortBytes(5) And 15
        If lNibbleL = 13 Then
            pvFields.fldcctjsort = Decimal.Negate(pvFields.fldcctjsort)
        End If

        ' Time: TimeBytes(2) holds the last digit and the sign, and bytes 1 and 0 hold the rest.
        ' Example: 01 23 4C gives "01234", which is 1234.
        pvStBld = New StringBuilder(3)
        lNibbleH = CInt((pvFieldsIntern.TimeBytes(2) And 240) / 16)
        pvStBld.Insert(0, lNibbleH)
        For lCnt1 = 2 To 3
            ' lCnt1 from 2 to 3 reads TimeBytes 1 and 0.
            lByte = pvFieldsIntern.TimeBytes(3 - lCnt1)
            lNibbleL = lByte And 15
            pvStBld.Insert(0, lNibbleL)
            lNibbleH = CInt((lByte And 240) / 16)
            pvStBld.Insert(0, lNibbleH)
        Next
        pvFields.fldcctjuhrz = Decimal.Parse(pvStBld.ToString())
        lNibbleL = pvFieldsIntern.TimeBytes(2) And 15
        If lNibbleL = 13 Then
            pvFields.fldcctjuhrz = Decimal.Negate(pvFields.fldcctjuhrz)
        End If

        ' Without trimming, the text keeps its padding to the full 200 and 50 characters. Trim
        ' removes white space only, not NUL characters.
        If pvTrimStrings Then
            ' The string is built from all 200 characters of the record, so without trimming its
            ' Length is 200 whatever text was stored.
            pvFields.fldcctjjournalsatz = New String(pvFieldsIntern.JournalEntryChars).Trim()
        Else
            pvFields.fldcctjjournalsatz = New String(pvFieldsIntern.JournalEntryChars)
        End If

        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Encodes each number as packed decimal: two digits per byte, with the last byte holding the
    ''' final digit in its high nibble and the sign in its low nibble (12 = C positive, 13 = D
    ''' negative). Unused leading bytes are zeroed. Example for the date: 12345 becomes 00 12 34 5C,
    ''' -12345 becomes 00 12 34 5D, and 1234 becomes 00 01 23 4C.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim lByte, lCnt1 As Int32
        Dim lSign As Int32
        Dim lNibbleL, lNibbleH As Int32
        Dim pvStBld As String

        ' "F0" rounds away any fraction, so 12.6 is stored as 13. The sign is taken from the first
        ' character, then the minus sign and any other non-digit characters are stripped below.
        pvStBld = pvFields.fldcctjdatum.ToString("F0")
        ' Element 0 always exists here, because "F0" output is at least one character; zero gives
        ' "0".
        If pvStBld(0) = "-" Then
            lSign = 13       ' D
        Else
            lSign = 12       ' C
        End If
        ' Walks from the end backwards, so removing a character does not shift any character still
        ' to be checked.
        For lCnt1 = pvStBld.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(pvStBld(lCnt1)) Then
                pvStBld = pvStBld.Remove(lCnt1, 1)
            End If
        Next
        ' lByte starts at 2, the byte just before the sign byte 3. It moves toward byte 0 as digit
        ' pairs are written.
        lByte = 2
        ' The last digit goes into the high nibble of byte 3 and the sign into its low nibble. For
        ' 12345 that is 5 * &H10 + 12 = &H5C.
        lNibbleH = Cmmn_ChrToInt(pvStBld(pvStBld.Length - 1))
        pvFieldsIntern.DateBytes(3) = lSign + lNibbleH * &H10
        ' lCnt1 points at the next digit to the left. At most 7 digits fit: the loop stops after
        ' byte 0, so 12345678 is stored as 2345678 with the leading 1 dropped.
        lCnt1 = pvStBld.Length - 2
        ' Pairs digits from the right into the bytes before the sign byte. One remaining digit
        ' goes, by the step after the loop, into the low nibble of the current byte; byte 0 is
        ' written either by this loop or by that single-digit step.
        Do While lCnt1 > 0 And lByte >= 0
            ' In each pair the digit at lCnt1 becomes the low nibble and the one to its left the
            ' high nibble. For "12345" the first pass writes 3 and 4 as &H34 into byte 2.
            lNibbleL = Cmmn_ChrToInt(pvStBld(lCnt1))
            lNibbleH = Cmmn_ChrToInt(pvStBld(lCnt1 - 1))
            pvFieldsIntern.DateBytes(lByte) = lNibbleL + lNibbleH * &H10
            lByte -= 1
            lCnt1 -= 2
        Loop
        ' Zero example: "0" gives &H0C in byte 3 and lCnt1 = -1, so neither the loop nor this step
        ' runs, and bytes 2 to 0 are zeroed: 00 00 00 0C.
        If lCnt1 >= 0 AndAlso lByte >= 0 Then
            pvFieldsIntern.DateBytes(lByte) = Cmmn_ChrToInt(pvStBld(lCnt1))
            lByte -= 1
        End If

        ' Zero-fills the bytes not reached, so a short number gets leading zeros rather than bytes
        ' left in pvFieldsIntern from an earlier record.
        For lCnt1 = lByte To 0 Step -1
            pvFieldsIntern.DateBytes(lCnt1) = 0
        Next

        ' The sort number uses the same encoding over SortBytes. The sign byte is 5 and lByte
        ' starts at 4, so up to 11 digits fit.
        pvStBld = pvFields.fldcctjsort.ToString("F0")
        If pvStBld(0) = "-" Then
            lSign = 13       ' D
        Else
            lSign = 12       ' C
        End If
        For lCnt1 = pvStBld.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(pvStBld(lCnt1)) Then
                pvStBld = pvStBld.Remove(lCnt1, 1)
            End If
        Next
        lByte = 4
        lNibbleH = Cmmn_ChrToInt(pvStBld(pvStBld.Length - 1))
        ' Example: 1234 gives SortBytes(5) = &H4C, then &H23 and &H01 before it, and the three
        ' leading bytes zeroed: 00 00 00 01 23 4C.
        pvFieldsIntern.SortBytes(5) = lSign + lNibbleH * &H10
        lCnt1 = pvStBld.Length - 2
        ' Stops when digits run out or byte 0 has been written. A twelfth leading digit is dropped
        ' in the same way as for the date.
        Do While lCnt1 > 0 And lByte >= 0
            lNibbleL = Cmmn_ChrToInt(pvStBld(lCnt1))
            lNibbleH = Cmmn_ChrToInt(pvStBld(lCnt1 - 1))
            pvFieldsIntern.SortBytes(lByte) = lNibbleL + lNibbleH * &H10
            lByte -= 1
            lCnt1 -= 2
        Loop
        If lCnt1 >= 0 AndAlso lByte >= 0 Then
            pvFieldsIntern.SortBytes(lByte) = Cmmn_ChrToInt(pvStBld(lCnt1))
            lByte -= 1
        End If

        ' Clears the leading SortBytes not written above, so no digits from an earlier record stay
        ' in the 6 bytes.
        For lCnt1 = lByte To 0 Step -1
            pvFieldsIntern.SortBytes(lCnt1) = 0
        Next

        ' A null-indicator byte of 0 marks the column as holding a value, so writes always store
        ' time, text and filler as non-null.
        pvFieldsIntern.z_010_cctjuhrz_nullable = 0
        ' The time uses the same encoding over 3 bytes. The sign byte is 2 and lByte starts at 1,
        ' so up to 5 digits fit.
        pvStBld = pvFields.fldcctjuhrz.ToString("F0")
        If pvStBld(0) = "-" Then
            lSign = 13       ' D
        Else
            lSign = 12       ' C
        End If
        For lCnt1 = pvStBld.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(pvStBld(lCnt1)) Then
                pvStBld = pvStBld.Remove(lCnt1, 1)
            End If
        Next
        lByte = 1
        lNibbleH = Cmmn_ChrToInt(pvStBld(pvStBld.Length - 1))
        ' Example: 1234 gives TimeBytes(2) = &H4C, then the loop writes &H23 into byte 1 and the
        ' single-digit step writes &H01 into byte 0: 01 23 4C.
        pvFieldsIntern.TimeBytes(2) = lSign + lNibbleH * &H10
        lCnt1 = pvStBld.Length - 2
        Do While lCnt1 > 0 And lByte >= 0
            lNibbleL = Cmmn_ChrToInt(pvStBld(lCnt1))
            lNibbleH = Cmmn_ChrToInt(pvStBld(lCnt1 - 1))
            pvFieldsIntern.TimeBytes(lByte) = lNibbleL + lNibbleH * &H10
            lByte -= 1
            lCnt1 -= 2
        Loop
        If lCnt1 >= 0 AndAlso lByte >= 0 Then
            pvFieldsIntern.TimeBytes(lByte) = Cmmn_ChrToInt(pvStBld(lCnt1))
            lByte -= 1
        End If

        ' When all three bytes were written, lByte is -1 and this loop does nothing.
        For lCnt1 = lByte To 0 Step -1
            pvFieldsIntern.TimeBytes(lCnt1) = 0
        Next

        pvFieldsIntern.z_014_cctjjournalsatz_nullable = 0
        ' PadRight fills the fixed 200-character field with spaces. The property must not be
        ' Nothing here, or PadRight throws.
        pvFieldsIntern.JournalEntryChars = pvFields.fldcctjjournalsatz.PadRight(200).ToCharArray(0, 200)

        pvFieldsIntern.z_215_filler_nullable = 0
        ' Same padding for the fixed 50-character filler; Nothing would throw here as well.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(50).ToCharArray()

        ' Copies the struct into the buffer passed to the engine; the caller must have allocated
        ' at least 266 bytes.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#Region " Public Functions "
#Region " Normal open/close "
    ''' <summary>
    ''' Opens the file into the position block pvPB. Every later call on this instance goes through
    ''' that block, so one instance serves one open file at a time.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        ' lTmp serves both as the owner name's data length and as the flag that decides whether
        ' pOwner is freed.
        Dim lTmp As Int16 = 0
        Dim pOwner As IntPtr
        ' The appended character only reserves space: its byte at lDatPthL - 2 is overwritten with
        ' 0, so the engine sees the path followed by a terminator. Example: a 10-character path
        ' gives a 12-byte buffer with 0 at byte 10 and byte 11 left unset.
        Dim pDatPth As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(&H20)
        Dim lDatPthL As Int16 = System.Text.Encoding.Default.GetByteCount(pDatPth) + 1
        ' Unmanaged buffer for the path. It is freed after the call, whatever status the engine
        ' returns.
        Dim pDatPthP As IntPtr = Marshal.AllocHGlobal(lDatPthL)
        ' An owner name of only blanks counts as none: a null pointer and length 0 are passed, and
        ' nothing is freed afterwards.
        If pvOwnerName.Trim.Length = 0 Then
            lTmp = 0
            pOwner = IntPtr.Zero
        Else
            ' The data length includes the terminating 0 byte.
            lTmp = pvOwnerName.Length + 1
            pOwner = Marshal.AllocHGlobal(lTmp)
            ' Copies the owner's bytes in the default ANSI code page. The next line then places
            ' the 0 terminator at index lTmp - 1.
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, lTmp - 1)
            Cmmn_WriteByte(pOwner, lTmp - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDatPth), 0, pDatPthP, lDatPthL - 1)
        Cmmn_WriteByte(pDatPthP, lDatPthL - 2, 0)
        ' Operation 0. The owner goes in the data-buffer slot, the path in the key-buffer slot
        ' with length 255, and Mode in the key-number slot. On status 0, pvPB represents the open
        ' file.
        Dim lRes As Int16 = BTRCALLID(0, pvPB, pOwner, lTmp, pDatPthP, 255, Mode, ClientId)
        ' Frees the owner buffer only when it was allocated above.
        If lTmp > 0 Then
            Marshal.FreeHGlobal(pOwner)
        End If
        Marshal.FreeHGlobal(pDatPthP)
        ' Status 0 means success. Any other value is the engine's status code, and pvPB must then
        ' not be used for further calls.
        Return lRes

    End Function
    ''' <summary>
    ''' Same steps as the overload above, through BTRCALL without a client ID. Every operation in
    ''' this class comes as such a pair, and the two otherwise match.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim lTmp As Int16 = 0
        Dim pOwner As IntPtr
        Dim pDatPth As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(&H20)
        Dim lDatPthL As Int16 = System.Text.Encoding.Default.GetByteCount(pDatPth) + 1
        Dim pDatPthP As IntPtr = Marshal.AllocHGlobal(lDatPthL)
        If pvOwnerName.Trim.Length = 0 Then
            lTmp = 0
            pOwner = IntPtr.Zero
        Else
            lTmp = pvOwnerName.Length + 1
            pOwner = Marshal.AllocHGlobal(lTmp)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, lTmp - 1)
            Cmmn_WriteByte(pOwner, lTmp - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDatPth), 0, pDatPthP, lDatPthL - 1)
        Cmmn_WriteByte(pDatPthP, lDatPthL - 2, 0)
        Dim lRes As Int16 = BTRCALL(0, pvPB, pOwner, lTmp, pDatPthP, 255, Mode)
        If lTmp > 0 Then
            Marshal.FreeHGlobal(pOwner)
        End If
        Marshal.FreeHGlobal(pDatPthP)
        Return lRes

    End Function
    ''' <summary>
    ''' Operation 1 closes the file held in pvPB. pPtr is never assigned, so its default IntPtr.Zero
    ''' is sent as the data buffer, with length 0.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Dim pPtr As IntPtr
        Dim lTmp As Int16 = 0
        Return BTRCALLID(1, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)

    End Function
    Public Overridable Function btrClose() As Int16
        Dim pPtr As IntPtr
        Dim lTmp As Int16 = 0
        Return BTRCALL(1, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)

    End Function
#End Region

#Region " Insert "
    ''' <summary>
    ''' Operation 2 inserts pvFields as a new record. The engine assigns key 0 from the record's
    ''' date and sort number.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        ' The data length is the fixed 266-byte record size that FieldsClass_priv defines.
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        ' This key buffer of pbKBL bytes receives the key of the new record. KBtoVar then decodes
        ' it into Keys.
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Encodes pvFields into the buffer before the call. Both text properties must hold a
        ' string, because Nothing makes PadRight throw.
        StructtoDB(pPtr)
        Dim lRes As Int16 = BTRCALLID(2, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' With KeyName.NoCurrencyChange (-1) the engine leaves currency unchanged and returns no
        ' key, so KBtoVar is skipped.
        If Key_nr >= 0 AndAlso lRes = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        ' Both unmanaged buffers are freed on success and on failure. Key values survive only
        ' through Keys.
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lRes

    End Function
    ''' <summary>
    ''' Same insert without a client ID.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pPtr)
        Dim lRes As Int16 = BTRCALL(2, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso lRes = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lRes

    End Function
#End Region

#Region " Update "
    ''' <summary>
    ''' Operation 3 writes pvFields over the record at the current position in pvPB. A read on this
    ''' instance must have positioned on that record first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pPtr)
        Dim lRes As Int16 = BTRCALLID(3, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' On success with a key of 0 or more, Keys take the key of the updated record.
        If Key_nr >= 0 AndAlso lRes = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lRes

    End Function
    ''' <summary>
    ''' Same update without a client ID.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pPtr)
        Dim lRes As Int16 = BTRCALL(3, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso lRes = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lRes

    End Function
#End Region

#Region " Delete "
    ''' <summary>
    ''' Operation 4 deletes the record at the current position in pvPB. No record buffer is sent, so
    ''' pvFields plays no part.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Dim pPtr As IntPtr
        Dim lTmp As Int16 = 0
        Return BTRCALLID(4, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)

    End Function
    ''' <summary>
    ''' Same delete without a client ID.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        Dim pPtr As IntPtr
        Dim lTmp As Int16 = 0
        Return BTRCALL(4, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)

    End Function
#End Region

#Region " GetEqual "
    ''' <summary>
    ''' Reads without a record lock. The key buffer comes from VartoKB, as in the full overload.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 5 plus the lock bias. VartoKB fills the key buffer before the call, and the engine
    ''' searches for a record whose key 0 equals what it finds there.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        ' The lock bias is added to the operation code. Get equal is 5, so Single_Wait_Record_Lock
        ' gives 105 and Multiple_No_Wait_Record_Lock gives 405.
        Dim lByte As Int16 = BTRCALLID(5 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' On a non-zero status neither DBtoStruct nor KBtoVar runs, so pvFields and Keys keep
        ' their earlier values.
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same read without a client ID.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(5 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetNext "
    ''' <summary>
    ''' Operation 6 moves to the next record in key-0 order from the current position. VartoKB
    ''' rebuilds the key buffer on every call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(6 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            ' After success, Keys hold the key of the record just read, ready for the next call.
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(6 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Next record with no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16
        ' On the first call with IntPtr.Zero, a key buffer of pbKBL bytes is allocated and handed
        ' back through KeyBuffer. The caller owns it and passes it again on later calls, so the
        ' engine continues from the key it returned. The caller must release it with
        ' Marshal.FreeHGlobal. This overload never updates Keys.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lByte = BTRCALLID(6 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        Else
            ' On later calls the buffer goes to the engine as it left it, without VartoKB, so Keys
            ' play no part in the walk.
            lByte = BTRCALLID(6 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        End If
        ' Only the data buffer is freed here. KeyBuffer stays with the caller across calls.
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same caller-owned key-buffer form without a client ID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lByte = BTRCALL(6 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        Else
            lByte = BTRCALL(6 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Caller-owned key buffer, no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
#End Region

#Region " GetPrevious "
    ''' <summary>
    ''' Operation 7 moves to the previous record in key-0 order from the current position,
    ''' rebuilding the key buffer with VartoKB first.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(7 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(7 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Previous record with no lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16
        ' Same key-buffer ownership as the matching btrGetNext overload: allocated here on
        ' IntPtr.Zero, freed by the caller, Keys not updated.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lByte = BTRCALLID(7 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        Else
            ' Later calls reuse the engine's key from the last call, so a loop can walk backwards
            ' without touching Keys.
            lByte = BTRCALLID(7 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same caller-owned key-buffer form without a client ID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            lByte = BTRCALL(7 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        Else
            lByte = BTRCALL(7 + Lock_Bias, pvPB, pPtr, lTmp, KeyBuffer, pbKBL, Key_nr)
            If lByte = 0 Then
                DBtoStruct(pPtr, lTmp)
            End If
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Caller-owned key buffer, no lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
#End Region

#Region " GetGreater "
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 8 finds the first record whose key is strictly greater. Example: with a search key
    ''' of date 100 and sort 5, a record with date 100 and sort 6 is returned, but not one with sort
    ''' 5.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(8 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(8 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetGreaterOrEqual "
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 9 returns the record equal to the search key if one exists, otherwise the next
    ''' higher one. With date 100 and sort 5 searched, a stored 100/5 is returned before 100/6.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(9 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(9 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetLessThan "
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 10 returns the nearest record strictly below the search key. For 100/5 that could
    ''' be 100/4 or 99/…, but never 100/5 itself.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(10 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(10 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetLessThanOrEqual "
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 11 returns the equal record if present, otherwise the nearest lower one.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(11 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(11 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetFirst "
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 12 positions on the lowest key-0 value in the file. After success, Keys hold that
    ''' key.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' No key is sent for get first; the key buffer only receives the key of the record found.
        Dim lByte As Int16 = BTRCALLID(12 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID. VartoKB is not called here either.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lByte As Int16 = BTRCALL(12 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetLast "
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 13 positions on the highest key-0 value. As with get first, no search key is sent,
    ''' and the buffer only receives the key found.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lByte As Int16 = BTRCALLID(13 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lByte As Int16 = BTRCALL(13 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
            KBtoVar(pPtr2, Key_nr)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " Statistic functions "
#Region " GetStat "
    ''' <summary>
    ''' Operation 15 with key number -1. It has no client-ID overload and does not need the current
    ''' record.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Only record length, page size, index count, file version and record count are read, from
        ' the first 10 bytes of the returned buffer.
        Dim lByte As Int16 = BTRCALL(15, pvPB, pPtr, lTmp, pPtr2, pbKBL, -1)
        ' Every field is set only on status 0, so a failed call leaves all five statistics at
        ' their earlier values.
        If lByte = 0 Then
            ' Record length from bytes 0-1.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pPtr, 0)
        End If
        If lByte = 0 Then
            ' Page size from bytes 2-3.
            pvStatInfo.PageSize = Cmmn_ReadInt16(pPtr, 2)
        End If
        If lByte = 0 Then
            ' Number of indexes from byte 4, then the file version from byte 5 and the record
            ' count from bytes 6-9.
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pPtr, 4)
        End If
        If lByte = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pPtr, 5)
        End If
        If lByte = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pPtr, 6)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " SetDirectory "
    ''' <summary>
    ''' Operation 17. Example: a 4-byte directory string gets a 5-byte buffer with the 0 terminator
    ''' at index 4.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        ' The directory is sent as a 0-terminated string. No position block is passed.
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' No position block and no data buffer. The directory goes in the key-buffer slot with
        ' length 0, so the engine relies on the terminator.
        Dim lByte As Int16 = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim lByte As Int16 = BTRCALL(17, Nothing, IntPtr.Zero, 0, pPtr, 0, 0)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetDirectory "
    ''' <summary>
    ''' Operation 18. Disk_Drive_nr goes in the key-number slot, and a 255-byte buffer receives the
    ''' 0-terminated path.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lByte As Int16 = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pPtr, pbKBL, Disk_Drive_nr, ClientId)
        ' On failure pvDirectory keeps its previous value.
        If lByte = 0 Then
            ' On success the 0-terminated path returned by the engine replaces Directory.
            pvDirectory = Marshal.PtrToStringAnsi(pPtr)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim lByte As Int16 = BTRCALL(18, Nothing, IntPtr.Zero, 0, pPtr, pbKBL, Disk_Drive_nr)
        If lByte = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pPtr)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#End Region

#Region " Position related functions "
#Region " GetPosition "
    ''' <summary>
    ''' Operation 22 reports the current position in pvPB, so a read or step on this instance must
    ''' come first.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        ' Position must point to at least 4 writable bytes; the engine writes the record's 4-byte
        ' position there.
        Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)

    End Function
    ''' <summary>
    ''' Same without a client ID. Position is passed ByRef but not reassigned here.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)

    End Function
#End Region

#Region " GetDirect "
    ''' <summary>
    ''' Direct read with no lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 23 plus the lock bias reads the record at a position obtained from btrGetPosition.
    ''' A key buffer is passed, but KBtoVar is not called, so Keys stay unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The engine reads the 4-byte position from the start of the data buffer and then
        ' overwrites the buffer with the record, so the position is copied in before the call.
        ' Position must point to at least 4 readable bytes.
        Cmmn_WriteInt32(pPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim lByte As Int16 = BTRCALLID(23 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' On success only pvFields changes. On failure it keeps the earlier record.
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(pPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim lByte As Int16 = BTRCALL(23 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " Browse "
    ''' <summary>
    ''' Step with no lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 24 steps to the next record in physical order. No key buffer is sent, so Keys are
    ''' never changed by stepping.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALLID(24 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALL(24 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " Unlock "
    ''' <summary>
    ''' Operation 27 releases locks on this file.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16
        ' A data length of 4 is passed only when a position is given. With IntPtr.Zero the length
        ' is 0.
        If Position.Equals(IntPtr.Zero) OrElse Position = IntPtr.Zero Then
            lTmp = 0
        Else
            lTmp = 4
        End If
        ' UnlockKey goes in the key-number slot, and the position, when given, goes in the
        ' data-buffer slot.
        Return BTRCALLID(27, pvPB, Position, lTmp, IntPtr.Zero, 0, UnlockKey, ClientId)

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim lTmp As Int16
        If Position.Equals(IntPtr.Zero) OrElse Position = IntPtr.Zero Then
            lTmp = 0
        Else
            lTmp = 4
        End If
        Return BTRCALL(27, pvPB, Position, lTmp, IntPtr.Zero, 0, UnlockKey)

    End Function
#End Region

#Region " Release Owner "
    ''' <summary>
    ''' Operation 30 clears the owner name of the file in pvPB. No buffers are passed.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Int16
        Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

    End Function
#End Region

#End Region

#Region " Get Keysequential Descending "
#Region " StepFirst "
    ''' <summary>
    ''' Physical first record with no lock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 33 reads the first record in physical order. Keys are not touched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALLID(33 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALL(33 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " StepLast "
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 34 reads the last record in physical order.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALLID(34 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALL(34 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " StepPrevious "
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 35 steps to the physically previous record from the current position.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALLID(35 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim lByte As Int16 = BTRCALL(35 + Lock_Bias, pvPB, pPtr, lTmp, IntPtr.Zero, 0, 0)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#End Region

#Region " Multiple Functions "
#Region " Multiple Insert "
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        ' The buffer holds a 2-byte record count followed by 268 bytes per record (the 266-byte
        ' record plus 2). Three records need 268 * 3 + 2 = 806 bytes. The size is an Int16, so 122
        ' records (32698 bytes) is the most that fits; 123 would exceed it. pvFieldsExtr must be
        ' set through Fields_ext before calling.
        Dim lTmp As Int16 = 268 * pvFieldsExtr.Length + 2
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' VartoDB_ext fills the buffer before the call, so pvFieldsExtr must hold the records to
        ' insert at this point.
        VartoDB_ext(pPtr)
        Dim lByte As Int16 = BTRCALLID(40, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' With a key of 0 or more and status 0, Keys take the key the engine returns in the key
        ' buffer.
        If Key_nr >= 0 AndAlso lByte = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        ' The engine reports the number of records inserted in the first 2 bytes. It is read even
        ' when the call fails.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr, 0)
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same multi-record insert without a client ID. The same size limit and AmountInserted rule
    ''' apply.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim lTmp As Int16 = 268 * pvFieldsExtr.Length + 2
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pPtr)
        Dim lByte As Int16 = BTRCALL(40, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso lByte = 0 Then
            KBtoVar(pPtr2, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr, 0)
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " GetBy Percentage "
    ''' <summary>
    ''' Positions by percentage with no lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. Only pvFields is filled on success, and Keys stay
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The percentage goes in the first 2 bytes of the data buffer, in hundredths of a percent:
        ' 5000 is the middle, 10000 the end. The engine then replaces the buffer with the record.
        Cmmn_WriteInt16(pPtr, 0, Percentage)
        Dim lByte As Int16 = BTRCALLID(44 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lTmp As Int16 = 266
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pPtr, 0, Percentage)
        Dim lByte As Int16 = BTRCALL(44 + Lock_Bias, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            DBtoStruct(pPtr, lTmp)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#Region " Find Percentage "
    ''' <summary>
    ''' Operation 45 reports how far into key-0 order the search key lies, as a percentage. VartoKB
    ''' fills the search key first.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        ' The engine returns the percentage, in hundredths of a percent, in the first 2 bytes.
        Dim lTmp As Int16 = 4
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALLID(45, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr, ClientId)
        ' On failure Percentage keeps whatever value the caller passed in.
        If lByte = 0 Then
            Percentage = Cmmn_ReadInt16(pPtr, 0)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
    ''' <summary>
    ''' Same without a client ID.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim lTmp As Int16 = 4
        Dim pPtr As IntPtr = Marshal.AllocHGlobal(lTmp)
        Dim pPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pPtr2, Key_nr)
        Dim lByte As Int16 = BTRCALL(45, pvPB, pPtr, lTmp, pPtr2, pbKBL, Key_nr)
        If lByte = 0 Then
            Percentage = Cmmn_ReadInt16(pPtr, 0)
        End If
        Marshal.FreeHGlobal(pPtr2)
        Marshal.FreeHGlobal(pPtr)
        Return lByte

    End Function
#End Region

#End Region

#End Region

End Class
