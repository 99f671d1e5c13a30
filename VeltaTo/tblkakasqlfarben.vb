' Wraps one Btrieve file whose records hold a packed id and 39 packed numeric fields, moving them
' between .NET properties and unmanaged buffers. File operations go through BTRCALL, or BTRCALLID
' when a client id is given, and pass the 128-byte position block pvPB so every call works on the
' same open file. On status 0, reads decode the 118-byte data buffer through DBtoStruct into
' pvFields, and the gets that own their key buffer also decode key 0 through KBtoVar into pvKeys.
' Inserts and updates run the other way, with StructtoDB packing pvFields into the
' FieldsClass_priv layout. Every btr method returns the raw status code.
Imports System.ComponentModel
Imports System.Text
Imports System.Runtime.InteropServices
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Partial Public Class tblkakasqlfarben

    ''' <summary>
    ''' Every constructor calls initi on pvFieldsIntern because its packed byte arrays start as
    ''' Nothing, and StructtoDB writes into them by index if an insert or update comes before any
    ''' fetch has replaced the structure.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only stores the trim flag; the data path stays at the default held in pvDataPath.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        ' Keeps only the file name part of the default pvDataPath and places it in the given
        ' folder. For example, DataPath "x:\data" yields "x:\data\kakasqlfarben.mkd". An empty
        ' DataPath leaves just the bare file name.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        ' Same path rule as the single-path constructor, followed by the trim flag; neither step
        ' reads the other's field, so their order does not matter.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' The wrapper properties below read and write straight through to pvFields. A value read here
    ''' reflects the last successful fetch, and a value set here is what the next btrInsert or
    ''' btrUpdate packs. Because they go through the Fields object, replacing Fields redirects all
    ''' of them.
    ''' </summary>
    Public Property fldid As Decimal
        Get
            Return pvFields.fldid
        End Get
        Set(value As Decimal)
            pvFields.fldid = value
        End Set
    End Property
    ''' <summary>
    ''' Like every two-byte packed field, this value is formatted with F0 when packed. A fraction
    ''' set here is rounded off and does not come back after a write and a fetch.
    ''' </summary>
    Public Property flduntergruppe_space As Decimal
        Get
            Return pvFields.flduntergruppe_space
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_space = value
        End Set
    End Property
    ''' <summary>
    ''' Subgroup0 to Subgroup9 map to the flduntergruppe_0 to _9 backing fields in FieldsClass,
    ''' while their PropertyChanged events carry the Subgroup names.
    ''' </summary>
    Public Property Subgroup0 As Decimal
        Get
            Return pvFields.Subgroup0
        End Get
        Set(value As Decimal)
            pvFields.Subgroup0 = value
        End Set
    End Property
    Public Property Subgroup1 As Decimal
        Get
            Return pvFields.Subgroup1
        End Get
        Set(value As Decimal)
            pvFields.Subgroup1 = value
        End Set
    End Property
    Public Property Subgroup2 As Decimal
        Get
            Return pvFields.Subgroup2
        End Get
        Set(value As Decimal)
            pvFields.Subgroup2 = value
        End Set
    End Property
    Public Property Subgroup3 As Decimal
        Get
            Return pvFields.Subgroup3
        End Get
        Set(value As Decimal)
            pvFields.Subgroup3 = value
        End Set
    End Property
    Public Property Subgroup4 As Decimal
        Get
            Return pvFields.Subgroup4
        End Get
        Set(value As Decimal)
            pvFields.Subgroup4 = value
        End Set
    End Property
    Public Property Subgroup5 As Decimal
        Get
            Return pvFields.Subgroup5
        End Get
        Set(value As Decimal)
            pvFields.Subgroup5 = value
        End Set
    End Property
    Public Property Subgroup6 As Decimal
        Get
            Return pvFields.Subgroup6
        End Get
        Set(value As Decimal)
            pvFields.Subgroup6 = value
        End Set
    End Property
    Public Property Subgroup7 As Decimal
        Get
            Return pvFields.Subgroup7
        End Get
        Set(value As Decimal)
            pvFields.Subgroup7 = value
        End Set
    End Property
    Public Property Subgroup8 As Decimal
        Get
            Return pvFields.Subgroup8
        End Get
        Set(value As Decimal)
            pvFields.Subgroup8 = value
        End Set
    End Property
    Public Property Subgroup9 As Decimal
        Get
            Return pvFields.Subgroup9
        End Get
        Set(value As Decimal)
            pvFields.Subgroup9 = value
        End Set
    End Property
    ''' <summary>
    ''' flduntergruppe_a to _z follow the same pattern, each packed into its own two-byte field
    ''' between record offsets 35 and 111.
    ''' </summary>
    Public Property flduntergruppe_a As Decimal
        Get
            Return pvFields.flduntergruppe_a
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_a = value
        End Set
    End Property
    Public Property flduntergruppe_b As Decimal
        Get
            Return pvFields.flduntergruppe_b
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_b = value
        End Set
    End Property
    Public Property flduntergruppe_c As Decimal
        Get
            Return pvFields.flduntergruppe_c
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_c = value
        End Set
    End Property
    Public Property flduntergruppe_d As Decimal
        Get
            Return pvFields.flduntergruppe_d
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_d = value
        End Set
    End Property
    Public Property flduntergruppe_e As Decimal
        Get
            Return pvFields.flduntergruppe_e
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_e = value
        End Set
    End Property
    Public Property flduntergruppe_f As Decimal
        Get
            Return pvFields.flduntergruppe_f
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_f = value
        End Set
    End Property
    Public Property flduntergruppe_g As Decimal
        Get
            Return pvFields.flduntergruppe_g
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_g = value
        End Set
    End Property
    Public Property flduntergruppe_h As Decimal
        Get
            Return pvFields.flduntergruppe_h
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_h = value
        End Set
    End Property
    Public Property flduntergruppe_i As Decimal
        Get
            Return pvFields.flduntergruppe_i
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_i = value
        End Set
    End Property
    Public Property flduntergruppe_j As Decimal
        Get
            Return pvFields.flduntergruppe_j
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_j = value
        End Set
    End Property
    Public Property flduntergruppe_k As Decimal
        Get
            Return pvFields.flduntergruppe_k
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_k = value
        End Set
    End Property
    Public Property flduntergruppe_l As Decimal
        Get
            Return pvFields.flduntergruppe_l
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_l = value
        End Set
    End Property
    Public Property flduntergruppe_m As Decimal
        Get
            Return pvFields.flduntergruppe_m
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_m = value
        End Set
    End Property
    Public Property flduntergruppe_n As Decimal
        Get
            Return pvFields.flduntergruppe_n
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_n = value
        End Set
    End Property
    Public Property flduntergruppe_o As Decimal
        Get
            Return pvFields.flduntergruppe_o
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_o = value
        End Set
    End Property
    Public Property flduntergruppe_p As Decimal
        Get
            Return pvFields.flduntergruppe_p
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_p = value
        End Set
    End Property
    Public Property flduntergruppe_q As Decimal
        Get
            Return pvFields.flduntergruppe_q
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_q = value
        End Set
    End Property
    Public Property flduntergruppe_r As Decimal
        Get
            Return pvFields.flduntergruppe_r
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_r = value
        End Set
    End Property
    Public Property flduntergruppe_s As Decimal
        Get
            Return pvFields.flduntergruppe_s
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_s = value
        End Set
    End Property
    Public Property flduntergruppe_t As Decimal
        Get
            Return pvFields.flduntergruppe_t
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_t = value
        End Set
    End Property
    Public Property flduntergruppe_u As Decimal
        Get
            Return pvFields.flduntergruppe_u
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_u = value
        End Set
    End Property
    Public Property flduntergruppe_v As Decimal
        Get
            Return pvFields.flduntergruppe_v
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_v = value
        End Set
    End Property
    Public Property flduntergruppe_w As Decimal
        Get
            Return pvFields.flduntergruppe_w
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_w = value
        End Set
    End Property
    Public Property flduntergruppe_x As Decimal
        Get
            Return pvFields.flduntergruppe_x
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_x = value
        End Set
    End Property
    Public Property flduntergruppe_y As Decimal
        Get
            Return pvFields.flduntergruppe_y
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_y = value
        End Set
    End Property
    Public Property flduntergruppe_z As Decimal
        Get
            Return pvFields.flduntergruppe_z
        End Get
        Set(value As Decimal)
            pvFields.flduntergruppe_z = value
        End Set
    End Property
    ''' <summary>
    ''' fldkarten is packed at offsets 113-114 and fldbeilagen at 116-117, the last two fields of
    ''' the 118-byte record.
    ''' </summary>
    Public Property fldkarten As Decimal
        Get
            Return pvFields.fldkarten
        End Get
        Set(value As Decimal)
            pvFields.fldkarten = value
        End Set
    End Property
    Public Property fldbeilagen As Decimal
        Get
            Return pvFields.fldbeilagen
        End Get
        Set(value As Decimal)
            pvFields.fldbeilagen = value
        End Set
    End Property


    '---------------------------------------------------------------------
    '   Record properties
    '--------------------------------------------------------------------- 
    Public Property DataPath As String
        Get
            ' btrOpen reads this path at call time only, so a change after opening affects the
            ' next open and not the file already open.
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    Public Property Owner As String
        Get
            ' Owner name sent by btrOpen; blank or whitespace-only means no owner buffer is passed
            ' at all.
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    Public Property Directory As String
        Get
            ' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    Public Property Keys As KeysStruct
        Get
            ' Refreshed by KBtoVar after successful keyed calls; only key 0 is ever decoded into
            ' it.
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    Public Property Fields As FieldsClass
        Get
            ' DBtoStruct writes into whatever object pvFields holds at the time. After this setter
            ' runs, handlers attached to the old object stop seeing fetched values.
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property

    Public Property Fields_ext As FieldsClass()
        Get
            ' Must hold the records before btrInsertExtended is called, because that call takes
            ' its buffer size from this array's length.
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            ' Filled by btrInsertExtended with the count it reads back from the data buffer.
            Return pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation As StatInfo
        Get
            ' Filled only by a successful btrGetStat; after a failed call it keeps its earlier
            ' values.
            Return pvStatInfo
        End Get
    End Property

    '---------------------------------------------------------------------
    '   Variablen-Deklaration
    '---------------------------------------------------------------------
    Private pvPB(127) As Byte                           'data buffer for Btrieve - calls
    ''' <summary>
    ''' Every key buffer in this class is allocated with this length and passed with it, so no key
    ''' longer than 255 bytes can be exchanged.
    ''' </summary>
    Private pbKBL As Short = 255                        'key buffer length for Btrieve - calls
    Private pvPtr As IntPtr
    Private pvStBld As New StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(1) As Byte                    'Array of Bytes
    Private pva16(0) As UShort
    Private pva32(0) As UInt32                  'Array of unsigned integers
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path of the file; the DataPath constructors reuse only its file name part.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kakasqlfarben.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Holds the last key value decoded by KBtoVar.
    ''' </summary>
    Private pvKeys As New KeysStruct
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Record values in .NET form: DBtoStruct fills this object and StructtoDB reads it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; Nothing until assigned through Fields_ext.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte-level image of the 118-byte record. Because it is a structure held in a field, initi
    ''' and the element writes in StructtoDB change it in place, while PtrToStructure in DBtoStruct
    ''' replaces it whole.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As StatExtended
    Private pvStatInfo As StatInfo


    '---------------------------------------------------------------------
    '   Kopieren aus Key - Buffer in Record_Variablen
    '--------------------------------------------------------------------- 
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        Dim I As Integer, H As Integer, Byte_H As Integer
        ' Only key number 0 is decoded; for any other number pvKeys stays as it was. Key 0 is the
        ' one-byte packed id, read the same way DBtoStruct reads IdPacked.
        If pKey = 0 Then
            Dim sBuf As New StringBuilder(1)
            ' The high nibble of the only byte is the digit. Masking with &HF0 first makes the
            ' division by 16 exact, so assigning the Double result to an Integer loses nothing;
            ' byte &H7D gives 7.
            H = (Cmmn_ReadByte(pPtr4, 0) And &HF0) / 16
            sBuf.Insert(0, H)

            For I = 2 To 1
                H = Marshal.ReadByte(pPtr4, 1 - I)
                Byte_H = H And &HF
                sBuf.Insert(0, Byte_H)
                Byte_H = (H And &HF0) / 16
                sBuf.Insert(0, Byte_H)
            Next I
            ' The string holds only digits here, so the parse gives the magnitude, and the sign is
            ' applied next.
            pvKeys.idx00_key0.sgm00_id = Decimal.Parse(sBuf.ToString())
            ' Low nibble 13 marks a negative value; any other value, normally 12, leaves it
            ' positive. So &H7D becomes -7 and &H7C becomes 7.
            Byte_H = Cmmn_ReadByte(pPtr4, 0) And &HF
            If Byte_H = 13 Then pvKeys.idx00_key0.sgm00_id = Decimal.Negate(pvKeys.idx00_key0.sgm00_id)
        End If
    End Sub

    '---------------------------------------------------------------------
    '   Kopieren aus Data - Buffer in Record_Variablen
    '--------------------------------------------------------------------- 
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' Copies the raw buffer into the FieldsClass_priv layout, then decodes each packed field
        ' into pvFields. Each field is rebuilt as a digit string from its nibbles, parsed as a
        ' Decimal, and negated when its sign nibble is 13. The indicator bytes between fields are
        ' copied into pvFieldsIntern but are not examined.
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        Dim byt As Integer
        Dim byt_i As Integer
        Dim sBuf As StringBuilder
        Dim byt_h As Integer
        sBuf = New StringBuilder(1)
        ' IdPacked has one byte, so its high nibble is the whole magnitude: &H3C decodes to 3 and
        ' &H3D to -3.
        byt_h = (pvFieldsIntern.IdPacked(0) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 1
            byt = pvFieldsIntern.IdPacked(1 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.fldid = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.IdPacked(0) And &HF
        If byt_h = 13 Then pvFields.fldid = Decimal.Negate(pvFields.fldid)
        ' Two-byte fields hold three digits. Byte 1 carries the units digit in its high nibble and
        ' the sign in its low nibble, and byte 0 holds hundreds and tens. Digits are inserted at
        ' the front, units first, so the string grows right to left. SubgroupSpacePacked is at
        ' offsets 2-3; bytes &H12 &H3C give "3", then "23", then "123".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupSpacePacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        ' Runs once, for byte 0. Its low nibble, the tens digit, is inserted before its high
        ' nibble, the hundreds digit, so the digits end up in order.
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupSpacePacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        ' Leading zeros from an empty hundreds nibble do not affect the parse: bytes &H04 &H5C
        ' give "045", which parses to 45.
        pvFields.flduntergruppe_space = Decimal.Parse(sBuf.ToString())
        ' The sign comes from the low nibble of byte 1, the last byte of the field.
        byt_h = pvFieldsIntern.SubgroupSpacePacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_space = Decimal.Negate(pvFields.flduntergruppe_space)
        ' Subgroup0Packed is at offsets 5-6, after the indicator byte at 4. Bytes &H00 &H0C build
        ' "000" and decode to 0.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup0Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup0Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup0 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup0Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup0 = Decimal.Negate(pvFields.Subgroup0)
        ' Subgroup1Packed, offsets 8-9: bytes &H00 &H5C give "5", then "05", then "005", which is
        ' 5.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup1Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup1Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup1 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup1Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup1 = Decimal.Negate(pvFields.Subgroup1)
        ' Subgroup2Packed, offsets 11-12: bytes &H01 &H0C give units 0, tens 1 and hundreds 0, so
        ' the value is 10.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup2Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup2Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup2 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup2Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup2 = Decimal.Negate(pvFields.Subgroup2)
        ' Subgroup3Packed, offsets 14-15: bytes &H04 &H2C decode to 42, and the sign nibble C
        ' keeps it positive.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup3Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup3Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup3 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup3Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup3 = Decimal.Negate(pvFields.Subgroup3)
        ' Subgroup4Packed, offsets 17-18: bytes &H09 &H9C decode to 99.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup4Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup4Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup4 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup4Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup4 = Decimal.Negate(pvFields.Subgroup4)
        ' Subgroup5Packed, offsets 20-21: bytes &H10 &H0C give "0", "00", "100", so the value is
        ' 100.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup5Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup5Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup5 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup5Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup5 = Decimal.Negate(pvFields.Subgroup5)
        ' Subgroup6Packed, offsets 23-24: bytes &H25 &H0C decode to 250.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup6Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup6Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup6 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup6Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup6 = Decimal.Negate(pvFields.Subgroup6)
        ' Subgroup7Packed, offsets 26-27: bytes &H99 &H9C give the largest magnitude three digits
        ' allow, 999.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup7Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup7Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup7 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup7Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup7 = Decimal.Negate(pvFields.Subgroup7)
        ' Subgroup8Packed, offsets 29-30: bytes &H00 &H1D parse to 1, and sign nibble 13 then
        ' negates it to -1.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup8Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup8Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup8 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup8Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup8 = Decimal.Negate(pvFields.Subgroup8)
        ' Subgroup9Packed, offsets 32-33: bytes &H05 &H0D give "050", which is 50, negated to -50.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.Subgroup9Packed(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.Subgroup9Packed(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.Subgroup9 = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.Subgroup9Packed(1) And &HF
        If byt_h = 13 Then pvFields.Subgroup9 = Decimal.Negate(pvFields.Subgroup9)
        ' SubgroupAPacked, offsets 35-36, feeds flduntergruppe_a: bytes &H31 &H8C give "8", "18",
        ' "318".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupAPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupAPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_a = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupAPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_a = Decimal.Negate(pvFields.flduntergruppe_a)
        ' SubgroupBPacked, offsets 38-39: bytes &H06 &H4C decode to 64.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupBPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupBPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_b = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupBPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_b = Decimal.Negate(pvFields.flduntergruppe_b)
        ' SubgroupCPacked, offsets 41-42: bytes &H99 &H9D decode to -999, the smallest value the
        ' field holds.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupCPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupCPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_c = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupCPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_c = Decimal.Negate(pvFields.flduntergruppe_c)
        ' SubgroupDPacked, offsets 44-45: bytes &H02 &H0C give units 0, tens 2 and hundreds 0, so
        ' the value is 20.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupDPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupDPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_d = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupDPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_d = Decimal.Negate(pvFields.flduntergruppe_d)
        ' SubgroupEPacked, offsets 47-48: bytes &H00 &H7D decode to -7.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupEPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupEPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_e = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupEPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_e = Decimal.Negate(pvFields.flduntergruppe_e)
        ' SubgroupFPacked, offsets 50-51: bytes &H12 &H3D build "123", and sign nibble 13 makes it
        ' -123.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupFPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupFPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_f = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupFPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_f = Decimal.Negate(pvFields.flduntergruppe_f)
        ' SubgroupGPacked, offsets 53-54: bytes &H50 &H0C decode to 500.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupGPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupGPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_g = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupGPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_g = Decimal.Negate(pvFields.flduntergruppe_g)
        ' SubgroupHPacked, offsets 56-57: bytes &H00 &H9C decode to 9.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupHPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupHPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_h = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupHPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_h = Decimal.Negate(pvFields.flduntergruppe_h)
        ' SubgroupIPacked, offsets 59-60: bytes &H07 &H7C decode to 77.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupIPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupIPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_i = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupIPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_i = Decimal.Negate(pvFields.flduntergruppe_i)
        ' SubgroupJPacked, offsets 62-63: bytes &H01 &H1D decode to -11.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupJPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupJPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_j = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupJPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_j = Decimal.Negate(pvFields.flduntergruppe_j)
        ' SubgroupKPacked, offsets 65-66: bytes &H20 &H1C give "1", then "01", then "201".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupKPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupKPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_k = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupKPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_k = Decimal.Negate(pvFields.flduntergruppe_k)
        ' SubgroupLPacked, offsets 68-69: bytes &H08 &H8C decode to 88.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupLPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupLPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_l = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupLPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_l = Decimal.Negate(pvFields.flduntergruppe_l)
        ' SubgroupMPacked, offsets 71-72: bytes &H03 &H3D decode to -33.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupMPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupMPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_m = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupMPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_m = Decimal.Negate(pvFields.flduntergruppe_m)
        ' SubgroupNPacked, offsets 74-75: bytes &H45 &H6C give "6", "56", "456".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupNPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupNPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_n = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupNPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_n = Decimal.Negate(pvFields.flduntergruppe_n)
        ' SubgroupOPacked, offsets 77-78: bytes &H00 &H2C decode to 2.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupOPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupOPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_o = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupOPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_o = Decimal.Negate(pvFields.flduntergruppe_o)
        ' SubgroupPPacked, offsets 80-81: bytes &H60 &H0D build "600" and decode to -600.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupPPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupPPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_p = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupPPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_p = Decimal.Negate(pvFields.flduntergruppe_p)
        ' SubgroupQPacked, offsets 83-84: bytes &H11 &H1C decode to 111.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupQPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupQPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_q = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupQPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_q = Decimal.Negate(pvFields.flduntergruppe_q)
        ' SubgroupRPacked, offsets 86-87: bytes &H09 &H0C decode to 90.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupRPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupRPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_r = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupRPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_r = Decimal.Negate(pvFields.flduntergruppe_r)
        ' SubgroupSPacked, offsets 89-90: bytes &H00 &H3D decode to -3.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupSPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupSPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_s = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupSPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_s = Decimal.Negate(pvFields.flduntergruppe_s)
        ' SubgroupTPacked, offsets 92-93: bytes &H75 &H0C decode to 750.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupTPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupTPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_t = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupTPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_t = Decimal.Negate(pvFields.flduntergruppe_t)
        ' SubgroupUPacked, offsets 95-96: bytes &H01 &H5C decode to 15.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupUPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupUPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_u = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupUPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_u = Decimal.Negate(pvFields.flduntergruppe_u)
        ' SubgroupVPacked, offsets 98-99: bytes &H87 &H6C give "6", "76", "876".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupVPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupVPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_v = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupVPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_v = Decimal.Negate(pvFields.flduntergruppe_v)
        ' SubgroupWPacked, offsets 101-102: bytes &H02 &H5D give "025", so the value is -25.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupWPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupWPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_w = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupWPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_w = Decimal.Negate(pvFields.flduntergruppe_w)
        ' SubgroupXPacked, offsets 104-105: bytes &H00 &H8C decode to 8.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupXPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupXPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_x = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupXPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_x = Decimal.Negate(pvFields.flduntergruppe_x)
        ' SubgroupYPacked, offsets 107-108: bytes &H40 &H4C give "4", "04", "404".
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupYPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupYPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_y = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupYPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_y = Decimal.Negate(pvFields.flduntergruppe_y)
        ' SubgroupZPacked, offsets 110-111: bytes &H06 &H6D decode to -66.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SubgroupZPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SubgroupZPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.flduntergruppe_z = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SubgroupZPacked(1) And &HF
        If byt_h = 13 Then pvFields.flduntergruppe_z = Decimal.Negate(pvFields.flduntergruppe_z)
        ' CardsPacked, offsets 113-114, feeds fldkarten: bytes &H00 &H4C decode to 4.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.CardsPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.CardsPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.fldkarten = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.CardsPacked(1) And &HF
        If byt_h = 13 Then pvFields.fldkarten = Decimal.Negate(pvFields.fldkarten)
        ' SidesPacked, offsets 116-117, is the last field of the record and feeds fldbeilagen:
        ' bytes &H03 &H0C decode to 30.
        sBuf = New StringBuilder(2)
        byt_h = (pvFieldsIntern.SidesPacked(1) And &HF0) / 16
        sBuf.Insert(0, byt_h)
        For byt_i = 2 To 2
            byt = pvFieldsIntern.SidesPacked(2 - byt_i)
            byt_h = byt And &HF
            sBuf.Insert(0, byt_h)
            byt_h = (byt And &HF0) / 16
            sBuf.Insert(0, byt_h)
        Next byt_i
        pvFields.fldbeilagen = Decimal.Parse(sBuf.ToString())
        byt_h = pvFieldsIntern.SidesPacked(1) And &HF
        If byt_h = 13 Then pvFields.fldbeilagen = Decimal.Negate(pvFields.fldbeilagen)
    End Sub


    '---------------------------------------------------------------------
    '   Kopieren von Array - Variablen-> Data - Buffer (pPtr2)
    '--------------------------------------------------------------------- 
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' Rebuilds pvFieldsIntern from pvFields and copies it to pPtr2, which must point to at
        ' least 118 bytes. Each value is formatted with F0, so any fraction is rounded off. Its
        ' sign becomes nibble 12 or 13, and its digits are packed right to left, two per byte,
        ' into that field's array.
        Dim i, m As Integer
        ' IdPacked has a single byte holding the units digit in its high nibble and the sign below
        ' it: 4 packs as 12 + 4*16 = &H4C, and -4 as &H4D.
        Dim pvStr As String = pvFields.fldid.ToString("F0")
        Dim pa As Integer, pb As Integer, pvsign As Integer
        ' The sign is taken from the formatted text before the next loop strips the minus sign: 13
        ' for negative, 12 otherwise, so zero gets 12.
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        ' Scans from the end, so each Remove does not shift characters still to be checked.
        ' Afterwards only the characters Cmmn_IsDigit accepts remain.
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        ' m is the index of the next byte to fill, one below the sign byte; with a one-byte field
        ' that index is already -1.
        m = -1
        ' The last digit shares the sign byte: the digit goes in the high nibble and the sign in
        ' the low nibble.
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.IdPacked(0) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.IdPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        ' Only a single-digit id fits. With more digits, m is -1 here, so this step is skipped and
        ' only the last digit is kept. The storable id range is -9 to 9.
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.IdPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.IdPacked(m) = 0
        Next m
        ' The indicator byte at offset 1 is set to 0, and the value packs into offsets 2-3. For
        ' 123, byte 1 becomes 12 + 3*16 = &H3C, and the pair loop writes 2 + 1*16 = &H12 into byte
        ' 0.
        pvFieldsIntern.z_001_untergruppe_space_nullable = 0
        pvStr = pvFields.flduntergruppe_space.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        ' For two-byte fields the sign byte is index 1, so filling starts at index 0.
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupSpacePacked(1) = pvsign + pa * 16
        ' The magnitude must be at most 999. With four or more digits, i is still 0 or above when
        ' m reaches -1, so the leftover-digit step below is skipped and the leading digits are lost.
        i = pvStr.Length - 2
        ' Each pass packs the digit pair ending at i: the digit at i goes in the low nibble and
        ' the one before it in the high nibble, then both indexes move down.
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupSpacePacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        ' A single leading digit left over after the pairs, as with the 4 in 45, goes into the low
        ' nibble with a zero high nibble.
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupSpacePacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        ' Zeroes any bytes not yet written, so a short value does not keep digits left in
        ' pvFieldsIntern by an earlier fetch. Writing 7 after fetching 318 leaves byte 0 at 0, not
        ' &H31.
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupSpacePacked(m) = 0
        Next m
        ' Indicator at offset 4 is cleared, and Subgroup0 packs into 5-6. Zero gives "0", so byte
        ' 1 becomes &H0C. With i at -1, neither the pair loop nor the leftover step runs, and the
        ' fill loop zeroes byte 0: &H00 &H0C.
        pvFieldsIntern.z_004_untergruppe_0_nullable = 0
        pvStr = pvFields.Subgroup0.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup0Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup0Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup0Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup0Packed(m) = 0
        Next m
        ' Indicator at offset 7, field at 8-9. For 5, byte 1 is 12 + 5*16 = &H5C, and only the
        ' fill loop touches byte 0, setting it to 0.
        pvFieldsIntern.z_007_untergruppe_1_nullable = 0
        pvStr = pvFields.Subgroup1.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup1Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup1Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup1Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup1Packed(m) = 0
        Next m
        ' Indicator at offset 10, field at 11-12. For 10, byte 1 is &H0C; i is 0, so the pair loop
        ' is skipped and the leftover step writes 1 into byte 0.
        pvFieldsIntern.z_010_untergruppe_2_nullable = 0
        pvStr = pvFields.Subgroup2.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup2Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup2Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup2Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup2Packed(m) = 0
        Next m
        ' Indicator at offset 13, field at 14-15. For 42, byte 1 is 12 + 2*16 = &H2C, and the
        ' leftover step puts 4 into byte 0: &H04 &H2C.
        pvFieldsIntern.z_013_untergruppe_3_nullable = 0
        pvStr = pvFields.Subgroup3.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup3Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup3Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup3Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup3Packed(m) = 0
        Next m
        ' Indicator at offset 16, field at 17-18. For 999, byte 1 is 12 + 9*16 = &H9C, and one
        ' pair pass writes 9 + 9*16 = &H99, leaving m at -1 so nothing is zero-filled.
        pvFieldsIntern.z_016_untergruppe_4_nullable = 0
        pvStr = pvFields.Subgroup4.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup4Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup4Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup4Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup4Packed(m) = 0
        Next m
        ' Indicator at offset 19, field at 20-21. For -1, the text "-1" sets the sign to 13 and
        ' strips down to "1", so byte 1 is 13 + 16 = &H1D and byte 0 is zero-filled.
        pvFieldsIntern.z_019_untergruppe_5_nullable = 0
        pvStr = pvFields.Subgroup5.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup5Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup5Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup5Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup5Packed(m) = 0
        Next m
        ' Indicator at offset 22, field at 23-24. For -50, the sign is 13 and the digits are "50",
        ' so byte 1 is &H0D and the leftover step writes 5: &H05 &H0D.
        pvFieldsIntern.z_022_untergruppe_6_nullable = 0
        pvStr = pvFields.Subgroup6.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup6Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup6Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup6Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup6Packed(m) = 0
        Next m
        ' Indicator at offset 25, field at 26-27. A value of 12.4 formats with F0 as "12" and
        ' packs as &H01 &H2C, so a later fetch returns 12.
        pvFieldsIntern.z_025_untergruppe_7_nullable = 0
        pvStr = pvFields.Subgroup7.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup7Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup7Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup7Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup7Packed(m) = 0
        Next m
        ' Indicator at offset 28, field at 29-30. For 250, byte 1 is &H0C, and the pair pass takes
        ' 5 and 2 to write 5 + 2*16 = &H25.
        pvFieldsIntern.z_028_untergruppe_8_nullable = 0
        pvStr = pvFields.Subgroup8.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup8Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup8Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup8Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup8Packed(m) = 0
        Next m
        ' Indicator at offset 31, field at 32-33. For 318, byte 1 is 12 + 8*16 = &H8C, and the
        ' pair pass writes 1 + 3*16 = &H31.
        pvFieldsIntern.z_031_untergruppe_9_nullable = 0
        pvStr = pvFields.Subgroup9.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.Subgroup9Packed(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.Subgroup9Packed(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.Subgroup9Packed(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.Subgroup9Packed(m) = 0
        Next m
        ' Indicator at offset 34, flduntergruppe_a at 35-36. For 64, byte 1 is &H4C and the
        ' leftover step writes 6: &H06 &H4C.
        pvFieldsIntern.z_034_untergruppe_a_nullable = 0
        pvStr = pvFields.flduntergruppe_a.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupAPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupAPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupAPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupAPacked(m) = 0
        Next m
        ' Indicator at offset 37, field at 38-39. For -999, byte 1 is 13 + 9*16 = &H9D and the
        ' pair pass writes &H99.
        pvFieldsIntern.z_037_untergruppe_b_nullable = 0
        pvStr = pvFields.flduntergruppe_b.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupBPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupBPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupBPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupBPacked(m) = 0
        Next m
        ' Indicator at offset 40, field at 41-42. For 7, byte 1 is &H7C and the fill loop sets
        ' byte 0 to 0.
        pvFieldsIntern.z_040_untergruppe_c_nullable = 0
        pvStr = pvFields.flduntergruppe_c.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupCPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupCPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupCPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupCPacked(m) = 0
        Next m
        ' Indicator at offset 43, field at 44-45. For 100, byte 1 is &H0C and the pair pass writes
        ' 0 + 1*16 = &H10.
        pvFieldsIntern.z_043_untergruppe_d_nullable = 0
        pvStr = pvFields.flduntergruppe_d.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupDPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupDPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupDPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupDPacked(m) = 0
        Next m
        ' Indicator at offset 46, field at 47-48. For -123, byte 1 is 13 + 3*16 = &H3D and the
        ' pair pass writes &H12.
        pvFieldsIntern.z_046_untergruppe_e_nullable = 0
        pvStr = pvFields.flduntergruppe_e.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupEPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupEPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupEPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupEPacked(m) = 0
        Next m
        ' Indicator at offset 49, field at 50-51. For 500, byte 1 is &H0C and byte 0 becomes &H50.
        pvFieldsIntern.z_049_untergruppe_f_nullable = 0
        pvStr = pvFields.flduntergruppe_f.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupFPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupFPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupFPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupFPacked(m) = 0
        Next m
        ' Indicator at offset 52, field at 53-54. For 9, byte 1 is 12 + 9*16 = &H9C and byte 0 is
        ' zero-filled.
        pvFieldsIntern.z_052_untergruppe_g_nullable = 0
        pvStr = pvFields.flduntergruppe_g.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupGPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupGPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupGPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupGPacked(m) = 0
        Next m
        ' Indicator at offset 55, field at 56-57. For 77, byte 1 is &H7C and the leftover step
        ' writes 7: &H07 &H7C.
        pvFieldsIntern.z_055_untergruppe_h_nullable = 0
        pvStr = pvFields.flduntergruppe_h.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupHPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupHPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupHPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupHPacked(m) = 0
        Next m
        ' Indicator at offset 58, field at 59-60. For -11, byte 1 is &H1D and the leftover step
        ' writes 1.
        pvFieldsIntern.z_058_untergruppe_i_nullable = 0
        pvStr = pvFields.flduntergruppe_i.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupIPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupIPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupIPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupIPacked(m) = 0
        Next m
        ' Indicator at offset 61, field at 62-63. For 201, byte 1 is 12 + 1*16 = &H1C, and the
        ' pair pass takes 0 and 2 to write &H20.
        pvFieldsIntern.z_061_untergruppe_j_nullable = 0
        pvStr = pvFields.flduntergruppe_j.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupJPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupJPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupJPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupJPacked(m) = 0
        Next m
        ' Indicator at offset 64, field at 65-66. For 88, the bytes are &H08 &H8C.
        pvFieldsIntern.z_064_untergruppe_k_nullable = 0
        pvStr = pvFields.flduntergruppe_k.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupKPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupKPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupKPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupKPacked(m) = 0
        Next m
        ' Indicator at offset 67, field at 68-69. For -33, byte 1 is 13 + 3*16 = &H3D and byte 0
        ' is 3.
        pvFieldsIntern.z_067_untergruppe_l_nullable = 0
        pvStr = pvFields.flduntergruppe_l.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupLPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupLPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupLPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupLPacked(m) = 0
        Next m
        ' Indicator at offset 70, field at 71-72. For 456, byte 1 is 12 + 6*16 = &H6C, and the
        ' pair pass writes 5 + 4*16 = &H45.
        pvFieldsIntern.z_070_untergruppe_m_nullable = 0
        pvStr = pvFields.flduntergruppe_m.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupMPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupMPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupMPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupMPacked(m) = 0
        Next m
        ' Indicator at offset 73, field at 74-75. For 2, the bytes are &H00 &H2C, with byte 0
        ' coming from the fill loop.
        pvFieldsIntern.z_073_untergruppe_n_nullable = 0
        pvStr = pvFields.flduntergruppe_n.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupNPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupNPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupNPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupNPacked(m) = 0
        Next m
        ' Indicator at offset 76, field at 77-78. For -600, byte 1 is just the sign, &H0D, and the
        ' pair pass writes 0 + 6*16 = &H60.
        pvFieldsIntern.z_076_untergruppe_o_nullable = 0
        pvStr = pvFields.flduntergruppe_o.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupOPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupOPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupOPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupOPacked(m) = 0
        Next m
        ' Indicator at offset 79, field at 80-81. For 111, the bytes are &H11 &H1C.
        pvFieldsIntern.z_079_untergruppe_p_nullable = 0
        pvStr = pvFields.flduntergruppe_p.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupPPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupPPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupPPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupPPacked(m) = 0
        Next m
        ' Indicator at offset 82, field at 83-84. For 90, byte 1 is &H0C and the leftover step
        ' writes 9.
        pvFieldsIntern.z_082_untergruppe_q_nullable = 0
        pvStr = pvFields.flduntergruppe_q.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupQPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupQPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupQPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupQPacked(m) = 0
        Next m
        ' Indicator at offset 85, field at 86-87. For -3, the bytes are &H00 &H3D.
        pvFieldsIntern.z_085_untergruppe_r_nullable = 0
        pvStr = pvFields.flduntergruppe_r.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupRPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupRPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupRPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupRPacked(m) = 0
        Next m
        ' Indicator at offset 88, field at 89-90. For 750, the bytes are &H75 &H0C.
        pvFieldsIntern.z_088_untergruppe_s_nullable = 0
        pvStr = pvFields.flduntergruppe_s.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupSPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupSPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupSPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupSPacked(m) = 0
        Next m
        ' Indicator at offset 91, field at 92-93. For 15, byte 1 is &H5C and the leftover step
        ' writes 1.
        pvFieldsIntern.z_091_untergruppe_t_nullable = 0
        pvStr = pvFields.flduntergruppe_t.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupTPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupTPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupTPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupTPacked(m) = 0
        Next m
        ' Indicator at offset 94, field at 95-96. For 876, byte 1 is &H6C and the pair pass writes
        ' 7 + 8*16 = &H87.
        pvFieldsIntern.z_094_untergruppe_u_nullable = 0
        pvStr = pvFields.flduntergruppe_u.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupUPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupUPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupUPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupUPacked(m) = 0
        Next m
        ' Indicator at offset 97, field at 98-99. For -25, the bytes are &H02 &H5D.
        pvFieldsIntern.z_097_untergruppe_v_nullable = 0
        pvStr = pvFields.flduntergruppe_v.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupVPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupVPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupVPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupVPacked(m) = 0
        Next m
        ' Indicator at offset 100, field at 101-102. For 8, the bytes are &H00 &H8C.
        pvFieldsIntern.z_100_untergruppe_w_nullable = 0
        pvStr = pvFields.flduntergruppe_w.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupWPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupWPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupWPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupWPacked(m) = 0
        Next m
        ' Indicator at offset 103, field at 104-105. For 404, byte 1 is &H4C and the pair pass
        ' writes 0 + 4*16 = &H40.
        pvFieldsIntern.z_103_untergruppe_x_nullable = 0
        pvStr = pvFields.flduntergruppe_x.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupXPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupXPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupXPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupXPacked(m) = 0
        Next m
        ' Indicator at offset 106, field at 107-108. For -66, the bytes are &H06 &H6D.
        pvFieldsIntern.z_106_untergruppe_y_nullable = 0
        pvStr = pvFields.flduntergruppe_y.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupYPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupYPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupYPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupYPacked(m) = 0
        Next m
        ' Indicator at offset 109, field at 110-111. For 30, byte 1 is &H0C and the leftover step
        ' writes 3.
        pvFieldsIntern.z_109_untergruppe_z_nullable = 0
        pvStr = pvFields.flduntergruppe_z.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SubgroupZPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SubgroupZPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SubgroupZPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SubgroupZPacked(m) = 0
        Next m
        ' Indicator at offset 112, fldkarten at 113-114. For 4, the bytes are &H00 &H4C.
        pvFieldsIntern.z_112_karten_nullable = 0
        pvStr = pvFields.fldkarten.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.CardsPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.CardsPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.CardsPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.CardsPacked(m) = 0
        Next m
        ' Indicator at offset 115, fldbeilagen at 116-117, the record's last bytes. A value of 0.4
        ' formats as "0" and packs as &H00 &H0C.
        pvFieldsIntern.z_115_beilagen_nullable = 0
        pvStr = pvFields.fldbeilagen.ToString("F0")
        If pvStr(0) = "-" Then pvsign = 13 Else pvsign = 12
        For i = pvStr.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvStr(i)) = False Then pvStr = pvStr.Remove(i, 1)
        Next i
        m = 0
        pa = Cmmn_ChrToInt(pvStr(pvStr.Length - 1))
        pvFieldsIntern.SidesPacked(1) = pvsign + pa * 16
        i = pvStr.Length - 2
        Do While i > 0 And m >= 0
            pb = Cmmn_ChrToInt(pvStr(i))
            pa = Cmmn_ChrToInt(pvStr(i - 1))
            pvFieldsIntern.SidesPacked(m) = pb + pa * 16
            m = m - 1
            i = i - 2
        Loop
        If i >= 0 And m >= 0 Then
            pvFieldsIntern.SidesPacked(m) = Cmmn_ChrToInt(pvStr(i))
            m = m - 1
        End If
        For m = m To 0 Step -1
            pvFieldsIntern.SidesPacked(m) = 0
        Next m
        ' Copies the finished 118-byte image into the caller's buffer; nothing reaches pPtr2 until
        ' every field has been packed.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    '---------------------------------------------------------------------
    '   Btrieve - Operationen
    '---------------------------------------------------------------------
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short
        ' Opens the file at pvDataPath with operation 0, passing the file name in the key buffer
        ' slot and the open mode as the key number. Both strings are copied into unmanaged memory
        ' as zero-terminated Encoding.Default bytes and freed after the call, whatever the status.
        Dim OwnerPtr As IntPtr
        Dim OwnerLen As Short
        ' One character is appended to the path; the terminator written further down lands on the
        ' last copied byte, which is this character when it encodes to one byte.
        Dim FileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim FilePtr As IntPtr
        ' Byte count of the path and its appended character, plus one. A 10-byte path with a
        ' one-byte appended character gives 12.
        Dim FileLen As Short = Encoding.Default.GetByteCount(FileName) + 1
        FilePtr = Marshal.AllocHGlobal(FileLen)
        ' A blank owner name means no owner buffer and length 0. Trim only decides this; a
        ' non-blank name is copied untrimmed.
        If pvOwnerName.Trim().Length = 0 Then
            OwnerLen = 0
            OwnerPtr = IntPtr.Zero
        Else
            ' The length counts characters plus one for the terminator written at the last
            ' position.
            OwnerLen = pvOwnerName.Length + 1
            OwnerPtr = Marshal.AllocHGlobal(OwnerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, OwnerPtr, OwnerLen - 1)
            ' Terminator placed just after the copied name bytes.
            Cmmn_WriteByte(OwnerPtr, OwnerLen - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(FileName), 0, FilePtr, FileLen - 1)
        ' The zero goes at FileLen - 2, over the last copied byte; the final allocated byte is not
        ' written here.
        Cmmn_WriteByte(FilePtr, FileLen - 2, 0)
        ' Operation 0 with the client id. The open mode travels in the key-number argument, so
        ' Read_Only passes -2.
        Dim Status As Short = BTRCALLID(0, pvPB, OwnerPtr, OwnerLen, FilePtr, 255, CShort(Mode), ClientId)
        ' OwnerPtr was allocated only when OwnerLen was set above 0, so the same test decides
        ' whether to free it.
        If OwnerLen > 0 Then Marshal.FreeHGlobal(OwnerPtr)
        Marshal.FreeHGlobal(FilePtr)
        Return Status
    End Function

    ''' <summary>
    ''' Same steps as the overload above, but calls BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim OwnerPtr As IntPtr
        Dim OwnerLen As Short
        Dim FileName As String = pvDataPath & Cmmn_GetChar(32)
        Dim FilePtr As IntPtr
        Dim FileLen As Short = Encoding.Default.GetByteCount(FileName) + 1
        FilePtr = Marshal.AllocHGlobal(FileLen)
        If pvOwnerName.Trim().Length = 0 Then
            OwnerLen = 0
            OwnerPtr = IntPtr.Zero
        Else
            OwnerLen = pvOwnerName.Length + 1
            OwnerPtr = Marshal.AllocHGlobal(OwnerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, OwnerPtr, OwnerLen - 1)
            Cmmn_WriteByte(OwnerPtr, OwnerLen - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(FileName), 0, FilePtr, FileLen - 1)
        Cmmn_WriteByte(FilePtr, FileLen - 2, 0)
        Dim Status As Short = BTRCALL(0, pvPB, OwnerPtr, OwnerLen, FilePtr, 255, CShort(Mode))
        If OwnerLen > 0 Then Marshal.FreeHGlobal(OwnerPtr)
        Marshal.FreeHGlobal(FilePtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 1 closes the file tied to pvPB; no data or key buffer is needed.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        Dim DataLen As Short = 0
        Return BTRCALLID(1, pvPB, Nothing, DataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim DataLen As Short = 0
        Return BTRCALL(1, pvPB, Nothing, DataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Packs pvFields into a fresh 118-byte buffer and inserts it with operation 2. After a
    ''' successful insert with a real key number, the key the call leaves in the buffer is decoded
    ''' into pvKeys. The Finally block frees both buffers even if packing or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        ' 118 matches the Size of FieldsClass_priv, so StructureToPtr fills exactly this buffer.
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DataPtr)
            Dim Status As Short = BTRCALLID(2, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
            ' NoCurrencyChange is -1, so the >= 0 test keeps KBtoVar away from the key buffer when
            ' it is passed.
            If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
            Return Status
        Finally
            Marshal.FreeHGlobal(KeyPtr)
            Marshal.FreeHGlobal(DataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Insert without a client id, with the same packing, key read-back and cleanup.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DataPtr)
            Dim Status As Short = BTRCALL(2, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
            Return Status
        Finally
            Marshal.FreeHGlobal(KeyPtr)
            Marshal.FreeHGlobal(DataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 3 through the same position block, with the same packing, key read-back and
    ''' Finally cleanup as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DataPtr)
            Dim Status As Short = BTRCALLID(3, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
            Return Status
        Finally
            Marshal.FreeHGlobal(KeyPtr)
            Marshal.FreeHGlobal(DataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Update without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DataPtr)
            Dim Status As Short = BTRCALL(3, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
            Return Status
        Finally
            Marshal.FreeHGlobal(KeyPtr)
            Marshal.FreeHGlobal(DataPtr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 with no data or key buffer; the record is chosen by the current position held in
    ''' pvPB.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        Dim DataLen As Short = 0
        Return BTRCALLID(4, pvPB, Nothing, DataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Delete without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Dim DataLen As Short = 0
        Return BTRCALL(4, pvPB, Nothing, DataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' These shorter overloads pass NoRecordLock, which adds 0, so the plain get-equal code 5 is
    ''' sent.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up by key with operation 5 plus the lock bias; Single_No_Wait_Record_Lock gives 200 +
    ''' 5 = 205. On status 0 the record goes to pvFields and the returned key to pvKeys. On any
    ''' other status both stay unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Get-equal searches by the key buffer's contents, so VartoKB prepares it before the call.
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 5, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-equal without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 5, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Opcode 6 plus lock bias; Multiple_Wait_Record_Lock gives 306. The key buffer is allocated
    ''' and prepared by VartoKB on every call and freed afterwards, so nothing carries over in it
    ''' between calls.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-next without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Default to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a run of calls. When KeyBuffer is IntPtr.Zero, a
    ''' buffer of pbKBL bytes is allocated, prepared by VartoKB and returned through the ByRef
    ''' argument. Later calls pass it back as the previous call left it. The caller owns this buffer
    ''' and must free it with Marshal.FreeHGlobal. pvKeys is not refreshed here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short
        ' Both branches make the same call; they differ only in whether the buffer is created and
        ' prepared first.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            Status = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Else
            Status = BTRCALLID(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        End If
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer contract, without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            Status = BTRCALL(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Else
            Status = BTRCALL(CShort(Lock_Bias) + 6, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        End If
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults the lock to NoRecordLock and keeps the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 7 plus lock bias; Single_Wait_Record_Lock gives 107. The same prepare, call and
    ''' decode steps as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-previous without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer contract as the matching btrGetNext overload, with opcode 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            Status = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Else
            Status = BTRCALLID(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        End If
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Caller-owned buffer variant without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            Status = BTRCALL(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Else
            Status = BTRCALL(CShort(Lock_Bias) + 7, pvPB, DataPtr, DataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        End If
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 8 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 8 plus lock bias, searching from the key VartoKB writes; Multiple_No_Wait_Record_Lock
    ''' gives 408. On success both the record and the key come back.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 8, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-greater without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 8, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 9 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 9 plus lock bias, e.g. 209 with Single_No_Wait_Record_Lock; buffer handling matches
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 9, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Greater-or-equal without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 9, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 10 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 10 plus lock bias, e.g. 310 with Multiple_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 10, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Less-than without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 10, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 11 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 11 plus lock bias, e.g. 111 with Single_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 11, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Less-or-equal without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 11, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 12 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 12 plus lock bias. There is no VartoKB here: the key buffer goes in unprepared, and
    ''' only its returned contents are read, by KBtoVar after success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 12, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-first without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 12, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 13 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 13 plus lock bias; like get-first, only the returned key is read.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 13, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-last without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 13, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then
            DBtoStruct(DataPtr, DataLen)
            KBtoVar(KeyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1 fills the data buffer with file statistics, and only its
    ''' leading fields are decoded. Whatever the call leaves in the key buffer is discarded. This
    ''' method has no client-id overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short = BTRCALL(15, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, -1)
        ' Each field is guarded by the same status test, so on failure pvStatInfo keeps all its
        ' earlier values. Fields read: int16 record length at offset 0, int16 page size at 2,
        ' index count byte at 4, version byte at 5 and int32 record count at 6.
        If Status = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(DataPtr, 0)
        If Status = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(DataPtr, 2)
        If Status = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(DataPtr, 4)
        If Status = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(DataPtr, 5)
        If Status = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(DataPtr, 6)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 17 with no position block; the zero-terminated directory text goes in the key
    ''' buffer slot with length 0. A 6-byte directory name allocates 7 bytes, with the terminator at
    ''' offset 6.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        ' One byte beyond the byte count leaves room for the terminator.
        Dim DirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' pvDirectory is encoded separately for the count and for the bytes, and both use
        ' Encoding.Default, so the two agree.
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, DirPtr, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(DirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim Status As Short
        Dim DataLen As Short = 0
        Status = BTRCALLID(17, Nothing, IntPtr.Zero, DataLen, DirPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(DirPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Set-directory without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim DirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, DirPtr, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(DirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim Status As Short
        Dim DataLen As Short = 0
        Status = BTRCALL(17, Nothing, IntPtr.Zero, DataLen, DirPtr, 0, 0)
        Marshal.FreeHGlobal(DirPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot. On success, the zero-terminated
    ''' ANSI text left in the key buffer replaces pvDirectory; otherwise pvDirectory is kept.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short
        Dim DataLen As Short = 0
        Status = BTRCALLID(18, Nothing, IntPtr.Zero, DataLen, KeyPtr, pbKBL, Disk_Drive_nr, ClientId)
        If Status = 0 Then pvDirectory = Marshal.PtrToStringAnsi(KeyPtr)
        Marshal.FreeHGlobal(KeyPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-directory without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim Status As Short
        Dim DataLen As Short = 0
        Status = BTRCALL(18, Nothing, IntPtr.Zero, DataLen, KeyPtr, pbKBL, Disk_Drive_nr)
        If Status = 0 Then pvDirectory = Marshal.PtrToStringAnsi(KeyPtr)
        Marshal.FreeHGlobal(KeyPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 22 with a 4-byte data length. Position serves as the data buffer, so it must point
    ''' to at least 4 bytes of caller-owned memory, which receives the result.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim DataLen As Short = 4
        Return BTRCALLID(22, pvPB, Position, DataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Get-position without a client id.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim DataLen As Short = 4
        Return BTRCALL(22, pvPB, Position, DataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 23 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the 4-byte value at Position into the start of the data buffer, then calls opcode 23
    ''' plus lock bias; e.g. 223 with Single_No_Wait_Record_Lock. The same buffer then receives the
    ''' record, which DBtoStruct decodes on success. pvKeys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(DataPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 23, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Direct read without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(DataPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 23, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 24 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 24 plus lock bias needs no key, so an empty key pointer, length 0 and key number 0
    ''' are passed. Only the record is decoded, and pvKeys keeps its old value.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 24, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Step-next without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 24, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Operation 27 with the unlock kind in the key-number slot: 0 for a single lock, -1 for one
    ''' record of a multiple lock, -2 for all multiple locks. A non-zero Position is sent as a
    ''' 4-byte data buffer; otherwise length 0 is sent.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim DataLen As Short
        ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests check the same thing.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            DataLen = 0
        Else
            DataLen = 4
        End If
        Return BTRCALLID(27, pvPB, Position, DataLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function

    ''' <summary>
    ''' Unlock without a client id, with the same length rule.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim DataLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            DataLen = 0
        Else
            DataLen = 4
        End If
        Return BTRCALL(27, pvPB, Position, DataLen, IntPtr.Zero, 0, CShort(UnlockKey))
    End Function

    ''' <summary>
    ''' Operation 30 on the position block, with no buffers.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        Dim DataLen As Short = 0
        Return BTRCALLID(30, pvPB, IntPtr.Zero, DataLen, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Clear-owner without a client id.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Dim DataLen As Short = 0
        Return BTRCALL(30, pvPB, IntPtr.Zero, DataLen, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 33 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 33 plus lock bias, with the same keyless call shape as btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 33, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Step-first without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 33, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 34 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 34 plus lock bias; keyless, record only.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 34, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Step-last without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 34, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 35 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Opcode 35 plus lock bias; keyless, record only.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 35, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Step-previous without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 35, pvPB, DataPtr, DataLen, IntPtr.Zero, 0, 0)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Sends every record in Fields_ext in one opcode-40 call, with VartoDB_ext filling the buffer.
    ''' AmountInserted is read from the first two bytes after the call, whatever the status.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        ' Fields_ext must not be Nothing here. The size allows 120 bytes per record plus 2, so
        ' three records give 362. Because the result is stored in a Short, at most 273 records
        ' fit: 120 * 273 + 2 = 32762, while 274 would need 32882.
        Dim DataLen As Short = 120 * pvFieldsExtr.Length + 2
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(DataPtr)
        Dim Status As Short = BTRCALLID(40, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        ' Key read-back works as in btrInsert, so pvKeys receives the key the call leaves in the
        ' buffer.
        If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DataPtr, 0)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Extended insert without a client id, with the same size limit.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 120 * pvFieldsExtr.Length + 2
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(DataPtr)
        Dim Status As Short = BTRCALL(40, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso Status = 0 Then KBtoVar(KeyPtr, CShort(Key_nr))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DataPtr, 0)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so code 44 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as an int16 at the start of the data buffer, then calls opcode 44 plus
    ''' lock bias. The same buffer returns the record, which DBtoStruct decodes on success; pvKeys
    ''' is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(DataPtr, 0, Percentage)
        Dim Status As Short = BTRCALLID(CShort(Lock_Bias) + 44, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Get-by-percentage without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 118
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(DataPtr, 0, Percentage)
        Dim Status As Short = BTRCALL(CShort(Lock_Bias) + 44, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then DBtoStruct(DataPtr, DataLen)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Opcode 45 with a 4-byte data buffer and a key prepared by VartoKB. On success the int16 at
    ''' offset 0 becomes Percentage; on failure the caller's variable is left as it was.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 4
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALLID(45, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr), ClientId)
        If Status = 0 Then Percentage = Cmmn_ReadInt16(DataPtr, 0)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    ''' <summary>
    ''' Find-percentage without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim DataPtr As IntPtr
        Dim DataLen As Short = 4
        DataPtr = Marshal.AllocHGlobal(DataLen)
        Dim KeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(KeyPtr, CShort(Key_nr))
        Dim Status As Short = BTRCALL(45, pvPB, DataPtr, DataLen, KeyPtr, pbKBL, CShort(Key_nr))
        If Status = 0 Then Percentage = Cmmn_ReadInt16(DataPtr, 0)
        Marshal.FreeHGlobal(KeyPtr)
        Marshal.FreeHGlobal(DataPtr)
        Return Status
    End Function

    '---------------------------------------------------------------------
    '   Schluessel
    '---------------------------------------------------------------------
    Public Class KeysStruct
        ''' <summary>
        ''' A single key with one segment, the id; KBtoVar writes it after keyed calls.
        ''' </summary>
        Private idx00_key0_priv As New KeySegment

        Public Property idx00_key0 As KeySegment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeySegment)
                idx00_key0_priv = value
            End Set
        End Property

        Public Class KeySegment
            ''' <summary>
            ''' Stays zero until a keyed call succeeds.
            ''' </summary>
            Private sgm00_id_priv As Decimal = Convert.ToDecimal(0)

            Public Property sgm00_id As Decimal
                Get
                    Return sgm00_id_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_id_priv = value
                End Set
            End Property
        End Class
    End Class

    '---------------------------------------------------------------------
    '   Satzaufbau im Data - Buffer
    '---------------------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=118)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Pack=1 removes padding and Size=118 fixes the marshalled size, so this layout matches
        ''' the record byte for byte: one id byte, then 39 groups of an indicator byte and a
        ''' two-byte packed field, 1 + 39 * 3 = 118. The number in each indicator's name equals its
        ''' byte offset.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend IdPacked() As Byte
        ''' <summary>
        ''' StructtoDB writes 0 into this and every other indicator byte, and DBtoStruct does not
        ''' examine them.
        ''' </summary>
        Friend z_001_untergruppe_space_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupSpacePacked() As Byte
        Friend z_004_untergruppe_0_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup0Packed() As Byte
        Friend z_007_untergruppe_1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup1Packed() As Byte
        Friend z_010_untergruppe_2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup2Packed() As Byte
        Friend z_013_untergruppe_3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup3Packed() As Byte
        Friend z_016_untergruppe_4_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup4Packed() As Byte
        Friend z_019_untergruppe_5_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup5Packed() As Byte
        Friend z_022_untergruppe_6_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup6Packed() As Byte
        Friend z_025_untergruppe_7_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup7Packed() As Byte
        Friend z_028_untergruppe_8_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup8Packed() As Byte
        Friend z_031_untergruppe_9_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Subgroup9Packed() As Byte
        Friend z_034_untergruppe_a_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupAPacked() As Byte
        Friend z_037_untergruppe_b_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupBPacked() As Byte
        Friend z_040_untergruppe_c_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupCPacked() As Byte
        Friend z_043_untergruppe_d_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupDPacked() As Byte
        Friend z_046_untergruppe_e_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupEPacked() As Byte
        Friend z_049_untergruppe_f_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupFPacked() As Byte
        Friend z_052_untergruppe_g_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupGPacked() As Byte
        Friend z_055_untergruppe_h_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupHPacked() As Byte
        Friend z_058_untergruppe_i_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupIPacked() As Byte
        Friend z_061_untergruppe_j_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupJPacked() As Byte
        Friend z_064_untergruppe_k_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupKPacked() As Byte
        Friend z_067_untergruppe_l_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupLPacked() As Byte
        Friend z_070_untergruppe_m_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupMPacked() As Byte
        Friend z_073_untergruppe_n_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupNPacked() As Byte
        Friend z_076_untergruppe_o_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupOPacked() As Byte
        Friend z_079_untergruppe_p_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupPPacked() As Byte
        Friend z_082_untergruppe_q_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupQPacked() As Byte
        Friend z_085_untergruppe_r_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupRPacked() As Byte
        Friend z_088_untergruppe_s_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupSPacked() As Byte
        Friend z_091_untergruppe_t_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupTPacked() As Byte
        Friend z_094_untergruppe_u_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupUPacked() As Byte
        Friend z_097_untergruppe_v_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupVPacked() As Byte
        Friend z_100_untergruppe_w_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupWPacked() As Byte
        Friend z_103_untergruppe_x_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupXPacked() As Byte
        Friend z_106_untergruppe_y_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupYPacked() As Byte
        Friend z_109_untergruppe_z_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SubgroupZPacked() As Byte
        Friend z_112_karten_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CardsPacked() As Byte
        Friend z_115_beilagen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SidesPacked() As Byte

        ''' <summary>
        ''' Gives every packed array its SizeConst length, 1 for the id and 2 for the rest.
        ''' StructtoDB writes into these arrays by index, so this must run before the first insert
        ''' or update on an instance that has not fetched yet.
        ''' </summary>
        Friend Sub initi()
            IdPacked = New Byte(0) {}
            SubgroupSpacePacked = New Byte(1) {}
            Subgroup0Packed = New Byte(1) {}
            Subgroup1Packed = New Byte(1) {}
            Subgroup2Packed = New Byte(1) {}
            Subgroup3Packed = New Byte(1) {}
            Subgroup4Packed = New Byte(1) {}
            Subgroup5Packed = New Byte(1) {}
            Subgroup6Packed = New Byte(1) {}
            Subgroup7Packed = New Byte(1) {}
            Subgroup8Packed = New Byte(1) {}
            Subgroup9Packed = New Byte(1) {}
            SubgroupAPacked = New Byte(1) {}
            SubgroupBPacked = New Byte(1) {}
            SubgroupCPacked = New Byte(1) {}
            SubgroupDPacked = New Byte(1) {}
            SubgroupEPacked = New Byte(1) {}
            SubgroupFPacked = New Byte(1) {}
            SubgroupGPacked = New Byte(1) {}
            SubgroupHPacked = New Byte(1) {}
            SubgroupIPacked = New Byte(1) {}
            SubgroupJPacked = New Byte(1) {}
            SubgroupKPacked = New Byte(1) {}
            SubgroupLPacked = New Byte(1) {}
            SubgroupMPacked = New Byte(1) {}
            SubgroupNPacked = New Byte(1) {}
            SubgroupOPacked = New Byte(1) {}
            SubgroupPPacked = New Byte(1) {}
            SubgroupQPacked = New Byte(1) {}
            SubgroupRPacked = New Byte(1) {}
            SubgroupSPacked = New Byte(1) {}
            SubgroupTPacked = New Byte(1) {}
            SubgroupUPacked = New Byte(1) {}
            SubgroupVPacked = New Byte(1) {}
            SubgroupWPacked = New Byte(1) {}
            SubgroupXPacked = New Byte(1) {}
            SubgroupYPacked = New Byte(1) {}
            SubgroupZPacked = New Byte(1) {}
            CardsPacked = New Byte(1) {}
            SidesPacked = New Byte(1) {}
        End Sub
    End Structure

    '---------------------------------------------------------------------
    '   Satzfelder
    '---------------------------------------------------------------------
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Every backing field starts at 0, so a record that was never fetched or set packs as
        ''' zeros.
        ''' </summary>
        Private fldid_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_space_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_0_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_1_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_2_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_3_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_4_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_5_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_6_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_7_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_8_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_9_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_a_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_b_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_c_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_d_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_e_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_f_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_g_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_h_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_i_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_j_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_k_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_l_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_m_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_n_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_o_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_p_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_q_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_r_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_s_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_t_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_u_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_v_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_w_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_x_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_y_priv As Decimal = Convert.ToDecimal(0)
        Private flduntergruppe_z_priv As Decimal = Convert.ToDecimal(0)
        Private fldkarten_priv As Decimal = Convert.ToDecimal(0)
        Private fldbeilagen_priv As Decimal = Convert.ToDecimal(0)

        ''' <summary>
        ''' Setters raise PropertyChanged only when the value differs. Decimal comparison ignores
        ''' scale, so setting 1.00 over 1.0 neither stores the new scale nor raises the event.
        ''' </summary>
        Public Property fldid As Decimal
            Get
                Return fldid_priv
            End Get
            Set(ByVal value As Decimal)
                If fldid_priv <> value Then
                    fldid_priv = value
                    OnPropertyChanged("fldid")
                End If
            End Set
        End Property
        Public Property flduntergruppe_space As Decimal
            Get
                Return flduntergruppe_space_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_space_priv <> value Then
                    flduntergruppe_space_priv = value
                    OnPropertyChanged("flduntergruppe_space")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Event names follow the property names rather than the flduntergruppe backing fields, so
        ''' bindings to Subgroup0 receive them.
        ''' </summary>
        Public Property Subgroup0 As Decimal
            Get
                Return flduntergruppe_0_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_0_priv <> value Then
                    flduntergruppe_0_priv = value
                    OnPropertyChanged("Subgroup0")
                End If
            End Set
        End Property
        Public Property Subgroup1 As Decimal
            Get
                Return flduntergruppe_1_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_1_priv <> value Then
                    flduntergruppe_1_priv = value
                    OnPropertyChanged("Subgroup1")
                End If
            End Set
        End Property
        Public Property Subgroup2 As Decimal
            Get
                Return flduntergruppe_2_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_2_priv <> value Then
                    flduntergruppe_2_priv = value
                    OnPropertyChanged("Subgroup2")
                End If
            End Set
        End Property
        Public Property Subgroup3 As Decimal
            Get
                Return flduntergruppe_3_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_3_priv <> value Then
                    flduntergruppe_3_priv = value
                    OnPropertyChanged("Subgroup3")
                End If
            End Set
        End Property
        Public Property Subgroup4 As Decimal
            Get
                Return flduntergruppe_4_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_4_priv <> value Then
                    flduntergruppe_4_priv = value
                    OnPropertyChanged("Subgroup4")
                End If
            End Set
        End Property
        Public Property Subgroup5 As Decimal
            Get
                Return flduntergruppe_5_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_5_priv <> value Then
                    flduntergruppe_5_priv = value
                    OnPropertyChanged("Subgroup5")
                End If
            End Set
        End Property
        Public Property Subgroup6 As Decimal
            Get
                Return flduntergruppe_6_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_6_priv <> value Then
                    flduntergruppe_6_priv = value
                    OnPropertyChanged("Subgroup6")
                End If
            End Set
        End Property
        Public Property Subgroup7 As Decimal
            Get
                Return flduntergruppe_7_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_7_priv <> value Then
                    flduntergruppe_7_priv = value
                    OnPropertyChanged("Subgroup7")
                End If
            End Set
        End Property
        Public Property Subgroup8 As Decimal
            Get
                Return flduntergruppe_8_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_8_priv <> value Then
                    flduntergruppe_8_priv = value
                    OnPropertyChanged("Subgroup8")
                End If
            End Set
        End Property
        Public Property Subgroup9 As Decimal
            Get
                Return flduntergruppe_9_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_9_priv <> value Then
                    flduntergruppe_9_priv = value
                    OnPropertyChanged("Subgroup9")
                End If
            End Set
        End Property
        Public Property flduntergruppe_a As Decimal
            Get
                Return flduntergruppe_a_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_a_priv <> value Then
                    flduntergruppe_a_priv = value
                    OnPropertyChanged("flduntergruppe_a")
                End If
            End Set
        End Property
        Public Property flduntergruppe_b As Decimal
            Get
                Return flduntergruppe_b_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_b_priv <> value Then
                    flduntergruppe_b_priv = value
                    OnPropertyChanged("flduntergruppe_b")
                End If
            End Set
        End Property
        Public Property flduntergruppe_c As Decimal
            Get
                Return flduntergruppe_c_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_c_priv <> value Then
                    flduntergruppe_c_priv = value
                    OnPropertyChanged("flduntergruppe_c")
                End If
            End Set
        End Property
        Public Property flduntergruppe_d As Decimal
            Get
                Return flduntergruppe_d_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_d_priv <> value Then
                    flduntergruppe_d_priv = value
                    OnPropertyChanged("flduntergruppe_d")
                End If
            End Set
        End Property
        Public Property flduntergruppe_e As Decimal
            Get
                Return flduntergruppe_e_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_e_priv <> value Then
                    flduntergruppe_e_priv = value
                    OnPropertyChanged("flduntergruppe_e")
                End If
            End Set
        End Property
        Public Property flduntergruppe_f As Decimal
            Get
                Return flduntergruppe_f_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_f_priv <> value Then
                    flduntergruppe_f_priv = value
                    OnPropertyChanged("flduntergruppe_f")
                End If
            End Set
        End Property
        Public Property flduntergruppe_g As Decimal
            Get
                Return flduntergruppe_g_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_g_priv <> value Then
                    flduntergruppe_g_priv = value
                    OnPropertyChanged("flduntergruppe_g")
                End If
            End Set
        End Property
        Public Property flduntergruppe_h As Decimal
            Get
                Return flduntergruppe_h_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_h_priv <> value Then
                    flduntergruppe_h_priv = value
                    OnPropertyChanged("flduntergruppe_h")
                End If
            End Set
        End Property
        Public Property flduntergruppe_i As Decimal
            Get
                Return flduntergruppe_i_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_i_priv <> value Then
                    flduntergruppe_i_priv = value
                    OnPropertyChanged("flduntergruppe_i")
                End If
            End Set
        End Property
        Public Property flduntergruppe_j As Decimal
            Get
                Return flduntergruppe_j_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_j_priv <> value Then
                    flduntergruppe_j_priv = value
                    OnPropertyChanged("flduntergruppe_j")
                End If
            End Set
        End Property
        Public Property flduntergruppe_k As Decimal
            Get
                Return flduntergruppe_k_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_k_priv <> value Then
                    flduntergruppe_k_priv = value
                    OnPropertyChanged("flduntergruppe_k")
                End If
            End Set
        End Property
        Public Property flduntergruppe_l As Decimal
            Get
                Return flduntergruppe_l_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_l_priv <> value Then
                    flduntergruppe_l_priv = value
                    OnPropertyChanged("flduntergruppe_l")
                End If
            End Set
        End Property
        Public Property flduntergruppe_m As Decimal
            Get
                Return flduntergruppe_m_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_m_priv <> value Then
                    flduntergruppe_m_priv = value
                    OnPropertyChanged("flduntergruppe_m")
                End If
            End Set
        End Property
        Public Property flduntergruppe_n As Decimal
            Get
                Return flduntergruppe_n_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_n_priv <> value Then
                    flduntergruppe_n_priv = value
                    OnPropertyChanged("flduntergruppe_n")
                End If
            End Set
        End Property
        Public Property flduntergruppe_o As Decimal
            Get
                Return flduntergruppe_o_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_o_priv <> value Then
                    flduntergruppe_o_priv = value
                    OnPropertyChanged("flduntergruppe_o")
                End If
            End Set
        End Property
        Public Property flduntergruppe_p As Decimal
            Get
                Return flduntergruppe_p_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_p_priv <> value Then
                    flduntergruppe_p_priv = value
                    OnPropertyChanged("flduntergruppe_p")
                End If
            End Set
        End Property
        Public Property flduntergruppe_q As Decimal
            Get
                Return flduntergruppe_q_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_q_priv <> value Then
                    flduntergruppe_q_priv = value
                    OnPropertyChanged("flduntergruppe_q")
                End If
            End Set
        End Property
        Public Property flduntergruppe_r As Decimal
            Get
                Return flduntergruppe_r_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_r_priv <> value Then
                    flduntergruppe_r_priv = value
                    OnPropertyChanged("flduntergruppe_r")
                End If
            End Set
        End Property
        Public Property flduntergruppe_s As Decimal
            Get
                Return flduntergruppe_s_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_s_priv <> value Then
                    flduntergruppe_s_priv = value
                    OnPropertyChanged("flduntergruppe_s")
                End If
            End Set
        End Property
        Public Property flduntergruppe_t As Decimal
            Get
                Return flduntergruppe_t_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_t_priv <> value Then
                    flduntergruppe_t_priv = value
                    OnPropertyChanged("flduntergruppe_t")
                End If
            End Set
        End Property
        Public Property flduntergruppe_u As Decimal
            Get
                Return flduntergruppe_u_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_u_priv <> value Then
                    flduntergruppe_u_priv = value
                    OnPropertyChanged("flduntergruppe_u")
                End If
            End Set
        End Property
        Public Property flduntergruppe_v As Decimal
            Get
                Return flduntergruppe_v_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_v_priv <> value Then
                    flduntergruppe_v_priv = value
                    OnPropertyChanged("flduntergruppe_v")
                End If
            End Set
        End Property
        Public Property flduntergruppe_w As Decimal
            Get
                Return flduntergruppe_w_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_w_priv <> value Then
                    flduntergruppe_w_priv = value
                    OnPropertyChanged("flduntergruppe_w")
                End If
            End Set
        End Property
        Public Property flduntergruppe_x As Decimal
            Get
                Return flduntergruppe_x_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_x_priv <> value Then
                    flduntergruppe_x_priv = value
                    OnPropertyChanged("flduntergruppe_x")
                End If
            End Set
        End Property
        Public Property flduntergruppe_y As Decimal
            Get
                Return flduntergruppe_y_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_y_priv <> value Then
                    flduntergruppe_y_priv = value
                    OnPropertyChanged("flduntergruppe_y")
                End If
            End Set
        End Property
        Public Property flduntergruppe_z As Decimal
            Get
                Return flduntergruppe_z_priv
            End Get
            Set(ByVal value As Decimal)
                If flduntergruppe_z_priv <> value Then
                    flduntergruppe_z_priv = value
                    OnPropertyChanged("flduntergruppe_z")
                End If
            End Set
        End Property
        Public Property fldkarten As Decimal
            Get
                Return fldkarten_priv
            End Get
            Set(ByVal value As Decimal)
                If fldkarten_priv <> value Then
                    fldkarten_priv = value
                    OnPropertyChanged("fldkarten")
                End If
            End Set
        End Property
        Public Property fldbeilagen As Decimal
            Get
                Return fldbeilagen_priv
            End Get
            Set(ByVal value As Decimal)
                If fldbeilagen_priv <> value Then
                    fldbeilagen_priv = value
                    OnPropertyChanged("fldbeilagen")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBtoStruct assigns through these setters, so each fetch raises one event for every field
        ''' whose value changed.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Runs the handlers on the calling thread, inside DBtoStruct during fetches; with no
        ''' handler attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Sent as the key number; NoCurrencyChange (-1) makes btrInsert, btrUpdate and
    ''' btrInsertExtended skip reading the key back.
    ''' </summary>
    Public Enum KeyName As Integer
        key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' btrOpen sends this value in the key-number slot of its call.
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
    ''' Added to the operation code: Single_Wait_Record_Lock on get-first sends 100 + 12 = 112, and
    ''' NoRecordLock adds nothing.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number of btrUnlock to choose which locks are released.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

End Class
