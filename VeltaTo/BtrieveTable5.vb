' Wraps one Btrieve file whose 102-byte records hold a three-character ShortName, a packed-decimal
' LineNumber, a packed-decimal fldbdrasqlrabattstaffel and a 92-character filler, and exposes them
' as .NET properties. Each operation allocates unmanaged data and key buffers, passes them with an
' operation code and the shared position block pvPB to BTRCALL (or to BTRCALLID in the ClientId
' overloads), and frees them afterwards. A read that returns status 0 goes through DBtoStruct,
' which marshals the buffer into FieldsClass_priv and decodes it into pvFields; inserts and
' updates go the other way through StructtoDB. Key-based reads also pass the key buffer through
' VartoKB before the call and through KBtoVar after it. btrOpen has to succeed first, because pvPB
' carries the open file from call to call until btrClose.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class BtrieveTable5

    ' Classstructure for fields
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=1, Size:=102, CharSet:=CharSet.Ansi)> _
      Friend Structure FieldsClass_priv

        ''' <summary>
        ''' The record layout is fixed by the Sequential, Pack 1 attribute: ShortName at bytes 0-2,
        ''' LineNumber 3-5, a nullable flag at 6, DiscountScaleBytes 7-8, a nullable flag at 9 and
        ''' the filler at 10-101. That adds up to 3+3+1+2+1+92 = 102, which matches Size and the
        ''' 102-byte data buffer every record call allocates. With CharSet.Ansi each Char takes one
        ''' byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortNameChars() As Char

        ''' <summary>
        ''' Holds five packed-decimal digits and a sign nibble. Bytes 0 and 1 carry two digits each,
        ''' high nibble first. Byte 2 carries the lowest digit in its high nibble and the sign in
        ''' its low nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend LineNumberBytes() As Byte

        ' bdrasqlrabattstaffel (Nullable)
        Friend z_006_bdrasqlrabattstaffel_nullable As Byte

        ''' <summary>
        ''' Uses the same packing as LineNumberBytes, but over two bytes: three digits followed by
        ''' the sign nibble.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend DiscountScaleBytes() As Byte

        ' filler (Nullable)
        Friend z_009_filler_nullable As Byte

        ''' <summary>
        ''' The filler text, 92 ANSI characters, filling the record out to 102 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=92)> _
        Friend FillerChars() As Char

        ''' <summary>
        ''' Sizes the two packed arrays to 3 and 2 elements. StructtoDB writes into them by index
        ''' and never allocates them, so every constructor calls this before any insert or update.
        ''' </summary>
        Friend Sub initi()
            ReDim LineNumberBytes(2)
            ReDim DiscountScaleBytes(1)
        End Sub

    End Structure

    ''' <summary>
    ''' The 128-byte position block. It is passed to every call except the directory ones, so the
    ''' same instance must carry the open file from btrOpen through to btrClose.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length used for every key buffer this class allocates, and also as the key length
    ''' passed to the engine.
    ''' </summary>
    Private pbKBL As Short = 255

    Private pvStBld As New System.Text.StringBuilder
    Private pvaBt(91) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    Private pvPtr As IntPtr

    Private pvPtr2 As IntPtr

    Private pvGC As GCHandle

    'Conrtol Information
    Private pvDataPath As String = "k:\testkassedemo\psql\kabdrasql.mkd"
    ''' <summary>
    ''' Read by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' An owner that is empty or only whitespace makes btrOpen pass a null owner pointer with
    ''' length 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Exposed through Keys; the shown code here never writes to it.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' When True, DBtoStruct trims the two text fields it reads. Writes always pad to full width
    ''' either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Holds the current record: DBtoStruct overwrites it after each successful read, and
    ''' StructtoDB serialises it for insert and update.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It stays Nothing until Fields_ext is set, and
    ''' btrInsertExtended reads its Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Staging copy used for marshaling only. It is reused across calls, so its arrays keep the
    ''' sizes initi gave them.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Only AmountInserted is written, by btrInsertExtended.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat on status 0; otherwise it keeps its previous values.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo


    ''' <summary>
    ''' btrUnlock sends this value as the key number of operation 27.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' btrOpen sends the mode as the key number of operation 0, so these negative values reach the
    ''' engine unchanged.
    ''' </summary>
    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' The lock value is added to the base operation code. For example, btrGetEqual with
    ''' Single_No_Wait_Record_Lock sends 200 + 5 = 205, and NoRecordLock leaves the base code as it
    ''' is.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = &H64
        Single_No_Wait_Record_Lock = &HC8
        Multiple_Wait_Record_Lock = &H12C
        Multiple_No_Wait_Record_Lock = &H190
    End Enum

    ' Select Index name for Get/Steps
    Public Enum KeyName
        ''' <summary>
        ''' The value is cast to Short and sent as the key number. KBtoVar receives it as
        ''' CShort(Key_nr).
        ''' </summary>
        FirstKey = 0
        ''' <summary>
        ''' Insert and update skip KBtoVar for this value, because their guard requires Key_nr &gt;=
        ''' 0.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ' Internal procedure, transfers KeyBuffer to variables
    Private Sub DBtoStruct(ByRef pPtr1 As System.IntPtr, ByVal pDBL As Short)

        ' Copies the 102 returned bytes into pvFieldsIntern. The byte arrays come out with the
        ' sizes set by the SizeConst attributes.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        'ShortName (Not Nullable)
        If pvTrimStrings Then
            ' Trimming also drops the padding spaces that StructtoDB adds when writing.
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameChars).Trim
        Else
            ' Without trimming, the value always comes back three characters long, padding
            ' included.
            pvFields.ShortName = New String(pvFieldsIntern.ShortNameChars)
        End If

        'LineNumber (Not Nullable)


        '
        ' Decimal? -> Decimal
        ' #############################################
        Dim z_sb As New System.Text.StringBuilder(3)
        ' Each nibble becomes one decimal digit, and each digit is inserted at the front of z_sb,
        ' so the string is built from the lowest digit upward.
        Dim z_low As Integer
        Dim z_high As Integer

        ' The high nibble of the last byte is the lowest digit. The and-mask followed by division
        ' by 16 shifts it down to the range 0-15.
        z_high = (pvFieldsIntern.LineNumberBytes(2) And 240) / 16

        z_sb.Insert(0, z_high)

        Dim z_x As Integer

        ' z_x = 2 reads byte 1 and z_x = 3 reads byte 0, each low nibble before its high nibble.
        ' For example, bytes 01 23 4C produce the string "01234".
        For z_x = 2 To 3
            z_low = pvFieldsIntern.LineNumberBytes(3 - z_x) And 15
            z_sb.Insert(0, z_low)

            z_high = ((pvFieldsIntern.LineNumberBytes(3 - z_x) And 240) / 16)
            z_sb.Insert(0, z_high)

        Next

        ' Leading zeros do not matter to Decimal.Parse, so "01234" gives 1234.
        pvFields.LineNumber = Decimal.Parse(z_sb.ToString)

        z_low = pvFieldsIntern.LineNumberBytes(2) And 15
        ' A sign nibble of 13 marks a negative value, so 01 23 4D reads as -1234. Any other sign
        ' nibble leaves the value positive.
        If z_low = 13 Then
            pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)
        End If
        ' #############################################

        'fldbdrasqlrabattstaffel (Nullable)
        '
        ' Decimal? -> Decimal
        ' #############################################
        z_sb = New System.Text.StringBuilder(2)

        ' The lowest digit sits in the high nibble of byte 1. Byte 1's low nibble is the sign.
        z_high = (pvFieldsIntern.DiscountScaleBytes(1) And 240) / 16

        z_sb.Insert(0, z_high)

        ' The loop runs once, over byte 0. For example, 01 2C gives "012", which parses to 12.
        For z_x = 2 To 2
            z_low = pvFieldsIntern.DiscountScaleBytes(2 - z_x) And 15
            z_sb.Insert(0, z_low)

            z_high = ((pvFieldsIntern.DiscountScaleBytes(2 - z_x) And 240) / 16)
            z_sb.Insert(0, z_high)

        Next

        ' The parse runs on every successful read, whether or not the nullable flag byte is set.
        pvFields.fldbdrasqlrabattstaffel = Decimal.Parse(z_sb.ToString)

        z_low = pvFieldsIntern.DiscountScaleBytes(1) And 15
        ' As with LineNumber, a sign nibble of 13 negates the value, so 01 2D gives -12.
        If z_low = 13 Then
            pvFields.fldbdrasqlrabattstaffel = Decimal.Negate(pvFields.fldbdrasqlrabattstaffel)
        End If
        ' #############################################

        'fldfiller (Nullable)
        If pvTrimStrings Then
            ' Trimming removes the padding that StructtoDB adds to make 92 characters.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ' Internal procedure, transfers variables to Structure for DB functions
    Private Sub StructtoDB(ByRef pPtr2 As System.IntPtr)
        '
        'ShortName (Not Nullable)
        '
        pvFieldsIntern.ShortNameChars = pvFields.ShortName.PadRight(3).ToCharArray()

        'LineNumber (Not Nullable)

        '
        ' Decimal -> Decimal?
        ' #############################################
        Dim z_int As Integer
        ' The two decimals are encoded the reverse of DBtoStruct. Format with no decimals, record
        ' the sign, keep only the digits, put the last digit beside the sign nibble, then fill the
        ' remaining bytes with digit pairs from right to left and zero whatever bytes are left
        ' over.
        Dim z_cast As Integer
        Dim z_pos As Integer
        Dim z_low As Integer
        Dim z_high As Integer
        Dim z_sign As Integer
        Dim z_str As String

        ' "F0" rounds away the fractional part, so only whole numbers are stored.
        z_str = pvFields.LineNumber.ToString("F0")

        ' 13 marks negative and 12 positive. DBtoStruct only checks for 13.
        If z_str(0) = "-" Then
            z_sign = 13
        Else
            z_sign = 12
        End If

        ' Removes the minus sign and any other non-digit, walking backwards so that each Remove
        ' does not shift positions still to be checked.
        For z_pos = z_str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(z_str(z_pos)) Then
                z_str = z_str.Remove(z_pos, 1)
            End If
        Next

        ' Byte 2 is filled separately below, so digit pairs start at byte 1.
        z_cast = 1

        ' Example for 1234: the last digit 4 goes in the high nibble, giving 4*16 + 12 = 0x4C.
        z_high = Cmmn_ChrToInt(z_str(z_str.Length - 1))
        pvFieldsIntern.LineNumberBytes(2) = z_sign + z_high * 16

        z_pos = z_str.Length - 2
        ' Continuing 1234: digits 2 and 3 make byte 1 = 0x23, and z_pos drops to 0, which ends the
        ' loop. Only the five lowest digits fit, so 123456 is stored as 23456.
        While z_pos > 0 And z_cast >= 0
            z_low = Cmmn_ChrToInt(z_str(z_pos))
            z_high = Cmmn_ChrToInt(z_str(z_pos - 1))
            pvFieldsIntern.LineNumberBytes(z_cast) = z_low + z_high * 16
            z_cast -= 1
            z_pos -= 2
        End While

        ' A single digit left at position 0 takes a byte on its own with a zero high nibble, so
        ' for 1234 byte 0 = 0x01.
        If z_pos >= 0 And z_cast >= 0 Then
            pvFieldsIntern.LineNumberBytes(z_cast) = Cmmn_ChrToInt(z_str(z_pos))
            z_cast -= 1
        End If

        ' Zeroes any bytes the value did not reach. For 0, the result is 00 00 0C.
        For z_int = z_cast To 0 Step -1
            pvFieldsIntern.LineNumberBytes(z_int) = 0
        Next
        ' #############################################

        'bdrasqlrabattstaffel (Nullable)
        '
        '%%% Default Nullable Value
        pvFieldsIntern.z_006_bdrasqlrabattstaffel_nullable = 0
        '
        ' Decimal? -> Decimal
        ' #############################################
        z_str = pvFields.fldbdrasqlrabattstaffel.ToString("F0")

        ' Uses the same sign rule as LineNumber: 13 for negative, 12 otherwise.
        If z_str(0) = "-" Then
            z_sign = 13
        Else
            z_sign = 12
        End If

        ' Strips non-digits before the digit count decides how many bytes get filled.
        For z_pos = z_str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(z_str(z_pos)) Then
                z_str = z_str.Remove(z_pos, 1)
            End If
        Next

        ' Starting at byte 0 means the pair loop below fills at most byte 0. Byte 1 takes the
        ' lowest digit and the sign, and byte 0 the digits before it. Example: 12 gives byte 1 = 2C
        ' and byte 0 = 01, which DBtoStruct reads back as "012", i.e. 12; 123 gives 12 3C.
        z_cast = 0

        ' The last digit joins the sign nibble in byte 1.
        z_high = Cmmn_ChrToInt(z_str(z_str.Length - 1))
        pvFieldsIntern.DiscountScaleBytes(1) = z_sign + z_high * 16

        z_pos = z_str.Length - 2
        ' Runs at most once. With z_cast starting at 0, no value can fill more than byte 0.
        While z_pos > 0 And z_cast >= 0
            z_low = Cmmn_ChrToInt(z_str(z_pos))
            z_high = Cmmn_ChrToInt(z_str(z_pos - 1))
            pvFieldsIntern.DiscountScaleBytes(z_cast) = z_low + z_high * 16
            z_cast -= 1
            z_pos -= 2
        End While

        ' A single leading digit left over, as in 123, lands in byte 0 on its own.
        If z_pos >= 0 And z_cast >= 0 Then
            pvFieldsIntern.DiscountScaleBytes(z_cast) = Cmmn_ChrToInt(z_str(z_pos))
            z_cast -= 1
        End If

        ' For a one-digit value, byte 0 is set to zero here.
        For z_int = z_cast To 0 Step -1
            pvFieldsIntern.DiscountScaleBytes(z_int) = 0
        Next
        ' #############################################

        'filler (Nullable)
        '
        '%%% Default Nullable Value
        pvFieldsIntern.z_009_filler_nullable = 0
        ' PadRight fills the text to at least 92 characters. An empty filler becomes 92 spaces.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(92).ToCharArray()

        '
        ' Move to Pointer
        '
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Keeps the default data path and leaves trimming off.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the default path and sets only the trimming flag.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the default's file name and moves it into the given folder. Path.Combine adds a
    ''' separator when DataPath lacks one.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder change of the path-only constructor with the trimming flag.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Opens the file at pvDataPath through operation 0. The path goes in the key buffer, the owner
    ''' name in the data buffer, and the mode as the key number. Both temporary buffers are freed
    ''' before returning the engine status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim z_Rtrn As Short
        Dim pOwner As IntPtr
        Dim Owner_Length As Short
        ' Appends the character returned by Cmmn_GetChar(32) to the path before converting it to
        ' bytes.
        Dim pFile As String = pvDataPath & Cmmn_GetChar(32)
        Dim pFilePTR As IntPtr
        ' The byte count uses the default ANSI encoding, and one extra byte is added.
        Dim pFile_Length As Short = System.Text.Encoding.Default.GetByteCount(pFile) + 1
        pFilePTR = Marshal.AllocHGlobal(CType(pFile_Length, Integer))

        ' A blank owner sends a null pointer and length 0, so nothing is allocated and nothing is
        ' freed later.
        If pvOwnerName.Trim.Length = 0 Then
            Owner_Length = 0
            pOwner = System.IntPtr.Zero
        Else
            ' The length counts characters plus one terminator byte.
            Owner_Length = pvOwnerName.Length + 1
            pOwner = Marshal.AllocHGlobal(CType(Owner_Length, Integer))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, Owner_Length - 1)
            Call Cmmn_WriteByte(pOwner, CType(Owner_Length - 1, Integer), CType(0, Byte))
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFile), 0, pFilePTR, pFile_Length - 1)
        ' The zero is written at byte count minus one, which is the byte of the appended
        ' character, so the path ends there.
        Call Cmmn_WriteByte(pFilePTR, CType(pFile_Length - 2, Integer), CType(0, Byte))

        ' 255 is the key buffer length given for the path buffer.
        z_Rtrn = BTRCALLID(0, pvPB, pOwner, Owner_Length, pFilePTR, 255, CType(Mode, Short), ClientId)

        ' Frees the owner buffer only when it was allocated, which is signalled by Owner_Length >
        ' 0.
        If Owner_Length > 0 Then Marshal.FreeHGlobal(pOwner)
        Marshal.FreeHGlobal(pFilePTR)

        btrOpen = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but the call goes through BTRCALL without a client
    ''' identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim z_Rtrn As Short
        Dim pOwner As IntPtr
        Dim Owner_Length As Short
        Dim pFile As String = pvDataPath & Cmmn_GetChar(32)
        Dim pFilePTR As IntPtr
        Dim pFile_Length As Short = System.Text.Encoding.Default.GetByteCount(pFile) + 1
        pFilePTR = Marshal.AllocHGlobal(CType(pFile_Length, Integer))

        If pvOwnerName.Trim.Length = 0 Then
            Owner_Length = 0
            pOwner = System.IntPtr.Zero
        Else
            Owner_Length = pvOwnerName.Length + 1

            pOwner = Marshal.AllocHGlobal(CType(Owner_Length, Integer))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, Owner_Length - 1)
            Call Cmmn_WriteByte(pOwner, CType(Owner_Length - 1, Integer), CType(0, Byte))
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pFile), 0, pFilePTR, pFile_Length - 1)
        Call Cmmn_WriteByte(pFilePTR, CType(pFile_Length - 2, Integer), CType(0, Byte))
        z_Rtrn = BTRCALL(0, pvPB, pOwner, Owner_Length, pFilePTR, 255, CType(Mode, Short))

        If Owner_Length > 0 Then Marshal.FreeHGlobal(pOwner)
        Marshal.FreeHGlobal(pFilePTR)

        btrOpen = z_Rtrn
    End Function

    ''' <summary>
    ''' Sends operation 1 with empty data and key buffers. pvPB identifies which file is closed.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = BTRCALLID(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Serialises pvFields with StructtoDB and sends it as operation 2. The Finally block frees
    ''' both buffers even if marshaling throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        ' 102 matches the marshaled size of FieldsClass_priv.
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        ' The key buffer is handed to the engine without any initialisation. On success its
        ' contents go to KBtoVar.
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Try
            Call StructtoDB(pPtr2)
            ' Key_nr is sent as the key number, so NoCurrencyChange (-1) is passed straight
            ' through.
            z_Rtrn = BTRCALLID(2, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
            ' KBtoVar runs only for a non-negative key number and a zero status.
            If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr)) 'Store Current Key in Current Fields
        Finally
            Marshal.FreeHGlobal(pPtr1) 'release pointer
            Marshal.FreeHGlobal(pPtr2) 'release pointer
        End Try
        btrInsert = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim z_Rtrn As Short

        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Try
            Call StructtoDB(pPtr2)
            z_Rtrn = BTRCALL(2, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr)) 'Store Current Key in Current Fields
        Finally
            Marshal.FreeHGlobal(pPtr1) 'release pointer
            Marshal.FreeHGlobal(pPtr2) 'release pointer
        End Try
        btrInsert = z_Rtrn
    End Function

    ''' <summary>
    ''' Writes pvFields over the current record through operation 3. Buffer handling and the KBtoVar
    ''' rule are the same as in btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Try
            Call StructtoDB(pPtr2)
            z_Rtrn = BTRCALLID(3, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
            If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr)) 'Store Current Key in Current Fields
        Finally
            Marshal.FreeHGlobal(pPtr1) 'release pointer
            Marshal.FreeHGlobal(pPtr2) 'release pointer
        End Try
        btrUpdate = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Try
            Call StructtoDB(pPtr2)
            z_Rtrn = BTRCALL(3, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr)) 'Store Current Key in Current Fields
        Finally
            Marshal.FreeHGlobal(pPtr1) 'release pointer
            Marshal.FreeHGlobal(pPtr2) 'release pointer
        End Try
        btrUpdate = z_Rtrn
    End Function

    ''' <summary>
    ''' Operation 4 acts on the current record of pvPB, so a successful read or step has to come
    ''' first.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = BTRCALLID(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, so operation 5 is sent unbiased.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the record whose key matches. On status 0 the record replaces pvFields and the key
    ''' buffer goes to KBtoVar; on any other status pvFields is left untouched. Both buffers are
    ''' freed on every path that does not throw.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        ' Runs VartoKB on the new key buffer and key number before the call.
        Call VartoKB(pPtr1, CShort(Key_nr))
        ' The operation code is 5 plus the lock bias. For example, Multiple_Wait_Record_Lock gives
        ' 305.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 5, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        ' Reads only on status 0, so a failed lookup never overwrites the current field values.
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1) 'Release pointer
        Marshal.FreeHGlobal(pPtr2) 'Release pointer
        btrGetEqual = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 5, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetEqual = z_Rtrn
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias, for example 6 + 100 = 106 with Single_Wait_Record_Lock. The
    ''' key buffer is rebuilt through VartoKB on every call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' A new key buffer is filled through VartoKB each time; it is not kept from the previous
        ' call.
        Call VartoKB(pPtr1, CShort(Key_nr))

        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)

        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = z_Rtrn

    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetNext = z_Rtrn
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across successive calls. When KeyBuffer is zero, a
    ''' buffer is allocated, passed through VartoKB and returned through the ByRef parameter;
    ''' otherwise it is sent as it stands. The method never frees KeyBuffer, so the caller must
    ''' release it with Marshal.FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        ' IntPtr.Zero is the signal to allocate. A caller has to reset the variable to zero after
        ' freeing it, or the next call reuses a freed pointer.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The buffer is pbKBL (255) bytes long, like the key buffers allocated elsewhere.
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        Else
            ' The caller's buffer goes out without VartoKB, so it carries whatever key bytes the
            ' engine left in it on the previous call.
            z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        End If

        ' Only the data buffer is freed here. KBtoVar is not called on either branch, so Keys is
        ' not refreshed.
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            z_Rtrn = BTRCALL(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        Else
            z_Rtrn = BTRCALL(CInt(Lock_Bias) + 6, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetNext = z_Rtrn
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock and passes KeyBuffer ByRef, so any buffer allocated downstream
    ''' reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock to the overload that allocates a new key buffer for each call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias. Otherwise the same as btrGetNext: VartoKB before the call,
    ''' and DBtoStruct and KBtoVar after status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))

        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)

        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' The caller-held key buffer variant of btrGetPrevious. A zero KeyBuffer is allocated and
    ''' returned, a non-zero one is reused unchanged, and the method never frees it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        ' The freshly allocated buffer is passed through VartoKB only on this branch.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        Else
            ' Reuses the caller's key bytes as they stand. Only the data buffer is freed
            ' afterwards.
            z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CType(pbKBL, Integer))
            Call VartoKB(KeyBuffer, CShort(Key_nr))
            z_Rtrn = BTRCALL(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        Else
            z_Rtrn = BTRCALL(CInt(Lock_Bias) + 7, pvPB, pPtr2, pDBL_int, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If z_Rtrn = 0 Then
                Call DBtoStruct(pPtr2, pDBL_int)
            End If
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrGetPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, keeping the caller's KeyBuffer ByRef.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock to the overload that allocates its own key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias. The key buffer is prepared through VartoKB, and on status 0
    ''' pvFields and the key are both refreshed.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        ' For example, Single_No_Wait_Record_Lock gives 208.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 8, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetGreater = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 8, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetGreater = z_Rtrn
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same buffer handling as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        ' For example, NoRecordLock sends 9 and Multiple_No_Wait_Record_Lock sends 409.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 9, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetGreaterThanOrEqual = z_Rtrn
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 9, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetGreaterThanOrEqual = z_Rtrn
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias, with VartoKB before the call and DBtoStruct and KBtoVar
    ''' after status 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        ' For example, Single_Wait_Record_Lock gives 110.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 10, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLessThan = z_Rtrn
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 10, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLessThan = z_Rtrn
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same buffer handling as the other key-based reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        ' For example, Multiple_Wait_Record_Lock gives 311.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 11, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)

            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLessThanOrEqual = z_Rtrn
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 11, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLessThanOrEqual = z_Rtrn
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. Unlike the comparison reads, it sends the key buffer
    ''' without VartoKB; the buffer is still handed to KBtoVar on success.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        ' The key buffer is sent as it comes from AllocHGlobal, with no initialisation.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 12, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)

        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetFirst = z_Rtrn
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 12, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetFirst = z_Rtrn
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst, it skips VartoKB and runs KBtoVar after
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        ' For example, Single_No_Wait_Record_Lock gives 213.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 13, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLast = z_Rtrn
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 13, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
            Call KBtoVar(pPtr1, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetLast = z_Rtrn
    End Function

    ''' <summary>
    ''' Sends operation 15 with key number -1 and reads fixed offsets out of the returned data
    ''' buffer into pvStatInfo. There is no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))

        ' The 102-byte buffer receives the statistics; the key buffer is allocated but never read
        ' afterwards.
        z_Rtrn = BTRCALL(15, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, -1)

        ' Offsets in the returned buffer: 0-1 hold the record length, 2-3 the page size, 4 the
        ' index count, 5 the file version and 6-9 the record count.
        If z_Rtrn = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pPtr2, 0)
        If z_Rtrn = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pPtr2, 2)
        If z_Rtrn = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pPtr2, 4)
        If z_Rtrn = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pPtr2, 5)
        If z_Rtrn = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pPtr2, 6)
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)

        btrGetStat = z_Rtrn
    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated ANSI string in the key buffer through operation 17,
    ''' with no position block.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' directory
        Dim pHuge As IntPtr
        Dim z_Rtrn As Short

        ' Allocates the ANSI byte count plus one byte for the terminator. An empty pvDirectory
        ' gives a one-byte buffer holding only the zero.
        pHuge = Marshal.AllocHGlobal(CType(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1, Integer))
        ' Confert to ansi byte structure
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pHuge, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        ' Writes the terminator just after the copied bytes, at index byte count.
        Call Cmmn_WriteByte(pHuge, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))

        ' Passes Nothing for the position block and 0 for the key length.
        z_Rtrn = BTRCALLID(17, Nothing, System.IntPtr.Zero, 0, pHuge, 0, 0, ClientId)
        Marshal.FreeHGlobal(pHuge)
        btrSetDirectory = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        ' directory
        Dim pHuge As IntPtr
        Dim z_Rtrn As Short

        pHuge = Marshal.AllocHGlobal(CType(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1, Integer))
        ' Confert to ansi byte structure
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pHuge, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call Cmmn_WriteByte(pHuge, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))

        z_Rtrn = BTRCALL(17, Nothing, System.IntPtr.Zero, 0, pHuge, 0, 0)
        Marshal.FreeHGlobal(pHuge)
        btrSetDirectory = z_Rtrn
    End Function

    ''' <summary>
    ''' Sends operation 18 with Disk_Drive_nr as the key number and a 255-byte key buffer to receive
    ''' the directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim pHuge As System.IntPtr
        Dim z_Rtrn As Short

        pHuge = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' Passes no position block and no data buffer.
        z_Rtrn = BTRCALLID(18, Nothing, System.IntPtr.Zero, 0, pHuge, pbKBL, Disk_Drive_nr, ClientId)
        If z_Rtrn = 0 Then
            ' Reads up to the first zero byte, so pvDirectory changes only on status 0.
            pvDirectory = Marshal.PtrToStringAnsi(pHuge)
        End If
        Marshal.FreeHGlobal(pHuge)
        btrGetDirectory = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pHuge As System.IntPtr
        Dim z_Rtrn As Short

        pHuge = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        z_Rtrn = BTRCALL(18, Nothing, System.IntPtr.Zero, 0, pHuge, pbKBL, Disk_Drive_nr)
        If z_Rtrn = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pHuge)
        End If
        Marshal.FreeHGlobal(pHuge)
        btrGetDirectory = z_Rtrn
    End Function

    ''' <summary>
    ''' Operation 22 writes into Position with a data length of 4. The caller supplies and owns a
    ''' buffer of at least four bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, so the operation code is 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Copies the four-byte position into the start of the data buffer, sends operation 23 plus the
    ''' lock bias, and decodes the returned record on status 0. KBtoVar is not called.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        ' The data buffer doubles as input: its first four bytes carry the position, and the
        ' record then overwrites them.
        Cmmn_WriteInt32(pPtr2, 0, Cmmn_ReadInt32(Position, 0))

        ' The key buffer is allocated but never read back.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 23, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then Call DBtoStruct(pPtr2, pDBL_int)
        Marshal.FreeHGlobal(pPtr1) 'release pointer
        Marshal.FreeHGlobal(pPtr2)
        btrGetDirectRecord = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Cmmn_WriteInt32(pPtr2, 0, Cmmn_ReadInt32(Position, 0))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 23, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then Call DBtoStruct(pPtr2, pDBL_int)
        Marshal.FreeHGlobal(pPtr1) 'release pointer
        Marshal.FreeHGlobal(pPtr2)
        btrGetDirectRecord = z_Rtrn
    End Function

    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias. No key buffer is sent (null pointer, length 0, key 0), so
    ''' only pvFields changes on success.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        ' For example, Single_Wait_Record_Lock gives 124.
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 24, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0, ClientId)

        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepNext = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 24, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepNext = z_Rtrn
    End Function

    ''' <summary>
    ''' Operation 27 with the Unlock value as the key number. A zero Position sends data length 0;
    ''' any other pointer sends 4, so it must point at four readable bytes.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Short
        Dim z_DBL As Short
        ' The data length follows Position alone. The UnlockKey value does not affect it.
        If Position = IntPtr.Zero Then
            z_DBL = 0
        Else
            z_DBL = 4
        End If
        btrUnlock = BTRCALLID(27, pvPB, Position, z_DBL, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short
        Dim z_DBL As Short
        If Position = IntPtr.Zero Then
            z_DBL = 0
        Else
            z_DBL = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, z_DBL, IntPtr.Zero, 0, CType(UnlockKey, Short))
    End Function

    ''' <summary>
    ''' Operation 30 with empty buffers. Only pvPB tells the engine which file it applies to.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = BTRCALLID(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias, for example 233 with Single_No_Wait_Record_Lock. No key
    ''' buffer is sent.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALLID((CInt(Lock_Bias) + 33), pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0, ClientId)

        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepFirst = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALL((CInt(Lock_Bias) + 33), pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepFirst = z_Rtrn
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias. No key buffer is sent, and only pvFields is refreshed on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 34, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0, ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepLast = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 34, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepLast = z_Rtrn
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, for example 335 with Multiple_Wait_Record_Lock. It uses the
    ''' same keyless buffer handling as the other step calls.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 35, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0, ClientId)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 35, pvPB, pPtr2, pDBL_int, IntPtr.Zero, 0, 0)
        If z_Rtrn = 0 Then
            Call DBtoStruct(pPtr2, pDBL_int)
        End If
        Marshal.FreeHGlobal(pPtr2)
        btrStepPrevious = z_Rtrn
    End Function

    ''' <summary>
    ''' Sends every record in pvFieldsExtr in one buffer through operation 40, then stores the count
    ''' read from the buffer's first two bytes in pvStatExt.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        ' 104 bytes per record plus 2. Ten records give 1042 bytes. The result must fit a Short:
        ' 315 records give 32762, and 316 give 32866, which overflows.
        Dim pDBL_int As Short = 104 * pvFieldsExtr.Length + 2
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        ' VartoDB_ext fills the data buffer from the records before the call.
        Call VartoDB_ext(pPtr2)
        z_Rtrn = BTRCALLID(40, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        ' The key buffer goes to KBtoVar only when Key_nr >= 0 and the status is 0.
        If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr))
        ' Read whatever the status, so a failed call still overwrites AmountInserted.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr2, 0)
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrInsertExtended = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 104 * pvFieldsExtr.Length + 2
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))

        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoDB_ext(pPtr2)
        z_Rtrn = BTRCALL(40, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If Key_nr >= 0 Then If z_Rtrn = 0 Then Call KBtoVar(pPtr1, CShort(Key_nr))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr2, 0)
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrInsertExtended = z_Rtrn
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as a two-byte value at the start of the data buffer, sends operation 44
    ''' plus the lock bias, and decodes the record on status 0.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        ' The data buffer is input first and then receives the 102-byte record.
        Call Cmmn_WriteInt16(pPtr2, 0, Percentage)
        z_Rtrn = BTRCALLID(CInt(Lock_Bias) + 44, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then Call DBtoStruct(pPtr2, pDBL_int)
        Marshal.FreeHGlobal(pPtr1) 'release pointer
        Marshal.FreeHGlobal(pPtr2)
        btrGetByPercentage = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 102  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer)) ' Alloc Key Buffer
        Call Cmmn_WriteInt16(pPtr2, 0, Percentage)
        z_Rtrn = BTRCALL(CInt(Lock_Bias) + 44, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then Call DBtoStruct(pPtr2, pDBL_int)
        Marshal.FreeHGlobal(pPtr1) 'release pointer
        Marshal.FreeHGlobal(pPtr2)
        btrGetByPercentage = z_Rtrn
    End Function

    ''' <summary>
    ''' Runs VartoKB on the key buffer, sends operation 45 with a four-byte data buffer, and on
    ''' status 0 reads the first two bytes back into Percentage.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        ' Only four bytes are allocated, since just a short result is read back.
        Dim pDBL_int As Short = 4  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALLID(45, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short), ClientId)
        If z_Rtrn = 0 Then
            ' On a non-zero status the caller's Percentage keeps its old value.
            Percentage = Cmmn_ReadInt16(pPtr2, 0)
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrFindPercentage = z_Rtrn
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, but through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim z_Rtrn As Short
        Dim pPtr2 As IntPtr
        Dim pDBL_int As Short = 4  'Store Data Buffer Length
        pPtr2 = Marshal.AllocHGlobal(CType(pDBL_int, Integer))
        Dim pPtr1 As IntPtr = Marshal.AllocHGlobal(CType(pbKBL, Integer))
        Call VartoKB(pPtr1, CShort(Key_nr))
        z_Rtrn = BTRCALL(45, pvPB, pPtr2, pDBL_int, pPtr1, pbKBL, CType(Key_nr, Short))
        If z_Rtrn = 0 Then
            Percentage = Cmmn_ReadInt16(pPtr2, 0)
        End If
        Marshal.FreeHGlobal(pPtr1)
        Marshal.FreeHGlobal(pPtr2)
        btrFindPercentage = z_Rtrn
    End Function

    ' Key Structure #################################################################################
    '
    ' Key name: FirstKey
    '
    Public Class KeysStruct

        ''' <summary>
        ''' The single key, FirstKey (number 0), is made of ShortName and LineNumber.
        ''' </summary>
        Private idx00_key0_priv As New PrimaryKeyFields
        Public Property idx00_key0() As PrimaryKeyFields
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As PrimaryKeyFields)
                idx00_key0_priv = value
            End Set
        End Property
        ''' <summary>
        ''' Plain holder for the two key segments. Unlike FieldsClass, it raises no change events.
        ''' </summary>
        Public Class PrimaryKeyFields
            Private sgm00_bdrasqlkurz_priv As String = String.Empty
            Public Property ShortName() As String
                Get
                    Return sgm00_bdrasqlkurz_priv
                End Get
                Set(ByVal value As String)
                    sgm00_bdrasqlkurz_priv = value
                End Set
            End Property

            ''' <summary>
            ''' Decimal, like FieldsClass.LineNumber, so the key segment and the field take the same
            ''' values.
            ''' </summary>
            Private sgm01_bdrasqlzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
            Public Property LineNumber() As Decimal
                Get
                    Return sgm01_bdrasqlzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_bdrasqlzeilennr_priv = value
                End Set
            End Property
        End Class

    End Class

    ''' <summary>
    ''' Every record property forwards to pvFields, so replacing Fields changes what these return.
    ''' </summary>
    Public Property ShortName() As String 'ShortName Length=3 KeyPos=1 KeyDups=N
        Get
            Return pvFields.ShortName
        End Get
        Set(ByVal value As String)
            pvFields.ShortName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as five packed-decimal digits. Only whole numbers whose last five digits matter
    ''' survive a write.
    ''' </summary>
    Public Property LineNumber() As Decimal 'LineNumber Length=3 KeyPos=2 KeyDups=N
        Get
            Return pvFields.LineNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as three packed-decimal digits, so only whole numbers with up to three digits survive
    ''' a write unchanged.
    ''' </summary>
    Public Property fldbdrasqlrabattstaffel() As Decimal
        Get
            Return pvFields.fldbdrasqlrabattstaffel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdrasqlrabattstaffel = value
        End Set
    End Property

    ''' <summary>
    ''' Written padded to 92 characters, and read back untrimmed unless TrimStrings is on.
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
    ''' The setter takes the full path as given. The DataPath constructors keep the file name, but
    ''' this setter does not.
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
    ''' Used only by btrOpen. A value that is blank after trimming opens without an owner.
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
    ''' Set this before btrSetDirectory; btrGetDirectory overwrites it on success.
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
    ''' Replacing the object swaps the key holder reference; nothing is copied.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    'Property for Trimming Strings
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting replaces the whole record object, so PropertyChanged handlers attached to the old
    ''' one stop receiving updates.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before btrInsertExtended, which reads its Length.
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
    ''' Returns a copy when StatExtended is a structure, so it reflects only the last
    ''' btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Holds the values from the last btrGetStat that returned status 0.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ' Fields Structure #############################################################################

    Public Class FieldsClass
        Implements INotifyPropertyChanged

        'ShortName (Not Nullable)
        Private fldbdrasqlkurz_priv As String = String.Empty
        Public Property ShortName() As String
            Get
                Return fldbdrasqlkurz_priv
            End Get
            Set(ByVal value As String)
                ' VB string equality treats Nothing and an empty string as equal, so assigning
                ' Nothing over "" keeps "" and raises no event.
                If Not fldbdrasqlkurz_priv = value Then
                    fldbdrasqlkurz_priv = value
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        'LineNumber (Not Nullable)
        Private fldbdrasqlzeilennr_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property LineNumber() As Decimal
            Get
                Return fldbdrasqlzeilennr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Raises PropertyChanged only when the value actually changes, including when
                ' DBtoStruct loads a new record.
                If Not fldbdrasqlzeilennr_priv = value Then
                    fldbdrasqlzeilennr_priv = value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property

        'fldbdrasqlrabattstaffel (Nullable)
        Private fldbdrasqlrabattstaffel_priv As Decimal = System.Convert.ToDecimal(0)
        Public Property fldbdrasqlrabattstaffel() As Decimal
            Get
                Return fldbdrasqlrabattstaffel_priv
            End Get
            Set(ByVal value As Decimal)
                ' Uses the same rule: an equal value leaves the field alone and raises no event.
                If Not fldbdrasqlrabattstaffel_priv = value Then
                    fldbdrasqlrabattstaffel_priv = value
                    OnPropertyChanged("fldbdrasqlrabattstaffel")
                End If
            End Set
        End Property

        'fldfiller (Nullable)
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                ' Setting the same text twice raises the event only the first time.
                If Not fldfiller_priv = value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' The event carries the property's name as written in each setter, which must match
            ' the property name for data binding to update it.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

End Class
