Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Partial Public Class BtrieveTable9

    ''' <summary>
    ''' 128-byte position block filled by btrOpen and passed back by every file call. It ties each
    ''' call to the open file and its current record, so one instance serves one open file.
    ''' </summary>
    Private pvPB(0 To 127) As Byte
    ''' <summary>
    ''' Size of every key buffer allocated here, and the key length passed to the engine.
    ''' </summary>
    Private pbKBL As Short = CShort(255)
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder

    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(0 To 103) As Byte
    Private pva16(0 To 0) As UInt16
    Private pva32(0 To 0) As UInt32
    Private pva64(0 To 0) As UInt64
    Private pvaSng(0 To 0) As Single
    Private pvaDbl(0 To 0) As Double
    ''' <summary>
    ''' Default path. The DataPath constructors keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafapbssql.mkd"
    ''' <summary>
    ''' Used only by btrSetDirectory, which reads it, and btrGetDirectory, which overwrites it on
    ''' success. btrOpen never looks at it, so it is independent of pvDataPath.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Starts as String.Empty, which btrOpen treats as sending no owner. btrOpen calls Trim on it
    ''' before testing the length, so it has to hold a string and not Nothing.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Created once per instance and replaced only through the Keys setter. KBtoVar writes into its
    ''' idx00_key0 object, so a reference obtained earlier from Keys shows later reads only while no
    ''' new instance has been assigned.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' False by default, so text read from the file keeps its trailing pad spaces until a
    ''' constructor or the TrimStrings property turns trimming on.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The one managed record behind all the pass-through properties. DBtoStruct writes it after a
    ''' successful read, and StructtoDB reads it before each insert and update.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Nothing until Fields_ext is assigned. btrInsertExtended reads its Length to size the buffer,
    ''' so it must be set first.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Value-type image of the 1200-byte record. StructtoDB changes it in place, so the byte arrays
    ''' it left behind, or the ones the last read produced, are what the next write starts from.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Written only by btrInsertExtended, after every call whether or not it succeeded.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Its fields are set one by one, and only when btrGetStat returns 0.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Every constructor calls initi so StructtoDB finds its packed arrays.
    ''' </summary>
    Public Sub New()
        ' Without this call the packed arrays of pvFieldsIntern stay Nothing, and the first insert
        ' or update would fail as soon as StructtoDB indexes WsNrPacked. A read done first would
        ' also replace them through PtrToStructure, but nothing here requires a read to come
        ' first.
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        ' Trim_Strings only sets the read-time trimming flag. The TrimStrings property can change
        ' it later without reopening anything.
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the default file name and moves it into the given directory: New("d:\data") targets
    ''' d:\data\kafapbssql.mkd.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        ' GetFileName keeps the part after the last separator of the default path, so only the
        ' directory comes from the caller. An empty DataPath yields just the bare file name, and
        ' Nothing throws ArgumentNullException from Path.Combine.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        ' The path is built exactly as in the single-argument overload. The two assignments do not
        ' read each other, so their order does not matter.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' These properties pass straight through to pvFields. A successful read replaces them, and the
    ''' next insert or update writes them.
    ''' </summary>
    Public Property WorkstationNr() As Decimal
        Get
            ' Reads the live FieldsClass instance, so after Fields is replaced these properties
            ' follow the new instance.
            WorkstationNr = pvFields.WorkstationNr
        End Get
        Set(ByVal value As Decimal)
            ' The value is stored exactly as given, fraction included. StructtoDB rounds it only
            ' when the record is written, so the property can hold 2.5 while the file receives a
            ' whole number.
            pvFields.WorkstationNr = value
        End Set
    End Property

    Public Property Nr() As Decimal
        Get
            ' Nr is the second segment of key 0 inside the record. Changing it here does not touch
            ' Keys, so a keyed read still searches with whatever Keys.idx00_key0 holds.
            Nr = pvFields.Nr
        End Get
        Set(ByVal value As Decimal)
            pvFields.Nr = value
        End Set
    End Property

    Public Property LineNr() As Decimal
        Get
            ' LineNr is stored in three packed bytes, so five digits survive a write. A larger
            ' value keeps only its lowest five digits: 123456 is written as 23456.
            LineNr = pvFields.LineNr
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineNr = value
        End Set
    End Property

    Public Property fldfapbsre() As String
        Get
            ' Read back as 12 characters unless TrimStrings is on. Writes pad it to 12 again.
            fldfapbsre = pvFields.fldfapbsre
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsre = value
        End Set
    End Property

    Public Property fldfapbsredrucker() As String
        Get
            ' Printer names like this one occupy 60 characters in the record. Shorter values are
            ' padded with spaces on write.
            fldfapbsredrucker = pvFields.fldfapbsredrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsredrucker = value
        End Set
    End Property

    Public Property Ro() As String
        Get
            ' Twelve characters wide in the record, like the other short text fields.
            Ro = pvFields.Ro
        End Get
        Set(ByVal value As String)
            pvFields.Ro = value
        End Set
    End Property

    Public Property fldfapbsrodrucker() As String
        Get
            fldfapbsrodrucker = pvFields.fldfapbsrodrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsrodrucker = value
        End Set
    End Property

    Public Property Zi() As String
        Get
            ' Twelve characters in the record, between the 60-character printer fields.
            Zi = pvFields.Zi
        End Get
        Set(ByVal value As String)
            pvFields.Zi = value
        End Set
    End Property

    Public Property fldfapbszidrucker() As String
        Get
            fldfapbszidrucker = pvFields.fldfapbszidrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbszidrucker = value
        End Set
    End Property

    Public Property Zs() As String
        Get
            ' The getter returns whatever DBtoStruct last stored or the caller last set, padded or
            ' not depending on TrimStrings at read time.
            Zs = pvFields.Zs
        End Get
        Set(ByVal value As String)
            pvFields.Zs = value
        End Set
    End Property

    Public Property ZsPrinter() As String
        Get
            ' A 60-character printer field.
            ZsPrinter = pvFields.ZsPrinter
        End Get
        Set(ByVal value As String)
            pvFields.ZsPrinter = value
        End Set
    End Property

    Public Property Zw() As String
        Get
            ' Twelve characters wide.
            Zw = pvFields.Zw
        End Get
        Set(ByVal value As String)
            pvFields.Zw = value
        End Set
    End Property

    Public Property ZwPrinter() As String
        Get
            ZwPrinter = pvFields.ZwPrinter
        End Get
        Set(ByVal value As String)
            pvFields.ZwPrinter = value
        End Set
    End Property

    Public Property fldfapbssa() As String
        Get
            ' Twelve characters wide.
            fldfapbssa = pvFields.fldfapbssa
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbssa = value
        End Set
    End Property

    Public Property fldfapbssadrucker() As String
        Get
            fldfapbssadrucker = pvFields.fldfapbssadrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbssadrucker = value
        End Set
    End Property

    Public Property Li() As String
        Get
            ' Twelve characters wide.
            Li = pvFields.Li
        End Get
        Set(ByVal value As String)
            pvFields.Li = value
        End Set
    End Property

    Public Property fldfapbslidrucker() As String
        Get
            fldfapbslidrucker = pvFields.fldfapbslidrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbslidrucker = value
        End Set
    End Property

    Public Property fldfapbsls() As String
        Get
            ' Twelve characters wide, followed in the record by LsPrinter at 60.
            fldfapbsls = pvFields.fldfapbsls
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsls = value
        End Set
    End Property

    Public Property LsPrinter() As String
        Get
            LsPrinter = pvFields.LsPrinter
        End Get
        Set(ByVal value As String)
            pvFields.LsPrinter = value
        End Set
    End Property

    Public Property Fa() As String
        Get
            ' Twelve characters wide, followed in the record by its 60-character printer field.
            Fa = pvFields.Fa
        End Get
        Set(ByVal value As String)
            pvFields.Fa = value
        End Set
    End Property

    Public Property fldfapbsfadrucker() As String
        Get
            fldfapbsfadrucker = pvFields.fldfapbsfadrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsfadrucker = value
        End Set
    End Property

    Public Property fldfapbsbocopies() As Decimal
        Get
            ' Backed by a one-byte packed field, so only one digit and a sign survive a write. 12
            ' is stored as 2, and -3 as 3 with the negative sign nibble.
            fldfapbsbocopies = pvFields.fldfapbsbocopies
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsbocopies = value
        End Set
    End Property

    Public Property Bo() As String
        Get
            ' Twelve characters wide.
            Bo = pvFields.Bo
        End Get
        Set(ByVal value As String)
            pvFields.Bo = value
        End Set
    End Property

    Public Property fldfapbsbodrucker() As String
        Get
            fldfapbsbodrucker = pvFields.fldfapbsbodrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsbodrucker = value
        End Set
    End Property

    Public Property fldfapbskadisp() As Decimal
        Get
            ' Backed by two packed bytes, so values from -999 to 999 round-trip. A four-digit
            ' value loses its leading digit.
            fldfapbskadisp = pvFields.fldfapbskadisp
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbskadisp = value
        End Set
    End Property

    Public Property BoComment() As String
        Get
            ' Fifteen characters wide, the only text field of that width in the record.
            BoComment = pvFields.BoComment
        End Get
        Set(ByVal value As String)
            pvFields.BoComment = value
        End Set
    End Property

    Public Property fldfapbsboart() As String
        Get
            ' A single character in the record. Longer text cannot be written, because the padded
            ' array would exceed its one-byte slot.
            fldfapbsboart = pvFields.fldfapbsboart
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsboart = value
        End Set
    End Property

    Public Property fldfapbsboeinzelmenge() As Decimal
        Get
            ' One packed byte, one digit.
            fldfapbsboeinzelmenge = pvFields.fldfapbsboeinzelmenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsboeinzelmenge = value
        End Set
    End Property

    Public Property BoCollectQuantity() As Decimal
        Get
            ' One packed byte, so 0 to 9 with a sign.
            BoCollectQuantity = pvFields.BoCollectQuantity
        End Get
        Set(ByVal value As Decimal)
            pvFields.BoCollectQuantity = value
        End Set
    End Property

    Public Property fldfapbsbomgsammlall() As Decimal
        Get
            ' One packed byte, so 0 to 9 with a sign.
            fldfapbsbomgsammlall = pvFields.fldfapbsbomgsammlall
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsbomgsammlall = value
        End Set
    End Property

    Public Property fldfapbsboprogangarnr() As String
        Get
            ' A one-character field like fldfapbsboart.
            fldfapbsboprogangarnr = pvFields.fldfapbsboprogangarnr
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsboprogangarnr = value
        End Set
    End Property

    Public Property fldfapbsbonumschalten() As Decimal
        Get
            ' One packed byte, one digit.
            fldfapbsbonumschalten = pvFields.fldfapbsbonumschalten
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsbonumschalten = value
        End Set
    End Property

    Public Property fldfapbsab1000normal() As Decimal
        Get
            ' One packed byte, one digit.
            fldfapbsab1000normal = pvFields.fldfapbsab1000normal
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsab1000normal = value
        End Set
    End Property

    Public Property Be() As String
        Get
            ' Twelve characters wide.
            Be = pvFields.Be
        End Get
        Set(ByVal value As String)
            pvFields.Be = value
        End Set
    End Property

    Public Property fldfapbsbedrucker() As String
        Get
            fldfapbsbedrucker = pvFields.fldfapbsbedrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsbedrucker = value
        End Set
    End Property

    Public Property fldfapbswe() As String
        Get
            fldfapbswe = pvFields.fldfapbswe
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbswe = value
        End Set
    End Property

    Public Property fldfapbswedrucker() As String
        Get
            fldfapbswedrucker = pvFields.fldfapbswedrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbswedrucker = value
        End Set
    End Property

    Public Property fldfapbset() As String
        Get
            fldfapbset = pvFields.fldfapbset
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbset = value
        End Set
    End Property

    Public Property fldfapbsetdrucker() As String
        Get
            fldfapbsetdrucker = pvFields.fldfapbsetdrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsetdrucker = value
        End Set
    End Property

    Public Property fldfapbsbdabrextension() As String
        Get
            ' Three characters wide in the record.
            fldfapbsbdabrextension = pvFields.fldfapbsbdabrextension
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsbdabrextension = value
        End Set
    End Property

    Public Property fldfapbsbdabrdrucker() As String
        Get
            fldfapbsbdabrdrucker = pvFields.fldfapbsbdabrdrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapbsbdabrdrucker = value
        End Set
    End Property

    Public Property PrintFlagKi() As String
        Get
            ' One character. An empty value is written as a single space, and with trimming on a
            ' space reads back as String.Empty.
            PrintFlagKi = pvFields.PrintFlagKi
        End Get
        Set(ByVal value As String)
            pvFields.PrintFlagKi = value
        End Set
    End Property

    Public Property PrintFlagCancel() As String
        Get
            ' One character, stored and read like PrintFlagKi.
            PrintFlagCancel = pvFields.PrintFlagCancel
        End Get
        Set(ByVal value As String)
            pvFields.PrintFlagCancel = value
        End Set
    End Property

    Public Property PrintFlagBusBon() As String
        Get
            ' One character.
            PrintFlagBusBon = pvFields.PrintFlagBusBon
        End Get
        Set(ByVal value As String)
            pvFields.PrintFlagBusBon = value
        End Set
    End Property

    Public Property PrintFlagLastReceipt() As String
        Get
            ' One character.
            PrintFlagLastReceipt = pvFields.PrintFlagLastReceipt
        End Get
        Set(ByVal value As String)
            pvFields.PrintFlagLastReceipt = value
        End Set
    End Property

    Public Property Cc() As String
        Get
            ' Twelve characters wide.
            Cc = pvFields.Cc
        End Get
        Set(ByVal value As String)
            pvFields.Cc = value
        End Set
    End Property

    Public Property fldfapbsterminaljournal() As Decimal
        Get
            ' One packed byte.
            fldfapbsterminaljournal = pvFields.fldfapbsterminaljournal
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbsterminaljournal = value
        End Set
    End Property

    Public Property CcPrintWidth() As Decimal
        Get
            ' Two packed bytes, so up to three digits. 80 is written as &H08 and &H0C.
            CcPrintWidth = pvFields.CcPrintWidth
        End Get
        Set(ByVal value As Decimal)
            pvFields.CcPrintWidth = value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            ' 104 characters that fill the record up to its 1200-byte end.
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Full path read by btrOpen. Unlike the constructors, the setter replaces the whole path
    ''' including the file name, and it only affects the next open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            ' Returns the stored path. After a DataPath constructor this is the combined path, not
            ' the default one.
            DataPath = pvDataPath
        End Get
        Set(ByVal value As String)
            ' The open file is tied to pvPB, not to this string, so changing the path while a file
            ' is open leaves that file in use until btrClose.
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Owner name sent by btrOpen; a blank value sends none.
    ''' </summary>
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal value As String)
            ' To send no owner, assign String.Empty or blanks, not Nothing, because btrOpen calls
            ' Trim on this value.
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal value As String)
            ' Setting it sends nothing to the engine; btrSetDirectory must be called afterwards.
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Key segments sent by the keyed calls and refreshed after successful ones. The getter returns
    ''' the live instance, so changes made through it apply to the next call.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            ' KBtoVar writes into whichever object is set here from the next keyed call on, and it
            ' dereferences idx00_key0, so Nothing cannot be assigned safely.
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Applied only when a record is read; text written is always padded to full width.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            ' Affects the next read only. Values already held in Fields are not re-trimmed.
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the instance leaves subscribers of the old instance's PropertyChanged behind.
    ''' Reads and writes use whichever instance is set here.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal value As FieldsClass)
            ' DBtoStruct and StructtoDB both dereference this instance, so it must not be Nothing.
            ' Handlers attached to the new instance receive the events of later reads.
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Entries sent together by btrInsertExtended.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            ' The array reference itself is stored, so changing its elements afterwards changes
            ' what the next btrInsertExtended sends.
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' AmountInserted from the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ' Reflects only the latest btrInsertExtended. Earlier counts are overwritten.
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Filled by a successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            ' Read it only after btrGetStat has returned 0. Before the first success it holds the
            ' type's default.
            StatInformation = pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Reads the key-0 segments from the key buffer into Keys.idx00_key0; any other key number
    ''' leaves Keys unchanged. The layout matches the start of the record: WorkstationNr at bytes
    ''' 0-1, Nr at 2-3 and LineNr at 4-6, each with its sign in its last byte.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)

        ' Only key 0 has segments here. Any other number, including NoCurrencyChange's -1, falls
        ' through without touching Keys.
        If pKey = 0 Then
            Dim byteVal, i As Integer
            ' The capacity is only a starting size. The builder grows as the three digits of a
            ' two-byte field are inserted.
            Dim sb As New System.Text.StringBuilder(2)
            ' Bytes 2 and 3 hold Nr, with the sign in byte 3's low nibble.
            Dim digit As Integer = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 240) / 16)
            sb.Insert(0, digit)
            ' The range 2 To 2 runs once and reads the byte just left of the sign byte, offset 2.
            For i = 2 To 2
                byteVal = Marshal.ReadByte(pPtr4, 4 - i)
                digit = byteVal And 15
                sb.Insert(0, digit)
                digit = CInt((byteVal And 240) / 16)
                sb.Insert(0, digit)
            Next
            ' The digit string has no sign of its own, so a value such as "012" parses to 12, and
            ' the minus is applied afterwards from the sign nibble.
            pvKeys.idx00_key0.Nr = Decimal.Parse(sb.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.Nr = -pvKeys.idx00_key0.Nr
            End If

            ' Bytes 4 to 6 hold LineNr, with the sign in byte 6's low nibble.
            sb = New System.Text.StringBuilder(3)
            ' Byte 6 is the sign byte of the three-byte LineNr segment, and its high nibble is the
            ' units digit.
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 6) And 240) / 16)
            sb.Insert(0, digit)
            ' Two passes read bytes 5 and then 4, adding two digits each. With the units digit
            ' that gives five digits: bytes {&H01, &H23, &H4C} at offsets 4-6 give 1234.
            For i = 2 To 3
                byteVal = Marshal.ReadByte(pPtr4, 7 - i)
                digit = byteVal And 15
                sb.Insert(0, digit)
                digit = CInt((byteVal And 240) / 16)
                sb.Insert(0, digit)
            Next
            ' Stored through a plain KeySegments property, so no change event fires, unlike the
            ' same value in FieldsClass.
            pvKeys.idx00_key0.LineNr = Decimal.Parse(sb.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 6) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.LineNr = -pvKeys.idx00_key0.LineNr
            End If

            ' Bytes 0 and 1 hold WorkstationNr, with the sign in byte 1's low nibble.
            sb = New System.Text.StringBuilder(2)
            ' WorkstationNr is decoded last although it sits first in the buffer. Each segment
            ' reads only its own fixed offsets, so the order has no effect.
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 240) / 16)
            sb.Insert(0, digit)
            For i = 2 To 2
                byteVal = Marshal.ReadByte(pPtr4, 2 - i)
                digit = byteVal And 15
                sb.Insert(0, digit)
                digit = CInt((byteVal And 240) / 16)
                sb.Insert(0, digit)
            Next
            ' For a two-byte segment the largest value is 999: bytes {&H99, &H9C} build "9", "99"
            ' and "999".
            pvKeys.idx00_key0.WorkstationNr = Decimal.Parse(sb.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.WorkstationNr = -pvKeys.idx00_key0.WorkstationNr
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies a raw record into pvFields. All 1200 bytes are read whatever length pDBL reports, so
    ''' callers invoke it only after status 0. Values go through the FieldsClass setters, so
    ''' PropertyChanged fires only for fields that differ from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        Dim byteVal, i As Integer
        Dim sb As System.Text.StringBuilder
        Dim digit As Integer

        ' PtrToStructure builds a fresh structure whose arrays have the declared sizes. It
        ' replaces the arrays initi allocated.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' Packed decode starts with the high nibble of the last byte as the lowest digit. Each
        ' earlier byte then adds its low and then its high nibble, always inserted at the front.
        ' Example: {&H01, &H2C} builds "2", then "12", then "012", which parses as 12. A low
        ' nibble of 13 (&HD) in the last byte negates the value; any other low nibble reads as
        ' positive.
        sb = New System.Text.StringBuilder(2)
        ' WsNrPacked(1) is the sign byte of the two-byte field at record offset 0. Its high nibble
        ' becomes the first character of the builder.
        digit = CInt((pvFieldsIntern.WsNrPacked(1) And 240) / 16)
        sb.Insert(0, digit)
        ' Runs once with i = 2 and reads byte 0.
        For i = 2 To 2
            byteVal = pvFieldsIntern.WsNrPacked(2 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' The value is first assigned unsigned and then negated, so for a negative value the
        ' setter fires twice and a listener can briefly see the positive number.
        pvFields.WorkstationNr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.WsNrPacked(1) And 15
        If digit = 13 Then
            pvFields.WorkstationNr = -pvFields.WorkstationNr
        End If

        sb = New System.Text.StringBuilder(2)
        ' Nr occupies record bytes 2-3, the same offsets KBtoVar decodes from the key buffer.
        digit = CInt((pvFieldsIntern.NrPacked(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            byteVal = pvFieldsIntern.NrPacked(2 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.Nr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.NrPacked(1) And 15
        If digit = 13 Then
            pvFields.Nr = -pvFields.Nr
        End If

        ' Three bytes give five digits: {&H01, &H23, &H4C} reads back as "01234", so 1234.
        sb = New System.Text.StringBuilder(3)
        ' LineNr's sign byte is index 2 of the three-byte array, at record offset 6.
        digit = CInt((pvFieldsIntern.LineNrPacked(2) And 240) / 16)
        sb.Insert(0, digit)
        ' The passes i = 2 and i = 3 read array bytes 1 and then 0.
        For i = 2 To 3
            byteVal = pvFieldsIntern.LineNrPacked(3 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.LineNr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.LineNrPacked(2) And 15
        If digit = 13 Then
            pvFields.LineNr = -pvFields.LineNr
        End If

        ' Fixed-width text comes back padded to its full width unless TrimStrings is set. When it
        ' is set, Trim also strips leading whitespace.
        If pvTrimStrings Then
            ' Char.IsWhiteSpace is false for a zero character, so Trim removes spaces but leaves
            ' any zero characters the record carries.
            pvFields.fldfapbsre = New String(pvFieldsIntern.ReChars).Trim()
        Else
            ' Untrimmed, the string is exactly as long as the array PtrToStructure built, 12
            ' characters here.
            pvFields.fldfapbsre = New String(pvFieldsIntern.ReChars)
        End If
        If pvTrimStrings Then
            ' Sixty characters from record offset 21 to 80.
            pvFields.fldfapbsredrucker = New String(pvFieldsIntern.RePrinterChars).Trim()
        Else
            pvFields.fldfapbsredrucker = New String(pvFieldsIntern.RePrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 82-93, after the indicator at 81.
            pvFields.Ro = New String(pvFieldsIntern.RoChars).Trim()
        Else
            pvFields.Ro = New String(pvFieldsIntern.RoChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsrodrucker = New String(pvFieldsIntern.RoPrinterChars).Trim()
        Else
            pvFields.fldfapbsrodrucker = New String(pvFieldsIntern.RoPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 156-167.
            pvFields.Zi = New String(pvFieldsIntern.ZiChars).Trim()
        Else
            pvFields.Zi = New String(pvFieldsIntern.ZiChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbszidrucker = New String(pvFieldsIntern.ZiPrinterChars).Trim()
        Else
            pvFields.fldfapbszidrucker = New String(pvFieldsIntern.ZiPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 230-241.
            pvFields.Zs = New String(pvFieldsIntern.ZsChars).Trim()
        Else
            pvFields.Zs = New String(pvFieldsIntern.ZsChars)
        End If
        If pvTrimStrings Then
            pvFields.ZsPrinter = New String(pvFieldsIntern.ZsPrinterChars).Trim()
        Else
            pvFields.ZsPrinter = New String(pvFieldsIntern.ZsPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 304-315.
            pvFields.Zw = New String(pvFieldsIntern.ZwChars).Trim()
        Else
            pvFields.Zw = New String(pvFieldsIntern.ZwChars)
        End If
        If pvTrimStrings Then
            pvFields.ZwPrinter = New String(pvFieldsIntern.ZwPrinterChars).Trim()
        Else
            pvFields.ZwPrinter = New String(pvFieldsIntern.ZwPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 378-389.
            pvFields.fldfapbssa = New String(pvFieldsIntern.SaChars).Trim()
        Else
            pvFields.fldfapbssa = New String(pvFieldsIntern.SaChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbssadrucker = New String(pvFieldsIntern.SaPrinterChars).Trim()
        Else
            pvFields.fldfapbssadrucker = New String(pvFieldsIntern.SaPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 452-463.
            pvFields.Li = New String(pvFieldsIntern.LiChars).Trim()
        Else
            pvFields.Li = New String(pvFieldsIntern.LiChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbslidrucker = New String(pvFieldsIntern.LiPrinterChars).Trim()
        Else
            pvFields.fldfapbslidrucker = New String(pvFieldsIntern.LiPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 526-537.
            pvFields.fldfapbsls = New String(pvFieldsIntern.LsChars).Trim()
        Else
            pvFields.fldfapbsls = New String(pvFieldsIntern.LsChars)
        End If
        If pvTrimStrings Then
            pvFields.LsPrinter = New String(pvFieldsIntern.LsPrinterChars).Trim()
        Else
            pvFields.LsPrinter = New String(pvFieldsIntern.LsPrinterChars)
        End If
        If pvTrimStrings Then
            ' Record offsets 600-611. The 60-character printer field that follows ends at 672.
            pvFields.Fa = New String(pvFieldsIntern.FaChars).Trim()
        Else
            pvFields.Fa = New String(pvFieldsIntern.FaChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsfadrucker = New String(pvFieldsIntern.FaPrinterChars).Trim()
        Else
            pvFields.fldfapbsfadrucker = New String(pvFieldsIntern.FaPrinterChars)
        End If

        ' For one-byte fields the loop runs from 2 to 1 and never executes. The value is the
        ' single high nibble of byte 0, so only 0 to 9 can be read, with the sign in the same
        ' byte's low nibble.
        sb = New System.Text.StringBuilder(1)
        ' BoCopiesPacked(0) is at record offset 674, just after its indicator at 673.
        digit = CInt((pvFieldsIntern.BoCopiesPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.BoCopiesPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: &H5C gives "5", so 5, and &H5D gives -5.
        pvFields.fldfapbsbocopies = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BoCopiesPacked(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsbocopies = -pvFields.fldfapbsbocopies
        End If

        If pvTrimStrings Then
            ' Record offsets 676-687.
            pvFields.Bo = New String(pvFieldsIntern.BoChars).Trim()
        Else
            pvFields.Bo = New String(pvFieldsIntern.BoChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsbodrucker = New String(pvFieldsIntern.BoPrinterChars).Trim()
        Else
            pvFields.fldfapbsbodrucker = New String(pvFieldsIntern.BoPrinterChars)
        End If

        sb = New System.Text.StringBuilder(2)
        ' KaDispPacked sits at offsets 750-751, with the sign in byte 751.
        digit = CInt((pvFieldsIntern.KaDispPacked(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            byteVal = pvFieldsIntern.KaDispPacked(2 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbskadisp = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.KaDispPacked(1) And 15
        If digit = 13 Then
            pvFields.fldfapbskadisp = -pvFields.fldfapbskadisp
        End If

        If pvTrimStrings Then
            ' Fifteen characters at offsets 753-767.
            pvFields.BoComment = New String(pvFieldsIntern.BoCommentChars).Trim()
        Else
            pvFields.BoComment = New String(pvFieldsIntern.BoCommentChars)
        End If
        If pvTrimStrings Then
            ' A single character at offset 769. With trimming on, a stored space reads back as
            ' String.Empty.
            pvFields.fldfapbsboart = New String(pvFieldsIntern.BoTypeChars).Trim()
        Else
            pvFields.fldfapbsboart = New String(pvFieldsIntern.BoTypeChars)
        End If

        sb = New System.Text.StringBuilder(1)
        ' Offset 771, after the indicator at 770.
        digit = CInt((pvFieldsIntern.BoUnitQtyPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.BoUnitQtyPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbsboeinzelmenge = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BoUnitQtyPacked(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsboeinzelmenge = -pvFields.fldfapbsboeinzelmenge
        End If

        sb = New System.Text.StringBuilder(1)
        ' Offset 773.
        digit = CInt((pvFieldsIntern.BoCollectQtyPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.BoCollectQtyPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.BoCollectQuantity = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BoCollectQtyPacked(0) And 15
        If digit = 13 Then
            pvFields.BoCollectQuantity = -pvFields.BoCollectQuantity
        End If

        sb = New System.Text.StringBuilder(1)
        ' Offset 775.
        digit = CInt((pvFieldsIntern.BoCollectQtyAllPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.BoCollectQtyAllPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbsbomgsammlall = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BoCollectQtyAllPacked(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsbomgsammlall = -pvFields.fldfapbsbomgsammlall
        End If

        If pvTrimStrings Then
            ' One character at offset 777.
            pvFields.fldfapbsboprogangarnr = New String(pvFieldsIntern.BoProgramChars).Trim()
        Else
            pvFields.fldfapbsboprogangarnr = New String(pvFieldsIntern.BoProgramChars)
        End If

        sb = New System.Text.StringBuilder(1)
        ' Offset 779.
        digit = CInt((pvFieldsIntern.BoNumSwitchPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.BoNumSwitchPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbsbonumschalten = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BoNumSwitchPacked(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsbonumschalten = -pvFields.fldfapbsbonumschalten
        End If

        sb = New System.Text.StringBuilder(1)
        ' Offset 781.
        digit = CInt((pvFieldsIntern.Ab1000Packed(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.Ab1000Packed(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbsab1000normal = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.Ab1000Packed(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsab1000normal = -pvFields.fldfapbsab1000normal
        End If

        If pvTrimStrings Then
            ' Offsets 783-794, the first text field after the block of one-byte values.
            pvFields.Be = New String(pvFieldsIntern.BeChars).Trim()
        Else
            pvFields.Be = New String(pvFieldsIntern.BeChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsbedrucker = New String(pvFieldsIntern.BePrinterChars).Trim()
        Else
            pvFields.fldfapbsbedrucker = New String(pvFieldsIntern.BePrinterChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbswe = New String(pvFieldsIntern.WeChars).Trim()
        Else
            pvFields.fldfapbswe = New String(pvFieldsIntern.WeChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbswedrucker = New String(pvFieldsIntern.WePrinterChars).Trim()
        Else
            pvFields.fldfapbswedrucker = New String(pvFieldsIntern.WePrinterChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbset = New String(pvFieldsIntern.EtChars).Trim()
        Else
            pvFields.fldfapbset = New String(pvFieldsIntern.EtChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsetdrucker = New String(pvFieldsIntern.EtPrinterChars).Trim()
        Else
            pvFields.fldfapbsetdrucker = New String(pvFieldsIntern.EtPrinterChars)
        End If
        If pvTrimStrings Then
            ' Three characters at offsets 1005-1007.
            pvFields.fldfapbsbdabrextension = New String(pvFieldsIntern.BdabrExtChars).Trim()
        Else
            pvFields.fldfapbsbdabrextension = New String(pvFieldsIntern.BdabrExtChars)
        End If
        If pvTrimStrings Then
            pvFields.fldfapbsbdabrdrucker = New String(pvFieldsIntern.BdabrPrinterChars).Trim()
        Else
            pvFields.fldfapbsbdabrdrucker = New String(pvFieldsIntern.BdabrPrinterChars)
        End If
        If pvTrimStrings Then
            ' One character at offset 1070. The three flags after it sit at 1072, 1074 and 1076.
            pvFields.PrintFlagKi = New String(pvFieldsIntern.PrintFlagKiChars).Trim()
        Else
            pvFields.PrintFlagKi = New String(pvFieldsIntern.PrintFlagKiChars)
        End If
        If pvTrimStrings Then
            pvFields.PrintFlagCancel = New String(pvFieldsIntern.PrintFlagCancelChars).Trim()
        Else
            pvFields.PrintFlagCancel = New String(pvFieldsIntern.PrintFlagCancelChars)
        End If
        If pvTrimStrings Then
            pvFields.PrintFlagBusBon = New String(pvFieldsIntern.PrintFlagBusBonChars).Trim()
        Else
            pvFields.PrintFlagBusBon = New String(pvFieldsIntern.PrintFlagBusBonChars)
        End If
        If pvTrimStrings Then
            pvFields.PrintFlagLastReceipt = New String(pvFieldsIntern.PrintFlagLastReceiptChars).Trim()
        Else
            pvFields.PrintFlagLastReceipt = New String(pvFieldsIntern.PrintFlagLastReceiptChars)
        End If
        If pvTrimStrings Then
            ' Twelve characters at offsets 1078-1089.
            pvFields.Cc = New String(pvFieldsIntern.CcChars).Trim()
        Else
            pvFields.Cc = New String(pvFieldsIntern.CcChars)
        End If

        sb = New System.Text.StringBuilder(1)
        ' One packed byte at offset 1091.
        digit = CInt((pvFieldsIntern.TerminalJournalPacked(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            byteVal = pvFieldsIntern.TerminalJournalPacked(1 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldfapbsterminaljournal = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.TerminalJournalPacked(0) And 15
        If digit = 13 Then
            pvFields.fldfapbsterminaljournal = -pvFields.fldfapbsterminaljournal
        End If

        sb = New System.Text.StringBuilder(2)
        ' CcPrintWidth occupies 1093-1094. Byte 1094 holds the sign.
        digit = CInt((pvFieldsIntern.CcPrintWidthPacked(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            byteVal = pvFieldsIntern.CcPrintWidthPacked(2 - i)
            digit = byteVal And 15
            sb.Insert(0, digit)
            digit = CInt((byteVal And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.CcPrintWidth = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.CcPrintWidthPacked(1) And 15
        If digit = 13 Then
            pvFields.CcPrintWidth = -pvFields.CcPrintWidth
        End If

        If pvTrimStrings Then
            ' With trimming on, an all-space filler reads back as String.Empty.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Encodes pvFields into the 1200-byte record at pPtr2. Every string property must be
    ''' non-Nothing, because PadRight is called on each one. The packed arrays must already exist,
    ''' either from initi or from a previous DBtoStruct.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim pos, i As Integer
        ' F0 formatting rounds away any fraction, so only whole numbers are stored. The sign is
        ' taken from a leading "-", and then every non-digit character is stripped, leaving digits
        ' only.
        Dim numText As String = pvFields.WorkstationNr.ToString("F0")
        ' signNibble is set again for every field from that field's own text, so a negative
        ' earlier field never carries over.
        Dim highDigit, lowDigit, signNibble As Integer

        ' Indexing position 0 is valid because F0 formatting yields at least one digit, for
        ' example "0" for zero.
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        ' Walking backwards means Remove shifts only characters that have already been checked.
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' Encoding for a 2-byte field. 42 gives byte 1 = 2*16 + 12 = &H2C and byte 0 = &H04, which
        ' decodes back to 42. -7 gives byte 1 = 7*16 + 13 = &H7D, and byte 0 is cleared to 0. Sign
        ' nibble 12 (&HC) marks positive and 13 (&HD) negative, the value DBtoStruct tests for.
        pos = 0
        ' The last character is the units digit. It goes, with the sign, into byte 1, the
        ' rightmost byte of the field.
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.WsNrPacked(1) = CByte(signNibble + highDigit * 16)
        ' i starts at the tens digit. Each loop pass consumes two characters and fills one byte,
        ' moving left from pos.
        i = numText.Length - 2
        ' With pos = 0 the loop runs at most once for a two-byte field. For 123, i = 1, so
        ' characters 0 and 1 form &H12 in byte 0, and the loop stops with pos = -1.
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.WsNrPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        ' Applies only when exactly one digit is left and a byte is still free. For 5678 it is
        ' skipped: the pair 6,7 fills byte 0, pos drops to -1, the 5 is lost, and 678 is stored.
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.WsNrPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        ' Clears the leading bytes the digits did not reach. pvFieldsIntern is reused from the
        ' last read, so without this a shorter value would keep digits of the previous record.
        For pos = pos To 0 Step -1
            pvFieldsIntern.WsNrPacked(pos) = 0
        Next

        ' The same encoding, applied to Nr at record bytes 2-3.
        numText = pvFields.Nr.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        pos = 0
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.NrPacked(1) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.NrPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.NrPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.NrPacked(pos) = 0
        Next

        ' LineNr is encoded the same way but has one more byte to fill.
        numText = pvFields.LineNr.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' LineNr has three bytes, so the pair loop starts one byte below the sign byte. Example:
        ' 1234 becomes {&H01, &H23, &H4C}.
        pos = 1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.LineNrPacked(2) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        ' For LineNr this loop can run twice, filling byte 1 and then byte 0.
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.LineNrPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.LineNrPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        ' For a one-digit LineNr such as 5, only byte 2 is written above, so this loop clears
        ' bytes 1 and 0.
        For pos = pos To 0 Step -1
            pvFieldsIntern.LineNrPacked(pos) = 0
        Next

        ' Every indicator byte is written as 0 before its field. DBtoStruct never reads these
        ' bytes back.
        pvFieldsIntern.z_007_fapbsre_nullable = 0
        ' PadRight pads to the field width but never truncates. Text longer than 12 characters
        ' produces an array longer than the declared SizeConst, so keeping values within width is
        ' up to the caller.
        pvFieldsIntern.ReChars = pvFields.fldfapbsre.PadRight(12).ToCharArray()
        ' Indicator and text alternate in record order, so each assignment pair covers adjacent
        ' bytes: the indicator at 20, then 60 printer characters at 21-80.
        pvFieldsIntern.z_020_fapbsredrucker_nullable = 0
        ' PadRight(60) matches the 60-character SizeConst of the printer fields.
        pvFieldsIntern.RePrinterChars = pvFields.fldfapbsredrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_081_fapbsro_nullable = 0
        ' Twelve-character fields pad to 12. "AB" becomes "AB" followed by ten spaces.
        pvFieldsIntern.RoChars = pvFields.Ro.PadRight(12).ToCharArray()
        pvFieldsIntern.z_094_fapbsrodrucker_nullable = 0
        pvFieldsIntern.RoPrinterChars = pvFields.fldfapbsrodrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_155_fapbszi_nullable = 0
        pvFieldsIntern.ZiChars = pvFields.Zi.PadRight(12).ToCharArray()
        pvFieldsIntern.z_168_fapbszidrucker_nullable = 0
        pvFieldsIntern.ZiPrinterChars = pvFields.fldfapbszidrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_229_fapbszs_nullable = 0
        pvFieldsIntern.ZsChars = pvFields.Zs.PadRight(12).ToCharArray()
        pvFieldsIntern.z_242_fapbszsdrucker_nullable = 0
        pvFieldsIntern.ZsPrinterChars = pvFields.ZsPrinter.PadRight(60).ToCharArray()
        pvFieldsIntern.z_303_fapbszw_nullable = 0
        pvFieldsIntern.ZwChars = pvFields.Zw.PadRight(12).ToCharArray()
        pvFieldsIntern.z_316_fapbszwdrucker_nullable = 0
        pvFieldsIntern.ZwPrinterChars = pvFields.ZwPrinter.PadRight(60).ToCharArray()
        pvFieldsIntern.z_377_fapbssa_nullable = 0
        pvFieldsIntern.SaChars = pvFields.fldfapbssa.PadRight(12).ToCharArray()
        pvFieldsIntern.z_390_fapbssadrucker_nullable = 0
        pvFieldsIntern.SaPrinterChars = pvFields.fldfapbssadrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_451_fapbsli_nullable = 0
        pvFieldsIntern.LiChars = pvFields.Li.PadRight(12).ToCharArray()
        pvFieldsIntern.z_464_fapbslidrucker_nullable = 0
        pvFieldsIntern.LiPrinterChars = pvFields.fldfapbslidrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_525_fapbsls_nullable = 0
        pvFieldsIntern.LsChars = pvFields.fldfapbsls.PadRight(12).ToCharArray()
        pvFieldsIntern.z_538_fapbslsdrucker_nullable = 0
        pvFieldsIntern.LsPrinterChars = pvFields.LsPrinter.PadRight(60).ToCharArray()
        pvFieldsIntern.z_599_fapbsfa_nullable = 0
        pvFieldsIntern.FaChars = pvFields.Fa.PadRight(12).ToCharArray()
        pvFieldsIntern.z_612_fapbsfadrucker_nullable = 0
        pvFieldsIntern.FaPrinterChars = pvFields.fldfapbsfadrucker.PadRight(60).ToCharArray()

        ' The indicator at 673 and the one-byte BoCopiesPacked at 674 are written before Bo, which
        ' starts at 676.
        pvFieldsIntern.z_673_fapbsbocopies_nullable = 0
        numText = pvFields.fldfapbsbocopies.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' One-byte field, so pos starts at -1 and only the sign byte is written. A single digit
        ' fits. A two-digit value leaves i at 0, but the If below needs pos >= 0, so only the last
        ' digit is kept.
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.BoCopiesPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        ' With pos = -1 the condition is false from the start, so no digit pair is written for
        ' one-byte fields.
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.BoCopiesPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.BoCopiesPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        ' pos is still -1, so this clearing loop does nothing here. The single byte was rewritten
        ' whole above.
        For pos = pos To 0 Step -1
            pvFieldsIntern.BoCopiesPacked(pos) = 0
        Next

        pvFieldsIntern.z_675_fapbsbo_nullable = 0
        ' Bo pads to 12, and its printer field that follows pads to 60.
        pvFieldsIntern.BoChars = pvFields.Bo.PadRight(12).ToCharArray()
        pvFieldsIntern.z_688_fapbsbodrucker_nullable = 0
        pvFieldsIntern.BoPrinterChars = pvFields.fldfapbsbodrucker.PadRight(60).ToCharArray()

        pvFieldsIntern.z_749_fapbskadisp_nullable = 0
        numText = pvFields.fldfapbskadisp.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' Two-byte layout as for WorkstationNr, so up to three digits are kept.
        pos = 0
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.KaDispPacked(1) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.KaDispPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.KaDispPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.KaDispPacked(pos) = 0
        Next

        pvFieldsIntern.z_752_fapbsbokomm_nullable = 0
        ' Fifteen characters, matching BoCommentChars.
        pvFieldsIntern.BoCommentChars = pvFields.BoComment.PadRight(15).ToCharArray()
        pvFieldsIntern.z_768_fapbsboart_nullable = 0
        ' One-character fields: an empty string is stored as a single space.
        pvFieldsIntern.BoTypeChars = pvFields.fldfapbsboart.PadRight(1).ToCharArray()

        pvFieldsIntern.z_770_fapbsboeinzelmenge_nullable = 0
        numText = pvFields.fldfapbsboeinzelmenge.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' Every one-byte quantity below uses this same start value, so each keeps only its units
        ' digit.
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.BoUnitQtyPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.BoUnitQtyPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.BoUnitQtyPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.BoUnitQtyPacked(pos) = 0
        Next

        pvFieldsIntern.z_772_fapbsbomgsamml_nullable = 0
        numText = pvFields.BoCollectQuantity.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.BoCollectQtyPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.BoCollectQtyPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.BoCollectQtyPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.BoCollectQtyPacked(pos) = 0
        Next

        pvFieldsIntern.z_774_fapbsbomgsammlall_nullable = 0
        numText = pvFields.fldfapbsbomgsammlall.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.BoCollectQtyAllPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.BoCollectQtyAllPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.BoCollectQtyAllPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.BoCollectQtyAllPacked(pos) = 0
        Next

        pvFieldsIntern.z_776_fapbsboprogangarnr_nullable = 0
        ' One character, like fldfapbsboart. An empty value becomes a single space.
        pvFieldsIntern.BoProgramChars = pvFields.fldfapbsboprogangarnr.PadRight(1).ToCharArray()

        pvFieldsIntern.z_778_fapbsbonumschalten_nullable = 0
        numText = pvFields.fldfapbsbonumschalten.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.BoNumSwitchPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.BoNumSwitchPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.BoNumSwitchPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.BoNumSwitchPacked(pos) = 0
        Next

        pvFieldsIntern.z_780_fapbsab1000normal_nullable = 0
        numText = pvFields.fldfapbsab1000normal.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.Ab1000Packed(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.Ab1000Packed(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.Ab1000Packed(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.Ab1000Packed(pos) = 0
        Next

        pvFieldsIntern.z_782_fapbsbe_nullable = 0
        ' Twelve characters at 783-794.
        pvFieldsIntern.BeChars = pvFields.Be.PadRight(12).ToCharArray()
        pvFieldsIntern.z_795_fapbsbedrucker_nullable = 0
        pvFieldsIntern.BePrinterChars = pvFields.fldfapbsbedrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_856_fapbswe_nullable = 0
        pvFieldsIntern.WeChars = pvFields.fldfapbswe.PadRight(12).ToCharArray()
        pvFieldsIntern.z_869_fapbswedrucker_nullable = 0
        pvFieldsIntern.WePrinterChars = pvFields.fldfapbswedrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_930_fapbset_nullable = 0
        pvFieldsIntern.EtChars = pvFields.fldfapbset.PadRight(12).ToCharArray()
        pvFieldsIntern.z_943_fapbsetdrucker_nullable = 0
        pvFieldsIntern.EtPrinterChars = pvFields.fldfapbsetdrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_1004_fapbsbdabrextension_nullable = 0
        ' Three characters, matching BdabrExtChars at 1005-1007.
        pvFieldsIntern.BdabrExtChars = pvFields.fldfapbsbdabrextension.PadRight(3).ToCharArray()
        pvFieldsIntern.z_1008_fapbsbdabrdrucker_nullable = 0
        pvFieldsIntern.BdabrPrinterChars = pvFields.fldfapbsbdabrdrucker.PadRight(60).ToCharArray()
        pvFieldsIntern.z_1069_fapbsdruckkzki_nullable = 0
        ' Each flag is one character. "X".PadRight(1) stays "X", and an empty string becomes " ".
        pvFieldsIntern.PrintFlagKiChars = pvFields.PrintFlagKi.PadRight(1).ToCharArray()
        pvFieldsIntern.z_1071_fapbsdruckkzstorno_nullable = 0
        pvFieldsIntern.PrintFlagCancelChars = pvFields.PrintFlagCancel.PadRight(1).ToCharArray()
        pvFieldsIntern.z_1073_fapbsdruckkzbusbonmb_nullable = 0
        pvFieldsIntern.PrintFlagBusBonChars = pvFields.PrintFlagBusBon.PadRight(1).ToCharArray()
        pvFieldsIntern.z_1075_fapbsdruckkzletztbon_nullable = 0
        pvFieldsIntern.PrintFlagLastReceiptChars = pvFields.PrintFlagLastReceipt.PadRight(1).ToCharArray()
        pvFieldsIntern.z_1077_fapbscc_nullable = 0
        ' Twelve characters at 1078-1089.
        pvFieldsIntern.CcChars = pvFields.Cc.PadRight(12).ToCharArray()

        pvFieldsIntern.z_1090_fapbsterminaljournal_nullable = 0
        numText = pvFields.fldfapbsterminaljournal.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' TerminalJournal is one byte and is handled like BoCopies.
        pos = -1
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.TerminalJournalPacked(0) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.TerminalJournalPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.TerminalJournalPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.TerminalJournalPacked(pos) = 0
        Next

        pvFieldsIntern.z_1092_fapbsccdruckbreite_nullable = 0
        numText = pvFields.CcPrintWidth.ToString("F0")
        If numText(0) = "-" Then
            signNibble = 13
        Else
            signNibble = 12
        End If
        For i = numText.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(numText(i)) Then
                numText = numText.Remove(i, 1)
            End If
        Next
        ' Example for this two-byte field: 80 has no digit pair, so the single-digit branch writes
        ' &H08 into byte 0 after the sign byte gets &H0C.
        pos = 0
        highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(numText.Length - 1))
        pvFieldsIntern.CcPrintWidthPacked(1) = CByte(signNibble + highDigit * 16)
        i = numText.Length - 2
        Do While i > 0 And pos >= 0
            lowDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i))
            highDigit = lybtrcom.Translate.Cmmn_ChrToInt(numText(i - 1))
            pvFieldsIntern.CcPrintWidthPacked(pos) = CByte(lowDigit + highDigit * 16)
            pos -= 1
            i -= 2
        Loop
        If i >= 0 And pos >= 0 Then
            pvFieldsIntern.CcPrintWidthPacked(pos) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(numText(i)))
            pos -= 1
        End If
        For pos = pos To 0 Step -1
            pvFieldsIntern.CcPrintWidthPacked(pos) = 0
        Next

        pvFieldsIntern.z_1095_filler_nullable = 0
        ' 104 filler characters follow the indicator at offset 1095 and close the record at
        ' exactly 1200 bytes.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(104).ToCharArray()

        ' Writes the structure into the caller's buffer. The Char arrays become single ANSI bytes
        ' here, which is what keeps the offsets above valid.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Op 0 opens the file at DataPath in the given mode. It fills the position block pvPB, which
    ''' every later call on this instance passes back. This overload sends the call under ClientId.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' Remains IntPtr.Zero when no owner is given. That zero pointer is what goes in the
        ' data-buffer slot.
        Dim ownerPtr As IntPtr
        ' The length counts the terminating zero byte, so "abc" gives 4.
        Dim ownerLen As Short
        ' The extra character is appended, but the terminator written at pathLen - 2 later
        ' overwrites it, so the engine receives DataPath followed by a zero byte. Example: a
        ' 10-character path gives a fullPath of 11 and a pathLen of 12. Bytes 0-10 are copied and
        ' byte 10 is then set to 0.
        Dim fullPath As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pathPtr As IntPtr
        Dim pathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(fullPath) + 1)
        ' Allocated before the owner branch. Both buffers are released only after BTRCALLID
        ' returns.
        pathPtr = Marshal.AllocHGlobal(pathLen)
        ' A blank or whitespace-only owner sends no owner name: a null pointer with length 0.
        If pvOwnerName.Trim().Length = 0 Then
            ownerLen = 0
            ownerPtr = IntPtr.Zero
        Else
            ' Uses the character count plus one for the terminator, not the encoded byte count.
            ownerLen = CShort(pvOwnerName.Length + 1)
            ownerPtr = Marshal.AllocHGlobal(ownerLen)
            ' Copies exactly Length bytes of the Encoding.Default output. This assumes the owner
            ' name encodes to one byte per character.
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
            ' Writes the terminator at index ownerLen - 1, right after the copied characters.
            lybtrcom.Translate.Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
        End If
        ' Copies pathLen - 1 bytes, which is every encoded byte of fullPath, appended character
        ' included.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(fullPath), 0, pathPtr, pathLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pathPtr, pathLen - 2, 0)
        ' The path travels in the key-buffer slot, with 255 as its length regardless of pathLen.
        Dim status As Short = lybtrcom.Func.BTRCALLID(0, pvPB, ownerPtr, ownerLen, pathPtr, 255, CShort(Mode), ClientId)
        ' Owner memory exists only when ownerLen > 0, so it is freed only then. Both buffers are
        ' released after the call returns.
        If ownerLen > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If
        Marshal.FreeHGlobal(pathPtr)
        ' The engine status is returned unchanged. No member here inspects it, so the caller
        ' decides what a nonzero value means.
        btrOpen = status
    End Function

    ''' <summary>
    ''' Same open without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        ' Identical to the ClientId overload except that BTRCALL carries no client id.
        Dim ownerPtr As IntPtr
        Dim ownerLen As Short
        Dim fullPath As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pathPtr As IntPtr
        Dim pathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(fullPath) + 1)
        pathPtr = Marshal.AllocHGlobal(pathLen)
        If pvOwnerName.Trim().Length = 0 Then
            ownerLen = 0
            ownerPtr = IntPtr.Zero
        Else
            ownerLen = CShort(pvOwnerName.Length + 1)
            ownerPtr = Marshal.AllocHGlobal(ownerLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(fullPath), 0, pathPtr, pathLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pathPtr, pathLen - 2, 0)
        ' Same call shape: op 0, the path in the key slot with length 255, and the mode as key
        ' number.
        Dim status As Short = lybtrcom.Func.BTRCALL(0, pvPB, ownerPtr, ownerLen, pathPtr, 255, CShort(Mode))
        If ownerLen > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If
        Marshal.FreeHGlobal(pathPtr)
        btrOpen = status
    End Function

    ''' <summary>
    ''' Op 1 closes the file tied to pvPB; no data or key buffer is used.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Dim dataLen As Short = 0
        ' Nothing fills the data slot, and a zero pointer with length 0 fills the key slot. pvPB,
        ' Fields and Keys keep their contents, so the instance can open again later.
        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        Dim dataLen As Short = 0
        ' The same close without a client id.
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Op 2 inserts the record built from Fields. Keys is refreshed from the returned key only on
    ''' success, and only for a key number of 0 or more.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        ' 1200 matches the Size of FieldsClass_priv, so the whole fixed-length record is always
        ' sent.
        Dim dataLen As Short = 1200
        ' AllocHGlobal does not zero memory, but StructureToPtr in StructtoDB writes all 1200
        ' bytes, because the structure's fields add up to exactly that size.
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' For insert this buffer is output only. Nothing is written into it before the call, and
        ' KBtoVar reads what the engine placed there.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            ' Encoding happens inside Try, so an exception from PadRight or StructureToPtr still
            ' reaches Finally and frees both buffers.
            StructtoDB(dataPtr)
            Dim status As Short = lybtrcom.Func.BTRCALLID(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
            ' NoCurrencyChange (-1) skips the key read-back, so Keys stays as it was.
            If Key_nr >= 0 AndAlso status = 0 Then
                ' Decodes only for key 0. KBtoVar ignores any other number.
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            btrInsert = status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function

    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(dataPtr)
            ' The same op 2 call without a client id. The Finally block frees both buffers on
            ' every path.
            Dim status As Short = lybtrcom.Func.BTRCALL(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            btrInsert = status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Op 3 rewrites the record pvPB currently points at, using the values in Fields. Keys follows
    ''' the same read-back rule as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            ' The whole record is rebuilt from Fields. A property not changed since the last read
            ' still holds the value read, so it is written back as it was.
            StructtoDB(dataPtr)
            ' Key_nr goes in the key-number slot. NoCurrencyChange sends -1, and then Keys is left
            ' alone.
            Dim status As Short = lybtrcom.Func.BTRCALLID(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            btrUpdate = status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function

    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(dataPtr)
            ' Op 3 again, without a client id.
            Dim status As Short = lybtrcom.Func.BTRCALL(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            btrUpdate = status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Op 4 deletes the record pvPB currently points at. Fields and Keys keep their values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Dim dataLen As Short = 0
        ' No data or key buffer travels with the delete: Nothing and zero fill those slots.
        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        Dim dataLen As Short = 0
        ' The delete without a client id.
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Same as the locking overload, with no lock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, which adds 0 and keeps the operation code at 5.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 5 plus the lock bias: Single_Wait_Record_Lock turns it into 105, and
    ''' Multiple_No_Wait_Record_Lock into 405. The key buffer is filled from Keys before the call,
    ''' so the key segments must be set first. On success both Fields and Keys take the found
    ''' record; on failure neither changes.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Runs before the call, so the search key is taken from Keys as it stands at that moment.
        VartoKB(keyPtr, CShort(Key_nr))
        ' CShort(Lock_Bias) + 5: Single_No_Wait_Record_Lock gives 205, and
        ' Multiple_Wait_Record_Lock gives 305.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        ' Both decodes run only on status 0. On any other status the buffers are freed and their
        ' contents are discarded.
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetEqual = status
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Same as above, with BTRCALL and no client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetEqual = status
    End Function

    ''' <summary>
    ''' Op 6 plus the lock bias. The key buffer is rebuilt from Keys on every call. After a
    ''' successful get, Keys already holds the key the engine returned, so leaving Keys untouched
    ''' between calls continues from that record. Changing Keys changes what is sent.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Rebuilt from Keys. After a status 0, KBtoVar has stored the found record's key in Keys,
        ' so the next call sends that key.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 6. Multiple_Wait_Record_Lock gives 306.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            ' Refreshing Keys here keeps repeated calls on this overload moving forward one record
            ' at a time.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetNext = status
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' The same op 6 call without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetNext = status
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is exactly 6.
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' This variant keeps the key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated and seeded from Keys. After that, the buffer the engine filled is passed
    ''' back unchanged, and Keys is never updated. The caller owns KeyBuffer and must free it with
    ''' Marshal.FreeHGlobal after the last call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Short
        ' Only the first call seeds the buffer from Keys; later calls pass it back as the engine
        ' left it.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' pbKBL bytes. The pointer returns to the caller through the ByRef parameter, and this
            ' method never frees it.
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            ' Keys supplies only the starting key of this first call.
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                ' Fields changes on success. Keys does not, whatever the status.
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            ' Passing the buffer exactly as the engine left it is what carries the position from
            ' one call to the next.
            status = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        ' Only the data buffer is freed here. KeyBuffer outlives the call.
        Marshal.FreeHGlobal(dataPtr)
        btrGetNext = status
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            ' The first-call path of the overload without a client id.
            status = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            ' Later calls reuse the caller's buffer as is.
            status = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrGetNext = status
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        ' NoRecordLock passes through to the ByRef KeyBuffer overload, so the same seeding rule
        ' applies.
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Keys is encoded fresh, as in btrGetNext, so an unchanged Keys continues backward from
        ' the record last found.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 7. Single_Wait_Record_Lock gives 107.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            ' Keys now holds the key of the record just read, ready for the next step backward.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetPrevious = status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 7 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetPrevious = status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 7 with a caller-owned key buffer, under the same seeding and ownership rules as the
    ''' matching btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' On the first call the buffer is allocated here and seeded from Keys. Later calls
            ' only pass it back.
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            ' The buffer is not re-seeded, so changes to Keys between calls have no effect on this
            ' path.
            status = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        ' The caller still owns KeyBuffer after this returns.
        Marshal.FreeHGlobal(dataPtr)
        btrGetPrevious = status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            ' First-call path without a client id.
            status = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            status = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrGetPrevious = status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is exactly 7.
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is exactly 8.
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 8 plus the lock bias finds the first record whose key is greater than the one in Keys.
    ''' Fields and Keys are replaced on success.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Keys must hold the lower bound before the call. The record found is strictly above it.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 8. Single_No_Wait_Record_Lock gives 208.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            ' Keys becomes the found key, so a btrGetNext right after continues from it.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetGreater = status
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 8 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetGreater = status
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 9.
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 9 plus the lock bias finds the first record whose key is greater than or equal to the one
    ''' in Keys.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' A record whose key equals Keys qualifies here, unlike btrGetGreater.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 9. Multiple_No_Wait_Record_Lock gives 409.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetGreaterThanOrEqual = status
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 9 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetGreaterThanOrEqual = status
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 10.
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 10 plus the lock bias finds the last record whose key is less than the one in Keys.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Keys must hold the upper bound. The record found is strictly below it.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 10. Single_Wait_Record_Lock gives 110.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLessThan = status
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 10 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLessThan = status
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 11.
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 11 plus the lock bias finds the last record whose key is less than or equal to the one in
    ''' Keys.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Equal keys qualify here, unlike btrGetLessThan.
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 11. Multiple_Wait_Record_Lock gives 311.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLessThanOrEqual = status
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 11 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLessThanOrEqual = status
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 12.
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 12 plus the lock bias. The key buffer is not seeded from Keys; it is only an output, read
    ''' into Keys on success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Allocated but not seeded. The engine fills it with the first key, which KBtoVar reads
        ' back on success.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Lock_Bias + 12. Single_No_Wait_Record_Lock gives 212.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            ' After this, Keys holds the lowest key on the chosen path, the natural start for a
            ' btrGetNext loop.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetFirst = status
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Op 12 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetFirst = status
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 13.
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 13 plus the lock bias, with the same output-only key buffer as btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Lock_Bias + 13. Single_Wait_Record_Lock gives 113.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            ' Keys ends with the highest key, the start for a btrGetPrevious loop.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLast = status
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Op 13 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetLast = status
    End Function

    ''' <summary>
    ''' Op 15 with key number -1. On success StatInformation is filled from the stat buffer: record
    ''' length Int16 at 0, page size Int16 at 2, index count at 4, file version at 5, and record
    ''' count Int32 at 6. Fields and Keys are untouched. On failure StatInformation keeps its old
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim dataPtr As IntPtr
        ' The 1200-byte data buffer receives the stat block. Only its first 10 bytes are read.
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' The engine may write into the key buffer, but nothing reads it before it is freed.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key number -1 is passed as a literal, not through KeyName.
        Dim status As Short = lybtrcom.Func.BTRCALL(15, pvPB, dataPtr, dataLen, keyPtr, pbKBL, -1)
        If status = 0 Then
            ' Each of the five assignments repeats the same status test, so either all five are
            ' set or none are.
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        If status = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 2)
        End If
        If status = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(dataPtr, 4)
        End If
        If status = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(dataPtr, 5)
        End If
        If status = 0 Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(dataPtr, 6)
        End If
        ' Both buffers are freed whatever the status.
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetStat = status
    End Function

    ''' <summary>
    ''' Op 17 sends Directory as a zero-terminated string in the key-buffer slot, without a position
    ''' block. An empty Directory sends just the terminator.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' Example: a directory that encodes to 7 bytes allocates 8, copies 7, and writes the zero
        ' at index 7.
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim status As Short
        Dim dataLen As Short = 0
        ' The key length sent is 0 even though the buffer holds the string and its terminator.
        status = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(dirPtr)
        btrSetDirectory = status
    End Function

    Public Overridable Function btrSetDirectory() As Short
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim status As Short
        Dim dataLen As Short = 0
        ' The same op 17 call without a client id.
        status = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0)
        Marshal.FreeHGlobal(dirPtr)
        btrSetDirectory = status
    End Function

    ''' <summary>
    ''' Op 18 with the drive number in the key-number slot. On success Directory is replaced by the
    ''' zero-terminated ANSI string the engine wrote into the 255-byte buffer.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        ' 255 bytes for the engine's answer.
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim status As Short
        Dim dataLen As Short = 0
        ' Disk_Drive_nr travels in the key-number slot, and the position-block slot is Nothing.
        status = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr, ClientId)
        If status = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so the string ends at the engine's
            ' terminator.
            pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
        End If
        Marshal.FreeHGlobal(dirPtr)
        btrGetDirectory = status
    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim status As Short
        Dim dataLen As Short = 0
        ' Op 18 without a client id.
        status = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr)
        If status = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
        End If
        Marshal.FreeHGlobal(dirPtr)
        btrGetDirectory = status
    End Function

    ''' <summary>
    ''' Op 22 writes the 4-byte position of the current record to Position. Position must point to
    ''' at least 4 bytes of unmanaged memory that the caller owns.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' 4 is the size of the position the engine writes.
        Dim dataLen As Short = 4
        ' Position is passed as the data buffer, so the 4 bytes land at the address it holds.
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim dataLen As Short = 4
        ' The same op 22 call without a client id.
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 23.
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 23 plus the lock bias. The 4-byte position is copied to the start of the data buffer,
    ''' where the returned record later overwrites it. Key_nr is passed through but Keys is not
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' The engine may write a key here, but it is discarded when the buffer is freed.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(dataPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        ' Lock_Bias + 23. Single_No_Wait_Record_Lock gives 223.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            ' Only Fields is refreshed. A keyed read such as btrGetEqual refreshes Keys.
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetDirectRecord = status
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(dataPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        ' Op 23 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetDirectRecord = status
    End Function

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 24.
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 24 plus the lock bias steps to the next record without using a key, so only Fields is
    ''' updated and Keys is not.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' No key buffer: IntPtr.Zero with length 0 and key number 0.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepNext = status
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Op 24 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepNext = status
    End Function

    ''' <summary>
    ''' Op 27, with the unlock mode in the key-number slot. A position (length 4) is sent only when
    ''' Position is non-zero. For an IntPtr, Nothing and IntPtr.Zero are the same value, so both
    ''' tests agree.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim dataLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLen = 0
        Else
            dataLen = 4
        End If
        ' Position rides in the data slot. UnlockKey, cast to Short, is the key number, so
        ' AllMultipleRecordLocks sends -2.
        btrUnlock = lybtrcom.Func.BTRCALLID(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim dataLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLen = 0
        Else
            dataLen = 4
        End If
        ' The same op 27 call without a client id.
        btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey))
    End Function

    ''' <summary>
    ''' Op 30 clears the owner name of the file open on pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Dim dataLen As Short = 0
        ' No buffers are sent, only pvPB, which ties the call to the open file.
        btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        Dim dataLen As Short = 0
        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 33.
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 33 plus the lock bias. It steps without a key, so only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Lock_Bias + 33. Single_Wait_Record_Lock gives 133.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepFirst = status
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Op 33 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepFirst = status
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 34.
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 34 plus the lock bias. It steps without a key, so only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Lock_Bias + 34. Multiple_No_Wait_Record_Lock gives 434.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepLast = status
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Op 34 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepLast = status
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 35.
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 35 plus the lock bias. It steps without a key, so only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Lock_Bias + 35. Single_No_Wait_Record_Lock gives 235.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepPrevious = status
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        ' Op 35 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        btrStepPrevious = status
    End Function

    ''' <summary>
    ''' Op 40 inserts every entry of Fields_ext in one call. The buffer is a 2-byte header plus 1202
    ''' bytes per entry, so 3 entries need 3608 bytes. CShort overflows beyond 27 entries (28 would
    ''' need 33658), so more entries throw OverflowException before anything is allocated.
    ''' Fields_ext must not be Nothing.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = CShort(1202 * pvFieldsExtr.Length + 2)
        ' Allocated at the computed size before anything is written into it.
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' VartoDB_ext is handed the buffer sized for every Fields_ext entry before the call.
        VartoDB_ext(dataPtr)
        ' Op 40 has no lock bias. Key_nr selects which key the engine returns in keyPtr.
        Dim status As Short = lybtrcom.Func.BTRCALLID(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso status = 0 Then
            ' For key 0, Keys ends up with the key the engine returned.
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        ' AmountInserted is read from the first two bytes whether or not the call succeeded.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrInsertExtended = status
    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = CShort(1202 * pvFieldsExtr.Length + 2)
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(dataPtr)
        ' Op 40 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso status = 0 Then
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrInsertExtended = status
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        ' Delegates with NoRecordLock, so the code sent is 44.
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Op 44 plus the lock bias. The percentage is written into the first two bytes of the data
    ''' buffer, which the returned record then overwrites. Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(dataPtr, 0, Percentage)
        ' Lock_Bias + 44. Single_Wait_Record_Lock gives 144.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(CShort(Lock_Bias) + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            ' Fields changes on success. Keys does not, and the engine's key buffer is discarded.
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetByPercentage = status
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 1200
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(dataPtr, 0, Percentage)
        ' Op 44 without a client id.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(CShort(Lock_Bias) + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrGetByPercentage = status
    End Function

    ''' <summary>
    ''' Op 45 uses the key taken from Keys and returns an Int16 read from a 4-byte data buffer.
    ''' Percentage changes only on success.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim dataPtr As IntPtr
        ' Four bytes are allocated, but only the first two are read back.
        Dim dataLen As Short = 4
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The key sent comes from Keys, through VartoKB, as it stands at the moment of the call.
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Short = lybtrcom.Func.BTRCALLID(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            ' Percentage keeps its incoming value on any nonzero status.
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrFindPercentage = status
    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim dataPtr As IntPtr
        Dim dataLen As Short = 4
        dataPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Op 45 without a client id. It has no lock bias.
        Dim status As Short = lybtrcom.Func.BTRCALL(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        btrFindPercentage = status
    End Function

    ''' <summary>
    ''' Holds the segments of key 0, the only key KeyName defines. KBtoVar fills idx00_key0 from the
    ''' engine's key buffer, and the keyed calls pass it to VartoKB before sending.
    ''' </summary>
    Public Class KeysStruct

        ''' <summary>
        ''' Three Decimal segments in record and key-buffer order: WorkstationNr, Nr and LineNr.
        ''' </summary>
        Public Class KeySegments

            ''' <summary>
            ''' Every segment starts at zero in a new KeySegments.
            ''' </summary>
            Private WorkstationNr_priv As Decimal = Convert.ToDecimal(0)

            Public Property WorkstationNr() As Decimal
                Get
                    WorkstationNr = WorkstationNr_priv
                End Get
                Set(ByVal value As Decimal)
                    ' Stored without notification, unlike FieldsClass, so nothing observes key
                    ' changes.
                    WorkstationNr_priv = value
                End Set
            End Property

            Private Nr_priv As Decimal = Convert.ToDecimal(0)

            Public Property Nr() As Decimal
                Get
                    Nr = Nr_priv
                End Get
                Set(ByVal value As Decimal)
                    Nr_priv = value
                End Set
            End Property

            Private LineNr_priv As Decimal = Convert.ToDecimal(0)

            Public Property LineNr() As Decimal
                Get
                    LineNr = LineNr_priv
                End Get
                Set(ByVal value As Decimal)
                    LineNr_priv = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Created together with KeysStruct, so idx00_key0 is Nothing only if the setter assigns
        ''' Nothing.
        ''' </summary>
        Private idx00_key0_priv As New KeySegments

        Public Property idx00_key0() As KeySegments
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal value As KeySegments)
                ' Replacing the segments object means KBtoVar writes the next returned key into
                ' the new one.
                idx00_key0_priv = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Record image exchanged with the engine. Pack:=1 leaves no padding, and CharSet.Ansi marshals
    ''' each Char as one byte, so the number in every z_NNN name is that indicator byte's offset in
    ''' the record. The 2+2+3 packed bytes put z_007 at 7, and 7 + 1 + 12 puts z_020 at 20. At the
    ''' end, z_1095 plus 1 plus 104 filler bytes reaches exactly 1200. Changing any SizeConst shifts
    ''' every later offset and breaks the fit with the stored file.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=1200, CharSet:=CharSet.Ansi)> _
    Friend Structure FieldsClass_priv

        ''' <summary>
        ''' Packed-decimal fields hold two digits per byte. The last byte carries the lowest digit
        ''' in its high nibble and the sign in its low nibble. A 2-byte field therefore has 3 digit
        ''' nibbles, a 3-byte field 5, and a 1-byte field only 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WsNrPacked() As Byte
        ''' <summary>
        ''' Nr, record offsets 2-3.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend NrPacked() As Byte
        ''' <summary>
        ''' LineNr, offsets 4-6, with the sign byte at 6.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LineNrPacked() As Byte
        ''' <summary>
        ''' The first indicator byte, at offset 7.
        ''' </summary>
        Friend z_007_fapbsre_nullable As Byte
        ''' <summary>
        ''' Offsets 8-19.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ReChars() As Char
        Friend z_020_fapbsredrucker_nullable As Byte
        ''' <summary>
        ''' Offsets 21-80.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend RePrinterChars() As Char
        Friend z_081_fapbsro_nullable As Byte
        ''' <summary>
        ''' Offsets 82-93. The same 1+12+1+60 pattern repeats through offset 672.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RoChars() As Char
        Friend z_094_fapbsrodrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend RoPrinterChars() As Char
        Friend z_155_fapbszi_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ZiChars() As Char
        Friend z_168_fapbszidrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ZiPrinterChars() As Char
        Friend z_229_fapbszs_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ZsChars() As Char
        Friend z_242_fapbszsdrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ZsPrinterChars() As Char
        Friend z_303_fapbszw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ZwChars() As Char
        Friend z_316_fapbszwdrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ZwPrinterChars() As Char
        Friend z_377_fapbssa_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SaChars() As Char
        Friend z_390_fapbssadrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend SaPrinterChars() As Char
        Friend z_451_fapbsli_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LiChars() As Char
        Friend z_464_fapbslidrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LiPrinterChars() As Char
        Friend z_525_fapbsls_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LsChars() As Char
        Friend z_538_fapbslsdrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LsPrinterChars() As Char
        Friend z_599_fapbsfa_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FaChars() As Char
        Friend z_612_fapbsfadrucker_nullable As Byte
        ''' <summary>
        ''' Offsets 613-672, the last of the repeating text pairs.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend FaPrinterChars() As Char
        Friend z_673_fapbsbocopies_nullable As Byte
        ''' <summary>
        ''' Offset 674. Offset 675 is the next indicator.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoCopiesPacked() As Byte
        Friend z_675_fapbsbo_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BoChars() As Char
        Friend z_688_fapbsbodrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend BoPrinterChars() As Char
        Friend z_749_fapbskadisp_nullable As Byte
        ''' <summary>
        ''' Offsets 750-751.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend KaDispPacked() As Byte
        Friend z_752_fapbsbokomm_nullable As Byte
        ''' <summary>
        ''' Offsets 753-767.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend BoCommentChars() As Char
        Friend z_768_fapbsboart_nullable As Byte
        ''' <summary>
        ''' Offset 769, a single ANSI byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoTypeChars() As Char
        Friend z_770_fapbsboeinzelmenge_nullable As Byte
        ''' <summary>
        ''' Offsets 771, 773, 775, 777, 779 and 781 each hold one value, with an indicator before
        ''' each.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoUnitQtyPacked() As Byte
        Friend z_772_fapbsbomgsamml_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoCollectQtyPacked() As Byte
        Friend z_774_fapbsbomgsammlall_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoCollectQtyAllPacked() As Byte
        Friend z_776_fapbsboprogangarnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoProgramChars() As Char
        Friend z_778_fapbsbonumschalten_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BoNumSwitchPacked() As Byte
        Friend z_780_fapbsab1000normal_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ab1000Packed() As Byte
        Friend z_782_fapbsbe_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BeChars() As Char
        Friend z_795_fapbsbedrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend BePrinterChars() As Char
        Friend z_856_fapbswe_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend WeChars() As Char
        Friend z_869_fapbswedrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend WePrinterChars() As Char
        Friend z_930_fapbset_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EtChars() As Char
        Friend z_943_fapbsetdrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend EtPrinterChars() As Char
        Friend z_1004_fapbsbdabrextension_nullable As Byte
        ''' <summary>
        ''' Offsets 1005-1007.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BdabrExtChars() As Char
        Friend z_1008_fapbsbdabrdrucker_nullable As Byte
        ''' <summary>
        ''' Offsets 1009-1068.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend BdabrPrinterChars() As Char
        Friend z_1069_fapbsdruckkzki_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintFlagKiChars() As Char
        Friend z_1071_fapbsdruckkzstorno_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintFlagCancelChars() As Char
        Friend z_1073_fapbsdruckkzbusbonmb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintFlagBusBonChars() As Char
        Friend z_1075_fapbsdruckkzletztbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintFlagLastReceiptChars() As Char
        Friend z_1077_fapbscc_nullable As Byte
        ''' <summary>
        ''' Offsets 1078-1089.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend CcChars() As Char
        Friend z_1090_fapbsterminaljournal_nullable As Byte
        ''' <summary>
        ''' Offset 1091.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TerminalJournalPacked() As Byte
        Friend z_1092_fapbsccdruckbreite_nullable As Byte
        ''' <summary>
        ''' Offsets 1093-1094.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CcPrintWidthPacked() As Byte
        Friend z_1095_filler_nullable As Byte
        ''' <summary>
        ''' Offsets 1096-1199, which closes the 1200-byte record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=104)> Friend FillerChars() As Char

        ''' <summary>
        ''' Allocates the packed arrays at their declared sizes. StructtoDB writes these arrays
        ''' element by element and never creates them, so every constructor calls this before the
        ''' first insert or update can run. The Char arrays need no allocation because StructtoDB
        ''' replaces them whole.
        ''' </summary>
        Friend Sub initi()

            ' ReDim 0 To 1 gives two elements, the same count as SizeConst:=2.
            ReDim WsNrPacked(0 To 1)
            ReDim NrPacked(0 To 1)
            ' Three elements, matching LineNrPacked's SizeConst.
            ReDim LineNrPacked(0 To 2)
            ' One element for each one-byte packed field, here and below.
            ReDim BoCopiesPacked(0 To 0)
            ReDim KaDispPacked(0 To 1)
            ReDim BoUnitQtyPacked(0 To 0)
            ReDim BoCollectQtyPacked(0 To 0)
            ReDim BoCollectQtyAllPacked(0 To 0)
            ReDim BoNumSwitchPacked(0 To 0)
            ReDim Ab1000Packed(0 To 0)
            ReDim TerminalJournalPacked(0 To 0)
            ReDim CcPrintWidthPacked(0 To 1)

        End Sub

    End Structure

    ''' <summary>
    ''' Managed copy of one record; setters raise PropertyChanged only on a real change. VB string
    ''' equality treats Nothing and an empty string as equal. Assigning Nothing to an empty property
    ''' therefore keeps String.Empty. Assigning Nothing over text stores Nothing, and the next
    ''' insert or update then throws in PadRight.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private WorkstationNr_priv As Decimal = Convert.ToDecimal(0)

        Public Property WorkstationNr() As Decimal
            Get
                WorkstationNr = WorkstationNr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality ignores scale. Setting 1.00 over 1 raises no event and keeps
                ' the old value with its old scale.
                If Not (WorkstationNr_priv = value) Then
                    ' Assigned before the event is raised, so handlers already read the new value.
                    WorkstationNr_priv = value
                    OnPropertyChanged("WorkstationNr")
                End If
            End Set
        End Property

        Private Nr_priv As Decimal = Convert.ToDecimal(0)

        Public Property Nr() As Decimal
            Get
                Nr = Nr_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (Nr_priv = value) Then
                    Nr_priv = value
                    OnPropertyChanged("Nr")
                End If
            End Set
        End Property

        Private LineNr_priv As Decimal = Convert.ToDecimal(0)

        Public Property LineNr() As Decimal
            Get
                LineNr = LineNr_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (LineNr_priv = value) Then
                    LineNr_priv = value
                    OnPropertyChanged("LineNr")
                End If
            End Set
        End Property

        Private fldfapbsre_priv As String = String.Empty

        Public Property fldfapbsre() As String
            Get
                fldfapbsre = fldfapbsre_priv
            End Get
            Set(ByVal value As String)
                ' The comparison comes before the assignment, so setting the same text twice
                ' raises at most one event.
                If Not (fldfapbsre_priv = value) Then
                    fldfapbsre_priv = value
                    OnPropertyChanged("fldfapbsre")
                End If
            End Set
        End Property

        Private fldfapbsredrucker_priv As String = String.Empty

        Public Property fldfapbsredrucker() As String
            Get
                fldfapbsredrucker = fldfapbsredrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsredrucker_priv = value) Then
                    fldfapbsredrucker_priv = value
                    OnPropertyChanged("fldfapbsredrucker")
                End If
            End Set
        End Property

        Private Ro_priv As String = String.Empty

        Public Property Ro() As String
            Get
                Ro = Ro_priv
            End Get
            Set(ByVal value As String)
                If Not (Ro_priv = value) Then
                    Ro_priv = value
                    OnPropertyChanged("Ro")
                End If
            End Set
        End Property

        Private fldfapbsrodrucker_priv As String = String.Empty

        Public Property fldfapbsrodrucker() As String
            Get
                fldfapbsrodrucker = fldfapbsrodrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsrodrucker_priv = value) Then
                    fldfapbsrodrucker_priv = value
                    OnPropertyChanged("fldfapbsrodrucker")
                End If
            End Set
        End Property

        Private Zi_priv As String = String.Empty

        Public Property Zi() As String
            Get
                Zi = Zi_priv
            End Get
            Set(ByVal value As String)
                If Not (Zi_priv = value) Then
                    Zi_priv = value
                    OnPropertyChanged("Zi")
                End If
            End Set
        End Property

        Private fldfapbszidrucker_priv As String = String.Empty

        Public Property fldfapbszidrucker() As String
            Get
                fldfapbszidrucker = fldfapbszidrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbszidrucker_priv = value) Then
                    fldfapbszidrucker_priv = value
                    OnPropertyChanged("fldfapbszidrucker")
                End If
            End Set
        End Property

        Private Zs_priv As String = String.Empty

        Public Property Zs() As String
            Get
                Zs = Zs_priv
            End Get
            Set(ByVal value As String)
                If Not (Zs_priv = value) Then
                    Zs_priv = value
                    OnPropertyChanged("Zs")
                End If
            End Set
        End Property

        Private ZsPrinter_priv As String = String.Empty

        Public Property ZsPrinter() As String
            Get
                ZsPrinter = ZsPrinter_priv
            End Get
            Set(ByVal value As String)
                If Not (ZsPrinter_priv = value) Then
                    ZsPrinter_priv = value
                    OnPropertyChanged("ZsPrinter")
                End If
            End Set
        End Property

        Private Zw_priv As String = String.Empty

        Public Property Zw() As String
            Get
                Zw = Zw_priv
            End Get
            Set(ByVal value As String)
                If Not (Zw_priv = value) Then
                    Zw_priv = value
                    OnPropertyChanged("Zw")
                End If
            End Set
        End Property

        Private ZwPrinter_priv As String = String.Empty

        Public Property ZwPrinter() As String
            Get
                ZwPrinter = ZwPrinter_priv
            End Get
            Set(ByVal value As String)
                If Not (ZwPrinter_priv = value) Then
                    ZwPrinter_priv = value
                    OnPropertyChanged("ZwPrinter")
                End If
            End Set
        End Property

        Private fldfapbssa_priv As String = String.Empty

        Public Property fldfapbssa() As String
            Get
                fldfapbssa = fldfapbssa_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbssa_priv = value) Then
                    fldfapbssa_priv = value
                    OnPropertyChanged("fldfapbssa")
                End If
            End Set
        End Property

        Private fldfapbssadrucker_priv As String = String.Empty

        Public Property fldfapbssadrucker() As String
            Get
                fldfapbssadrucker = fldfapbssadrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbssadrucker_priv = value) Then
                    fldfapbssadrucker_priv = value
                    OnPropertyChanged("fldfapbssadrucker")
                End If
            End Set
        End Property

        Private Li_priv As String = String.Empty

        Public Property Li() As String
            Get
                Li = Li_priv
            End Get
            Set(ByVal value As String)
                If Not (Li_priv = value) Then
                    Li_priv = value
                    OnPropertyChanged("Li")
                End If
            End Set
        End Property

        Private fldfapbslidrucker_priv As String = String.Empty

        Public Property fldfapbslidrucker() As String
            Get
                fldfapbslidrucker = fldfapbslidrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbslidrucker_priv = value) Then
                    fldfapbslidrucker_priv = value
                    OnPropertyChanged("fldfapbslidrucker")
                End If
            End Set
        End Property

        Private fldfapbsls_priv As String = String.Empty

        Public Property fldfapbsls() As String
            Get
                fldfapbsls = fldfapbsls_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsls_priv = value) Then
                    fldfapbsls_priv = value
                    OnPropertyChanged("fldfapbsls")
                End If
            End Set
        End Property

        Private LsPrinter_priv As String = String.Empty

        Public Property LsPrinter() As String
            Get
                LsPrinter = LsPrinter_priv
            End Get
            Set(ByVal value As String)
                If Not (LsPrinter_priv = value) Then
                    LsPrinter_priv = value
                    OnPropertyChanged("LsPrinter")
                End If
            End Set
        End Property

        Private Fa_priv As String = String.Empty

        Public Property Fa() As String
            Get
                Fa = Fa_priv
            End Get
            Set(ByVal value As String)
                If Not (Fa_priv = value) Then
                    Fa_priv = value
                    OnPropertyChanged("Fa")
                End If
            End Set
        End Property

        Private fldfapbsfadrucker_priv As String = String.Empty

        Public Property fldfapbsfadrucker() As String
            Get
                fldfapbsfadrucker = fldfapbsfadrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsfadrucker_priv = value) Then
                    fldfapbsfadrucker_priv = value
                    OnPropertyChanged("fldfapbsfadrucker")
                End If
            End Set
        End Property

        Private fldfapbsbocopies_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsbocopies() As Decimal
            Get
                fldfapbsbocopies = fldfapbsbocopies_priv
            End Get
            Set(ByVal value As Decimal)
                ' Equal values, including a zero that is read back again, raise no event.
                If Not (fldfapbsbocopies_priv = value) Then
                    fldfapbsbocopies_priv = value
                    OnPropertyChanged("fldfapbsbocopies")
                End If
            End Set
        End Property

        Private Bo_priv As String = String.Empty

        Public Property Bo() As String
            Get
                Bo = Bo_priv
            End Get
            Set(ByVal value As String)
                If Not (Bo_priv = value) Then
                    Bo_priv = value
                    OnPropertyChanged("Bo")
                End If
            End Set
        End Property

        Private fldfapbsbodrucker_priv As String = String.Empty

        Public Property fldfapbsbodrucker() As String
            Get
                fldfapbsbodrucker = fldfapbsbodrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsbodrucker_priv = value) Then
                    fldfapbsbodrucker_priv = value
                    OnPropertyChanged("fldfapbsbodrucker")
                End If
            End Set
        End Property

        Private fldfapbskadisp_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbskadisp() As Decimal
            Get
                fldfapbskadisp = fldfapbskadisp_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbskadisp_priv = value) Then
                    fldfapbskadisp_priv = value
                    OnPropertyChanged("fldfapbskadisp")
                End If
            End Set
        End Property

        Private BoComment_priv As String = String.Empty

        Public Property BoComment() As String
            Get
                BoComment = BoComment_priv
            End Get
            Set(ByVal value As String)
                If Not (BoComment_priv = value) Then
                    BoComment_priv = value
                    OnPropertyChanged("BoComment")
                End If
            End Set
        End Property

        Private fldfapbsboart_priv As String = String.Empty

        Public Property fldfapbsboart() As String
            Get
                fldfapbsboart = fldfapbsboart_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsboart_priv = value) Then
                    fldfapbsboart_priv = value
                    OnPropertyChanged("fldfapbsboart")
                End If
            End Set
        End Property

        Private fldfapbsboeinzelmenge_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsboeinzelmenge() As Decimal
            Get
                fldfapbsboeinzelmenge = fldfapbsboeinzelmenge_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbsboeinzelmenge_priv = value) Then
                    fldfapbsboeinzelmenge_priv = value
                    OnPropertyChanged("fldfapbsboeinzelmenge")
                End If
            End Set
        End Property

        Private BoCollectQuantity_priv As Decimal = Convert.ToDecimal(0)

        Public Property BoCollectQuantity() As Decimal
            Get
                BoCollectQuantity = BoCollectQuantity_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (BoCollectQuantity_priv = value) Then
                    BoCollectQuantity_priv = value
                    OnPropertyChanged("BoCollectQuantity")
                End If
            End Set
        End Property

        Private fldfapbsbomgsammlall_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsbomgsammlall() As Decimal
            Get
                fldfapbsbomgsammlall = fldfapbsbomgsammlall_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbsbomgsammlall_priv = value) Then
                    fldfapbsbomgsammlall_priv = value
                    OnPropertyChanged("fldfapbsbomgsammlall")
                End If
            End Set
        End Property

        Private fldfapbsboprogangarnr_priv As String = String.Empty

        Public Property fldfapbsboprogangarnr() As String
            Get
                fldfapbsboprogangarnr = fldfapbsboprogangarnr_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsboprogangarnr_priv = value) Then
                    fldfapbsboprogangarnr_priv = value
                    OnPropertyChanged("fldfapbsboprogangarnr")
                End If
            End Set
        End Property

        Private fldfapbsbonumschalten_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsbonumschalten() As Decimal
            Get
                fldfapbsbonumschalten = fldfapbsbonumschalten_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbsbonumschalten_priv = value) Then
                    fldfapbsbonumschalten_priv = value
                    OnPropertyChanged("fldfapbsbonumschalten")
                End If
            End Set
        End Property

        Private fldfapbsab1000normal_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsab1000normal() As Decimal
            Get
                fldfapbsab1000normal = fldfapbsab1000normal_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbsab1000normal_priv = value) Then
                    fldfapbsab1000normal_priv = value
                    OnPropertyChanged("fldfapbsab1000normal")
                End If
            End Set
        End Property

        Private Be_priv As String = String.Empty

        Public Property Be() As String
            Get
                Be = Be_priv
            End Get
            Set(ByVal value As String)
                If Not (Be_priv = value) Then
                    Be_priv = value
                    OnPropertyChanged("Be")
                End If
            End Set
        End Property

        Private fldfapbsbedrucker_priv As String = String.Empty

        Public Property fldfapbsbedrucker() As String
            Get
                fldfapbsbedrucker = fldfapbsbedrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsbedrucker_priv = value) Then
                    fldfapbsbedrucker_priv = value
                    OnPropertyChanged("fldfapbsbedrucker")
                End If
            End Set
        End Property

        Private fldfapbswe_priv As String = String.Empty

        Public Property fldfapbswe() As String
            Get
                fldfapbswe = fldfapbswe_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbswe_priv = value) Then
                    fldfapbswe_priv = value
                    OnPropertyChanged("fldfapbswe")
                End If
            End Set
        End Property

        Private fldfapbswedrucker_priv As String = String.Empty

        Public Property fldfapbswedrucker() As String
            Get
                fldfapbswedrucker = fldfapbswedrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbswedrucker_priv = value) Then
                    fldfapbswedrucker_priv = value
                    OnPropertyChanged("fldfapbswedrucker")
                End If
            End Set
        End Property

        Private fldfapbset_priv As String = String.Empty

        Public Property fldfapbset() As String
            Get
                fldfapbset = fldfapbset_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbset_priv = value) Then
                    fldfapbset_priv = value
                    OnPropertyChanged("fldfapbset")
                End If
            End Set
        End Property

        Private fldfapbsetdrucker_priv As String = String.Empty

        Public Property fldfapbsetdrucker() As String
            Get
                fldfapbsetdrucker = fldfapbsetdrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsetdrucker_priv = value) Then
                    fldfapbsetdrucker_priv = value
                    OnPropertyChanged("fldfapbsetdrucker")
                End If
            End Set
        End Property

        Private fldfapbsbdabrextension_priv As String = String.Empty

        Public Property fldfapbsbdabrextension() As String
            Get
                fldfapbsbdabrextension = fldfapbsbdabrextension_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsbdabrextension_priv = value) Then
                    fldfapbsbdabrextension_priv = value
                    OnPropertyChanged("fldfapbsbdabrextension")
                End If
            End Set
        End Property

        Private fldfapbsbdabrdrucker_priv As String = String.Empty

        Public Property fldfapbsbdabrdrucker() As String
            Get
                fldfapbsbdabrdrucker = fldfapbsbdabrdrucker_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfapbsbdabrdrucker_priv = value) Then
                    fldfapbsbdabrdrucker_priv = value
                    OnPropertyChanged("fldfapbsbdabrdrucker")
                End If
            End Set
        End Property

        Private PrintFlagKi_priv As String = String.Empty

        Public Property PrintFlagKi() As String
            Get
                PrintFlagKi = PrintFlagKi_priv
            End Get
            Set(ByVal value As String)
                If Not (PrintFlagKi_priv = value) Then
                    PrintFlagKi_priv = value
                    OnPropertyChanged("PrintFlagKi")
                End If
            End Set
        End Property

        Private PrintFlagCancel_priv As String = String.Empty

        Public Property PrintFlagCancel() As String
            Get
                PrintFlagCancel = PrintFlagCancel_priv
            End Get
            Set(ByVal value As String)
                If Not (PrintFlagCancel_priv = value) Then
                    PrintFlagCancel_priv = value
                    OnPropertyChanged("PrintFlagCancel")
                End If
            End Set
        End Property

        Private PrintFlagBusBon_priv As String = String.Empty

        Public Property PrintFlagBusBon() As String
            Get
                PrintFlagBusBon = PrintFlagBusBon_priv
            End Get
            Set(ByVal value As String)
                If Not (PrintFlagBusBon_priv = value) Then
                    PrintFlagBusBon_priv = value
                    OnPropertyChanged("PrintFlagBusBon")
                End If
            End Set
        End Property

        Private PrintFlagLastReceipt_priv As String = String.Empty

        Public Property PrintFlagLastReceipt() As String
            Get
                PrintFlagLastReceipt = PrintFlagLastReceipt_priv
            End Get
            Set(ByVal value As String)
                If Not (PrintFlagLastReceipt_priv = value) Then
                    PrintFlagLastReceipt_priv = value
                    OnPropertyChanged("PrintFlagLastReceipt")
                End If
            End Set
        End Property

        Private Cc_priv As String = String.Empty

        Public Property Cc() As String
            Get
                Cc = Cc_priv
            End Get
            Set(ByVal value As String)
                If Not (Cc_priv = value) Then
                    Cc_priv = value
                    OnPropertyChanged("Cc")
                End If
            End Set
        End Property

        Private fldfapbsterminaljournal_priv As Decimal = Convert.ToDecimal(0)

        Public Property fldfapbsterminaljournal() As Decimal
            Get
                fldfapbsterminaljournal = fldfapbsterminaljournal_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfapbsterminaljournal_priv = value) Then
                    fldfapbsterminaljournal_priv = value
                    OnPropertyChanged("fldfapbsterminaljournal")
                End If
            End Set
        End Property

        Private CcPrintWidth_priv As Decimal = Convert.ToDecimal(0)

        Public Property CcPrintWidth() As Decimal
            Get
                CcPrintWidth = CcPrintWidth_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (CcPrintWidth_priv = value) Then
                    CcPrintWidth_priv = value
                    OnPropertyChanged("CcPrintWidth")
                End If
            End Set
        End Property

        Private fldfiller_priv As String = String.Empty

        Public Property fldfiller() As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(ByVal value As String)
                If Not (fldfiller_priv = value) Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Handlers run synchronously on the thread that sets a property, which includes DBtoStruct
        ''' during a read.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
            Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend: callable from code in the same assembly and from subclasses.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)

            ' A new event-args object is created for each raise, carrying the name string passed
            ' in.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))

        End Sub

    End Class

    ''' <summary>
    ''' NoCurrencyChange is -1; insert and update skip the key read-back for it.
    ''' </summary>
    Public Enum KeyName
        ''' <summary>
        ''' The only real key. Keyed calls decode key-buffer segments only for this value.
        ''' </summary>
        key0 = 0
        ''' <summary>
        ''' Cast to Short this becomes -1 in the key-number slot.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Sent as the key number of op 0.
    ''' </summary>
    Public Enum OpenModes
        ''' <summary>
        ''' Cast with CShort in btrOpen, so Normal sends 0.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        ''' <summary>
        ''' Sent as -32.
        ''' </summary>
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Each value is added to the operation code, e.g. GetNext with Single_No_Wait_Record_Lock
    ''' sends 206. The values must stay multiples of 100 so they do not collide with base codes.
    ''' </summary>
    Public Enum RecordLocks
        ''' <summary>
        ''' Adds nothing, so the base operation code is sent unchanged.
        ''' </summary>
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        ''' <summary>
        ''' The largest bias. With op 44, the highest base code here, it gives 444, well within
        ''' Short.
        ''' </summary>
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent in btrUnlock's key-number slot. OneRecordFromMultipleRecordLock goes with a non-zero
    ''' Position.
    ''' </summary>
    Public Enum Unlock
        ''' <summary>
        ''' Sent as 0 in the key-number slot.
        ''' </summary>
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        ''' <summary>
        ''' Sent as -2.
        ''' </summary>
        AllMultipleRecordLocks = -2
    End Enum

End Class
