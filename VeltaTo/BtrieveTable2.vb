' Maps one 200-byte Btrieve record of packed-decimal article stock fields to managed Decimal
' properties and back, and wraps the Btrieve operations on one file. Most public btr methods
' allocate unmanaged data and key buffers, call BTRCALL (or BTRCALLID when a client id is given)
' with the operation code plus any lock bias, and free the buffers again. Writes run StructtoDB to
' pack pvFields into the data buffer. Successful reads run DBtoStruct to unpack the buffer into
' pvFields and, on the keyed paths, KBtoVar to copy key 0 back into pvKeys. The 128-byte position
' block pvPB stays with the instance between calls, so btrOpen must succeed before any record
' operation, and one instance stands for one open file. Each btr method returns the engine's
' status code, with 0 for success; a nonzero status is returned, not thrown.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports lybtrcom
Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class BtrieveTable2
    ''' <summary>
    ''' Btrieve position block handed to every file operation. The engine keeps the open file's
    ''' cursor and state in these 128 bytes, so the block must stay with this instance from btrOpen
    ''' through btrClose and must not be shared between two open files.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer this class allocates and passes to the engine. 255 bytes leaves
    ''' room for key 0, whose two segments KBtoVar reads from offsets 0 to 5.
    ''' </summary>
    Private pbKBL As Short = 255S
    ''' <summary>
    ''' The get methods declare locals with this same name, so their key buffers never land in this
    ''' field.
    ''' </summary>
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(23) As Byte
    Private pva16(0) As System.UInt16
    Private pva32(0) As System.UInt32
    Private pva64(0) As System.UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Default data file. The DataPath constructors keep only its file name and swap in the given
    ''' directory. btrOpen is the only method that sends this path to the engine.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kaarlasql.mkd"
    ''' <summary>
    ''' Sent zero-terminated by btrSetDirectory; replaced by btrGetDirectory when that call returns
    ''' 0.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' An empty or all-blank owner is sent to btrOpen as a null pointer with length 0; any other
    ''' value is sent zero-terminated.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Decoded key 0 values. After each successful keyed read, and after an insert or update with
    ''' key number 0, KBtoVar overwrites both segments here.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the filler text on read. Writes always pad the filler back to 24
    ''' characters whatever this flag says.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Managed view of the current record. DBtoStruct fills it after a read, StructtoDB packs it
    ''' before an insert or update, and every outer field property passes straight through to it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It stays Nothing until Fields_ext is set, and its Length
    ''' sizes the extended buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Byte image of one record in engine layout. DBtoStruct replaces it wholesale on every read,
    ''' while StructtoDB writes into its arrays in place, so those arrays must already exist; initi
    ''' in each constructor makes sure they do.
    ''' </summary>
    Private pvFieldsIntern As New FieldsClass_priv
    ''' <summary>
    ''' Set by btrInsertExtended from the count the engine writes back into the data buffer.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat only when the stat call returns 0; otherwise the earlier
    ''' values remain.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Every constructor calls initi because StructtoDB indexes the byte arrays directly. Without
    ''' the call, an insert made before any read would hit arrays that are still Nothing.
    ''' </summary>
    Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the default constructor, but also sets whether filler text is trimmed when a record
    ''' is read.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Takes a directory and keeps the default file name, so only the folder of the data file
    ''' changes. The DataPath property replaces the whole path instead.
    ''' </summary>
    Sub New(ByVal DataPath As String)
        ' GetFileName strips the default's directory and Path.Combine joins the rest. If DataPath
        ' is itself a file path, the default file name is still appended beneath it.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines both options: the directory of the data file and whether filler text is trimmed on
    ''' read.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Article number, stored in 3 packed bytes: five digits plus a sign nibble, whole numbers
    ''' only. On write the F0 format rounds any fraction away, and 1234 is stored as hex 01 23 4C.
    ''' </summary>
    Public Property fldarlanr() As Decimal
        Get
            Return pvFields.fldarlanr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlanr = value
        End Set
    End Property

    ''' <summary>
    ''' Stock number, also 3 packed bytes holding five whole digits. In the key 0 buffer decoded by
    ''' KBtoVar it is the second segment, after the article number.
    ''' </summary>
    Public Property fldarlalagernr() As Decimal
        Get
            Return pvFields.fldarlalagernr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlalagernr = value
        End Set
    End Property

    ''' <summary>
    ''' Seven packed bytes at record offsets 7-13: thirteen digits, of which the last three come
    ''' after the decimal point. 1.5 is stored as 00 00 00 00 01 50 0C.
    ''' </summary>
    Public Property fldarlabestinkle() As Decimal
        Get
            Return pvFields.fldarlabestinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlabestinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Same 13-digit layout at record offsets 15-21. Values with more than three decimals are
    ''' rounded when written.
    ''' </summary>
    Public Property fldarlamindinkle() As Decimal
        Get
            Return pvFields.fldarlamindinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 23-29. A negative value such as -2.25 is stored as 00 00 00 00 02 25 0D, with
    ''' the sign only in the last nibble.
    ''' </summary>
    Public Property fldarlasollinkle() As Decimal
        Get
            Return pvFields.fldarlasollinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 31-37, thirteen digits with three decimals. The largest magnitude that fits
    ''' whole is 9999999999.999.
    ''' </summary>
    Public Property fldarlamindsoinkle() As Decimal
        Get
            Return pvFields.fldarlamindsoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindsoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 39-45, same packing as the other stock quantities.
    ''' </summary>
    Public Property fldarlasollsoinkle() As Decimal
        Get
            Return pvFields.fldarlasollsoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollsoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 47-53. 100 is stored as 00 00 00 01 00 00 0C.
    ''' </summary>
    Public Property fldarlamindmoinkle() As Decimal
        Get
            Return pvFields.fldarlamindmoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindmoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 55-61, same 10.3 digit split.
    ''' </summary>
    Public Property fldarlasollmoinkle() As Decimal
        Get
            Return pvFields.fldarlasollmoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollmoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 63-69, packed with three implied decimals.
    ''' </summary>
    Public Property fldarlaminddiinkle() As Decimal
        Get
            Return pvFields.fldarlaminddiinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlaminddiinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 71-77, same layout as its minimum counterpart just before it.
    ''' </summary>
    Public Property fldarlasolldiinkle() As Decimal
        Get
            Return pvFields.fldarlasolldiinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasolldiinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 79-85.
    ''' </summary>
    Public Property fldarlamindmiinkle() As Decimal
        Get
            Return pvFields.fldarlamindmiinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindmiinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 87-93, with a sign nibble of D for negatives.
    ''' </summary>
    Public Property fldarlasollmiinkle() As Decimal
        Get
            Return pvFields.fldarlasollmiinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollmiinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 95-101.
    ''' </summary>
    Public Property fldarlaminddoinkle() As Decimal
        Get
            Return pvFields.fldarlaminddoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlaminddoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 103-109.
    ''' </summary>
    Public Property fldarlasolldoinkle() As Decimal
        Get
            Return pvFields.fldarlasolldoinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasolldoinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 111-117.
    ''' </summary>
    Public Property fldarlamindfrinkle() As Decimal
        Get
            Return pvFields.fldarlamindfrinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindfrinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 119-125.
    ''' </summary>
    Public Property fldarlasollfrinkle() As Decimal
        Get
            Return pvFields.fldarlasollfrinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollfrinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 127-133.
    ''' </summary>
    Public Property fldarlamindsainkle() As Decimal
        Get
            Return pvFields.fldarlamindsainkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlamindsainkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 135-141, the last of the min and target pairs.
    ''' </summary>
    Public Property fldarlasollsainkle() As Decimal
        Get
            Return pvFields.fldarlasollsainkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlasollsainkle = value
        End Set
    End Property

    ''' <summary>
    ''' Units per pack, 3 packed bytes at offsets 143-145 holding five whole digits. 24 is stored as
    ''' 00 02 4C.
    ''' </summary>
    Public Property fldarlaeinheitengebinde() As Decimal
        Get
            Return pvFields.fldarlaeinheitengebinde
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlaeinheitengebinde = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 147-153, thirteen digits with three decimals.
    ''' </summary>
    Public Property fldarlabestaltinkle() As Decimal
        Get
            Return pvFields.fldarlabestaltinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlabestaltinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 155-161, same packing as the other quantities.
    ''' </summary>
    Public Property fldarlaistinkle() As Decimal
        Get
            Return pvFields.fldarlaistinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlaistinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Four packed bytes at offsets 163-166 holding seven whole digits and a sign nibble. 1234567
    ''' is stored as 12 34 56 7C.
    ''' </summary>
    Public Property fldarlaistdatum() As Decimal
        Get
            Return pvFields.fldarlaistdatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarlaistdatum = value
        End Set
    End Property

    ''' <summary>
    ''' Record offsets 168-174. A negative value keeps its sign only through the D nibble.
    ''' </summary>
    Public Property fldarladiffinkle() As Decimal
        Get
            Return pvFields.fldarladiffinkle
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarladiffinkle = value
        End Set
    End Property

    ''' <summary>
    ''' Twenty-four characters at offsets 176-199. It is padded with blanks on write and trimmed on
    ''' read when TrimStrings is set.
    ''' </summary>
    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Setting it replaces the whole path. The change takes effect at the next btrOpen, the only
    ''' place the path is read.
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
    ''' Read only by btrOpen, so a change made after the file is open does not reach that open file.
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
    ''' btrSetDirectory sends this value, and btrGetDirectory replaces it when its call returns 0.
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
    ''' Returns the live object, not a copy. KBtoVar writes into whatever KeysStruct is set here at
    ''' the time of the call.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Only affects later reads; values already read are not trimmed again.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live FieldsClass. Setting a new one redirects every field property and all later
    ''' reads, so subscribers to the old object's PropertyChanged no longer see record loads.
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

    ''' <summary>
    ''' Holds the count read back after the last btrInsertExtended call.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Values from the last successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Passed as the key number. key0 is the only index whose key bytes are decoded back into Keys.
    ''' With NoCurrencyChange (-1), insert and update skip KBtoVar, because those methods decode
    ''' only for key numbers of 0 or more.
    ''' </summary>
    Public Enum KeyName As Integer
        key0 = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Added to the operation code, so the lock request and the operation travel as one number.
    ''' Single_Wait_Record_Lock with get equal (5) sends 105; Multiple_No_Wait_Record_Lock with step
    ''' next (24) sends 424.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number of the unlock call. 0 releases a single-record lock, -1 releases one
    ''' record of a multiple lock (identified through the Position data buffer), and -2 releases all
    ''' multiple locks.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Sent unchanged as the key number of operation 0 in btrOpen.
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
    ''' Unpacks the key buffer returned by the engine into pvKeys, for key 0 only; any other key
    ''' number leaves pvKeys untouched. Key 0 holds two 3-byte packed segments: bytes 0-2 give the
    ''' article number and bytes 3-5 give the stock number.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        If pKey = 0 Then
            Dim wbyte As Integer
            Dim ix As Integer
            Dim t1 As New System.Text.StringBuilder(3)
            Dim bc As Integer

            ' The first digit comes from the high nibble of byte 5; the loop then puts the low and
            ' high nibbles of bytes 4 and 3 in front. Bytes 00 12 3C at offsets 3-5 give the text
            ' 00123, and so 123.
            bc = CInt((Cmmn_ReadByte(pPtr4, 5) And 240) / 16)
            t1.Insert(0, bc)
            For ix = 2 To 3
                wbyte = Marshal.ReadByte(pPtr4, 6 - ix)
                bc = wbyte And 15
                t1.Insert(0, bc)
                bc = CInt((wbyte And 240) / 16)
                t1.Insert(0, bc)
            Next
            ' No decimal separator is inserted here, since both key segments are whole numbers.
            pvKeys.idx00_key0.sgm01_arlalagernr = Decimal.Parse(t1.ToString)
            bc = Cmmn_ReadByte(pPtr4, 5) And 15
            ' The low nibble of the segment's last byte is the sign. Only 13 (hex D) makes the
            ' value negative; C, F or any other nibble leaves it positive.
            If bc = 13 Then pvKeys.idx00_key0.sgm01_arlalagernr = Decimal.Negate(pvKeys.idx00_key0.sgm01_arlalagernr)
            t1 = New System.Text.StringBuilder(3)
            ' The first segment, at offsets 0-2, is decoded the same way, reading from byte 2 back
            ' to byte 0.
            bc = CInt((Cmmn_ReadByte(pPtr4, 2) And 240) / 16)
            t1.Insert(0, bc)
            For ix = 2 To 3
                wbyte = Marshal.ReadByte(pPtr4, 3 - ix)
                bc = wbyte And 15
                t1.Insert(0, bc)
                bc = CInt((wbyte And 240) / 16)
                t1.Insert(0, bc)
            Next
            ' The text always has five digits, so Decimal.Parse drops the leading zeros: 01234
            ' becomes 1234.
            pvKeys.idx00_key0.sgm00_arlanr = Decimal.Parse(t1.ToString)
            bc = Cmmn_ReadByte(pPtr4, 2) And 15
            If bc = 13 Then pvKeys.idx00_key0.sgm00_arlanr = Decimal.Negate(pvKeys.idx00_key0.sgm00_arlanr)

        End If
    End Sub
    ''' <summary>
    ''' Turns the 200-byte record the engine wrote at pPtr1 into Decimal and String values in
    ''' pvFields. Each packed field is read from its last byte backwards: one digit comes from the
    ''' last byte's high nibble and two from every byte before it, forming a digit string that is
    ''' then parsed, while the last byte's low nibble supplies the sign. Values go through the
    ''' FieldsClass setters, so PropertyChanged fires for each field that differs from the previous
    ''' record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' Copies the whole buffer into a fresh structure using the 200-byte layout. The null
        ' indicator bytes are copied too, but nothing below looks at them.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim t1 As New System.Text.StringBuilder(3)
        ' A 3-byte field yields five digits: the high nibble of byte 2 first, then the low and
        ' high nibbles of bytes 1 and 0, each inserted at the front. Bytes 01 23 4C give 01234,
        ' parsed to 1234.
        Dim bc As Integer = CInt((pvFieldsIntern.ArticleNrBytes(2) And 240) / 16)
        Dim ix As Integer
        Dim wbyte As Integer

        t1.Insert(0, bc)
        ' 3 - ix walks byte 1 and then byte 0, so the string grows leftwards in the same order as
        ' the bytes lie in memory.
        For ix = 2 To 3
            wbyte = pvFieldsIntern.ArticleNrBytes(3 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlanr = Decimal.Parse(t1.ToString)
        bc = pvFieldsIntern.ArticleNrBytes(2) And 15
        ' A sign nibble of 13 (hex D) negates the value; 12 and every other value leave it
        ' positive.
        If bc = 13 Then pvFields.fldarlanr = Decimal.Negate(pvFields.fldarlanr)
        ' Stock number at record offsets 3-5, decoded exactly like the article number.
        t1 = New System.Text.StringBuilder(3)
        bc = CInt((pvFieldsIntern.StockNrBytes(2) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 3
            wbyte = pvFieldsIntern.StockNrBytes(3 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlalagernr = Decimal.Parse(t1.ToString)
        bc = pvFieldsIntern.StockNrBytes(2) And 15
        If bc = 13 Then pvFields.fldarlalagernr = Decimal.Negate(pvFields.fldarlalagernr)
        ' Seven-byte fields give thirteen digits: the high nibble of byte 6, then both nibbles of
        ' bytes 5 down to 0.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.StockOnHandBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.StockOnHandBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        ' The current culture's decimal separator goes in after the tenth digit, leaving three
        ' fraction digits, so Decimal.Parse reads it correctly in any culture. Bytes 00 00 00 00
        ' 01 50 0C give 0000000001500, then 0000000001.500, so 1.5.
        pvFields.fldarlabestinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.StockOnHandBytes(6) And 15
        ' Negation is applied after parsing, so -1.5 comes from the same digits with a final
        ' nibble of D.
        If bc = 13 Then pvFields.fldarlabestinkle = Decimal.Negate(pvFields.fldarlabestinkle)
        ' Minimum stock at offsets 15-21. The null indicator at offset 14 in front of it is
        ' skipped by this decoding.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindinkle = Decimal.Negate(pvFields.fldarlamindinkle)
        ' Target stock at offsets 23-29, with the same 10.3 digit split.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollinkle = Decimal.Negate(pvFields.fldarlasollinkle)
        ' Offsets 31-37. From here on the min and target pairs repeat the same 13-digit decoding;
        ' only the source array and the target property change.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockSoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockSoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindsoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockSoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindsoinkle = Decimal.Negate(pvFields.fldarlamindsoinkle)
        ' Offsets 39-45. Seven zero bytes decode to 0, because a sign nibble of 0 is not 13.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockSoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockSoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollsoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockSoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollsoinkle = Decimal.Negate(pvFields.fldarlasollsoinkle)
        ' Offsets 47-53. The largest value the digits can express is 9999999999.999, which Decimal
        ' holds exactly.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockMoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockMoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindmoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockMoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindmoinkle = Decimal.Negate(pvFields.fldarlamindmoinkle)
        ' Offsets 55-61. Bytes 00 00 00 01 00 00 0C decode to 0000000100000, then 0000000100.000,
        ' so 100.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockMoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockMoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollmoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockMoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollmoinkle = Decimal.Negate(pvFields.fldarlasollmoinkle)
        ' Offsets 63-69. The null indicator at offset 62 is not read, so the digits are parsed
        ' whatever that byte holds.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockDiBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockDiBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlaminddiinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockDiBytes(6) And 15
        If bc = 13 Then pvFields.fldarlaminddiinkle = Decimal.Negate(pvFields.fldarlaminddiinkle)
        ' Offsets 71-77. The StringBuilder's initial capacity is only a starting size; it grows as
        ' digits are inserted, so it does not limit the digit count.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockDiBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockDiBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasolldiinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockDiBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasolldiinkle = Decimal.Negate(pvFields.fldarlasolldiinkle)
        ' Offsets 79-85, same decoding.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockMiBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockMiBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindmiinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockMiBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindmiinkle = Decimal.Negate(pvFields.fldarlamindmiinkle)
        ' Offsets 87-93. Decoding bytes 00 00 00 00 02 25 0D yields 2.25 and then, through the D
        ' nibble, -2.25.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockMiBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockMiBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollmiinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockMiBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollmiinkle = Decimal.Negate(pvFields.fldarlasollmiinkle)
        ' Offsets 95-101.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockDoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockDoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlaminddoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockDoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlaminddoinkle = Decimal.Negate(pvFields.fldarlaminddoinkle)
        ' Offsets 103-109.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockDoBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockDoBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasolldoinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockDoBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasolldoinkle = Decimal.Negate(pvFields.fldarlasolldoinkle)
        ' Offsets 111-117.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockFrBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockFrBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindfrinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockFrBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindfrinkle = Decimal.Negate(pvFields.fldarlamindfrinkle)
        ' Offsets 119-125.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockFrBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockFrBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollfrinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockFrBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollfrinkle = Decimal.Negate(pvFields.fldarlasollfrinkle)
        ' Offsets 127-133.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.MinStockSaBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.MinStockSaBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlamindsainkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.MinStockSaBytes(6) And 15
        If bc = 13 Then pvFields.fldarlamindsainkle = Decimal.Negate(pvFields.fldarlamindsainkle)
        ' Offsets 135-141, the last of the min and target pairs.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.TargetStockSaBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.TargetStockSaBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlasollsainkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.TargetStockSaBytes(6) And 15
        If bc = 13 Then pvFields.fldarlasollsainkle = Decimal.Negate(pvFields.fldarlasollsainkle)
        ' Units per pack at offsets 143-145. Like the article number it is a 3-byte whole number,
        ' so no separator is inserted: 00 02 4C reads as 00024, that is 24.
        t1 = New System.Text.StringBuilder(3)
        bc = CInt((pvFieldsIntern.UnitsPerPackBytes(2) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 3
            wbyte = pvFieldsIntern.UnitsPerPackBytes(3 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlaeinheitengebinde = Decimal.Parse(t1.ToString)
        bc = pvFieldsIntern.UnitsPerPackBytes(2) And 15
        If bc = 13 Then pvFields.fldarlaeinheitengebinde = Decimal.Negate(pvFields.fldarlaeinheitengebinde)
        ' Old stock on hand at offsets 147-153, again thirteen digits with three decimals.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.OldStockOnHandBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.OldStockOnHandBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlabestaltinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.OldStockOnHandBytes(6) And 15
        If bc = 13 Then pvFields.fldarlabestaltinkle = Decimal.Negate(pvFields.fldarlabestaltinkle)
        ' Actual stock at offsets 155-161.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.ActualStockBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.ActualStockBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlaistinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.ActualStockBytes(6) And 15
        If bc = 13 Then pvFields.fldarlaistinkle = Decimal.Negate(pvFields.fldarlaistinkle)
        ' The fourth-from-last field is 4 bytes at offsets 163-166 holding seven whole digits: the
        ' high nibble of byte 3, then both nibbles of bytes 2, 1 and 0. Bytes 12 34 56 7C give
        ' 1234567. No separator is inserted.
        t1 = New System.Text.StringBuilder(4)
        bc = CInt((pvFieldsIntern.ActualStockDateBytes(3) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 4
            wbyte = pvFieldsIntern.ActualStockDateBytes(4 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarlaistdatum = Decimal.Parse(t1.ToString)
        bc = pvFieldsIntern.ActualStockDateBytes(3) And 15
        If bc = 13 Then pvFields.fldarlaistdatum = Decimal.Negate(pvFields.fldarlaistdatum)
        ' Stock difference at offsets 168-174, the last packed field before the filler.
        t1 = New System.Text.StringBuilder(7)
        bc = CInt((pvFieldsIntern.StockDifferenceBytes(6) And 240) / 16)
        t1.Insert(0, bc)
        For ix = 2 To 7
            wbyte = pvFieldsIntern.StockDifferenceBytes(7 - ix)
            bc = wbyte And 15
            t1.Insert(0, bc)
            bc = CInt((wbyte And 240) / 16)
            t1.Insert(0, bc)
        Next
        pvFields.fldarladiffinkle = Decimal.Parse(t1.Insert(10, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        bc = pvFieldsIntern.StockDifferenceBytes(6) And 15
        If bc = 13 Then pvFields.fldarladiffinkle = Decimal.Negate(pvFields.fldarladiffinkle)
        ' The 24 filler characters arrive as they were stored. With trimming on, leading and
        ' trailing white space is removed, so an all-blank filler becomes an empty string.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern.PaddingChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.PaddingChars)
        End If
    End Sub
    ''' <summary>
    ''' Packs pvFields into the engine layout inside pvFieldsIntern and copies it to the 200-byte
    ''' buffer at pPtr2. Each number is formatted with a fixed count of decimals (F0 or F3), its
    ''' non-digit characters are dropped, and the digits are written right to left: the last digit
    ''' shares the final byte with the sign nibble, the rest go two per byte, and unused leading
    ''' bytes are zeroed. Each null indicator byte is set to 0 before its field is written.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim ix As Integer
        Dim wbl1 As String
        Dim bc As Integer
        Dim bx As Integer
        Dim bts As Integer
        ' F0 rounds away any fraction and gives whole digits with an optional leading minus, such
        ' as 1234 or -1234.
        wbl1 = pvFields.fldarlanr.ToString("F0")
        ' The sign nibble is chosen before the minus sign is stripped: hex D for negative, hex C
        ' otherwise.
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        ' Walking from the end keeps the indexes valid while characters are removed. Only
        ' characters Cmmn_IsDigit accepts remain, so -1234 becomes 1234.
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ' ix starts one byte before the last, because the last byte is filled next from the last
        ' digit and the sign.
        ix = 1
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        ' The last digit goes in the high nibble and the sign in the low nibble: for 1234 that is
        ' 4*16 + 12, hex 4C.
        pvFieldsIntern.ArticleNrBytes(2) = CByte(bts + (bx * 16))
        ' bc indexes the next digit still to be placed, moving leftwards two at a time.
        bc = wbl1.Length - 2
        ' Pairs of digits fill the bytes from right to left, the earlier character in the high
        ' nibble: the digits "12" become 1*16 + 2, hex 12. The loop stops once byte 0 is filled
        ' or fewer than two digits remain.
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.ArticleNrBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        ' A single leftover digit fills the low nibble of the next byte, with a zero high nibble:
        ' for 1234 the 1 becomes hex 01 in byte 0, giving 01 23 4C. If ix has already dropped
        ' below 0, leftover digits are left out, so 123456 is stored as 23 45 6C and reads back as
        ' 23456.
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.ArticleNrBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        ' Bytes still in front of the written digits are zeroed, so a shorter value keeps no
        ' digits from the previous record. For 24 in a 3-byte field, byte 0 becomes 00.
        For ix = ix To 0 Step -1
            pvFieldsIntern.ArticleNrBytes(ix) = CByte(&H0)
        Next
        ' Stock number, packed with the same steps into StockNrBytes.
        wbl1 = pvFields.fldarlalagernr.ToString("F0")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 1
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.StockNrBytes(2) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.StockNrBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.StockNrBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.StockNrBytes(ix) = CByte(&H0)
        Next
        ' The null indicator in front of each field is set to 0, which for a Btrieve null
        ' indicator byte means the value is present.
        pvFieldsIntern.z_006_arlabestinkle_nullable = 0
        ' F3 keeps three decimals and rounds any further ones: 1.5 becomes 1.500 and, once the
        ' separator is removed, the digits 1500.
        wbl1 = pvFields.fldarlabestinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ' Seven-byte fields start pairing at byte 5, after the last digit and the sign go into
        ' byte 6. 1500 yields 00 00 00 00 01 50 0C.
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.StockOnHandBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.StockOnHandBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.StockOnHandBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.StockOnHandBytes(ix) = CByte(&H0)
        Next
        ' Minimum stock, packed the same way into offsets 15-21.
        pvFieldsIntern.z_014_arlamindinkle_nullable = 0
        ' Negative values work the same way: -2.25 formats as -2.250, takes sign D and the digits
        ' 2250, and is stored as 00 00 00 00 02 25 0D.
        wbl1 = pvFields.fldarlamindinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockBytes(ix) = CByte(&H0)
        Next
        ' Target stock, offsets 23-29. At most thirteen digits fit, so a value of 10000000000 or
        ' more loses its leading digits when the pairing stops at byte 0.
        pvFieldsIntern.z_022_arlasollinkle_nullable = 0
        ' With three decimals that leaves ten integer digits; 100 formats as 100.000 and is stored
        ' as 00 00 00 01 00 00 0C.
        wbl1 = pvFields.fldarlasollinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockBytes(ix) = CByte(&H0)
        Next
        ' Offsets 31-37. From here on each min and target pair repeats the same F3 packing, only
        ' the source property and the byte array change.
        pvFieldsIntern.z_030_arlamindsoinkle_nullable = 0
        wbl1 = pvFields.fldarlamindsoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockSoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockSoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockSoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockSoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 39-45.
        pvFieldsIntern.z_038_arlasollsoinkle_nullable = 0
        wbl1 = pvFields.fldarlasollsoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockSoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockSoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockSoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockSoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 47-53.
        pvFieldsIntern.z_046_arlamindmoinkle_nullable = 0
        wbl1 = pvFields.fldarlamindmoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockMoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockMoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockMoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockMoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 55-61.
        pvFieldsIntern.z_054_arlasollmoinkle_nullable = 0
        wbl1 = pvFields.fldarlasollmoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockMoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockMoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockMoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockMoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 63-69.
        pvFieldsIntern.z_062_arlaminddiinkle_nullable = 0
        wbl1 = pvFields.fldarlaminddiinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockDiBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockDiBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockDiBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockDiBytes(ix) = CByte(&H0)
        Next
        ' Offsets 71-77.
        pvFieldsIntern.z_070_arlasolldiinkle_nullable = 0
        wbl1 = pvFields.fldarlasolldiinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockDiBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockDiBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockDiBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockDiBytes(ix) = CByte(&H0)
        Next
        ' Offsets 79-85.
        pvFieldsIntern.z_078_arlamindmiinkle_nullable = 0
        wbl1 = pvFields.fldarlamindmiinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockMiBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockMiBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockMiBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockMiBytes(ix) = CByte(&H0)
        Next
        ' Offsets 87-93.
        pvFieldsIntern.z_086_arlasollmiinkle_nullable = 0
        wbl1 = pvFields.fldarlasollmiinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockMiBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockMiBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockMiBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockMiBytes(ix) = CByte(&H0)
        Next
        ' Offsets 95-101.
        pvFieldsIntern.z_094_arlaminddoinkle_nullable = 0
        wbl1 = pvFields.fldarlaminddoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockDoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockDoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockDoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockDoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 103-109.
        pvFieldsIntern.z_102_arlasolldoinkle_nullable = 0
        wbl1 = pvFields.fldarlasolldoinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockDoBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockDoBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockDoBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockDoBytes(ix) = CByte(&H0)
        Next
        ' Offsets 111-117.
        pvFieldsIntern.z_110_arlamindfrinkle_nullable = 0
        wbl1 = pvFields.fldarlamindfrinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockFrBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockFrBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockFrBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockFrBytes(ix) = CByte(&H0)
        Next
        ' Offsets 119-125.
        pvFieldsIntern.z_118_arlasollfrinkle_nullable = 0
        wbl1 = pvFields.fldarlasollfrinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockFrBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockFrBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockFrBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockFrBytes(ix) = CByte(&H0)
        Next
        ' Offsets 127-133.
        pvFieldsIntern.z_126_arlamindsainkle_nullable = 0
        wbl1 = pvFields.fldarlamindsainkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.MinStockSaBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.MinStockSaBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.MinStockSaBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.MinStockSaBytes(ix) = CByte(&H0)
        Next
        ' Offsets 135-141, the last min and target pair.
        pvFieldsIntern.z_134_arlasollsainkle_nullable = 0
        wbl1 = pvFields.fldarlasollsainkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.TargetStockSaBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.TargetStockSaBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.TargetStockSaBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.TargetStockSaBytes(ix) = CByte(&H0)
        Next
        ' Units per pack is a 3-byte whole number at offsets 143-145. It is formatted with F0 and
        ' packed like the article number, so 24 becomes 00 02 4C.
        pvFieldsIntern.z_142_arlaeinheitengebinde_nullable = 0
        wbl1 = pvFields.fldarlaeinheitengebinde.ToString("F0")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 1
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.UnitsPerPackBytes(2) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.UnitsPerPackBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.UnitsPerPackBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.UnitsPerPackBytes(ix) = CByte(&H0)
        Next
        ' Old stock on hand, offsets 147-153, three decimals.
        pvFieldsIntern.z_146_arlabestaltinkle_nullable = 0
        wbl1 = pvFields.fldarlabestaltinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.OldStockOnHandBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.OldStockOnHandBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.OldStockOnHandBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.OldStockOnHandBytes(ix) = CByte(&H0)
        Next
        ' Actual stock, offsets 155-161.
        pvFieldsIntern.z_154_arlaistinkle_nullable = 0
        wbl1 = pvFields.fldarlaistinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.ActualStockBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.ActualStockBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.ActualStockBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.ActualStockBytes(ix) = CByte(&H0)
        Next
        ' The field at offsets 163-166 is a whole number packed into 4 bytes, so F0 is used and up
        ' to seven digits fit.
        pvFieldsIntern.z_162_arlaistdatum_nullable = 0
        wbl1 = pvFields.fldarlaistdatum.ToString("F0")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ' ix starts at 2 because this field has four bytes; 1234567 becomes 12 34 56 7C.
        ix = 2
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.ActualStockDateBytes(3) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.ActualStockDateBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.ActualStockDateBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.ActualStockDateBytes(ix) = CByte(&H0)
        Next
        ' Stock difference, offsets 168-174. A negative difference keeps its sign only through the
        ' D nibble, since the minus is stripped from the digits.
        pvFieldsIntern.z_167_arladiffinkle_nullable = 0
        wbl1 = pvFields.fldarladiffinkle.ToString("F3")
        If wbl1.Chars(0) = "-"c Then
            bts = &HD
        Else
            bts = &HC
        End If
        For bc = wbl1.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(wbl1.Chars(bc)) = False Then
                wbl1 = wbl1.Remove(bc, 1)
            End If
        Next
        ix = 5
        bx = Cmmn_ChrToInt(wbl1.Chars(wbl1.Length - 1))
        pvFieldsIntern.StockDifferenceBytes(6) = CByte(bts + (bx * 16))
        bc = wbl1.Length - 2
        Do While bc > 0 And ix >= 0
            bx = Cmmn_ChrToInt(wbl1.Chars(bc))
            bts = Cmmn_ChrToInt(wbl1.Chars(bc - 1))
            pvFieldsIntern.StockDifferenceBytes(ix) = CByte(bx + (bts * 16))
            ix -= 1
            bc -= 2
        Loop
        If bc >= 0 And ix >= 0 Then
            pvFieldsIntern.StockDifferenceBytes(ix) = CByte(Cmmn_ChrToInt(wbl1.Chars(bc)))
            ix -= 1
        End If
        For ix = ix To 0 Step -1
            pvFieldsIntern.StockDifferenceBytes(ix) = CByte(&H0)
        Next
        ' The filler's null indicator is set to 0 like the numeric ones.
        pvFieldsIntern.z_175_filler_nullable = 0
        ' PadRight brings the filler to at least 24 characters so the fixed 24-char array is
        ' complete; a filler set to Nothing would throw here.
        pvFieldsIntern.PaddingChars = pvFields.fldfiller.PadRight(24).ToCharArray
        ' Copies the finished structure into the unmanaged buffer, which the insert or update call
        ' then sends as the record.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Opens the data file at pvDataPath in the given mode through BTRCALLID, with the owner name
    ''' in the data buffer and the path in the key buffer. Both strings are copied into unmanaged
    ''' memory, zero-terminated, and freed after the call whatever its result. On success the
    ''' position block pvPB carries the open file's state for every later call on this instance.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim lPtr5 As IntPtr
        Dim pvPtrOwner As IntPtr
        ' One character is appended so that the byte count covers a slot that is later overwritten
        ' by the zero terminator.
        Dim pvDtaPL As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvOwnerLen As Short
        Dim pvLen1 As Short
        Dim iResult As Short

        ' The byte count of the path plus that extra character, plus one more: a 10-byte path
        ' gives 11 + 1 = 12 bytes allocated.
        pvLen1 = CShort(System.Text.Encoding.Default.GetByteCount(pvDtaPL) + 1)
        lPtr5 = Marshal.AllocHGlobal(pvLen1)

        ' An owner name made only of spaces counts as blank and is sent as no owner.
        If pvOwnerName.Trim.Length = 0 Then
            pvOwnerLen = 0
            pvPtrOwner = IntPtr.Zero
        Else
            ' Length counts characters, not encoded bytes, and adds one for the terminator. The
            ' engine receives this value as the data buffer length.
            pvOwnerLen = CShort(pvOwnerName.Length + 1)
            pvPtrOwner = Marshal.AllocHGlobal(pvOwnerLen)
            ' Copies the first Length bytes of the encoded owner name; the terminator goes into
            ' the last slot on the next line.
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtrOwner, pvOwnerLen - 1)
            Cmmn_WriteByte(pvPtrOwner, pvOwnerLen - 1, 0)
        End If
        ' Copies the path together with the appended character: 11 bytes in the 10-byte example.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDtaPL), 0, lPtr5, pvLen1 - 1)
        ' Writes the zero over the appended character at offset pvLen1 - 2 (10 in the example), so
        ' the engine reads just the path followed by a terminator.
        Cmmn_WriteByte(lPtr5, pvLen1 - 2, 0)
        ' Operation 0 is open. The key length is fixed at 255 and the mode travels as the key
        ' number.
        iResult = BTRCALLID(CShort(&H0), pvPB, pvPtrOwner, pvOwnerLen, lPtr5, 255S, CShort(Mode), ClientId)
        ' The owner buffer exists only when a length was set, so only then is it freed.
        If pvOwnerLen > 0 Then Marshal.FreeHGlobal(pvPtrOwner)
        Marshal.FreeHGlobal(lPtr5)
        Return iResult
    End Function

    ''' <summary>
    ''' Same buffer handling as the overload above; only the engine call differs, so any change to
    ''' the path or owner encoding has to be made in both overloads.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim lPtr5 As IntPtr
        Dim pvPtrOwner As IntPtr
        Dim pvDtaPL As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvOwnerLen As Short
        Dim pvLen1 As Short
        Dim iResult As Short

        pvLen1 = CShort(System.Text.Encoding.Default.GetByteCount(pvDtaPL) + 1)
        lPtr5 = Marshal.AllocHGlobal(pvLen1)

        If pvOwnerName.Trim.Length = 0 Then
            pvOwnerLen = 0
            pvPtrOwner = IntPtr.Zero
        Else
            pvOwnerLen = CShort(pvOwnerName.Length + 1)
            pvPtrOwner = Marshal.AllocHGlobal(pvOwnerLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtrOwner, pvOwnerLen - 1)
            Cmmn_WriteByte(pvPtrOwner, pvOwnerLen - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDtaPL), 0, lPtr5, pvLen1 - 1)
        Cmmn_WriteByte(lPtr5, pvLen1 - 2, 0)
        ' Operation 0 through BTRCALL, without a client id.
        iResult = BTRCALL(CShort(&H0), pvPB, pvPtrOwner, pvOwnerLen, lPtr5, 255S, CShort(Mode))
        If pvOwnerLen > 0 Then Marshal.FreeHGlobal(pvPtrOwner)
        Marshal.FreeHGlobal(lPtr5)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 1 closes the file held in pvPB. No buffers are allocated, so nothing needs
    ''' freeing.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(&H1), pvPB, Nothing, CShort(0), IntPtr.Zero, CShort(0), CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' Close through BTRCALL without a client id, using the same position block.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Return BTRCALL(CShort(&H1), pvPB, Nothing, CShort(0), IntPtr.Zero, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' Packs pvFields with StructtoDB and inserts it with operation 2. The key buffer is left
    ''' uninitialised for the engine to fill. On success with a key number of 0 or more, KBtoVar
    ''' reads that buffer, which updates pvKeys only for key 0. Both buffers are freed on every
    ''' path.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Matches the 200-byte size of FieldsClass_priv.
        Dim BufferLength As Short = 200S
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        ' Must run before the call, because the buffer holds no record until it does.
        StructtoDB(lPtr1)
        iResult = BTRCALLID(CShort(&H2), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr), ClientId)
        ' Negative key numbers such as NoCurrencyChange skip the decode, as does any failed
        ' insert, leaving pvKeys as it was.
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim BufferLength As Short = 200S
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        StructtoDB(lPtr1)
        iResult = BTRCALL(CShort(&H2), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr))
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 3 rewrites the current record of pvPB with the packed pvFields. Key handling and
    ''' buffer freeing match btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim BufferLength As Short = 200S
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        StructtoDB(lPtr1)
        iResult = BTRCALLID(CShort(&H3), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same update through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim BufferLength As Short = 200S
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        StructtoDB(lPtr1)
        iResult = BTRCALL(CShort(&H3), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr))
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 4 deletes the current record of pvPB. pvFields and pvKeys keep the deleted values.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(&H4), pvPB, Nothing, CShort(0), IntPtr.Zero, CShort(0), CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' Delete through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Return BTRCALL(CShort(&H4), pvPB, Nothing, CShort(0), IntPtr.Zero, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' No-lock form: NoRecordLock adds 0, so plain operation 5 is sent.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get equal.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Builds the key buffer with VartoKB for the key number, requests the record whose key equals
    ''' it (operation 5 plus Lock_Bias), and on success unpacks the record into pvFields and the
    ''' returned key into pvKeys. On failure neither is touched, and both buffers are freed either
    ''' way.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        ' Lock_Bias is added to the operation: Single_No_Wait_Record_Lock gives 205.
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 5S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            ' BufferLength is the allocated size, not a length returned by the engine; DBtoStruct
            ' always reads the full 200-byte layout.
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same get equal through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 5S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 6 plus Lock_Bias. VartoKB rebuilds the key buffer on each call rather than reusing
    ''' the previous call's bytes. On success pvFields and pvKeys are refreshed.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Get next through BTRCALL, same steps.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function


    ''' <summary>
    ''' No-lock get next; sends plain operation 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id get next.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. With a zero KeyBuffer this method
    ''' allocates pbKBL bytes, fills them with VartoKB and hands the pointer back; a nonzero
    ''' KeyBuffer is passed on as is, holding whatever the engine left there. Only the data buffer
    ''' is freed here, so the caller owns KeyBuffer and must free it. These overloads never update
    ''' pvKeys.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The ByRef assignment passes the new buffer back to the caller for the following
            ' calls.
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        Else
            ' No VartoKB on this path: the key bytes from the previous call go back to the engine
            ' unchanged.
            iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        End If
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same as above through BTRCALL, with the same ownership rule for KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iResult = BTRCALL(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr))
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        Else
            iResult = BTRCALL(CShort(CShort(Lock_Bias) + 6S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr))
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        End If
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form of the KeyBuffer get next.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of the KeyBuffer get next.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus Lock_Bias, with the key rebuilt by VartoKB; on success pvFields and pvKeys
    ''' are refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Get previous through BTRCALL, same steps.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock get previous; sends plain operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id get previous.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-held key buffer version of get previous. It is allocated and filled only when
    ''' KeyBuffer is zero, is never freed here, and pvKeys is not updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        Else
            iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        End If
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same as above through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            iResult = BTRCALL(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr))
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        Else
            iResult = BTRCALL(CShort(CShort(Lock_Bias) + 7S), pvPB, lPtr1, BufferLength, KeyBuffer, pbKBL, CShort(Key_nr))
            If iResult = 0 Then
                DBtoStruct(lPtr1, BufferLength)
            End If
        End If
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form of the KeyBuffer get previous.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of the KeyBuffer get previous.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' No-lock get greater; sends plain operation 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id get greater.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus Lock_Bias: VartoKB builds the search key, and on success the record and its
    ''' key replace pvFields and pvKeys. With Single_Wait_Record_Lock this sends 108.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 8S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Get greater through BTRCALL, same steps.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 8S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get greater than or equal.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus Lock_Bias, with the same key build and decoding as get equal.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 9S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 9S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get less than.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus Lock_Bias; Multiple_Wait_Record_Lock gives 310. On success pvFields and
    ''' pvKeys are refreshed.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 10S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 10S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get less than or equal.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus Lock_Bias, with the same key build and decoding as the other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 11S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 11S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get first.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus Lock_Bias. No VartoKB runs: the key buffer is output only, left
    ''' uninitialised and filled by the engine with the first key of the chosen index, which KBtoVar
    ''' then decodes.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 12S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 12S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get last.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus Lock_Bias. As with get first, the key buffer is output only and is decoded
    ''' into pvKeys after success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 13S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 13S), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            DBtoStruct(lPtr1, BufferLength)
            KBtoVar(pvPtr, CShort(Key_nr))

        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. On success the first ten bytes of the data buffer are read:
    ''' record length (2 bytes), page size (2), number of indexes (1), file version (1) and record
    ''' count (4).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        ' The key buffer is passed to the engine but not read afterwards.
        iResult = BTRCALL(CShort(&HF), pvPB, lPtr1, BufferLength, pvPtr, pbKBL, CShort(-1))
        ' Each field is guarded separately, so after a failure StatInformation keeps every earlier
        ' value.
        If iResult = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(lPtr1, 0)
        If iResult = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(lPtr1, 2)
        If iResult = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lPtr1, 4)
        If iResult = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(lPtr1, 5)
        If iResult = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(lPtr1, 6)
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 17 with no position block; the key buffer carries pvDirectory, zero-terminated and
    ''' encoded with Encoding.Default, the same encoding btrOpen uses for the path.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim pvPtrDir As IntPtr
        Dim iResult As Short

        ' Size is the byte count plus one for the terminator.
        pvPtrDir = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        ' The zero terminator goes right after the copied bytes, into the extra byte allocated
        ' above.
        Cmmn_WriteByte(pvPtrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' An empty directory still sends a one-byte buffer holding just the terminator.
        iResult = BTRCALLID(CShort(&H11), CType(Nothing, Byte()), IntPtr.Zero, CShort(0), pvPtrDir, CShort(0), CShort(0), ClientId)
        Marshal.FreeHGlobal(pvPtrDir)
        Return iResult
    End Function

    ''' <summary>
    ''' Same set directory through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pvPtrDir As IntPtr
        Dim iResult As Short

        pvPtrDir = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvPtrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        iResult = BTRCALL(CShort(&H11), CType(Nothing, Byte()), IntPtr.Zero, CShort(0), pvPtrDir, CShort(0), CShort(0))
        Marshal.FreeHGlobal(pvPtrDir)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr as the key number. The engine writes a zero-terminated
    ''' directory into the 255-byte key buffer, which is read as ANSI into pvDirectory when the call
    ''' returns 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim pvPtrDir As IntPtr
        Dim iResult As Short

        pvPtrDir = Marshal.AllocHGlobal(pbKBL)
        iResult = BTRCALLID(CShort(&H12), CType(Nothing, Byte()), IntPtr.Zero, CShort(0), pvPtrDir, pbKBL, Disk_Drive_nr, ClientId)
        If iResult = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvPtrDir)

        Marshal.FreeHGlobal(pvPtrDir)
        Return iResult
    End Function

    ''' <summary>
    ''' Same get directory through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pvPtrDir As IntPtr
        Dim iResult As Short

        pvPtrDir = Marshal.AllocHGlobal(pbKBL)
        iResult = BTRCALL(CShort(&H12), CType(Nothing, Byte()), IntPtr.Zero, CShort(0), pvPtrDir, pbKBL, Disk_Drive_nr)
        If iResult = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvPtrDir)

        Marshal.FreeHGlobal(pvPtrDir)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 22 returns the 4-byte position of the current record into the memory Position
    ''' points to. Nothing is allocated here, so the caller must supply at least 4 bytes there.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(&H16), pvPB, Position, CShort(4), IntPtr.Zero, CShort(0), CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' Same get position through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return BTRCALL(CShort(&H16), pvPB, Position, CShort(4), IntPtr.Zero, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get direct record.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the record at a position obtained from btrGetPosition (operation 23 plus Lock_Bias).
    ''' The 4 bytes at Position are copied to the start of the data buffer, where the engine reads
    ''' them, and the record overwrites them on success. Only pvFields is updated; pvKeys is not.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        ' Position is read, not passed on, so the caller's 4-byte block is left unchanged.
        Cmmn_WriteInt32(lPtr1, 0, Cmmn_ReadInt32(Position, 0))
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 23S), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same direct read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(lPtr1, 0, Cmmn_ReadInt32(Position, 0))
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 23S), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of step next.
    ''' </summary>
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus Lock_Bias steps to the next record in physical order. There is no key
    ''' buffer or key number, so only pvFields changes.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 24S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same step next through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 24S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 27 with UnlockKey as the key number. A nonzero Position is sent as a 4-byte data
    ''' buffer, which is what releasing one record of a multiple lock uses; a zero pointer sends
    ''' length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim iResult As Short
        Dim pvLen777 As Short
        ' Nothing for an IntPtr is IntPtr.Zero, so both tests check for the zero pointer.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvLen777 = CShort(0)
        Else
            pvLen777 = CShort(4)
        End If
        iResult = BTRCALLID(CShort(&H1B), pvPB, Position, pvLen777, IntPtr.Zero, CShort(0), CShort(UnlockKey), ClientId)
        Return iResult
    End Function

    ''' <summary>
    ''' Same unlock through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim iResult As Short
        Dim pvLen777 As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pvLen777 = CShort(0)
        Else
            pvLen777 = CShort(4)
        End If
        iResult = BTRCALL(CShort(&H1B), pvPB, Position, pvLen777, IntPtr.Zero, CShort(0), CShort(UnlockKey))
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 30 with no data or key buffer, acting on the file held in pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(&H1E), pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, CShort(0), CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' Clear owner through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Return BTRCALL(CShort(&H1E), pvPB, IntPtr.Zero, CShort(0), IntPtr.Zero, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of step first.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus Lock_Bias reads the first record in physical order into pvFields; keys are
    ''' not touched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 33S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same step first through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 33S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of step last.
    ''' </summary>
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus Lock_Bias reads the last record in physical order into pvFields.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 34S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same step last through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 34S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of step previous.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus Lock_Bias steps back one record in physical order; only pvFields changes.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 35S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same step previous through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 35S), pvPB, lPtr1, BufferLength, IntPtr.Zero, CShort(0), CShort(0))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Inserts the records of Fields_ext in a single operation 40 call. The buffer allows 202 bytes
    ''' per record (a 2-byte length plus the 200-byte record) plus a 2-byte count, so 3 records need
    ''' 202 * 3 + 2 = 608 bytes. VartoDB_ext runs on that buffer before the call, and afterwards the
    ''' first two bytes are read as the number inserted.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' If Fields_ext is Nothing this line throws before anything is allocated. Above 162
        ' records the size no longer fits a Short: 202 * 163 + 2 = 32928.
        Dim BufferLength As Short = CShort(&HCA * pvFieldsExtr.Length + 2)
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoDB_ext(lPtr1)
        iResult = BTRCALLID(CShort(&H28), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr), ClientId)
        ' KBtoVar sees the key of the record the engine reports back, not one from each record
        ' sent.
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        ' Read on every outcome, so a failed call also updates AmountInserted from the first two
        ' bytes.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr1, 0)
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same extended insert through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim BufferLength As Short = CShort(&HCA * pvFieldsExtr.Length + 2)
        Dim lPtr1 As IntPtr
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoDB_ext(lPtr1)
        iResult = BTRCALL(CShort(&H28), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr))
        If Key_nr >= CShort(KeyName.key0) AndAlso iResult = 0 Then
            KBtoVar(lPtr5, CShort(Key_nr))

        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr1, 0)
        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' No-lock form; sends plain operation 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No-lock, no-client-id form of get by percentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus Lock_Bias, with Percentage written as a 16-bit value at the start of the
    ''' data buffer; on success the record overwrites it and is unpacked into pvFields.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(lPtr1, 0, Percentage)
        Dim iResult As Short
        iResult = BTRCALLID(CShort(CShort(Lock_Bias) + 44S), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Same get by percentage through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim lPtr1 As IntPtr
        Dim BufferLength As Short = 200S
        lPtr1 = Marshal.AllocHGlobal(BufferLength)
        Dim lPtr5 As IntPtr
        lPtr5 = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(lPtr1, 0, Percentage)
        Dim iResult As Short
        iResult = BTRCALL(CShort(CShort(Lock_Bias) + 44S), pvPB, lPtr1, BufferLength, lPtr5, pbKBL, CShort(Key_nr))
        If iResult = 0 Then DBtoStruct(lPtr1, BufferLength)

        Marshal.FreeHGlobal(lPtr5)
        Marshal.FreeHGlobal(lPtr1)
        Return iResult
    End Function

    ''' <summary>
    ''' Operation 45: VartoKB builds the key, and on success the engine's 16-bit percentage is read
    ''' from the start of a 4-byte data buffer into Percentage, which keeps its old value on
    ''' failure.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim PosBlock As IntPtr
        Dim PosBlockLength As Short
        PosBlockLength = 4S
        PosBlock = Marshal.AllocHGlobal(PosBlockLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALLID(CShort(&H2D), pvPB, PosBlock, PosBlockLength, pvPtr, pbKBL, CShort(Key_nr), ClientId)
        If iResult = 0 Then
            Percentage = Cmmn_ReadInt16(PosBlock, 0)
        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(PosBlock)
        Return iResult
    End Function

    ''' <summary>
    ''' Same find percentage through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim PosBlock As IntPtr
        Dim PosBlockLength As Short
        PosBlockLength = 4S
        PosBlock = Marshal.AllocHGlobal(PosBlockLength)
        Dim pvPtr As IntPtr
        pvPtr = Marshal.AllocHGlobal(pbKBL)
        Dim iResult As Short
        VartoKB(pvPtr, CShort(Key_nr))
        iResult = BTRCALL(CShort(&H2D), pvPB, PosBlock, PosBlockLength, pvPtr, pbKBL, CShort(Key_nr))
        If iResult = 0 Then
            Percentage = Cmmn_ReadInt16(PosBlock, 0)
        End If
        Marshal.FreeHGlobal(pvPtr)
        Marshal.FreeHGlobal(PosBlock)
        Return iResult
    End Function

    ''' <summary>
    ''' Decoded key values per index. Only key 0 exists here, with one property per key segment.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeyZero
        Public Property idx00_key0() As KeyZero
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeyZero)
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Article number then stock number, the order of the two 3-byte segments in the key
        ''' buffer; both start at 0 until KBtoVar fills them.
        ''' </summary>
        Public Class KeyZero
            Private sgm00_arlanr_priv As Decimal = System.Convert.ToDecimal(0)
            Public Property sgm00_arlanr() As Decimal
                Get
                    Return sgm00_arlanr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arlanr_priv = value
                End Set
            End Property

            Private sgm01_arlalagernr_priv As Decimal = System.Convert.ToDecimal(0)
            Public Property sgm01_arlalagernr() As Decimal
                Get
                    Return sgm01_arlalagernr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_arlalagernr_priv = value
                End Set
            End Property

        End Class


    End Class

    ''' <summary>
    ''' Pack 1 and Size 200 fix the byte layout the engine reads and writes: each field follows the
    ''' previous one with no gaps, and the offsets in the null byte names match, for instance z_006
    ''' at offset 6 after two 3-byte fields. The 24 filler chars marshal as single bytes under the
    ''' default ANSI char set, filling offsets 176-199.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=200)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Offsets 0-2: five packed digits and a sign nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ArticleNrBytes() As Byte
        ''' <summary>
        ''' Offsets 3-5, same packing.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend StockNrBytes() As Byte
        ''' <summary>
        ''' Null indicator for the field after it. StructtoDB writes 0 here and DBtoStruct ignores
        ''' it.
        ''' </summary>
        Friend z_006_arlabestinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 7-13: thirteen packed digits with three implied decimals and a sign nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend StockOnHandBytes() As Byte
        Friend z_014_arlamindinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 15-21.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockBytes() As Byte
        Friend z_022_arlasollinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 23-29.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockBytes() As Byte
        Friend z_030_arlamindsoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 31-37.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockSoBytes() As Byte
        Friend z_038_arlasollsoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 39-45.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockSoBytes() As Byte
        Friend z_046_arlamindmoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 47-53.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockMoBytes() As Byte
        Friend z_054_arlasollmoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 55-61.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockMoBytes() As Byte
        Friend z_062_arlaminddiinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 63-69.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockDiBytes() As Byte
        Friend z_070_arlasolldiinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 71-77.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockDiBytes() As Byte
        Friend z_078_arlamindmiinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 79-85.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockMiBytes() As Byte
        Friend z_086_arlasollmiinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 87-93.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockMiBytes() As Byte
        Friend z_094_arlaminddoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 95-101.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockDoBytes() As Byte
        Friend z_102_arlasolldoinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 103-109.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockDoBytes() As Byte
        Friend z_110_arlamindfrinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 111-117.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockFrBytes() As Byte
        Friend z_118_arlasollfrinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 119-125.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockFrBytes() As Byte
        Friend z_126_arlamindsainkle_nullable As Byte
        ''' <summary>
        ''' Offsets 127-133.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend MinStockSaBytes() As Byte
        Friend z_134_arlasollsainkle_nullable As Byte
        ''' <summary>
        ''' Offsets 135-141.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend TargetStockSaBytes() As Byte
        Friend z_142_arlaeinheitengebinde_nullable As Byte
        ''' <summary>
        ''' Offsets 143-145: five whole digits and a sign nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend UnitsPerPackBytes() As Byte
        Friend z_146_arlabestaltinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 147-153.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend OldStockOnHandBytes() As Byte
        Friend z_154_arlaistinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 155-161.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend ActualStockBytes() As Byte
        Friend z_162_arlaistdatum_nullable As Byte
        ''' <summary>
        ''' Offsets 163-166: seven whole digits and a sign nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ActualStockDateBytes() As Byte
        Friend z_167_arladiffinkle_nullable As Byte
        ''' <summary>
        ''' Offsets 168-174.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend StockDifferenceBytes() As Byte
        ''' <summary>
        ''' Null indicator at offset 175, in front of the filler.
        ''' </summary>
        Friend z_175_filler_nullable As Byte
        ''' <summary>
        ''' Offsets 176-199; StructtoDB assigns a new array here on every write.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=24)> _
        Friend PaddingChars() As System.Char

        ''' <summary>
        ''' Creates each byte array at its SizeConst length; ReDim takes the upper bound, so ReDim
        ''' x(6) makes 7 bytes. StructtoDB writes into these arrays before any read has replaced
        ''' them. PaddingChars is left out because StructtoDB always assigns a fresh array to it.
        ''' </summary>
        Friend Sub initi()

            ReDim ArticleNrBytes(2)
            ReDim StockNrBytes(2)
            ReDim StockOnHandBytes(6)
            ReDim MinStockBytes(6)
            ReDim TargetStockBytes(6)
            ReDim MinStockSoBytes(6)
            ReDim TargetStockSoBytes(6)
            ReDim MinStockMoBytes(6)
            ReDim TargetStockMoBytes(6)
            ReDim MinStockDiBytes(6)
            ReDim TargetStockDiBytes(6)
            ReDim MinStockMiBytes(6)
            ReDim TargetStockMiBytes(6)
            ReDim MinStockDoBytes(6)
            ReDim TargetStockDoBytes(6)
            ReDim MinStockFrBytes(6)
            ReDim TargetStockFrBytes(6)
            ReDim MinStockSaBytes(6)
            ReDim TargetStockSaBytes(6)
            ReDim UnitsPerPackBytes(2)
            ReDim OldStockOnHandBytes(6)
            ReDim ActualStockBytes(6)
            ReDim ActualStockDateBytes(3)
            ReDim StockDifferenceBytes(6)

        End Sub
    End Structure

    ''' <summary>
    ''' Managed record values with change notification. Each setter stores the value and raises
    ''' PropertyChanged only when it really changes, so a record load through DBtoStruct raises one
    ''' event per field that differs from the previous record.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Every numeric field starts at 0, which StructtoDB packs as all zero digits with sign C.
        ''' </summary>
        Private fldarlanr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlanr() As Decimal
            Get
                Return fldarlanr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal.Compare ignores scale, so setting 1.00 over 1.0 raises no event and
                ' keeps the stored 1.0.
                If Decimal.Compare(fldarlanr_priv, value) <> 0 Then
                    fldarlanr_priv = value
                    OnPropertyChanged("fldarlanr")
                End If
            End Set
        End Property

        Private fldarlalagernr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlalagernr() As Decimal
            Get
                Return fldarlalagernr_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlalagernr_priv, value) <> 0 Then
                    fldarlalagernr_priv = value
                    OnPropertyChanged("fldarlalagernr")
                End If
            End Set
        End Property

        Private fldarlabestinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlabestinkle() As Decimal
            Get
                Return fldarlabestinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlabestinkle_priv, value) <> 0 Then
                    fldarlabestinkle_priv = value
                    OnPropertyChanged("fldarlabestinkle")
                End If
            End Set
        End Property

        Private fldarlamindinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindinkle() As Decimal
            Get
                Return fldarlamindinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindinkle_priv, value) <> 0 Then
                    fldarlamindinkle_priv = value
                    OnPropertyChanged("fldarlamindinkle")
                End If
            End Set
        End Property

        Private fldarlasollinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollinkle() As Decimal
            Get
                Return fldarlasollinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollinkle_priv, value) <> 0 Then
                    fldarlasollinkle_priv = value
                    OnPropertyChanged("fldarlasollinkle")
                End If
            End Set
        End Property

        Private fldarlamindsoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindsoinkle() As Decimal
            Get
                Return fldarlamindsoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindsoinkle_priv, value) <> 0 Then
                    fldarlamindsoinkle_priv = value
                    OnPropertyChanged("fldarlamindsoinkle")
                End If
            End Set
        End Property

        Private fldarlasollsoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollsoinkle() As Decimal
            Get
                Return fldarlasollsoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollsoinkle_priv, value) <> 0 Then
                    fldarlasollsoinkle_priv = value
                    OnPropertyChanged("fldarlasollsoinkle")
                End If
            End Set
        End Property

        Private fldarlamindmoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindmoinkle() As Decimal
            Get
                Return fldarlamindmoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindmoinkle_priv, value) <> 0 Then
                    fldarlamindmoinkle_priv = value
                    OnPropertyChanged("fldarlamindmoinkle")
                End If
            End Set
        End Property

        Private fldarlasollmoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollmoinkle() As Decimal
            Get
                Return fldarlasollmoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollmoinkle_priv, value) <> 0 Then
                    fldarlasollmoinkle_priv = value
                    OnPropertyChanged("fldarlasollmoinkle")
                End If
            End Set
        End Property

        Private fldarlaminddiinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlaminddiinkle() As Decimal
            Get
                Return fldarlaminddiinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlaminddiinkle_priv, value) <> 0 Then
                    fldarlaminddiinkle_priv = value
                    OnPropertyChanged("fldarlaminddiinkle")
                End If
            End Set
        End Property

        Private fldarlasolldiinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasolldiinkle() As Decimal
            Get
                Return fldarlasolldiinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasolldiinkle_priv, value) <> 0 Then
                    fldarlasolldiinkle_priv = value
                    OnPropertyChanged("fldarlasolldiinkle")
                End If
            End Set
        End Property

        Private fldarlamindmiinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindmiinkle() As Decimal
            Get
                Return fldarlamindmiinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindmiinkle_priv, value) <> 0 Then
                    fldarlamindmiinkle_priv = value
                    OnPropertyChanged("fldarlamindmiinkle")
                End If
            End Set
        End Property

        Private fldarlasollmiinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollmiinkle() As Decimal
            Get
                Return fldarlasollmiinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollmiinkle_priv, value) <> 0 Then
                    fldarlasollmiinkle_priv = value
                    OnPropertyChanged("fldarlasollmiinkle")
                End If
            End Set
        End Property

        Private fldarlaminddoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlaminddoinkle() As Decimal
            Get
                Return fldarlaminddoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlaminddoinkle_priv, value) <> 0 Then
                    fldarlaminddoinkle_priv = value
                    OnPropertyChanged("fldarlaminddoinkle")
                End If
            End Set
        End Property

        Private fldarlasolldoinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasolldoinkle() As Decimal
            Get
                Return fldarlasolldoinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasolldoinkle_priv, value) <> 0 Then
                    fldarlasolldoinkle_priv = value
                    OnPropertyChanged("fldarlasolldoinkle")
                End If
            End Set
        End Property

        Private fldarlamindfrinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindfrinkle() As Decimal
            Get
                Return fldarlamindfrinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindfrinkle_priv, value) <> 0 Then
                    fldarlamindfrinkle_priv = value
                    OnPropertyChanged("fldarlamindfrinkle")
                End If
            End Set
        End Property

        Private fldarlasollfrinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollfrinkle() As Decimal
            Get
                Return fldarlasollfrinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollfrinkle_priv, value) <> 0 Then
                    fldarlasollfrinkle_priv = value
                    OnPropertyChanged("fldarlasollfrinkle")
                End If
            End Set
        End Property

        Private fldarlamindsainkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlamindsainkle() As Decimal
            Get
                Return fldarlamindsainkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlamindsainkle_priv, value) <> 0 Then
                    fldarlamindsainkle_priv = value
                    OnPropertyChanged("fldarlamindsainkle")
                End If
            End Set
        End Property

        Private fldarlasollsainkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlasollsainkle() As Decimal
            Get
                Return fldarlasollsainkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlasollsainkle_priv, value) <> 0 Then
                    fldarlasollsainkle_priv = value
                    OnPropertyChanged("fldarlasollsainkle")
                End If
            End Set
        End Property

        Private fldarlaeinheitengebinde_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlaeinheitengebinde() As Decimal
            Get
                Return fldarlaeinheitengebinde_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlaeinheitengebinde_priv, value) <> 0 Then
                    fldarlaeinheitengebinde_priv = value
                    OnPropertyChanged("fldarlaeinheitengebinde")
                End If
            End Set
        End Property

        Private fldarlabestaltinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlabestaltinkle() As Decimal
            Get
                Return fldarlabestaltinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlabestaltinkle_priv, value) <> 0 Then
                    fldarlabestaltinkle_priv = value
                    OnPropertyChanged("fldarlabestaltinkle")
                End If
            End Set
        End Property

        Private fldarlaistinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlaistinkle() As Decimal
            Get
                Return fldarlaistinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlaistinkle_priv, value) <> 0 Then
                    fldarlaistinkle_priv = value
                    OnPropertyChanged("fldarlaistinkle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Whole number packed into 4 bytes on write, so only seven digits survive the round trip.
        ''' </summary>
        Private fldarlaistdatum_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarlaistdatum() As Decimal
            Get
                Return fldarlaistdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarlaistdatum_priv, value) <> 0 Then
                    fldarlaistdatum_priv = value
                    OnPropertyChanged("fldarlaistdatum")
                End If
            End Set
        End Property

        Private fldarladiffinkle_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldarladiffinkle() As Decimal
            Get
                Return fldarladiffinkle_priv
            End Get
            Set(ByVal value As Decimal)
                If Decimal.Compare(fldarladiffinkle_priv, value) <> 0 Then
                    fldarladiffinkle_priv = value
                    OnPropertyChanged("fldarladiffinkle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts empty; StructtoDB pads it to 24 blanks on write.
        ''' </summary>
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so switching
                ' between them raises no event.
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised from OnPropertyChanged by every setter above, with the property's own name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so code in this assembly and in derived classes can raise a
        ''' notification for any property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

End Class
