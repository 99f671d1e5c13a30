' Wraps one file of a keyed record engine, reached through BTRCALL or, when a client id is passed,
' BTRCALLID, and maps its fixed 34-byte record to the bindable FieldsClass properties. The same
' position block pvPB is handed to the open call and to every later per-file call, so these calls
' share state through that array and one instance serves one file at a time. Writes pack pvFields
' through StructtoDB into the FieldsClass_priv layout, storing numbers as decimal digits with a
' sign nibble, and marshal it into unmanaged memory. Reads run the returned bytes back through
' DBtoStruct into pvFields. Keyed reads fill a key buffer through VartoKB first and hand it to
' KBtoVar after a successful call. Apart from the caller-held key buffers of the KeyBuffer
' overloads, each method frees what it allocates and returns the engine status, which the code
' treats as success only when it is 0.
Option Explicit On
Option Strict On

Imports lybtrcom.Func
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text
Partial Public Class BtrieveTable13
    ''' <summary>
    ''' Position block of 128 bytes passed by btrOpen and by every later per-file call, including
    ''' close, delete, unlock and the step calls, so whatever one call leaves in it carries over to
    ''' the next. It belongs to this instance, so a second open file needs a second instance. Only
    ''' the directory calls pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer size: each keyed call allocates this many unmanaged bytes and passes the same
    ''' number as the key length, and btrGetDirectory uses it as the size of the directory buffer.
    ''' btrOpen passes the literal 255 with the path instead.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(3) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Default full file path. The DataPath constructors keep only its file name and swap in a new
    ''' folder, while the DataPath property setter replaces the whole path. btrOpen reads it at call
    ''' time, so a change applies from the next open on.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasseuser\psql\kakaeksql.mkd"
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name for btrOpen. When it is empty or only spaces, the open call gets a zero pointer
    ''' and length 0 instead of a buffer.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Key holder exposed through Keys. Its single member carries a ShortName and LineNumber pair.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Container for key values: one PrimaryKeyFields instance behind idx00_key0, created with
    ''' empty and zero defaults.
    ''' </summary>
    Public Class KeysStruct

        ''' <summary>
        ''' Plain pair of fields named like ShortName and LineNumber of FieldsClass. Unlike
        ''' FieldsClass, changing them raises no event.
        ''' </summary>
        Public Class PrimaryKeyFields
            Public Property KeyShortName() As String = String.Empty
            Public Property KeyLineNumber() As Decimal = Convert.ToDecimal(0)
        End Class

        Private idx00_key0_priv As New PrimaryKeyFields

        ''' <summary>
        ''' The getter returns the live instance, so setting members through Keys.idx00_key0 changes
        ''' the stored values in place. The setter swaps in a whole new instance, and code still
        ''' holding the old one keeps seeing the old values.
        ''' </summary>
        Public Property idx00_key0() As PrimaryKeyFields
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(value As PrimaryKeyFields)
                idx00_key0_priv = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' When True, DBtoStruct trims the two four-character text fields after reading them.
    ''' StructtoDB space-pads on writing either way, so with False a short value comes back with
    ''' trailing spaces, e.g. AB is read back as AB plus two spaces.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Open mode, sent in the key-number argument of operation 0 by btrOpen. Normal is 0 and the
    ''' others are negative values, cast to Int16 on the way.
    ''' </summary>
    Public Enum OpenModes As Integer
        Normal = &H0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' Lock bias added to the operation code of each read and step call. Example:
    ''' Single_Wait_Record_Lock is 100, so btrGetEqual with it sends 100 + 5 = 105, and
    ''' Multiple_No_Wait_Record_Lock at 400 with btrGetNext sends 406. NoRecordLock adds nothing,
    ''' which is what the short overloads pass.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = &H0
        Single_Wait_Record_Lock = &H64
        Single_No_Wait_Record_Lock = &HC8
        Multiple_Wait_Record_Lock = &H12C
        Multiple_No_Wait_Record_Lock = &H190
    End Enum
    ''' <summary>
    ''' Sent in the key-number argument of operation 27 by btrUnlock to choose which held lock or
    ''' locks are released.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = &H0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Key number for keyed calls, cast to Int16 before it reaches the engine. PrimaryIndex is key
    ''' 0.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryIndex = 0
        ''' <summary>
        ''' The literal &amp;HFFFFFFFF is -1 as an Integer, so it reaches the engine as -1.
        ''' btrInsert, btrUpdate and btrInsertExtended test Key_nr &gt;= 0, so with this value they
        ''' skip KBtoVar.
        ''' </summary>
        NoCurrencyChange = &HFFFFFFFF
    End Enum

    ''' <summary>
    ''' Bindable view of one record. Each setter stores the value and raises PropertyChanged with
    ''' the property name only when the value differs, so reading the same record twice fires events
    ''' only for fields that changed in between. DBtoStruct writes through these setters and
    ''' StructtoDB reads from the getters.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Strings start empty and numbers at zero, so a new instance packs as four spaces and zero
        ''' digits without any further setup.
        ''' </summary>
        Private ShortName_priv As String = String.Empty
        Private LineNumber_priv As Decimal = Convert.ToDecimal(0)
        Private DateFrom_priv As Decimal = Convert.ToDecimal(0)
        Private DateTo_priv As Decimal = Convert.ToDecimal(0)
        Private TimeFrom_priv As Decimal = Convert.ToDecimal(0)
        Private TimeTo_priv As Decimal = Convert.ToDecimal(0)
        Private Weekday_priv As Decimal = Convert.ToDecimal(0)
        Private PreBene_priv As Decimal = Convert.ToDecimal(0)
        Private ArkZ_priv As String = String.Empty

        Public Property ShortName() As String
            Get
                ShortName = ShortName_priv
            End Get
            Set(pvValue As String)
                ' VB string comparison treats Nothing as equal to an empty string, so assigning
                ' Nothing over an empty value stores nothing and raises no event. Over a non-empty
                ' value Nothing is stored, and the next StructtoDB call would then run PadRight on
                ' Nothing, so give the text fields a string before writing.
                If ShortName_priv <> pvValue Then
                    ShortName_priv = pvValue
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property
        Public Property LineNumber() As Decimal
            Get
                LineNumber = LineNumber_priv
            End Get
            Set(pvValue As Decimal)
                ' Decimal compares by value, so assigning 1.0 over 1 counts as no change and
                ' raises no event.
                If LineNumber_priv <> pvValue Then
                    LineNumber_priv = pvValue
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property
        Public Property DateFrom() As Decimal
            Get
                DateFrom = DateFrom_priv
            End Get
            Set(pvValue As Decimal)
                If DateFrom_priv <> pvValue Then
                    DateFrom_priv = pvValue
                    OnPropertyChanged("DateFrom")
                End If
            End Set
        End Property
        Public Property DateTo() As Decimal
            Get
                DateTo = DateTo_priv
            End Get
            Set(pvValue As Decimal)
                If DateTo_priv <> pvValue Then
                    DateTo_priv = pvValue
                    OnPropertyChanged("DateTo")
                End If
            End Set
        End Property
        Public Property TimeFrom() As Decimal
            Get
                TimeFrom = TimeFrom_priv
            End Get
            Set(pvValue As Decimal)
                If TimeFrom_priv <> pvValue Then
                    TimeFrom_priv = pvValue
                    OnPropertyChanged("TimeFrom")
                End If
            End Set
        End Property
        Public Property TimeTo() As Decimal
            Get
                TimeTo = TimeTo_priv
            End Get
            Set(pvValue As Decimal)
                If TimeTo_priv <> pvValue Then
                    TimeTo_priv = pvValue
                    OnPropertyChanged("TimeTo")
                End If
            End Set
        End Property
        Public Property Weekday() As Decimal
            Get
                Weekday = Weekday_priv
            End Get
            Set(pvValue As Decimal)
                If Weekday_priv <> pvValue Then
                    Weekday_priv = pvValue
                    OnPropertyChanged("Weekday")
                End If
            End Set
        End Property
        Public Property PreBene() As Decimal
            Get
                PreBene = PreBene_priv
            End Get
            Set(pvValue As Decimal)
                If PreBene_priv <> pvValue Then
                    PreBene_priv = pvValue
                    OnPropertyChanged("PreBene")
                End If
            End Set
        End Property
        Public Property ArkZ() As String
            Get
                ArkZ = ArkZ_priv
            End Get
            Set(pvValue As String)
                If ArkZ_priv <> pvValue Then
                    ArkZ_priv = pvValue
                    OnPropertyChanged("ArkZ")
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so this is harmless on an unbound
        ''' instance. The name passed must match the property exactly for bound controls to refresh.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
    ''' <summary>
    ''' Record currently held by the table. Each successful read overwrites its properties through
    ''' DBtoStruct, and each insert or update packs it through StructtoDB, so it is both input and
    ''' output.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It stays Nothing until Fields_ext is set, and
    ''' btrInsertExtended sizes its buffer from its Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Exact 34-byte record image. Pack 1 removes padding and Ansi marshals each Char as one byte.
    ''' The widths add up as 4+3+1+4+1+4+1+3+1+3+1+1+1+1+1+4 = 34, matching the iDataLen of every
    ''' single-record call, so resizing a field means changing Size, initi, both converters and each
    ''' 34 literal together.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1, Size:=34)>
    Friend Structure FieldsClass_priv
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend NameBuffer() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend LineNumberBytes() As Byte
        ''' <summary>
        ''' Single bytes at offsets 7, 12, 17, 21, 25, 27 and 29 sit between the data fields.
        ''' StructtoDB sets each of them to 0, and DBtoStruct never reads them.
        ''' </summary>
        Friend z_007_kaekdatv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend DateFromBytes() As Byte
        Friend z_012_kaekdatb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend DateToBytes() As Byte
        Friend z_017_kaekuhrzv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend TimeFromBytes() As Byte
        Friend z_021_kaekuhrzb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend TimeToBytes() As Byte
        Friend z_025_kaekwotag_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend WeekdayBytes() As Byte
        Friend z_027_kaekprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend PreBeneBytes() As Byte
        Friend z_029_kaekarkz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend ArkZBuffer() As Char

        ''' <summary>
        ''' Allocates the numeric byte arrays at their marshalled widths. StructtoDB writes into
        ''' them by index, so without this call the first insert or update would find Nothing
        ''' arrays, which is why each constructor runs it. The Char arrays need no allocation
        ''' because StructtoDB replaces them whole.
        ''' </summary>
        Friend Sub initi()
            ReDim LineNumberBytes(2)
            ReDim DateFromBytes(3)
            ReDim DateToBytes(3)
            ReDim TimeFromBytes(2)
            ReDim TimeToBytes(2)
            ReDim WeekdayBytes(0)
            ReDim PreBeneBytes(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Marshalling image between pvFields and unmanaged memory. DBtoStruct replaces it with a
    ''' freshly marshalled copy, and StructtoDB overwrites every field before copying it out.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Set only by btrInsertExtended, from the Int16 it reads back at the start of its buffer.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Set by btrGetStat. Its fields keep their previous values when that call fails.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Keeps the default path and leaves strings untrimmed.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Trim_Strings only sets the flag that DBtoStruct reads; the property TrimStrings can change
    ''' it later.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Path.Combine joins the given folder with just the file name of the default path, so only the
    ''' folder changes and the file name stays fixed.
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
    ''' The record properties below forward to pvFields. Setting one therefore raises
    ''' PropertyChanged on the current pvFields instance, and the value is what the next insert or
    ''' update packs.
    ''' </summary>
    Public Property ShortName() As String
        Get
            ShortName = pvFields.ShortName
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName = Value
        End Set
    End Property
    Public Property LineNumber() As Decimal
        Get
            LineNumber = pvFields.LineNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.LineNumber = Value
        End Set
    End Property
    Public Property DateFrom() As Decimal
        Get
            DateFrom = pvFields.DateFrom
        End Get
        Set(ByVal Value As Decimal)
            pvFields.DateFrom = Value
        End Set
    End Property
    Public Property DateTo() As Decimal
        Get
            DateTo = pvFields.DateTo
        End Get
        Set(ByVal Value As Decimal)
            pvFields.DateTo = Value
        End Set
    End Property
    Public Property TimeFrom() As Decimal
        Get
            TimeFrom = pvFields.TimeFrom
        End Get
        Set(ByVal Value As Decimal)
            pvFields.TimeFrom = Value
        End Set
    End Property
    Public Property TimeTo() As Decimal
        Get
            TimeTo = pvFields.TimeTo
        End Get
        Set(ByVal Value As Decimal)
            pvFields.TimeTo = Value
        End Set
    End Property
    Public Property Weekday() As Decimal
        Get
            Weekday = pvFields.Weekday
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Weekday = Value
        End Set
    End Property
    Public Property PreBene() As Decimal
        Get
            PreBene = pvFields.PreBene
        End Get
        Set(ByVal Value As Decimal)
            pvFields.PreBene = Value
        End Set
    End Property
    Public Property ArkZ() As String
        Get
            ArkZ = pvFields.ArkZ
        End Get
        Set(ByVal Value As String)
            pvFields.ArkZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the full path exactly as given, unlike the DataPath constructors, which keep the
    ''' default file name.
    ''' </summary>
    Public Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Only btrOpen reads this value, at the moment it runs.
    ''' </summary>
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Input for btrSetDirectory and output of a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by DBtoStruct on each decode, so a change applies from the next read on.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the instance moves both the read target and the write source to the new object.
    ''' Handlers attached to the old instance stop receiving events from reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before btrInsertExtended, which reads its Length to size the buffer.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the count stored by the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Holds the values from the last successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Marshals the 34 bytes at pPtr1 into pvFieldsIntern and decodes them into pvFields. Each
    ''' number is stored as decimal digits, two per byte with the high nibble first. The last byte
    ''' of a number holds its final digit in the high nibble and the sign in the low nibble, where D
    ''' means negative. Digits are gathered as text from the last byte backwards and parsed with
    ''' Decimal.Parse.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Int16)
        Dim i_01 As Integer
        Dim bt As Integer
        Dim eval As StringBuilder
        Dim eval_bt As Integer
        ' PtrToStructure builds a new structure, so the arrays allocated by initi are replaced by
        ' arrays the marshaller sizes from SizeConst.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' Text fields always come back exactly four characters long. Trim removes the space
        ' padding that StructtoDB added.
        If pvTrimStrings Then
            pvFields.ShortName = New String(pvFieldsIntern.NameBuffer).Trim
        Else
            pvFields.ShortName = New String(pvFieldsIntern.NameBuffer)
        End If
        eval = New StringBuilder(3)
        ' Starts with the high nibble of the last byte, which is the final digit. Masking and
        ' dividing by 16 shifts it down by four bits, e.g. 4C And F0 gives 64 in decimal and 64 /
        ' 16 = 4.
        eval_bt = CInt((pvFieldsIntern.LineNumberBytes(2) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        ' Walks byte 1 and then byte 0, inserting the low nibble and then the high nibble at the
        ' front, so the digits end up in reading order. Trace for 01 23 4C: the final digit gives
        ' 4, byte 1 gives 234, and byte 0 gives 01234.
        For i_01 = 2 To 3
            bt = pvFieldsIntern.LineNumberBytes(3 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        ' Decimal.Parse ignores the leading zeros, so 01234 becomes 1234, and five zero nibbles
        ' give 0.
        pvFields.LineNumber = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.LineNumberBytes(2) And &HF
        ' The sign sits in the low nibble of the last byte. Only D negates, so C and any other
        ' value read as positive.
        If eval_bt = &HD Then pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)
        ' Four bytes carry seven digits. Example 12 34 56 7C: the last byte gives 7, then bytes 2,
        ' 1 and 0 give 567, 34567 and 1234567.
        eval = New StringBuilder(4)
        eval_bt = CInt((pvFieldsIntern.DateFromBytes(3) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 4
            bt = pvFieldsIntern.DateFromBytes(4 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.DateFrom = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.DateFromBytes(3) And &HF
        If eval_bt = &HD Then pvFields.DateFrom = Decimal.Negate(pvFields.DateFrom)
        ' Decoded exactly like the field before it, from the same four-byte width.
        eval = New StringBuilder(4)
        eval_bt = CInt((pvFieldsIntern.DateToBytes(3) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 4
            bt = pvFieldsIntern.DateToBytes(4 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.DateTo = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.DateToBytes(3) And &HF
        If eval_bt = &HD Then pvFields.DateTo = Decimal.Negate(pvFields.DateTo)
        ' Time fields use three bytes, five digits, decoded the same way as the line number.
        eval = New StringBuilder(3)
        eval_bt = CInt((pvFieldsIntern.TimeFromBytes(2) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 3
            bt = pvFieldsIntern.TimeFromBytes(3 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.TimeFrom = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.TimeFromBytes(2) And &HF
        If eval_bt = &HD Then pvFields.TimeFrom = Decimal.Negate(pvFields.TimeFrom)
        eval = New StringBuilder(3)
        eval_bt = CInt((pvFieldsIntern.TimeToBytes(2) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 3
            bt = pvFieldsIntern.TimeToBytes(3 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.TimeTo = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.TimeToBytes(2) And &HF
        If eval_bt = &HD Then pvFields.TimeTo = Decimal.Negate(pvFields.TimeTo)
        ' One byte holds one digit and the sign. The For range 2 To 1 is empty, so only the high
        ' nibble is read: 5C decodes to 5 and 5D to -5.
        eval = New StringBuilder(1)
        eval_bt = CInt((pvFieldsIntern.WeekdayBytes(0) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 1
            bt = pvFieldsIntern.WeekdayBytes(1 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.Weekday = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.WeekdayBytes(0) And &HF
        If eval_bt = &HD Then pvFields.Weekday = Decimal.Negate(pvFields.Weekday)
        ' Same one-byte layout as the weekday field, so only one digit and the sign are read.
        eval = New StringBuilder(1)
        eval_bt = CInt((pvFieldsIntern.PreBeneBytes(0) And &HF0) / 16.0)
        eval.Insert(0, eval_bt)
        For i_01 = 2 To 1
            bt = pvFieldsIntern.PreBeneBytes(1 - i_01)
            eval_bt = bt And &HF
            eval.Insert(0, eval_bt)
            eval_bt = CInt((bt And &HF0) / 16.0)
            eval.Insert(0, eval_bt)
        Next i_01
        pvFields.PreBene = Decimal.Parse(eval.ToString)
        eval_bt = pvFieldsIntern.PreBeneBytes(0) And &HF
        If eval_bt = &HD Then pvFields.PreBene = Decimal.Negate(pvFields.PreBene)
        ' With TrimStrings off, the four characters come back as stored, padding included.
        If pvTrimStrings Then
            pvFields.ArkZ = New String(pvFieldsIntern.ArkZBuffer).Trim
        Else
            pvFields.ArkZ = New String(pvFieldsIntern.ArkZBuffer)
        End If
    End Sub

    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and marshals it to pPtr2, which must point to at least
    ''' 34 writable bytes. Each number is formatted without decimals, gets its sign from a leading
    ''' minus, has its non-digits stripped, and is packed from the right: the final digit with the
    ''' sign nibble into the last byte, digit pairs into the bytes before it, a leftover single
    ''' digit alone, and zeros into any bytes still unfilled.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim i_01 As Integer
        Dim bt As Integer
        Dim eval As String
        Dim eval_hi As Integer
        Dim eval_bt As Integer
        Dim eval_sgn As Integer

        ' PadRight(4) space-fills short names so the array fills the four-character slot.
        ' ShortName must hold a string here, not Nothing.
        pvFieldsIntern.NameBuffer = pvFields.ShortName.PadRight(4).ToCharArray

        ' F0 rounds away any fractional part, so only whole numbers are stored; 12.6 is written as
        ' 13. The result always has at least one digit, so the index of its last character below
        ' is never -1.
        eval = pvFields.LineNumber.ToString("F0")
        ' C marks non-negative values and D negative ones, matching the single test in DBtoStruct.
        ' The sign is chosen before the minus is stripped.
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        ' Runs backwards so Remove does not shift characters still to be checked. This strips the
        ' minus sign and any other non-digit.
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        ' bt is the highest byte index that takes a full digit pair, and the last byte is
        ' filled first with the final digit and the sign. Example for 1234: byte 2 = 4*16+C = 4C.
        ' The loop then packs 3 and 2 into byte 1 as 23, and the leftover 1 goes alone into byte
        ' 0, giving 01 23 4C.
        bt = 1
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.LineNumberBytes(2) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        ' Pairs are taken while two digits remain and a byte is free. A number longer than five
        ' digits stops when bt falls below 0, so its leading digits are dropped: 123456 packs as
        ' 23 45 6C and reads back as 23456.
        Do While i_01 > 0 And bt >= 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.LineNumberBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        ' Reached with i_01 at 0 when the digit count is even, placing the first digit alone in
        ' the low nibble. For 12 the last byte is 2C, byte 1 becomes 01 and byte 0 is zero-filled.
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.LineNumberBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        ' Clears the leading bytes the digits did not reach, so 0 packs as 00 00 0C instead of
        ' keeping bytes left from an earlier record.
        For bt = bt To 0 Step -1
            pvFieldsIntern.LineNumberBytes(bt) = 0
        Next bt
        ' Written as 0 for every record; DBtoStruct does not read it back.
        pvFieldsIntern.z_007_kaekdatv_nullable = 0

        ' Same packing over four bytes, seven digits: 1234567 packs as 12 34 56 7C, while 12345678
        ' loses its first digit and reads back as 2345678.
        eval = pvFields.DateFrom.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        ' The pair loop starts one byte before the last, here byte 2 of 0 to 3.
        bt = 2
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.DateFromBytes(3) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt >= 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.DateFromBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.DateFromBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.DateFromBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_012_kaekdatb_nullable = 0

        ' Packed exactly like the field above, with the same limit of seven digits.
        eval = pvFields.DateTo.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        bt = 2
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.DateToBytes(3) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt >= 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.DateToBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.DateToBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.DateToBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_017_kaekuhrzv_nullable = 0

        eval = pvFields.TimeFrom.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        ' Time fields pack into three bytes like the line number, keeping at most five digits.
        bt = 1
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.TimeFromBytes(2) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt >= 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.TimeFromBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.TimeFromBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.TimeFromBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_021_kaekuhrzb_nullable = 0

        eval = pvFields.TimeTo.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        bt = 1
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.TimeToBytes(2) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt >= 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.TimeToBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.TimeToBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.TimeToBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_025_kaekwotag_nullable = 0

        eval = pvFields.Weekday.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        ' Weekday fits -9 to 9. With bt starting at -1, the pairing loop and the
        ' zero fill never run. A single digit leaves i_01 at -1, so only byte 0 with digit and
        ' sign is written. Of a longer value the If below skips the rest, so only the last digit
        ' is kept.
        bt = 1 - 2
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.WeekdayBytes(0) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt > 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.WeekdayBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.WeekdayBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.WeekdayBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_027_kaekprebene_nullable = 0

        eval = pvFields.PreBene.ToString("F0")
        If eval(0) = "-" Then eval_sgn = &HD Else eval_sgn = &HC
        For i_01 = eval.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(eval(i_01)) Then eval = eval.Remove(i_01, 1)
        Next i_01
        ' Same one-byte packing as the weekday field above, keeping a single digit plus the sign.
        bt = 1 - 2
        eval_hi = Cmmn_ChrToInt(eval(eval.Length - 1))
        pvFieldsIntern.PreBeneBytes(0) = CByte(eval_sgn + eval_hi * 16)
        i_01 = eval.Length - 2
        Do While i_01 > 0 And bt > 0
            eval_bt = Cmmn_ChrToInt(eval(i_01))
            eval_hi = Cmmn_ChrToInt(eval(i_01 - 1))
            pvFieldsIntern.PreBeneBytes(bt) = CByte(eval_bt + eval_hi * 16)
            bt -= 1
            i_01 -= 2
        Loop
        If i_01 >= 0 And bt >= 0 Then
            pvFieldsIntern.PreBeneBytes(bt) = CByte(Cmmn_ChrToInt(eval(i_01)))
            bt -= 1
        End If
        For bt = bt To 0 Step -1
            pvFieldsIntern.PreBeneBytes(bt) = 0
        Next bt
        pvFieldsIntern.z_029_kaekarkz_nullable = 0

        ' Padded like the name. ArkZ must hold a string here as well.
        pvFieldsIntern.ArkZBuffer = pvFields.ArkZ.PadRight(4).ToCharArray

        ' Copies the finished 34-byte image into the caller's unmanaged buffer, which the calling
        ' method sends and then frees.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Builds NUL-terminated ANSI copies of the path and, when set, the owner name in unmanaged
    ''' memory. It sends operation 0 with the mode in the key-number slot and pvPB as the position
    ''' block, frees both buffers and returns the status. The record buffers and pvFields are not
    ''' touched.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim tpvOwnerName As IntPtr
        Dim ui16tpvOwnerName As Int16
        ' One character is appended here, and the terminator written at ui16tpvPath - 2 later overwrites
        ' it. The engine therefore receives the path followed by NUL.
        Dim tpvDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim tpvPath As IntPtr
        ' Byte count of the path plus its appended character, plus one. Encoding.Default is used
        ' both here and for the copy, so the count matches the bytes copied.
        Dim ui16tpvPath As Int16 = CShort(Encoding.Default.GetByteCount(tpvDataPath) + 1)
        tpvPath = Marshal.AllocHGlobal(ui16tpvPath)
        ' Trim only decides whether a name is present; the name copied is the untrimmed one.
        If pvOwnerName.Trim.Length = 0 Then
            ui16tpvOwnerName = 0
            tpvOwnerName = IntPtr.Zero
        Else
            ' Buffer length is the character count plus one, and a NUL is written into the final
            ' byte so the name ends there.
            ui16tpvOwnerName = CShort(pvOwnerName.Length + 1)
            tpvOwnerName = Marshal.AllocHGlobal(ui16tpvOwnerName)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, tpvOwnerName, ui16tpvOwnerName - 1)
            Cmmn_WriteByte(tpvOwnerName, ui16tpvOwnerName - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(tpvDataPath), 0, tpvPath, ui16tpvPath - 1)
        Cmmn_WriteByte(tpvPath, ui16tpvPath - 2, 0)
        ' The path goes in the key-buffer slot with a fixed length of 255 and the mode in the
        ' key-number slot. The owner name, or a zero pointer, goes in the data-buffer slot with
        ' its length.
        Dim iStat As Int16 = BTRCALLID(0, pvPB, tpvOwnerName, ui16tpvOwnerName, tpvPath, 255, CShort(Mode), ClientId)
        ' The owner buffer is freed only when one was allocated; a zero length means the pointer
        ' is zero.
        If ui16tpvOwnerName > 0 Then Marshal.FreeHGlobal(tpvOwnerName)
        Marshal.FreeHGlobal(tpvPath)
        btrOpen = iStat
        Return btrOpen
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL and without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim tpvOwnerName As IntPtr
        Dim ui16tpvOwnerName As Int16
        Dim tpvDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim tpvPath As IntPtr
        Dim ui16tpvPath As Int16 = CShort(Encoding.Default.GetByteCount(tpvDataPath) + 1)
        tpvPath = Marshal.AllocHGlobal(ui16tpvPath)
        If pvOwnerName.Trim.Length = 0 Then
            ui16tpvOwnerName = 0
            tpvOwnerName = IntPtr.Zero
        Else
            ui16tpvOwnerName = CShort(pvOwnerName.Length + 1)
            tpvOwnerName = Marshal.AllocHGlobal(ui16tpvOwnerName)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, tpvOwnerName, ui16tpvOwnerName - 1)
            Cmmn_WriteByte(tpvOwnerName, ui16tpvOwnerName - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(tpvDataPath), 0, tpvPath, ui16tpvPath - 1)
        Cmmn_WriteByte(tpvPath, ui16tpvPath - 2, 0)
        Dim iStat As Int16 = BTRCALL(0, pvPB, tpvOwnerName, ui16tpvOwnerName, tpvPath, 255, CShort(Mode))
        If ui16tpvOwnerName > 0 Then Marshal.FreeHGlobal(tpvOwnerName)
        Marshal.FreeHGlobal(tpvPath)
        btrOpen = iStat
        Return btrOpen
    End Function
    ''' <summary>
    ''' Operation 1 with only the position block, no data or key buffer and a zero key number.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        btrClose = BTRCALLID(&H1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
        Return btrClose
    End Function
    Public Overridable Function btrClose() As Int16
        btrClose = BTRCALL(&H1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
        Return btrClose
    End Function
    ''' <summary>
    ''' Packs pvFields into a fresh 34-byte buffer and sends operation 2. The key buffer is
    ''' allocated but left unfilled; on status 0 it goes to KBtoVar unless Key_nr is negative, such
    ''' as NoCurrencyChange. All fields are packed, so set every property first.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(tpvData)
        Dim iStat As Int16 = BTRCALLID(2, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        ' AndAlso stops the call on a negative key before the status is even checked, so -1 never
        ' reaches KBtoVar.
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrInsert = iStat
        Return btrInsert
    End Function
    ''' <summary>
    ''' BTRCALL counterpart of the insert above, with identical buffer handling.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(tpvData)
        Dim iStat As Int16 = BTRCALL(2, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrInsert = iStat
        Return btrInsert
    End Function
    ''' <summary>
    ''' Same shape as btrInsert with operation 3. Every field is packed from pvFields, so a partial
    ''' change should start from a record just read into it.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(tpvData)
        Dim iStat As Int16 = BTRCALLID(3, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrUpdate = iStat
        Return btrUpdate
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(tpvData)
        Dim iStat As Int16 = BTRCALL(3, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrUpdate = iStat
        Return btrUpdate
    End Function
    ''' <summary>
    ''' Operation 4 with only the position block and a zero-length data buffer.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        btrDelete = BTRCALLID(&H4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
        Return btrDelete
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = BTRCALL(&H4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
        Return btrDelete
    End Function
    ''' <summary>
    ''' Reads with NoRecordLock, which adds nothing to the operation code.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetEqual
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetEqual
    End Function
    ''' <summary>
    ''' Keyed read: VartoKB fills the key buffer for Key_nr, then operation 5 plus the lock bias is
    ''' sent. On status 0 the record is decoded into pvFields and the key buffer goes to KBtoVar. On
    ''' any other status pvFields keeps its previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        ' CShort turns the lock value into Int16 so the sum stays Int16, e.g. 200 + 5 = 205 for
        ' Single_No_Wait_Record_Lock.
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 5S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        ' Both unmanaged buffers are freed on every path, after any decoding has already copied
        ' their contents into managed fields.
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetEqual = iStat
        Return btrGetEqual
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 5S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetEqual = iStat
        Return btrGetEqual
    End Function
    ''' <summary>
    ''' Operation 6 plus the lock bias. The key buffer is rebuilt by VartoKB before each call and
    ''' freed afterwards, so each call starts from the values VartoKB writes rather than from a
    ''' buffer the engine returned earlier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetNext = iStat
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetNext = iStat
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetNext
    End Function
    ''' <summary>
    ''' Caller-held key buffer variant. When KeyBuffer is zero, 255 bytes are allocated, filled by
    ''' VartoKB and returned through the ByRef parameter; later calls pass that same buffer back so
    ''' the engine reads what it left there. The caller owns the buffer and must release it with
    ''' Marshal.FreeHGlobal. KBtoVar is not called here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16
        ' A zero pointer marks the first call of a sequence; any other value is taken as a buffer
        ' from an earlier call.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iStat = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Else
            ' Reuses the caller's buffer as is; VartoKB is not called, so changes to the key
            ' properties do not reach this call.
            iStat = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        End If
        Marshal.FreeHGlobal(tpvData)
        btrGetNext = iStat
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iStat = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Else
            iStat = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        End If
        Marshal.FreeHGlobal(tpvData)
        btrGetNext = iStat
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
        Return btrGetNext
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
        Return btrGetNext
    End Function
    ''' <summary>
    ''' Operation 7 plus the lock bias, with the same key handling and success rules as the keyed
    ''' btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetPrevious = iStat
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetPrevious = iStat
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetPrevious
    End Function
    ''' <summary>
    ''' Same buffer ownership as the KeyBuffer btrGetNext: allocated here on the first call when
    ''' zero, released by the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iStat = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Else
            iStat = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        End If
        Marshal.FreeHGlobal(tpvData)
        btrGetPrevious = iStat
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iStat = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Else
            iStat = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, tpvData, iDataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        End If
        Marshal.FreeHGlobal(tpvData)
        btrGetPrevious = iStat
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
        Return btrGetPrevious
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
        Return btrGetPrevious
    End Function
    ''' <summary>
    ''' Shortcut that reads with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetGreater
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetGreater
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias, with the key from VartoKB and the same success handling as
    ''' btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 8S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetGreater = iStat
        Return btrGetGreater
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 8S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetGreater = iStat
        Return btrGetGreater
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetGreaterThanOrEqual
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetGreaterThanOrEqual
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias, otherwise identical to btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 9S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetGreaterThanOrEqual = iStat
        Return btrGetGreaterThanOrEqual
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 9S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetGreaterThanOrEqual = iStat
        Return btrGetGreaterThanOrEqual
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetLessThan
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetLessThan
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias, otherwise identical to btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 10S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLessThan = iStat
        Return btrGetLessThan
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 10S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLessThan = iStat
        Return btrGetLessThan
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetLessThanOrEqual
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetLessThanOrEqual
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias, otherwise identical to btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 11S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLessThanOrEqual = iStat
        Return btrGetLessThanOrEqual
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 11S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLessThanOrEqual = iStat
        Return btrGetLessThanOrEqual
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetFirst
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetFirst
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. VartoKB is not called because the key buffer is only read
    ''' back; on status 0 KBtoVar receives it together with the decoded record.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 12S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetFirst = iStat
        Return btrGetFirst
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 12S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetFirst = iStat
        Return btrGetFirst
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
        Return btrGetLast
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
        Return btrGetLast
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias, with the key buffer used only for output as in btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 13S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLast = iStat
        Return btrGetLast
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 13S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then
            DBtoStruct(tpvData, iDataLen)
            KBtoVar(tpvKey, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetLast = iStat
        Return btrGetLast
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. On status 0 it reads from the start of the data buffer the
    ''' record length as Int16 at offset 0, page size as Int16 at 2, index count as a byte at 4,
    ''' file version as a byte at 5 and record count as Int32 at 6. On failure pvStatInfo keeps its
    ''' previous values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim tpvData As IntPtr
        ' 32767 is the largest length an Int16 can carry, so the data buffer is as large as the
        ' length argument allows.
        Dim iDataLen As Int16 = Short.MaxValue
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16 = BTRCALL(15, pvPB, tpvData, iDataLen, tpvKey, pbKBL, -1)
        If iStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(tpvData, 0)
        If iStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(tpvData, 2)
        If iStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(tpvData, 4)
        If iStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(tpvData, 5)
        If iStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(tpvData, 6)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetStat = iStat
        Return btrGetStat
    End Function

    ''' <summary>
    ''' Copies pvDirectory as NUL-terminated ANSI bytes into a buffer one byte longer than its byte
    ''' count and sends operation 17 with it in the key-buffer slot. Nothing goes in place of pvPB.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim tpvDir As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, tpvDir, Encoding.Default.GetByteCount(pvDirectory))
        ' The terminator lands at index byte count, the extra byte allocated above. An empty
        ' directory yields a one-byte buffer holding only the NUL.
        Cmmn_WriteByte(tpvDir, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim iStat As Int16
        iStat = BTRCALLID(17, Nothing, IntPtr.Zero, 0, tpvDir, 0, 0, ClientId)
        Marshal.FreeHGlobal(tpvDir)
        btrSetDirectory = iStat
        Return btrSetDirectory
    End Function
    Public Overridable Function btrSetDirectory() As Int16
        Dim tpvDir As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, tpvDir, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(tpvDir, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim iStat As Int16
        iStat = BTRCALL(17, Nothing, IntPtr.Zero, 0, tpvDir, 0, 0)
        Marshal.FreeHGlobal(tpvDir)
        btrSetDirectory = iStat
        Return btrSetDirectory
    End Function
    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot. On status 0 the ANSI text up to
    ''' the first NUL in the 255-byte buffer becomes pvDirectory; otherwise pvDirectory is
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim tpvDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16
        iStat = BTRCALLID(18, Nothing, IntPtr.Zero, 0, tpvDir, pbKBL, Disk_Drive_nr, ClientId)
        If iStat = 0 Then pvDirectory = Marshal.PtrToStringAnsi(tpvDir)
        Marshal.FreeHGlobal(tpvDir)
        btrGetDirectory = iStat
        Return btrGetDirectory
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim tpvDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iStat As Int16
        iStat = BTRCALL(18, Nothing, IntPtr.Zero, 0, tpvDir, pbKBL, Disk_Drive_nr)
        If iStat = 0 Then pvDirectory = Marshal.PtrToStringAnsi(tpvDir)
        Marshal.FreeHGlobal(tpvDir)
        btrGetDirectory = iStat
        Return btrGetDirectory
    End Function

    ''' <summary>
    ''' Operation 22 with Position as a 4-byte data buffer, so the caller must supply at least 4
    ''' bytes there. Pair it with btrGetDirectRecord, which reads the first four bytes back out of
    ''' the same memory.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
        Return btrGetPosition
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
        Return btrGetPosition
    End Function
    ''' <summary>
    ''' Reads with NoRecordLock at the given position.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
        Return btrGetDirectRecord
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
        Return btrGetDirectRecord
    End Function
    ''' <summary>
    ''' Copies the four position bytes from Position to the start of the record buffer, then sends
    ''' operation 23 plus the lock bias. On status 0 the same buffer, now holding the record, is
    ''' decoded. A key buffer is supplied but KBtoVar is not called.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The position has to sit in the data buffer because this call sends no separate position
        ' argument; Position itself is only read.
        Cmmn_WriteInt32(tpvData, 0, Cmmn_ReadInt32(Position, 0))
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 23S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetDirectRecord = iStat
        Return btrGetDirectRecord
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(tpvData, 0, Cmmn_ReadInt32(Position, 0))
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 23S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetDirectRecord = iStat
        Return btrGetDirectRecord
    End Function
    ''' <summary>
    ''' Steps with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
        Return btrStepNext
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
        Return btrStepNext
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias with no key buffer and key number 0. Only the record is
    ''' decoded on status 0; key values are not updated.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 24S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0, ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepNext = iStat
        Return btrStepNext
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 24S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepNext = iStat
        Return btrStepNext
    End Function

    ''' <summary>
    ''' Operation 27 with the Unlock value in the key-number slot. A non-zero Position is sent as a
    ''' 4-byte data buffer, a zero one with length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim bLen As Int16
        ' For an IntPtr, Nothing and IntPtr.Zero are the same value, so either spelling gives
        ' length 0.
        If Position = Nothing OrElse Position = IntPtr.Zero Then bLen = 0 Else bLen = 4
        btrUnlock = BTRCALLID(&H1B, pvPB, Position, bLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
        Return btrUnlock
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim bLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then bLen = 0 Else bLen = 4
        btrUnlock = BTRCALL(&H1B, pvPB, Position, bLen, IntPtr.Zero, 0, CShort(UnlockKey))
        Return btrUnlock
    End Function

    ''' <summary>
    ''' Operation 30 with only the position block and no buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        btrClearOwner = BTRCALLID(&H1E, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
        Return btrClearOwner
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = BTRCALL(&H1E, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
        Return btrClearOwner
    End Function
    ''' <summary>
    ''' Steps with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
        Return btrStepFirst
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
        Return btrStepFirst
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias with no key buffer; on status 0 the record is decoded.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 33S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0, ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepFirst = iStat
        Return btrStepFirst
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 33S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepFirst = iStat
        Return btrStepFirst
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
        Return btrStepLast
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
        Return btrStepLast
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias with no key buffer; on status 0 the record is decoded.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 34S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0, ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepLast = iStat
        Return btrStepLast
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 34S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepLast = iStat
        Return btrStepLast
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
        Return btrStepPrevious
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
        Return btrStepPrevious
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias with no key buffer; on status 0 the record is decoded.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 35S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0, ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepPrevious = iStat
        Return btrStepPrevious
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 35S, pvPB, tpvData, iDataLen, IntPtr.Zero, 0, 0)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvData)
        btrStepPrevious = iStat
        Return btrStepPrevious
    End Function
    ''' <summary>
    ''' Sends every record of pvFieldsExtr in one operation 40 call. The buffer holds 36 bytes per
    ''' record plus 2 and is filled by VartoDB_ext. Afterwards the Int16 at its start is stored as
    ''' AmountInserted whatever the status, and KBtoVar gets the key buffer only on status 0 with a
    ''' non-negative key.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        ' Example: 3 records need 36 * 3 + 2 = 110 bytes. CShort overflows past 32767, so 910
        ' records, 32762 bytes, is the most one call can take, and 911 throws OverflowException. A
        ' Nothing array throws before anything is allocated.
        Dim iDataLen As Int16 = CShort(36 * pvFieldsExtr.Length + 2)
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(tpvData)
        Dim iStat As Int16 = BTRCALLID(40, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        ' Read even when the call fails, so AmountInserted then reflects whatever the buffer holds
        ' at offset 0.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(tpvData, 0)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrInsertExtended = iStat
        Return btrInsertExtended
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = CShort(36 * pvFieldsExtr.Length + 2)
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(tpvData)
        Dim iStat As Int16 = BTRCALL(40, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso iStat = 0 Then KBtoVar(tpvKey, CShort(Key_nr))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(tpvData, 0)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrInsertExtended = iStat
        Return btrInsertExtended
    End Function
    ''' <summary>
    ''' Reads with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
        Return btrGetByPercentage
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
        Return btrGetByPercentage
    End Function
    ''' <summary>
    ''' Writes Percentage as an Int16 at the start of the record buffer, then sends operation 44
    ''' plus the lock bias. On status 0 the buffer holds the record and is decoded. VartoKB and
    ''' KBtoVar are not involved.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(tpvData, 0, Percentage)
        Dim iStat As Int16 = BTRCALLID(CShort(Lock_Bias) + 44S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetByPercentage = iStat
        Return btrGetByPercentage
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 34
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(tpvData, 0, Percentage)
        Dim iStat As Int16 = BTRCALL(CShort(Lock_Bias) + 44S, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then DBtoStruct(tpvData, iDataLen)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrGetByPercentage = iStat
        Return btrGetByPercentage
    End Function
    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer and the key from VartoKB. On status 0 the Int16 at
    ''' offset 0 is returned through Percentage; otherwise Percentage keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 4
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALLID(45, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr), ClientId)
        If iStat = 0 Then Percentage = Cmmn_ReadInt16(tpvData, 0)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrFindPercentage = iStat
        Return btrFindPercentage
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim tpvData As IntPtr
        Dim iDataLen As Int16 = 4
        tpvData = Marshal.AllocHGlobal(iDataLen)
        Dim tpvKey As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(tpvKey, CShort(Key_nr))
        Dim iStat As Int16 = BTRCALL(45, pvPB, tpvData, iDataLen, tpvKey, pbKBL, CShort(Key_nr))
        If iStat = 0 Then Percentage = Cmmn_ReadInt16(tpvData, 0)
        Marshal.FreeHGlobal(tpvKey)
        Marshal.FreeHGlobal(tpvData)
        btrFindPercentage = iStat
        Return btrFindPercentage
    End Function
End Class
