Option Strict On
Option Explicit On


Imports lybtrcom
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports lybtrcom.Func


Partial Public Class tblkagasql

    ''' <summary>
    ''' Position block of 128 bytes, passed to every call on the open file. Each instance needs its
    ''' own btrOpen before any other call.
    ''' </summary>
    Dim pvPB() As Byte = New Byte(127) {}
    ''' <summary>
    ''' Length given for every key buffer, 255 bytes.
    ''' </summary>
    Dim pbKBL As Short = 255
    Dim pvPtr As IntPtr
    Private pvStBld As System.Text.StringBuilder = New System.Text.StringBuilder
    Dim pvPtr2 As IntPtr
    Dim pvGC As Runtime.InteropServices.GCHandle
    Private pvaBt(3060) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Replaced by the DataPath constructors and property; only btrOpen reads it.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kagasql.mkd"
    ''' <summary>
    ''' Starts empty. btrSetDirectory converts it with the system default encoding and adds a zero
    ''' byte. A successful btrGetDirectory replaces it with the text the engine wrote.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Starts empty, so by default btrOpen passes no owner buffer. Once the name holds any
    ''' non-blank character, it is sent exactly as stored, surrounding spaces included.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Exchanged with the engine around keyed calls. VartoKB receives the fresh key buffer and the
    ''' index number before a search, and KBtoVar receives the buffer after a successful one.
    ''' </summary>
    Private pvKeys As tblkagasql.KeysStruct = New tblkagasql.KeysStruct

    ''' <summary>
    ''' False by default, so reads return text at full column width unless a constructor or the
    ''' TrimStrings property turns trimming on.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Holds the current record as .NET values. DBtoStruct writes into it after a successful read,
    ''' and StructtoDB reads from it before an insert or update.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass
    ''' <summary>
    ''' Nothing until Fields_ext is set; btrInsertExtended needs it.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Staging struct marshalled to and from the record buffer. Being a value type, it must be
    ''' changed through this field, as initi is, never through a copy.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Only its AmountInserted member is written in this class. The value is taken from the first
    ''' two bytes of the extended-insert buffer after the call.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Five members are filled from the first ten bytes of the stat buffer. Until the first
    ''' successful btrGetStat it holds default values.
    ''' </summary>
    Private pvStatInfo As StatInfo

    ''' <summary>
    ''' Keeps the default path in pvDataPath.
    ''' </summary>
    Public Sub New()
        ' Sizes the packed-decimal arrays so a save before any read can index them.
        pvFieldsIntern.initi()
    End Sub


    ''' <summary>
    ''' Trim_Strings only affects reads; writes always pad to column width.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        ' Only the trimming flag differs from the parameterless constructor; pvDataPath keeps its
        ' default.
        pvTrimStrings = Trim_Strings
        ' Every constructor runs initi. Without it the packed-decimal arrays stay Nothing, and
        ' StructtoDB would fail on a save made before any read.
        pvFieldsIntern.initi()
    End Sub


    ''' <summary>
    ''' Keeps only the file name of the default path and places it under DataPath, so New("d:\data")
    ''' opens d:\data\kagasql.mkd.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        ' GetFileName runs on the default path before it is replaced. Path.Combine with an empty
        ' DataPath yields just the file name, so the engine receives a relative path. A DataPath
        ' of Nothing throws ArgumentNullException.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub


    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        ' The same path combination as the DataPath-only constructor. New("d:\data", True) opens
        ' d:\data\kagasql.mkd and trims text on every read.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        ' Runs last here, but it touches only pvFieldsIntern, so its order relative to the two
        ' assignments above does not matter.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' All record properties delegate to pvFields. Replacing Fields swaps the object that they and
    ''' every read write to, and handlers on the old object hear nothing more.
    ''' </summary>
    Public Property ShortName() As String
        Get
            ' Returns the text left by the last successful read or the last assignment. With
            ' TrimStrings off, a read gives all 8 characters of bytes 0 to 7, padding included.
            Return pvFields.ShortName
        End Get
        Set(ByVal Value As String)
           ' Assigning the same value again raises no PropertyChanged. The FieldsClass setter
           ' compares with VB "=", which treats Nothing and "" as equal, so Nothing assigned to an
           ' empty field is dropped.
           pvFields.ShortName = Value
        End Set
    End Property
    ''' <summary>
    ''' Two-character column at bytes 9 and 10, after the indicator byte at 8. A longer value makes
    ''' the next insert or update throw rather than being cut.
    ''' </summary>
    Public Property fldgasqlanrede() As String
        Get
            Return pvFields.fldgasqlanrede
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlanrede = Value
        End Set
    End Property
    ''' <summary>
    ''' Two characters at bytes 12 and 13. Values of three or more characters cannot be saved.
    ''' </summary>
    Public Property fldgasqltitel() As String
        Get
            Return pvFields.fldgasqltitel
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqltitel = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 15 to 74. With TrimStrings off a read returns all 60, so callers
    ''' comparing values should trim first.
    ''' </summary>
    Public Property fldgasqlnachname() As String
        Get
            Return pvFields.fldgasqlnachname
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlnachname = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 76 to 135, handled exactly like fldgasqlnachname.
    ''' </summary>
    Public Property fldgasqlvorname() As String
        Get
            Return pvFields.fldgasqlvorname
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlvorname = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 137 to 196.
    ''' </summary>
    Public Property fldgasqlname2() As String
        Get
            Return pvFields.fldgasqlname2
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlname2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 198 to 257.
    ''' </summary>
    Public Property fldgasqlname3() As String
        Get
            Return pvFields.fldgasqlname3
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlname3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 259 to 318.
    ''' </summary>
    Public Property fldgasqlstr() As String
        Get
            Return pvFields.fldgasqlstr
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlstr = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 320 to 379.
    ''' </summary>
    Public Property fldgasqlstr2() As String
        Get
            Return pvFields.fldgasqlstr2
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlstr2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixty characters at bytes 381 to 440.
    ''' </summary>
    Public Property fldgasqlpostfach() As String
        Get
            Return pvFields.fldgasqlpostfach
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlpostfach = Value
        End Set
    End Property
    ''' <summary>
    ''' Four characters at bytes 442 to 445; a five-character value makes the save throw.
    ''' </summary>
    Public Property fldgasqlstaat() As String
        Get
            Return pvFields.fldgasqlstaat
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlstaat = Value
        End Set
    End Property
    ''' <summary>
    ''' Six characters at bytes 447 to 452. The value is kept as text, so leading zeros survive:
    ''' "01234" reads back as "01234 " when untrimmed.
    ''' </summary>
    Public Property PostalCode() As String
        Get
            Return pvFields.PostalCode
        End Get
        Set(ByVal Value As String)
           pvFields.PostalCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Thirty characters at bytes 454 to 483.
    ''' </summary>
    Public Property fldgasqlort() As String
        Get
            Return pvFields.fldgasqlort
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlort = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixteen characters at bytes 485 to 500. Digits here are stored as text, not packed like the
    ''' numeric columns.
    ''' </summary>
    Public Property fldgasqltel() As String
        Get
            Return pvFields.fldgasqltel
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqltel = Value
        End Set
    End Property
    ''' <summary>
    ''' Sixteen characters at bytes 502 to 517, the same width as fldgasqltel.
    ''' </summary>
    Public Property Fax() As String
        Get
            Return pvFields.Fax
        End Get
        Set(ByVal Value As String)
           pvFields.Fax = Value
        End Set
    End Property
    ''' <summary>
    ''' Fifty characters at bytes 519 to 568.
    ''' </summary>
    Public Property fldgasqlemail() As String
        Get
            Return pvFields.fldgasqlemail
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlemail = Value
        End Set
    End Property
    ''' <summary>
    ''' Twenty characters at bytes 570 to 589, held as text rather than as a packed number.
    ''' </summary>
    Public Property fldgasqlkundennr() As String
        Get
            Return pvFields.fldgasqlkundennr
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlkundennr = Value
        End Set
    End Property
    ''' <summary>
    ''' Twenty characters at bytes 591 to 610.
    ''' </summary>
    Public Property fldgasqluid() As String
        Get
            Return pvFields.fldgasqluid
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqluid = Value
        End Set
    End Property
    ''' <summary>
    ''' 120 characters at bytes 612 to 731.
    ''' </summary>
    Public Property Remarks() As String
        Get
            Return pvFields.Remarks
        End Get
        Set(ByVal Value As String)
           pvFields.Remarks = Value
        End Set
    End Property
    ''' <summary>
    ''' 120 characters at bytes 733 to 852, the last text column before the numeric block.
    ''' </summary>
    Public Property Remarks2() As String
        Get
            Return pvFields.Remarks2
        End Get
        Set(ByVal Value As String)
           pvFields.Remarks2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Decimal comparison ignores scale, so setting 5.00 over 5 raises no PropertyChanged and the
    ''' stored value keeps its old scale.
    ''' </summary>
    Public Property fldgasqlkonto() As Decimal
        Get
            ' Saved in 5 packed bytes at 854 to 858 as a whole number of up to nine digits. F0
            ' rounds 1234.6 to 1235 on save, and a read returns a value with no decimals.
            Return pvFields.fldgasqlkonto
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlkonto = Value
        End Set
    End Property
    ''' <summary>
    ''' First segment of key1, two characters at bytes 859 and 860, with no indicator byte before
    ''' it.
    ''' </summary>
    Public Property fldgasqlke() As String
        Get
            Return pvFields.fldgasqlke
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlke = Value
        End Set
    End Property
    ''' <summary>
    ''' Second segment of key1: 9 packed bytes at 861 to 869, with two decimals and up to fifteen
    ''' integer digits. Every read returns scale 2, so 12.3 comes back as 12.30.
    ''' </summary>
    Public Property fldgasqltinrka() As Decimal
        Get
            Return pvFields.fldgasqltinrka
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqltinrka = Value
        End Set
    End Property
    ''' <summary>
    ''' Five packed bytes at 871 to 875 with two decimals. Only nine digits fit, so 12345678 is
    ''' written as 2345678.00.
    ''' </summary>
    Public Property fldgasqlverrechnet() As Decimal
        Get
            Return pvFields.fldgasqlverrechnet
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlverrechnet = Value
        End Set
    End Property
    ''' <summary>
    ''' Key column of 18 characters at bytes 876 to 893, with no indicator byte.
    ''' </summary>
    Public Property fldgasqlkartennr() As String
        Get
            Return pvFields.fldgasqlkartennr
        End Get
        Set(ByVal Value As String)
           pvFields.fldgasqlkartennr = Value
        End Set
    End Property
    ''' <summary>
    ''' Five packed bytes at 895 to 899 with two decimals, so up to 9999999.99.
    ''' </summary>
    Public Property fldgasqlkarteauf() As Decimal
        Get
            Return pvFields.fldgasqlkarteauf
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlkarteauf = Value
        End Set
    End Property
    ''' <summary>
    ''' Five packed bytes at 901 to 905 with two decimals, the same range as fldgasqlkarteauf.
    ''' </summary>
    Public Property fldgasqlkarteab() As Decimal
        Get
            Return pvFields.fldgasqlkarteab
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlkarteab = Value
        End Set
    End Property
    ''' <summary>
    ''' Two packed bytes at 907 and 908 holding whole numbers of up to three digits. 15 is written
    ''' as 01 5C and read back as 15.
    ''' </summary>
    Public Property fldgasqlpreisebene() As Decimal
        Get
            Return pvFields.fldgasqlpreisebene
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlpreisebene = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte at 910 holding one digit and the sign. Values 0 to 9 and -9 to -1
    ''' round-trip, while 12 is saved as 2.
    ''' </summary>
    Public Property VatLevel() As Decimal
        Get
            Return pvFields.VatLevel
        End Get
        Set(ByVal Value As Decimal)
           pvFields.VatLevel = Value
        End Set
    End Property
    ''' <summary>
    ''' Four packed bytes at 912 to 915 with two decimals; values up to 99999.99 round-trip.
    ''' </summary>
    Public Property fldgasqlrabbetr() As Decimal
        Get
            Return pvFields.fldgasqlrabbetr
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlrabbetr = Value
        End Set
    End Property
    ''' <summary>
    ''' Three packed bytes at 917 to 919 with two decimals, so the range ends at 999.99.
    ''' </summary>
    Public Property fldgasqlrabstandard() As Decimal
        Get
            Return pvFields.fldgasqlrabstandard
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlrabstandard = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte at 921, a single digit plus sign, like VatLevel.
    ''' </summary>
    Public Property BaseAccount() As Decimal
        Get
            Return pvFields.BaseAccount
        End Get
        Set(ByVal Value As Decimal)
           pvFields.BaseAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte at 923, a single digit plus sign.
    ''' </summary>
    Public Property fldgasqlgesperrt() As Decimal
        Get
            Return pvFields.fldgasqlgesperrt
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlgesperrt = Value
        End Set
    End Property
    ''' <summary>
    ''' Four packed bytes at 925 to 928 with two decimals, up to 99999.99.
    ''' </summary>
    Public Property fldgasqlakonto() As Decimal
        Get
            Return pvFields.fldgasqlakonto
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlakonto = Value
        End Set
    End Property
    ''' <summary>
    ''' Four packed bytes at 930 to 933, with the same two-decimal range as fldgasqlakonto.
    ''' </summary>
    Public Property CreditLimit() As Decimal
        Get
            Return pvFields.CreditLimit
        End Get
        Set(ByVal Value As Decimal)
           pvFields.CreditLimit = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte at 935, one digit and the sign.
    ''' </summary>
    Public Property fldgasqlliform() As Decimal
        Get
            Return pvFields.fldgasqlliform
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlliform = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte at 937, one digit and the sign; it is the last numeric column.
    ''' </summary>
    Public Property fldgasqlexportmarketing() As Decimal
        Get
            Return pvFields.fldgasqlexportmarketing
        End Get
        Set(ByVal Value As Decimal)
           pvFields.fldgasqlexportmarketing = Value
        End Set
    End Property
    ''' <summary>
    ''' Bytes 939 to 3999, 3061 characters that fill the record out to 4000.
    ''' </summary>
    Public Property fldfiller1() As String
        Get
            Return pvFields.fldfiller1
        End Get
        Set(ByVal Value As String)
           pvFields.fldfiller1 = Value
        End Set
    End Property
    ''' <summary>
    ''' A new path is used by the next btrOpen; a file already open is not affected.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal Value As String)
            ' Stored as given, without the file-name combining the constructors do. A full file
            ' path is expected here, not a folder.
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent by btrOpen; blank or whitespace-only means no owner name is sent.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal pval As String)
            ' Not checked here; btrOpen decides at call time whether the value counts as blank.
            pvOwnerName = pval
        End Set
    End Property

    ''' <summary>
    ''' Sent by btrSetDirectory and filled by btrGetDirectory on success.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal Value As String)
            ' Only stored; the engine sees the value when btrSetDirectory is called.
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Keyed gets, inserts and updates hand their key buffer to KBtoVar on status 0. Step,
    ''' direct-record and percentage reads, and the KeyBuffer overloads, never do.
    ''' </summary>
    Public Property Keys() As tblkagasql.KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As tblkagasql.KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect at the next read. Values already in Fields are not trimmed after the fact.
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
    ''' The getter hands out the live object, so changes made through it are exactly what the next
    ''' btrInsert or btrUpdate writes.
    ''' </summary>
    Public Property Fields() As tblkagasql.FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As tblkagasql.FieldsClass)
            pvFields = Value
        End Set
    End Property


    ''' <summary>
    ''' Records for btrInsertExtended; its length sets the buffer size there, and at most eight
    ''' records fit.
    ''' </summary>
    Public Property Fields_ext() As tblkagasql.FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As tblkagasql.FieldsClass())
            ' The array is held by reference, so elements changed after this assignment still
            ' reach btrInsertExtended.
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by btrInsertExtended on every call, success or not.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Set only by a successful btrGetStat; earlier values remain otherwise.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Copies a 4000-byte record buffer into pvFields, text columns as strings and packed-decimal
    ''' columns as Decimal. Every caller runs it only on status 0, so after a failed call the
    ''' properties still hold the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        ' lVal holds a byte or its high-nibble digit, and lInc a low-nibble digit or the sign
        ' nibble. lzz counts bytes upward from 2, and lSb collects digits for one packed column at
        ' a time.
        Dim lVal As Integer
        Dim lzz As Integer
        Dim lSb As System.Text.StringBuilder
        Dim lInc As Integer

        ' PtrToStructure replaces the array fields with new arrays of the declared sizes. The
        ' ReDim in initi therefore only matters for a save made before the first read.
        pvFieldsIntern = CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)


        ' Trim strips leading as well as trailing spaces, so a value stored with leading spaces
        ' does not round-trip when TrimStrings is on. Without trimming, every value comes back at
        ' full column width, e.g. 8 chars for ShortName.
        If pvTrimStrings Then
            ' The char array spans the full column, so the untrimmed string keeps its padding.
            ' Trim removes whitespace only, so a column of zero bytes still comes back as zero
            ' characters.
            pvFields.ShortName = (New String(pvFieldsIntern.ShortNameChars)).Trim()
        Else
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameChars)
        End If

        If pvTrimStrings Then
            ' Two-character column. Untrimmed, a one-letter value reads back with one trailing
            ' space.
            pvFields.fldgasqlanrede = (New String(pvFieldsIntern.SalutationChars)).Trim()
        Else
            pvFields.fldgasqlanrede = New String(pvFieldsIntern.SalutationChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqltitel = (New String(pvFieldsIntern.TitleChars)).Trim()
        Else
            pvFields.fldgasqltitel = New String(pvFieldsIntern.TitleChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlnachname = (New String(pvFieldsIntern.LastNameChars)).Trim()
        Else
            pvFields.fldgasqlnachname = New String(pvFieldsIntern.LastNameChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlvorname = (New String(pvFieldsIntern.FirstNameChars)).Trim()
        Else
            pvFields.fldgasqlvorname = New String(pvFieldsIntern.FirstNameChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlname2 = (New String(pvFieldsIntern.Name2Chars)).Trim()
        Else
            pvFields.fldgasqlname2 = New String(pvFieldsIntern.Name2Chars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlname3 = (New String(pvFieldsIntern.Name3Chars)).Trim()
        Else
            pvFields.fldgasqlname3 = New String(pvFieldsIntern.Name3Chars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlstr = (New String(pvFieldsIntern.StreetChars)).Trim()
        Else
            pvFields.fldgasqlstr = New String(pvFieldsIntern.StreetChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlstr2 = (New String(pvFieldsIntern.Street2Chars)).Trim()
        Else
            pvFields.fldgasqlstr2 = New String(pvFieldsIntern.Street2Chars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlpostfach = (New String(pvFieldsIntern.PostOfficeBoxChars)).Trim()
        Else
            pvFields.fldgasqlpostfach = New String(pvFieldsIntern.PostOfficeBoxChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlstaat = (New String(pvFieldsIntern.CountryCodeChars)).Trim()
        Else
            pvFields.fldgasqlstaat = New String(pvFieldsIntern.CountryCodeChars)
        End If

        If pvTrimStrings Then
            pvFields.PostalCode = (New String(pvFieldsIntern.PostalCodeChars)).Trim()
        Else
            ' Six characters wide. With TrimStrings off, "1010" stored here reads back as "1010"
            ' followed by two spaces.
            pvFields.PostalCode = New String(pvFieldsIntern.PostalCodeChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlort = (New String(pvFieldsIntern.CityChars)).Trim()
        Else
            pvFields.fldgasqlort = New String(pvFieldsIntern.CityChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqltel = (New String(pvFieldsIntern.PhoneChars)).Trim()
        Else
            pvFields.fldgasqltel = New String(pvFieldsIntern.PhoneChars)
        End If

        If pvTrimStrings Then
            pvFields.Fax = (New String(pvFieldsIntern.FaxChars)).Trim()
        Else
            pvFields.Fax = New String(pvFieldsIntern.FaxChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlemail = (New String(pvFieldsIntern.EmailChars)).Trim()
        Else
            pvFields.fldgasqlemail = New String(pvFieldsIntern.EmailChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlkundennr = (New String(pvFieldsIntern.CustomerNumberChars)).Trim()
        Else
            pvFields.fldgasqlkundennr = New String(pvFieldsIntern.CustomerNumberChars)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqluid = (New String(pvFieldsIntern.VatIdChars)).Trim()
        Else
            pvFields.fldgasqluid = New String(pvFieldsIntern.VatIdChars)
        End If

        If pvTrimStrings Then
            pvFields.Remarks = (New String(pvFieldsIntern.RemarksChars)).Trim()
        Else
            ' 120 characters wide. With TrimStrings on, spaces between words survive; only the two
            ' ends are cut.
            pvFields.Remarks = New String(pvFieldsIntern.RemarksChars)
        End If

        If pvTrimStrings Then
            pvFields.Remarks2 = (New String(pvFieldsIntern.Remarks2Chars)).Trim()
        Else
            pvFields.Remarks2 = New String(pvFieldsIntern.Remarks2Chars)
        End If

        ' Packed decimal, read from the last byte backwards. The high nibble of the last byte is
        ' the lowest digit. Each earlier byte gives two digits, low nibble first, each inserted at
        ' position 0 so the string builds from the right. Five bytes give 1 + 4 × 2 = 9 digits: 00
        ' 00 01 23 4C reads as "000001234" = 1234.
        lSb = New System.Text.StringBuilder(5)
        ' Masking with 240 leaves a multiple of 16, so the division is exact before CInt.
        lVal = CInt((pvFieldsIntern.AccountBytes(4) And 240) / 16)
        ' Insert(0, Integer) adds the number's decimal text. A nibble of 10 to 15 would add two
        ' characters and shift every digit after it.
        lSb.Insert(0, lVal)
        ' Byte 4 is done. lzz runs from 2 to 5, and 5 - lzz maps it onto bytes 3, 2, 1 and 0.
        lzz = 2
        While lzz <= 5
            ' 5 - lzz walks from byte 3 down to byte 0.
            lVal = pvFieldsIntern.AccountBytes(5 - lzz)
            ' Low nibble first, then high. For byte &H23, inserting 3 and then 2 at position 0
            ' puts "23" in front of the digits already collected.
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' The string holds only digits, so the culture plays no part here, and leading zeros
        ' simply vanish in the parsed value.
        pvFields.fldgasqlkonto = Decimal.Parse(lSb.ToString())

        ' Only 13 in the sign nibble negates; any other value, 12 included, leaves the number
        ' positive.
        lInc = CInt(pvFieldsIntern.AccountBytes(4) And &HF)
        If lInc = 13 Then
            ' Negation happens after parsing because the digit string itself carries no sign.
            pvFields.fldgasqlkonto = Decimal.Negate(pvFields.fldgasqlkonto)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlke = (New String(pvFieldsIntern.ClassCodeChars)).Trim()
        Else
            pvFields.fldgasqlke = New String(pvFieldsIntern.ClassCodeChars)
        End If

        ' Nine bytes give 17 digits.
        lSb = New System.Text.StringBuilder(9)
        ' Byte 8 is the last of nine. Its high nibble is the hundredths digit, the first character
        ' placed.
        lVal = CInt((pvFieldsIntern.TaxNumberBytes(8) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        ' lzz from 2 to 9 reads bytes 7 down to 0, sixteen digits, for seventeen in all.
        While lzz <= 9
            lVal = pvFieldsIntern.TaxNumberBytes(9 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' The separator goes in after 15 digits, leaving two decimals: "00000000000012345" becomes
        ' "000000000000123.45". It comes from the current culture because Decimal.Parse without a
        ' culture argument parses with that same culture.
        pvFields.fldgasqltinrka = Decimal.Parse(lSb.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        ' The sign nibble comes from the same last byte whose high nibble started the string.
        lInc = CInt(pvFieldsIntern.TaxNumberBytes(8) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqltinrka = Decimal.Negate(pvFields.fldgasqltinrka)
        End If

        lSb = New System.Text.StringBuilder(5)
        ' Five bytes, read like fldgasqlkonto; only the separator position afterwards differs.
        lVal = CInt((pvFieldsIntern.SettledBytes(4) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 5
            ' 5 - lzz again walks bytes 3 to 0.
            lVal = pvFieldsIntern.SettledBytes(5 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Nine digits with the separator after seven: two decimals.
        pvFields.fldgasqlverrechnet = Decimal.Parse(lSb.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.SettledBytes(4) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlverrechnet = Decimal.Negate(pvFields.fldgasqlverrechnet)
        End If

        If pvTrimStrings Then
            pvFields.fldgasqlkartennr = (New String(pvFieldsIntern.CardNumberChars)).Trim()
        Else
            pvFields.fldgasqlkartennr = New String(pvFieldsIntern.CardNumberChars)
        End If

        lSb = New System.Text.StringBuilder(5)
        ' Same five-byte walk as fldgasqlverrechnet, for the bytes at 895 to 899.
        lVal = CInt((pvFieldsIntern.CardOpenAmountBytes(4) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 5
            lVal = pvFieldsIntern.CardOpenAmountBytes(5 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Nine digits, separator after seven, as for fldgasqlverrechnet.
        pvFields.fldgasqlkarteauf = Decimal.Parse(lSb.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.CardOpenAmountBytes(4) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlkarteauf = Decimal.Negate(pvFields.fldgasqlkarteauf)
        End If

        lSb = New System.Text.StringBuilder(5)
        ' Same five-byte walk again, for the bytes at 901 to 905.
        lVal = CInt((pvFieldsIntern.CardCloseAmountBytes(4) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 5
            lVal = pvFieldsIntern.CardCloseAmountBytes(5 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Nine digits, separator after seven.
        pvFields.fldgasqlkarteab = Decimal.Parse(lSb.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.CardCloseAmountBytes(4) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlkarteab = Decimal.Negate(pvFields.fldgasqlkarteab)
        End If

        ' Two bytes give three digits; the loop below runs once, for byte 0.
        lSb = New System.Text.StringBuilder(2)
        ' Byte 1 is the last of two, so it carries the lowest digit and the sign.
        lVal = CInt((pvFieldsIntern.PriceLevelBytes(1) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 2
            ' 2 - lzz is 0 on the single pass, which adds the two digits of byte 0.
            lVal = pvFieldsIntern.PriceLevelBytes(2 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' No separator is inserted here, so "015" parses as 15.
        pvFields.fldgasqlpreisebene = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.PriceLevelBytes(1) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlpreisebene = Decimal.Negate(pvFields.fldgasqlpreisebene)
        End If

        lSb = New System.Text.StringBuilder(1)
        ' The column's only byte; its high nibble is the whole value.
        lVal = CInt((pvFieldsIntern.VatLevelBytes(0) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        ' lzz starts at 2, so for a one-byte column the loop never runs and only the high nibble
        ' is read: one digit plus the sign.
        While lzz <= 1
            lVal = pvFieldsIntern.VatLevelBytes(1 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' A one-character string such as "7" parses as 7.
        pvFields.VatLevel = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.VatLevelBytes(0) And &HF)
        If lInc = 13 Then
            pvFields.VatLevel = Decimal.Negate(pvFields.VatLevel)
        End If

        lSb = New System.Text.StringBuilder(4)
        ' Byte 3 is the last of four.
        lVal = CInt((pvFieldsIntern.DiscountAmountBytes(3) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 4
            ' 4 - lzz reads bytes 2, 1 and 0 for lzz from 2 to 4.
            lVal = pvFieldsIntern.DiscountAmountBytes(4 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Seven digits, separator after five.
        pvFields.fldgasqlrabbetr = Decimal.Parse(lSb.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.DiscountAmountBytes(3) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlrabbetr = Decimal.Negate(pvFields.fldgasqlrabbetr)
        End If

        lSb = New System.Text.StringBuilder(3)
        ' Byte 2 is the last of three.
        lVal = CInt((pvFieldsIntern.StandardDiscountBytes(2) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 3
            ' 3 - lzz reads bytes 1 and 0.
            lVal = pvFieldsIntern.StandardDiscountBytes(3 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Five digits, separator after three, so "01250" reads as 12.50.
        pvFields.fldgasqlrabstandard = Decimal.Parse(lSb.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.StandardDiscountBytes(2) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlrabstandard = Decimal.Negate(pvFields.fldgasqlrabstandard)
        End If

        lSb = New System.Text.StringBuilder(1)
        ' Single byte, handled the same way as VatLevel.
        lVal = CInt((pvFieldsIntern.BaseAccountBytes(0) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 1
            lVal = pvFieldsIntern.BaseAccountBytes(1 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        pvFields.BaseAccount = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.BaseAccountBytes(0) And &HF)
        If lInc = 13 Then
            pvFields.BaseAccount = Decimal.Negate(pvFields.BaseAccount)
        End If

        lSb = New System.Text.StringBuilder(1)
        ' Single byte again: one digit and the sign.
        lVal = CInt((pvFieldsIntern.BlockedBytes(0) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 1
            lVal = pvFieldsIntern.BlockedBytes(1 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        pvFields.fldgasqlgesperrt = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.BlockedBytes(0) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlgesperrt = Decimal.Negate(pvFields.fldgasqlgesperrt)
        End If

        lSb = New System.Text.StringBuilder(4)
        ' Four bytes, walked the same way as fldgasqlrabbetr.
        lVal = CInt((pvFieldsIntern.OnAccountBytes(3) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 4
            lVal = pvFieldsIntern.OnAccountBytes(4 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Seven digits, separator after five, as for fldgasqlrabbetr.
        pvFields.fldgasqlakonto = Decimal.Parse(lSb.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.OnAccountBytes(3) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlakonto = Decimal.Negate(pvFields.fldgasqlakonto)
        End If

        lSb = New System.Text.StringBuilder(4)
        ' Four bytes, walked the same way as fldgasqlakonto.
        lVal = CInt((pvFieldsIntern.CreditLimitBytes(3) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 4
            lVal = pvFieldsIntern.CreditLimitBytes(4 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        ' Seven digits, separator after five.
        pvFields.CreditLimit = Decimal.Parse(lSb.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())

        lInc = CInt(pvFieldsIntern.CreditLimitBytes(3) And &HF)
        If lInc = 13 Then
            pvFields.CreditLimit = Decimal.Negate(pvFields.CreditLimit)
        End If

        lSb = New System.Text.StringBuilder(1)
        ' Single byte: one digit and the sign.
        lVal = CInt((pvFieldsIntern.DeliveryFormBytes(0) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 1
            lVal = pvFieldsIntern.DeliveryFormBytes(1 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        pvFields.fldgasqlliform = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.DeliveryFormBytes(0) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlliform = Decimal.Negate(pvFields.fldgasqlliform)
        End If

        lSb = New System.Text.StringBuilder(1)
        ' Single byte, the last numeric column of the record.
        lVal = CInt((pvFieldsIntern.ExportMarketingBytes(0) And 240) / 16)
        lSb.Insert(0, lVal)
        lzz = 2
        While lzz <= 1
            lVal = pvFieldsIntern.ExportMarketingBytes(1 - lzz)
            lInc = CInt(lVal And &HF)
            lSb.Insert(0, lInc)
            lInc = CInt((lVal And 240) / 16)
            lSb.Insert(0, lInc)
            lzz = lzz + 1
        End While
        pvFields.fldgasqlexportmarketing = Decimal.Parse(lSb.ToString())

        lInc = CInt(pvFieldsIntern.ExportMarketingBytes(0) And &HF)
        If lInc = 13 Then
            pvFields.fldgasqlexportmarketing = Decimal.Negate(pvFields.fldgasqlexportmarketing)
        End If

        If pvTrimStrings Then
            ' At 3061 characters this is the largest column. With trimming on, its trailing
            ' padding is dropped here and restored by PadRight on save.
            pvFields.fldfiller1 = (New String(pvFieldsIntern.FillerChars)).Trim()
        Else
            pvFields.fldfiller1 = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub


    ''' <summary>
    ''' Builds the 4000-byte record at pPtr2 from pvFields. Text is space-padded to column width.
    ''' Numeric columns are packed decimals, and each one notes its digit capacity.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        ' lVal and lInt are the high and low digits of a pair, and lAnzZ is the next byte to fill.
        ' lInc is the sign nibble, lzz an index into lStr, and lStr the digits of the value being
        ' packed.
        Dim lVal As Integer
        Dim lInt As Integer
        Dim lzz As Integer
        Dim lAnzZ As Integer
        Dim lInc As Integer
        Dim lStr As String

        ' PadRight fills short values to the column width but never truncates. A longer string
        ' gives a char array longer than the declared ByValArray size, and StructureToPtr at the
        ' end then throws ArgumentException rather than writing a cut value. A text property set
        ' to Nothing while it held text fails here with NullReferenceException.
        pvFieldsIntern.ShortNameChars = pvFields.ShortName.PadRight(8).ToCharArray()

        ' Every indicator byte is written as 0 on each save, whatever it held when the record was
        ' read; DBtoStruct never looks at these bytes. The key columns at 0, 859, 861 and 876 have
        ' no indicator byte.
        pvFieldsIntern.z_008_gasqlanrede_nullable = Convert.ToByte(0)
        ' Indicator at 8, column at 9 and 10. The number in each indicator's name is its byte
        ' offset, one past the end of the column before it.
        pvFieldsIntern.SalutationChars = pvFields.fldgasqlanrede.PadRight(2).ToCharArray()

        pvFieldsIntern.z_011_gasqltitel_nullable = Convert.ToByte(0)
        pvFieldsIntern.TitleChars = pvFields.fldgasqltitel.PadRight(2).ToCharArray()

        pvFieldsIntern.z_014_gasqlnachname_nullable = Convert.ToByte(0)
        ' Offset 14 is 11 + 1 indicator + 2 characters; this column runs from 15 to 74.
        pvFieldsIntern.LastNameChars = pvFields.fldgasqlnachname.PadRight(60).ToCharArray()

        pvFieldsIntern.z_075_gasqlvorname_nullable = Convert.ToByte(0)
        pvFieldsIntern.FirstNameChars = pvFields.fldgasqlvorname.PadRight(60).ToCharArray()

        pvFieldsIntern.z_136_gasqlname2_nullable = Convert.ToByte(0)
        pvFieldsIntern.Name2Chars = pvFields.fldgasqlname2.PadRight(60).ToCharArray()

        pvFieldsIntern.z_197_gasqlname3_nullable = Convert.ToByte(0)
        pvFieldsIntern.Name3Chars = pvFields.fldgasqlname3.PadRight(60).ToCharArray()

        pvFieldsIntern.z_258_gasqlstr_nullable = Convert.ToByte(0)
        pvFieldsIntern.StreetChars = pvFields.fldgasqlstr.PadRight(60).ToCharArray()

        pvFieldsIntern.z_319_gasqlstr2_nullable = Convert.ToByte(0)
        pvFieldsIntern.Street2Chars = pvFields.fldgasqlstr2.PadRight(60).ToCharArray()

        pvFieldsIntern.z_380_gasqlpostfach_nullable = Convert.ToByte(0)
        pvFieldsIntern.PostOfficeBoxChars = pvFields.fldgasqlpostfach.PadRight(60).ToCharArray()

        pvFieldsIntern.z_441_gasqlstaat_nullable = Convert.ToByte(0)
        pvFieldsIntern.CountryCodeChars = pvFields.fldgasqlstaat.PadRight(4).ToCharArray()

        pvFieldsIntern.z_446_gasqlplz_nullable = Convert.ToByte(0)
        ' Six characters. PadRight(6) turns "1010" into "1010" plus two spaces.
        pvFieldsIntern.PostalCodeChars = pvFields.PostalCode.PadRight(6).ToCharArray()

        pvFieldsIntern.z_453_gasqlort_nullable = Convert.ToByte(0)
        pvFieldsIntern.CityChars = pvFields.fldgasqlort.PadRight(30).ToCharArray()

        pvFieldsIntern.z_484_gasqltel_nullable = Convert.ToByte(0)
        pvFieldsIntern.PhoneChars = pvFields.fldgasqltel.PadRight(16).ToCharArray()

        pvFieldsIntern.z_501_gasqlfax_nullable = Convert.ToByte(0)
        pvFieldsIntern.FaxChars = pvFields.Fax.PadRight(16).ToCharArray()

        pvFieldsIntern.z_518_gasqlemail_nullable = Convert.ToByte(0)
        pvFieldsIntern.EmailChars = pvFields.fldgasqlemail.PadRight(50).ToCharArray()

        pvFieldsIntern.z_569_gasqlkundennr_nullable = Convert.ToByte(0)
        pvFieldsIntern.CustomerNumberChars = pvFields.fldgasqlkundennr.PadRight(20).ToCharArray()

        pvFieldsIntern.z_590_gasqluid_nullable = Convert.ToByte(0)
        pvFieldsIntern.VatIdChars = pvFields.fldgasqluid.PadRight(20).ToCharArray()

        pvFieldsIntern.z_611_gasqlbem_nullable = Convert.ToByte(0)
        ' 120-character column. The next indicator offset, 732, is 612 + 120.
        pvFieldsIntern.RemarksChars = pvFields.Remarks.PadRight(120).ToCharArray()

        pvFieldsIntern.z_732_gasqlbem2_nullable = Convert.ToByte(0)
        pvFieldsIntern.Remarks2Chars = pvFields.Remarks2.PadRight(120).ToCharArray()

        ' Indicator at 853; the five packed bytes follow at 854 to 858.
        pvFieldsIntern.z_853_gasqlkonto_nullable = Convert.ToByte(0)
        ' Packed-decimal encoding, repeated for every numeric column below. The value is formatted
        ' with a fixed number of decimals ("F0" here). The sign becomes the low nibble of the last
        ' byte: 13 for negative, 12 otherwise. The remaining digits are packed two per byte from
        ' the right. Example: 1234 gives bytes 00 00 01 23 4C, which DBtoStruct reads back as
        ' 1234.
        lStr = pvFields.fldgasqlkonto.ToString("F0")

        ' The sign has to be taken before the strip loop runs, because that loop drops every
        ' character Cmmn_IsDigit does not accept.
        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        ' Walks right to left so that Remove never shifts a character the loop has still to visit.
        lzz = lStr.Length - 1
        While lzz >= 0
            ' With F0 output, the character removed is the leading minus sign, so "-1234" becomes
            ' "1234" once its sign has been captured above.
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' lAnzZ is the next byte to fill, starting one before the sign byte. The pair loop runs
        ' down to byte 0, so five bytes hold nine digits here; a tenth, leading digit is not
        ' written and no error is raised.
        lAnzZ = 3
        ' The lowest digit shares the final byte with the sign: digit in the high nibble, sign in
        ' the low nibble.
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' Multiplying by 16 moves the digit into the high nibble. Digit 4 with sign 12 gives 64 +
        ' 12 = 76, which is &H4C.
        pvFieldsIntern.AccountBytes(4) = CByte(lInc + (lVal * 16))
        ' Starts one position left of the digit already placed with the sign.
        lzz = lStr.Length - 2
        ' Each pass puts the digit at lzz into the low nibble and the digit before it into the
        ' high nibble, so "23" becomes &H23.
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            ' Tracing "1234": with lzz = 2, digit "2" (high) pairs with "3" (low) into byte 3 as
            ' &H23, and lzz drops to 0.
            pvFieldsIntern.AccountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        ' A digit left over after the pairs goes alone into the low nibble of the next byte.
        If lzz >= 0 And lAnzZ >= 0 Then
            ' Continuing "1234": lzz is 0 and byte 2 is next, so "1" goes in alone as &H01.
            pvFieldsIntern.AccountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        ' Bytes the digits did not reach are zeroed, since these arrays keep whatever the previous
        ' read or write left in them.
        While lAnzZ >= 0
            ' For the value 0 the string is "0". Byte 4 becomes &H0C, neither earlier step writes
            ' anything, and this loop clears bytes 3 to 0.
            pvFieldsIntern.AccountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' First segment of key1; like the other key columns it has no indicator byte.
        pvFieldsIntern.ClassCodeChars = pvFields.fldgasqlke.PadRight(2).ToCharArray()

        ' Second segment of key1. F2 rounds to two places. Nine bytes carry 17 digits (15 before
        ' and 2 after the separator), as DBtoStruct reads them.
        lStr = pvFields.fldgasqltinrka.ToString("F2")

        ' Same sign test as for fldgasqlkonto. Zero formats as "0.00" with no sign, so it gets 12.
        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            ' F2 text such as "123.45" loses its separator here, leaving "12345", whose last two
            ' digits are the hundredths.
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Byte count 9 minus 2, the same rule as for the other columns.
        lAnzZ = 7
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' The hundredths digit and the sign share byte 8, so 123.45 gives &H5C.
        pvFieldsIntern.TaxNumberBytes(8) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        ' Pairs fill bytes 7 downwards. "12345" puts &H34 in byte 7 and &H12 in byte 6, and bytes
        ' 5 to 0 are then zeroed.
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.TaxNumberBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.TaxNumberBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.TaxNumberBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 870; the packed bytes follow at 871 to 875.
        pvFieldsIntern.z_870_gasqlverrechnet_nullable = Convert.ToByte(0)
        ' Two decimals in five bytes: nine digits are written, seven before the separator, so
        ' 1234567.89 is stored whole.
        lStr = pvFields.fldgasqlverrechnet.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Five bytes, so the pairs start at byte 3, as for fldgasqlkonto.
        lAnzZ = 3
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' 12.5 formats as "12.50", so byte 4 receives &H0C: the hundredths digit 0 with the plus
        ' sign.
        pvFieldsIntern.SettledBytes(4) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.SettledBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.SettledBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.SettledBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Bytes 876 to 893. The next indicator offset, 894, is 876 + 18.
        pvFieldsIntern.CardNumberChars = pvFields.fldgasqlkartennr.PadRight(18).ToCharArray()

        ' Indicator at 894; the packed bytes follow at 895 to 899.
        pvFieldsIntern.z_894_gasqlkarteauf_nullable = Convert.ToByte(0)
        ' Same capacity as fldgasqlverrechnet: up to 9999999.99 is written whole.
        lStr = pvFields.fldgasqlkarteauf.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Same five-byte fill as fldgasqlverrechnet.
        lAnzZ = 3
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.CardOpenAmountBytes(4) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.CardOpenAmountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.CardOpenAmountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.CardOpenAmountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 900; the packed bytes follow at 901 to 905.
        pvFieldsIntern.z_900_gasqlkarteab_nullable = Convert.ToByte(0)
        ' Same capacity as fldgasqlverrechnet.
        lStr = pvFields.fldgasqlkarteab.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Same five-byte fill again.
        lAnzZ = 3
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.CardCloseAmountBytes(4) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.CardCloseAmountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.CardCloseAmountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.CardCloseAmountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        pvFieldsIntern.z_906_gasqlpreisebene_nullable = Convert.ToByte(0)
        ' Two bytes with lAnzZ = 0. The pair loop or the single-digit branch fills byte 0, so
        ' 0 to 999 are written. A fourth digit is dropped from the front, so 1234 is stored as
        ' 234.
        lStr = pvFields.fldgasqlpreisebene.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Only byte 0 remains before the sign byte.
        lAnzZ = 0
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' For 15 the string is "15", so 5 with the plus sign lands here as &H5C.
        pvFieldsIntern.PriceLevelBytes(1) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.PriceLevelBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        ' Continuing 15: the pair loop was skipped with lzz at 0, so "1" lands in byte 0 as &H01.
        ' DBtoStruct reads 01 5C back as "015".
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.PriceLevelBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.PriceLevelBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        pvFieldsIntern.z_909_gasqlmwebene_nullable = Convert.ToByte(0)
        ' One byte holds only the sign and one digit. lAnzZ = -1 keeps both loops idle for 0 to 9.
        ' A value of 10 or more skips the single-digit branch too, so only its last digit is kept.
        lStr = pvFields.VatLevel.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        lAnzZ = -1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' 7 gives &H7C, and -7 gives &H7D.
        pvFieldsIntern.VatLevelBytes(0) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.VatLevelBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.VatLevelBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.VatLevelBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 911; the packed bytes follow at 912 to 915.
        pvFieldsIntern.z_911_gasqlrabbetr_nullable = Convert.ToByte(0)
        ' Four bytes: seven digits are written, five before the separator, so 0 to 99999.99
        ' round-trip.
        lStr = pvFields.fldgasqlrabbetr.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Bytes 2, 1 and 0 take three pairs, six digits, plus the digit already in byte 3.
        lAnzZ = 2
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' 99999.99 becomes "9999999". Byte 3 gets &H9C, and the three pairs fill bytes 2 to 0 with
        ' &H99.
        pvFieldsIntern.DiscountAmountBytes(3) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.DiscountAmountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.DiscountAmountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.DiscountAmountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 916; the packed bytes follow at 917 to 919.
        pvFieldsIntern.z_916_gasqlrabstandard_nullable = Convert.ToByte(0)
        ' Three bytes: five digits are written, three before the separator. The range is up to
        ' 999.99, and 1234.56 is stored as 234.56.
        lStr = pvFields.fldgasqlrabstandard.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Bytes 1 and 0 take four more digits.
        lAnzZ = 1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        ' 12.50 becomes "1250" and is stored as 01 25 0C, which DBtoStruct reads as "01250" and
        ' turns back into 12.50.
        pvFieldsIntern.StandardDiscountBytes(2) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.StandardDiscountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.StandardDiscountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.StandardDiscountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        pvFieldsIntern.z_920_gasqlstammga_nullable = Convert.ToByte(0)
        ' Single digit only, with the same limits as VatLevel.
        lStr = pvFields.BaseAccount.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' lAnzZ starts at -1, so nothing but byte 0 is written.
        lAnzZ = -1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.BaseAccountBytes(0) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.BaseAccountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.BaseAccountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.BaseAccountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 922; the single packed byte is at 923.
        pvFieldsIntern.z_922_gasqlgesperrt_nullable = Convert.ToByte(0)
        ' Single digit only, as for VatLevel.
        lStr = pvFields.fldgasqlgesperrt.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Same single-byte handling as BaseAccount.
        lAnzZ = -1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.BlockedBytes(0) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.BlockedBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.BlockedBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.BlockedBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 924; the packed bytes follow at 925 to 928.
        pvFieldsIntern.z_924_gasqlakonto_nullable = Convert.ToByte(0)
        ' Same capacity as fldgasqlrabbetr: up to 99999.99.
        lStr = pvFields.fldgasqlakonto.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Same four-byte fill as fldgasqlrabbetr.
        lAnzZ = 2
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.OnAccountBytes(3) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.OnAccountBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.OnAccountBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.OnAccountBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 929; the packed bytes follow at 930 to 933.
        pvFieldsIntern.z_929_gasqlrahmen_nullable = Convert.ToByte(0)
        ' Same capacity as fldgasqlrabbetr: up to 99999.99.
        lStr = pvFields.CreditLimit.ToString("F2")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Four-byte fill again, pairs from byte 2 down.
        lAnzZ = 2
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.CreditLimitBytes(3) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.CreditLimitBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.CreditLimitBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.CreditLimitBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 934; the single packed byte is at 935.
        pvFieldsIntern.z_934_gasqlliform_nullable = Convert.ToByte(0)
        ' Single digit only, as for VatLevel.
        lStr = pvFields.fldgasqlliform.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Only the sign byte is written for this column.
        lAnzZ = -1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.DeliveryFormBytes(0) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.DeliveryFormBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.DeliveryFormBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.DeliveryFormBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 936; the single packed byte is at 937.
        pvFieldsIntern.z_936_gasqlexportmarketing_nullable = Convert.ToByte(0)
        ' Single digit only, as for VatLevel.
        lStr = pvFields.fldgasqlexportmarketing.ToString("F0")

        If lStr(0) = "-" Then
            lInc = 13
        Else
            lInc = 12
        End If
        lzz = lStr.Length - 1
        While lzz >= 0
            If Cmmn_IsDigit(lStr(lzz)) = False Then
                lStr = lStr.Remove(lzz, 1)
            End If
            lzz = lzz - 1
        End While
        ' Single byte again, the last numeric column packed before the filler.
        lAnzZ = -1
        lVal = Cmmn_ChrToInt(lStr(lStr.Length - 1))
        pvFieldsIntern.ExportMarketingBytes(0) = CByte(lInc + (lVal * 16))
        lzz = lStr.Length - 2
        While lzz > 0 And lAnzZ >= 0
            lInt = Cmmn_ChrToInt(lStr.Chars(lzz))
            lVal = Cmmn_ChrToInt(lStr.Chars(lzz - 1))
            pvFieldsIntern.ExportMarketingBytes(lAnzZ) = CByte(lInt + (lVal * 16))
            lAnzZ = lAnzZ - 1
            lzz = lzz - 2
        End While
        If lzz >= 0 And lAnzZ >= 0 Then
            pvFieldsIntern.ExportMarketingBytes(lAnzZ) = CByte(Cmmn_ChrToInt(lStr.Chars(lzz)))
            lAnzZ = lAnzZ - 1
        End If
        While lAnzZ >= 0
            pvFieldsIntern.ExportMarketingBytes(lAnzZ) = CByte(0)
            lAnzZ = lAnzZ - 1
        End While

        ' Indicator at 938; the filler runs from 939 to the final byte, 3999.
        pvFieldsIntern.z_938_filler1_nullable = Convert.ToByte(0)
        ' The filler is written back from what was read, so bytes this class does not map keep
        ' their content. With TrimStrings on, trailing spaces removed on read come back as spaces.
        pvFieldsIntern.FillerChars = pvFields.fldfiller1.PadRight(3061).ToCharArray()
        ' The struct is declared with Size 4000, so this writes the whole data buffer and no
        ' uninitialised bytes from AllocHGlobal reach the engine. The start offsets in the layout
        ' assume each Char marshals as one ANSI byte: 939 + 3061 = 4000.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Operation 0 opens pvDataPath in the given mode on pvPB. Each operation comes in two
    ''' overloads, identical except that the ClientId one goes through BTRCALLID and the other
    ''' through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        ' lPtr1 and lLen1 describe the owner buffer, which may stay absent; lStr holds the path
        ' text.
        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        Dim lStr As String

        ' One extra character is appended only to be overwritten by the zero written at lLen2 - 2.
        ' The engine then sees exactly pvDataPath followed by a terminator.
        lStr = pvDataPath & Cmmn_GetChar(32)
        Dim lPtr2 As IntPtr
        ' The byte count of the path plus the extra character, plus one. An 8-byte path gives 8 +
        ' 1 + 1 = 10, of which 9 bytes are copied, and byte 8 then becomes the terminator.
        Dim lLen2 As Short = CShort(System.Text.Encoding.Default.GetByteCount(lStr) + 1)

        ' Unmanaged memory gives the engine a fixed address; it is freed after the call.
        lPtr2 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen2)

        ' A blank owner sends a null pointer with length 0. Otherwise the untrimmed name is sent
        ' with its terminator counted in lLen1.
        If pvOwnerName.Trim().Length = 0 Then
            lLen1 = CShort(0)
            lPtr1 = IntPtr.Zero
        Else
            lLen1 = CShort(pvOwnerName.Length + 1)
            lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
            ' The name's default-encoding bytes go in front, and a zero byte is written at the
            ' last slot.
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lPtr1, lLen1 - 1)
            Cmmn_WriteByte(lPtr1, lLen1 - 1, CByte(0))
        End If

        ' Copies lLen2 - 1 bytes, the path and the extra character. The next step overwrites that
        ' character with zero.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lStr), 0, lPtr2, lLen2 - 1)
        Cmmn_WriteByte(lPtr2, lLen2 - 2, CByte(0))

        ' The key-number slot carries the open mode, and 255 is the length given for the path
        ' buffer.
        Dim lStat As Short = BTRCALLID(CShort(0), pvPB, lPtr1, lLen1, lPtr2, 255, CShort(Mode), ClientId)

        ' lLen1 is 0 exactly when no owner buffer was allocated, so only an allocated one is
        ' freed.
        If lLen1 > 0 Then
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        ' Returned unchanged. Every other call in this class passes pvPB, so they rely on this
        ' call having succeeded first.
        Return lStat

    End Function


    ''' <summary>
    ''' Same steps as the overload above, through BTRCALL and without a client id.
    ''' </summary>
    Public Overridable Overloads Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        Dim lStr As String

        lStr = pvDataPath & Cmmn_GetChar(32)
        Dim lPtr2 As IntPtr
        Dim lLen2 As Short = CShort(System.Text.Encoding.Default.GetByteCount(lStr) + 1)

        lPtr2 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen2)

        If pvOwnerName.Trim().Length = 0 Then
            lLen1 = CShort(0)
            lPtr1 = IntPtr.Zero
        Else
            lLen1 = CShort(pvOwnerName.Length + 1)
            lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lPtr1, lLen1 - 1)
            Cmmn_WriteByte(lPtr1, lLen1 - 1, CByte(0))
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lStr), 0, lPtr2, lLen2 - 1)
        Cmmn_WriteByte(lPtr2, lLen2 - 2, CByte(0))

        ' Same arguments as the ClientId version, minus the id.
        Dim lStat As Short = BTRCALL(CShort(0), pvPB, lPtr1, lLen1, lPtr2, 255, CShort(Mode))

        If lLen1 > 0 Then
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 1 releases the file held in pvPB; any further call needs a new btrOpen.
    ''' </summary>
    Public Overridable Overloads Function btrClose(ByVal ClientID() As Byte) As Short
        ' Only the position block is passed; the data and key buffers are null with length 0.
        Return BTRCALLID(1, pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0, ClientID)
    End Function

    Public Overridable Overloads Function btrClose() As Short
        ' BTRCALL form of the same close.
        Return BTRCALL(1, pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Operation 2 inserts the record built from pvFields.
    ''' </summary>
    Public Overridable Overloads Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        ' The full fixed record length, matching the struct Size of 4000.
        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        ' Key buffer of pbKBL bytes. After a successful insert, KBtoVar reads the key value the
        ' engine left there for Key_nr.
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Try/Finally frees both buffers even when StructtoDB throws, for example on a text value
        ' longer than its column.
        Try
            ' Must run before the call, because the engine takes the record from lPtr1.
            StructtoDB(lPtr1)
            Dim lStat As Short = BTRCALLID(2, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
            ' With NoCurrencyChange (-1) the key buffer is not read back, and nothing is read back
            ' when the insert fails.
            If Key_nr >= 0 AndAlso lStat = 0 Then
                KBtoVar(lPtr2, CShort(Key_nr))
            End If

            ' The Finally block still runs after this Return.
            Return lStat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End Try


    End Function


    ''' <summary>
    ''' BTRCALL twin of the insert above, with the same buffers and the same Try/Finally.
    ''' </summary>
    Public Overridable Overloads Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(lPtr1)
            Dim lStat As Short = BTRCALL(2, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso lStat = 0 Then
                KBtoVar(lPtr2, CShort(Key_nr))
            End If

            Return lStat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End Try


    End Function


    ''' <summary>
    ''' Operation 3 rewrites the record made current by the last get or step on pvPB.
    ''' </summary>
    Public Overridable Overloads Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            ' The whole 4000-byte image comes from pvFields, so every column is rewritten,
            ' including fldfiller1 and the zeroed indicator bytes.
            StructtoDB(lPtr1)
            ' Key_nr works as in btrInsert: with a real index, the key buffer is read back on
            ' success.
            Dim lStat As Short = BTRCALLID(3, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso lStat = 0 Then
                KBtoVar(lPtr2, CShort(Key_nr))
            End If

            Return lStat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End Try


    End Function


    ''' <summary>
    ''' BTRCALL twin of the update above.
    ''' </summary>
    Public Overridable Overloads Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(lPtr1)
            Dim lStat As Short = BTRCALL(3, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso lStat = 0 Then
                KBtoVar(lPtr2, CShort(Key_nr))
            End If

            Return lStat
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

            Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)
        End Try


    End Function


    ''' <summary>
    ''' Operation 4 deletes the current record; no data or key buffer is needed.
    ''' </summary>
    Public Overridable Overloads Function btrDelete(ByVal ClientID() As Byte) As Short
        ' No buffers are passed; the engine acts on whatever record pvPB marks as current.
        Return BTRCALLID(4, pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0, ClientID)
    End Function

    Public Overridable Overloads Function btrDelete() As Short
        ' BTRCALL form of the same delete.
        Return BTRCALL(4, pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    ''' <summary>
    ''' Same delegation for the BTRCALL path.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 5 plus the lock bias. Btrieve encodes the lock by addition, e.g. 5 + 200 = 205 for
    ''' a single no-wait lock. The key buffer goes through VartoKB for the chosen index before the
    ''' call.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        ' The engine fills the whole 4000-byte record here on success.
        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoKB writes the search value for index Key_nr into the fresh key buffer before the
        ' engine sees it.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 5), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        ' On failure neither pvFields nor Keys change, so they still describe the previous record.
        If lStat = 0 Then
            ' The record is copied first and the key second, both only on status 0.
            DBtoStruct(lPtr1, lLen1)

            ' KBtoVar reads the key buffer as the engine left it after the match.
            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the locked get-equal above.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 5), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 6. A fresh key buffer goes through VartoKB on every call; the KeyBuffer overloads
    ''' below keep one buffer across calls instead.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoKB rebuilds the key buffer for Key_nr on each call, so this overload does not
        ' depend on a buffer the engine kept from an earlier call.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the get-next above.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    ''' <summary>
    ''' Same delegation for the BTRCALL path.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Caller-owned key buffer. If KeyBuffer is IntPtr.Zero, a pbKBL-byte buffer is allocated,
    ''' passed through VartoKB and handed back through ByRef. It is never freed here, so the caller
    ''' releases it with Marshal.FreeHGlobal. Later calls with the same pointer pass it straight to
    ''' the engine. KBtoVar is never called in these overloads, so Keys are not updated.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lStat As Short
        ' IntPtr.Zero marks the first call of a walk.
        If KeyBuffer.Equals(IntPtr.Zero) = True Then
            ' Allocated here and handed back through ByRef; the caller frees it.
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

            ' The buffer is filled only on this first call.
            VartoKB(KeyBuffer, CShort(Key_nr))
            lStat = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        Else
            ' Later calls pass the buffer unchanged, so the engine works from what it left there
            ' on the previous call.
            lStat = BTRCALLID(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        End If

        ' Only the data buffer is freed; KeyBuffer outlives the call for the next step.
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the KeyBuffer overload above.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lStat As Short
        If KeyBuffer.Equals(IntPtr.Zero) = True Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, CShort(Key_nr))
            lStat = BTRCALL(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr))
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        Else
            lStat = BTRCALL(CShort(Lock_Bias + 6), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr))
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock, passing KeyBuffer on ByRef so an allocated pointer
    ''' reaches the caller.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function


    ''' <summary>
    ''' Same delegation for the BTRCALL path.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 7, with the same buffer handling as btrGetNext.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' A fresh key buffer is refilled through VartoKB, as in btrGetNext.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the get-previous above.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    ''' <summary>
    ''' Same delegation for the BTRCALL path.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Same caller-owned buffer rules as the KeyBuffer overloads of btrGetNext, with operation 7.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lStat As Short
        ' A zero pointer means allocate, fill through VartoKB, and return the buffer to the
        ' caller.
        If KeyBuffer.Equals(IntPtr.Zero) = True Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, CShort(Key_nr))
            lStat = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        Else
            ' A reused buffer goes straight to the engine, unchanged since the last call.
            lStat = BTRCALLID(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        End If

        ' KeyBuffer is left for the caller to free.
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the KeyBuffer overload above.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lStat As Short
        If KeyBuffer.Equals(IntPtr.Zero) = True Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

            VartoKB(KeyBuffer, CShort(Key_nr))
            lStat = BTRCALL(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr))
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        Else
            lStat = BTRCALL(CShort(Lock_Bias + 7), pvPB, lPtr1, lLen1, KeyBuffer, pbKBL, CShort(Key_nr))
            If lStat = 0 Then
                DBtoStruct(lPtr1, lLen1)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock, passing KeyBuffer on ByRef.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 8.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' The search value for index Key_nr comes from VartoKB.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 8), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the operation-8 call above.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 8), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 9.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' The search value for index Key_nr comes from VartoKB, as for the other keyed searches.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 9), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the operation-9 call above.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 9), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 10.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' The search value for Key_nr comes from VartoKB.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 10), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the operation-10 call above.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 10), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 11.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' The search value for Key_nr comes from VartoKB.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 11), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the operation-11 call above.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 11), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 12. No VartoKB here, since the first record needs no search value, but the key of
    ''' the record found is still read back.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        ' The key buffer is still passed with length pbKBL, because KBtoVar reads the found
        ' record's key from it.
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 12), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the get-first above.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 12), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 13, otherwise as btrGetFirst.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        ' The key buffer is kept for KBtoVar, as in btrGetFirst.
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 13), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the get-last above.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr

        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 13), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)

            KBtoVar(lPtr2, CShort(Key_nr))

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 15 with key number -1. Only these parts of the stat buffer are kept: a 2-byte
    ''' value at 0 and at 2, one byte each at 4 and 5, and a 4-byte value at 6. pvStatInfo changes
    ''' only on status 0.
    ''' </summary>
    Public Overridable Overloads Function btrGetStat() As Short

        Dim lPtr1 As IntPtr

        ' The data buffer gets 4000 bytes, although only bytes 0 to 9 are read afterwards.
        Dim lLen1 As Short = 4000S

        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        ' A key buffer of pbKBL bytes is passed but not read back.
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' There is no ClientId overload of this call; it goes through BTRCALL only.
        Dim lStat As Short = BTRCALL(CShort(15), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(-1))
        If lStat = 0 Then
            ' Each member sits behind the same status test, so either all five change or none do.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lPtr1, 0)
        End If
        If lStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lPtr1, 2)
        End If
        If lStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lPtr1, 4)
        End If
        If lStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lPtr1, 5)
        End If
        If lStat = 0 Then
            ' The four bytes at offset 6 are read as a 32-bit integer.
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lPtr1, 6)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 17 takes the path in the key buffer; the data buffer and position block are not
    ''' used.
    ''' </summary>
    Public Overridable Overloads Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        ' Sized from the default-encoding byte count plus one, so characters that take more than
        ' one byte still fit.
        Dim lPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim lStat As Short

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        ' The buffer is one byte longer than the text to hold this terminator.
        Cmmn_WriteByte(lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        ' Nothing is passed for the position block, and 0 for both lengths.
        lStat = BTRCALLID(17, Nothing, IntPtr.Zero, 0, lPtr, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)

        Return lStat

    End Function


    Public Overridable Overloads Function btrSetDirectory() As Short

        Dim lPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim lStat As Short

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        ' BTRCALL twin of the set-directory above.
        lStat = BTRCALL(17, Nothing, IntPtr.Zero, 0, lPtr, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 18. The drive number goes in the key-number slot, and the engine writes a
    ''' zero-terminated path into the 255-byte buffer. pvDirectory changes only on success.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short

        ' pbKBL, 255, bytes for the engine to write the path into.
        Dim lPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim lStat As Short = BTRCALLID(18, Nothing, IntPtr.Zero, 0, lPtr, pbKBL, Disk_Drive_nr, ClientId)
        If lStat = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so the stored path carries no padding.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(lPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)

        Return lStat

    End Function


    Public Overridable Overloads Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim lPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' BTRCALL form of the same call.
        Dim lStat As Short = BTRCALL(18, Nothing, IntPtr.Zero, 0, lPtr, pbKBL, Disk_Drive_nr)
        If lStat = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(lPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 22. Position must point to at least 4 writable bytes owned by the caller, where
    ''' the engine writes the record position. The pointer itself is not changed despite ByRef.
    ''' </summary>
    Public Overridable Overloads Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short

        ' Data length 4 tells the engine how much room Position points to.
        Dim lLen As Short = 4
        Return BTRCALLID(22, pvPB, Position, lLen, IntPtr.Zero, 0, 0, ClientId)

    End Function


    Public Overridable Overloads Function btrGetPosition(ByRef Position As IntPtr) As Short

        Dim lLen As Short = 4
        ' BTRCALL form with the same 4-byte length.
        Return BTRCALL(22, pvPB, Position, lLen, IntPtr.Zero, 0, 0)

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 23. The 4-byte position is placed at the start of the data buffer, which the
    ''' engine then overwrites with the record. Position must point to 4 readable bytes.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Copies the caller's 4-byte position, for example one filled by btrGetPosition, into
        ' offset 0 of the data buffer.
        Cmmn_WriteInt32(lPtr1, 0, Cmmn_ReadInt32(Position, 0))

        ' The key buffer is allocated and passed, but KBtoVar is not called, so Keys stay as they
        ' were.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 23), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the direct read above.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(lPtr1, 0, Cmmn_ReadInt32(Position, 0))

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 23), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 24 steps in physical order with no key, so no key buffer is passed and Keys are
    ''' not updated.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        ' A null key buffer of length 0 and key number 0 are passed, because stepping uses no
        ' index.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 24), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0, ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the step above.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 24), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 27. For IntPtr, Nothing is IntPtr.Zero, so both tests catch the same case: no
    ''' position sends data length 0, a position sends its 4 bytes. The Unlock value travels in the
    ''' key-number slot: 0, -1 or -2.
    ''' </summary>
    Public Overridable Overloads Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Short

        Dim lLen As Short
        If Position = Nothing OrElse Position.Equals(IntPtr.Zero) = True Then
            lLen = 0
        Else
            lLen = 4
        End If

        ' Position doubles as the data buffer; with length 0 the engine is given no position.
        Return BTRCALLID(27, pvPB, Position, lLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)

    End Function


    ''' <summary>
    ''' BTRCALL twin of the unlock above.
    ''' </summary>
    Public Overridable Overloads Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short

        Dim lLen As Short
        If Position = Nothing OrElse Position.Equals(IntPtr.Zero) = True Then
            lLen = 0
        Else
            lLen = 4
        End If

        Return BTRCALL(27, pvPB, Position, lLen, IntPtr.Zero, 0, CShort(UnlockKey))

    End Function


    ''' <summary>
    ''' Operation 30 clears the owner name on the open file.
    ''' </summary>
    Public Overridable Overloads Function btrClearOwner(ByVal ClientId() As Byte) As Short

        ' Only the position block is needed.
        Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

    End Function


    Public Overridable Overloads Function btrClearOwner() As Short

        ' BTRCALL form of the same call.
        Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 33, physical order, no key buffer.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        ' No key buffer, and key number 0, as in btrStepNext.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 33), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0, ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the step-first above.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 33), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 34, physical order, no key buffer.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        ' No key buffer, as in the other step calls.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 34), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0, ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the step-last above.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 34), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 35, physical order, no key buffer.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        ' No key buffer, as in the other step calls.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 35), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0, ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the step-previous above.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 35), pvPB, lPtr1, lLen1, IntPtr.Zero, 0, 0)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 40. The buffer has room for a 2-byte count and, per record, 2 bytes plus 4000:
    ''' three records need 4002 × 3 + 2 = 12008. CShort overflows above 32767, so more than eight
    ''' records throw OverflowException. Fields_ext left as Nothing throws NullReferenceException.
    ''' </summary>
    Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        ' One record gives 4002 + 2 = 4006 bytes and eight give 32018. Nine give 36020, which
        ' CShort rejects.
        lLen1 = CShort(4002 * Me.pvFieldsExtr.Length + 2)
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoDB_ext fills the buffer from pvFieldsExtr before the call, because the engine reads
        ' the records from it.
        VartoDB_ext(lPtr1)
        Dim lStat As Short = BTRCALLID(40, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        ' The key value is read back only for a real key number and a zero status, as in
        ' btrInsert.
        If Key_nr >= 0 AndAlso lStat = 0 Then
            KBtoVar(lPtr2, CShort(Key_nr))
        End If
        ' Read whether or not the call returned status 0.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr1, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the extended insert above.
    ''' </summary>
    Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = CShort(4002 * Me.pvFieldsExtr.Length + 2)
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(lPtr1)
        Dim lStat As Short = BTRCALL(40, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso lStat = 0 Then
            KBtoVar(lPtr2, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr1, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Delegates with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function


    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 44. The percentage goes in the first 2 bytes of the data buffer, which the engine
    ''' replaces with the record found.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Percentage is passed as given, with no range check in this class.
        Cmmn_WriteInt16(lPtr1, 0, Percentage)
        ' KBtoVar is not called, so Keys keep their earlier values; only the record is copied on
        ' success.
        Dim lStat As Short = BTRCALLID(CShort(Lock_Bias + 44), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the percentage read above.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4000S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)
        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lPtr1, 0, Percentage)
        Dim lStat As Short = BTRCALL(CShort(Lock_Bias + 44), pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            DBtoStruct(lPtr1, lLen1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)
        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' Operation 45. A 4-byte data buffer receives the result, and only its first 2 bytes are read.
    ''' Percentage is left unchanged on failure.
    ''' </summary>
    Public Overridable Overloads Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4S
        ' A 4-byte data buffer is all this call needs.
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoKB supplies the key value for Key_nr that the engine works from.
        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALLID(45, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr), ClientId)
        If lStat = 0 Then
            Percentage = Cmmn_ReadInt16(lPtr1, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function


    ''' <summary>
    ''' BTRCALL twin of the find-percentage above.
    ''' </summary>
    Public Overridable Overloads Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim lPtr1 As IntPtr
        Dim lLen1 As Short
        lLen1 = 4S
        lPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(lLen1)

        Dim lPtr2 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(lPtr2, CShort(Key_nr))
        Dim lStat As Short = BTRCALL(45, pvPB, lPtr1, lLen1, lPtr2, pbKBL, CShort(Key_nr))
        If lStat = 0 Then
            Percentage = Cmmn_ReadInt16(lPtr1, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr2)

        Runtime.InteropServices.Marshal.FreeHGlobal(lPtr1)

        Return lStat

    End Function

End Class
