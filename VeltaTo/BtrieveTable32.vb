' Wraps one data file of 60-byte records for the entry points Func.BTRCALL and Func.BTRCALLID, and
' moves each record between the on-disk byte layout and the change-notifying FieldsClass held in
' Fields. Each public operation allocates unmanaged data and key buffers and fills them, through
' StructtoDB for writes and VartoKB for keyed reads. It then calls the engine with the shared
' position block pvPB and an operation code, and on a zero status decodes the data buffer through
' DBtoStruct and the key buffer through KBtoVar before freeing both. The two amounts are converted
' by hand in both directions between decimals and packed digit nibbles with a trailing sign
' nibble. btrOpen hands pvPB to the engine first, and later calls pass the same array. Overloads
' that take ClientId go to BTRCALLID, and the others go to BTRCALL.
Imports System.Runtime.InteropServices
Imports lybtrcom

Partial Public Class BtrieveTable32
#Region "BTRV Consts "
    ''' <summary>
    ''' 128-byte block passed to Open, Close, every record read and write, Get Position, Unlock and
    ''' Clear Owner on this instance. The set-directory and get-directory calls pass Nothing in its
    ''' place. Calling btrOpen again on the same instance hands the engine this same array.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer allocated here, and the key length sent with it. btrOpen sends a
    ''' literal 255 for its path buffer instead, and the calls that send no key buffer pass 0.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(27) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double


#End Region

#Region "BTRV add Const "
    ''' <summary>
    ''' Default full path of the data file. The DataPath constructors keep only its file name and
    ''' put it in the folder they are given. The DataPath property replaces the whole value.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasseuser\psql\kaztsql.mkd"
    ''' <summary>
    ''' Text that btrSetDirectory sends and that a successful btrGetDirectory overwrites.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. If it is empty or only white space, no owner buffer is allocated
    ''' and a zero length is passed.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Key values exchanged with the key buffers through VartoKB and KBtoVar. KeysStruct is a
    ''' class, so the Keys getter hands out this very object, and edits to its segments reach the
    ''' next keyed call.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct. It decides whether text read from a record is trimmed; writes
    ''' always pad to the field width whatever its value.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Record values that StructtoDB writes out and DBtoStruct fills in. Only GroupCode,
    ''' PrimaryAmount, SecondaryAmount and fldfiller are exchanged with the 60-byte buffer.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended, whose buffer size is computed from this array's Length. It
    ''' has to be assigned before that call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshaling mirror of one 60-byte record. Because it is a structure held in a field, calls
    ''' such as initi change the field itself. DBtoStruct replaces it wholesale, while StructtoDB
    ''' overwrites it field by field before copying it out.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
#End Region

#Region "BTRV Shared Members"
    ''' <summary>
    ''' Set only by btrInsertExtended, with the count read back from offset 0 of its buffer.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled by btrGetStat from fixed offsets of the returned buffer, and only when the status is
    ''' zero.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo
#End Region

#Region "Constructors "
    ''' <summary>
    ''' Every constructor ends with initi so that the two amount byte arrays exist before StructtoDB
    ''' indexes them. A write made before any read would otherwise index arrays that are Nothing.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Only the trimming choice differs from the parameterless constructor; the data path keeps its
    ''' default.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the default file name and replaces only its folder. For example, a DataPath of d:\data
    ''' yields d:\data\ followed by the default's file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder replacement of the DataPath constructor with the trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region "Properties "
    ''' <summary>
    ''' GroupCode and the three properties after it forward to whatever FieldsClass instance Fields
    ''' currently holds. Assigning Fields therefore changes what they read and write.
    ''' </summary>
    Property GroupCode() As String
        Get
            GroupCode = pvFields.GroupCode
        End Get
        Set(ByVal Value As String)
            pvFields.GroupCode = Value
        End Set
    End Property
    Property PrimaryAmount() As Decimal
        Get
            PrimaryAmount = pvFields.PrimaryAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.PrimaryAmount = Value
        End Set
    End Property
    Property SecondaryAmount() As Decimal
        Get
            SecondaryAmount = pvFields.SecondaryAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SecondaryAmount = Value
        End Set
    End Property
    Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the whole path, unlike the DataPath constructors, which keep the
    ''' default file name. The value is read only when btrOpen builds its path buffer.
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
    ''' Read by btrOpen only. A white-space-only value counts as no owner, so no owner buffer is
    ''' built.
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
    ''' btrSetDirectory sends this value, and a successful btrGetDirectory replaces it.
    ''' </summary>
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live KeysStruct, not a copy. Assigning a new one replaces the object that
    ''' VartoKB and KBtoVar work with on later keyed calls.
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
    ''' Affects reads only. When True, DBtoStruct trims leading and trailing white space from
    ''' GroupCode and fldfiller.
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
    ''' StructtoDB reads GroupCode and fldfiller from this object, so neither it nor those two
    ''' strings may be Nothing when a write runs.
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
    ''' Array consumed by btrInsertExtended. Its Length fixes the buffer size of that call.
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
    ''' Holds the count that btrInsertExtended last read back. It is not reset between calls.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds the values from the last successful btrGetStat. A failed call leaves earlier values in
    ''' place.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property
#End Region

#Region "Translate Functions"
    ''' <summary>
    ''' Decodes the 60-byte record at pPtr1 into pvFields. Text fields become strings, trimmed when
    ''' pvTrimStrings is True. Each amount is rebuilt as a digit string from its packed nibbles,
    ''' parsed, and then negated if its sign nibble is &amp;HD. Every read operation calls this only
    ''' after a zero status, so Fields is left untouched when a read fails.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        ' Copies the whole unmanaged record into a new structure. This replaces the arrays initi
        ' set up with arrays of the declared sizes.
        pvFieldsIntern = DirectCast(Marshal.PtrToStructure(pPtr1, _
                            GetType(FieldsClass_priv)), FieldsClass_priv)

        ' New String over the 20-char array keeps any padding unless trimming is on.
        If pvTrimStrings = True Then
            pvFields.GroupCode = New String(pvFieldsIntern.GroupCode).Trim
        Else
            pvFields.GroupCode = New String(pvFieldsIntern.GroupCode)
        End If
        ' Three bytes hold five digits and a sign. The high nibble of byte 2 is the last digit and
        ' its low nibble the sign; bytes 1 and 0 give two digits each, high nibble first. Example:
        ' bytes 01 23 4D give "01234", which parses to 1234 and is then negated because the sign
        ' nibble is D.
        Dim hIVal As Int32
        Dim hsB As New System.Text.StringBuilder(
      3 _
      )
        Dim hdGT As Int32
        ' Masking with &HF0 and dividing by &H10 yields the high nibble. The division is floating
        ' point but exact, because the masked value is always a multiple of 16.
        hdGT = ((pvFieldsIntern.PrimaryAmountBytes(2) And &HF0) / &H10)
        hsB.Insert(0, hdGT)
        ' hCnt16 runs over 2 and 3, so 3 - hCnt16 visits byte 1 and then byte 0. Each digit is
        ' inserted at the front, so the string ends up in reading order.
        For hCnt16 As Int32 = 2 To 3
            hIVal = pvFieldsIntern.PrimaryAmountBytes(3 - hCnt16)
            hdGT = hIVal And &HF
            hsB.Insert(0, hdGT)
            hdGT = ((hIVal And &HF0) / &H10)
            hsB.Insert(0, hdGT)
        Next
        ' The string holds only the digits, so the parsed value is a non-negative whole number.
        ' The sign is applied separately below.
        pvFields.PrimaryAmount = Decimal.Parse(hsB.ToString(
                                          ))
        ' Only a sign nibble of &HD makes the value negative. &HC, or any other nibble, leaves it
        ' positive.
        hdGT = pvFieldsIntern.PrimaryAmountBytes(2) And &HF
        If hdGT = &HD Then
            pvFields.PrimaryAmount = Decimal.Negate(pvFields.PrimaryAmount)
        End If
        ' Uses the same scheme over eight bytes. Byte 7 gives the last digit and the sign, and
        ' bytes 6 down to 0 give two digits each, 15 digits in all. Example: bytes 00 00 00 00 00
        ' 00 12 3C read as "000000000000123" and stay positive as 123.
        hsB = New System.Text.StringBuilder(
      8 _
      )
        hdGT = ((pvFieldsIntern.SecondaryAmountBytes(7) And &HF0) / &H10)
        hsB.Insert(0, hdGT)
        ' hCnt16 from 2 to 8 makes 8 - hCnt16 run from byte 6 down to byte 0, prepending two
        ' digits per byte.
        For hCnt16 As Int32 = 2 To 8
            hIVal = pvFieldsIntern.SecondaryAmountBytes(8 - hCnt16)
            hdGT = hIVal And &HF
            hsB.Insert(0, hdGT)
            hdGT = ((hIVal And &HF0) / &H10)
            hsB.Insert(0, hdGT)
        Next
        pvFields.SecondaryAmount = Decimal.Parse(hsB.ToString(
                                          ))
        ' The low nibble of byte 7 is the sign. As above, only &HD negates.
        hdGT = pvFieldsIntern.SecondaryAmountBytes(7) And &HF
        If hdGT = &HD Then
            pvFields.SecondaryAmount = Decimal.Negate(pvFields.SecondaryAmount)
        End If

        ' The 28-char Remarks area is exposed as fldfiller. Without trimming, the spaces
        ' StructtoDB padded it with come back as part of the string.
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.Remarks).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.Remarks)
        End If

    End Sub
    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and copies it to the 60-byte buffer at pPtr2. Text is
    ''' right-padded to its field width. Each amount is formatted without fractional digits, takes
    ''' its sign from a leading minus, and has its digits packed two per byte from the right, with
    ''' the unused bytes on the left zeroed. Digits beyond what the bytes hold (5 for PrimaryAmount,
    ''' 15 for SecondaryAmount) are not written.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight(20) makes a shorter GroupCode fill the whole 20-char field with trailing
        ' spaces.
        pvFieldsIntern.GroupCode = pvFields.GroupCode.PadRight(20).ToCharArray()
        ' F0 leaves no fraction digits, so a value such as 12.6 is written as 13. DBtoStruct never
        ' restores a fraction.
        Dim hS2 As String = pvFields.PrimaryAmount.ToString("F0")
        Dim hSign As Integer
        ' The sign nibble is &HD for a leading minus and &HC otherwise, which is exactly the pair
        ' DBtoStruct tests against.
        If hS2(0) = "-" Then
            hSign = &HD
        Else
            hSign = &HC
        End If
        Dim hCnt16 As Int32
        ' Walks from the end so that Remove does not shift characters that are still to be
        ' checked. Characters that Translate.Cmmn_IsDigit does not accept are removed, so the
        ' packing below sees only digit characters.
        For hCnt16 = (hS2.Length) - 1 To 0 Step -1
            If Translate.Cmmn_IsDigit(hS2(hCnt16)) = False Then
                hS2 = hS2.Remove(hCnt16, 1)
            End If
        Next
        ' hCnt163 is the next byte to fill, counting down. Byte 2 is handled separately because it
        ' also carries the sign.
        Dim hCnt163 As Integer = 1
        Dim hIVal As Integer
        Dim hdGT As Integer
        ' The last digit shares byte 2 with the sign: the digit goes in the high nibble and the
        ' sign in the low nibble. For 1234 that is 4 * &H10 + &HC = &H4C.
        hIVal = Translate.Cmmn_ChrToInt(hS2((hS2.Length) - 1))
        pvFieldsIntern.PrimaryAmountBytes(2) = hSign + (hIVal * &H10)
        ' Takes digits in pairs from the right, putting the digit at hCnt16 in the low nibble and
        ' the one before it in the high nibble. For 1234 the single pass writes &H23 into byte 1
        ' and leaves both counters at 0. The loop ends once fewer than two digits remain or byte 0
        ' has been written.
        hCnt16 = hS2.Length - 2
        Do While hCnt16 > 0 And hCnt163 >= 0
            hIVal = Translate.Cmmn_ChrToInt(hS2(hCnt16))
            hdGT = Translate.Cmmn_ChrToInt(hS2(hCnt16 - 1))
            pvFieldsIntern.PrimaryAmountBytes(hCnt163) = hIVal + (hdGT * &H10)

            hCnt163 = hCnt163 - 1
            hCnt16 = hCnt16 - 2
        Loop

        ' An odd digit left at position 0 goes alone into the low nibble. For 1234, byte 0 becomes
        ' &H01, giving 01 23 4C, which DBtoStruct reads back as 1234.
        If hCnt16 >= 0 And hCnt163 >= 0 Then
            pvFieldsIntern.PrimaryAmountBytes(hCnt163) = Translate.Cmmn_ChrToInt(hS2(hCnt16))
            hCnt163 -= 1
        End If
        ' Clears every byte left of the digits. A short value such as 7 thus becomes 00 00 7C and
        ' does not keep bytes left over from an earlier read into pvFieldsIntern.
        For hCnt163 = hCnt163 To 0 Step -1
            pvFieldsIntern.PrimaryAmountBytes(hCnt163) = 0
        Next
        ' SecondaryAmount goes through the same steps over eight bytes: byte 7 holds the last
        ' digit and the sign, and bytes 6 down to 0 take the pairs.
        hS2 = pvFields.SecondaryAmount.ToString("F0")
        If hS2(0) = "-" Then
            hSign = &HD
        Else
            hSign = &HC
        End If

        For hCnt16 = (hS2.Length) - 1 To 0 Step -1
            If Translate.Cmmn_IsDigit(hS2(hCnt16)) = False Then
                hS2 = hS2.Remove(hCnt16, 1)
            End If
        Next

        ' Example: 123 gives byte 7 = &H3C and byte 6 = &H12 from the pair 1 and 2, and bytes 5 to
        ' 0 are zeroed by the loop below.
        hCnt163 = 6
        hIVal = Translate.Cmmn_ChrToInt(hS2((hS2.Length) - 1))
        pvFieldsIntern.SecondaryAmountBytes(7) = hSign + (hIVal * &H10)
        hCnt16 = (hS2.Length) - 2
        Do While hCnt16 > 0 And hCnt163 >= 0
            hIVal = Translate.Cmmn_ChrToInt(hS2(hCnt16))
            hdGT = Translate.Cmmn_ChrToInt(hS2(hCnt16 - 1))
            pvFieldsIntern.SecondaryAmountBytes(hCnt163) = hIVal + (hdGT * &H10)

            hCnt163 = hCnt163 - 1
            hCnt16 = hCnt16 - 2
        Loop

        If hCnt16 >= 0 And hCnt163 >= 0 Then
            pvFieldsIntern.SecondaryAmountBytes(hCnt163) = Translate.Cmmn_ChrToInt(hS2(hCnt16))
            hCnt163 -= 1
        End If
        For hCnt163 = hCnt163 To 0 Step -1
            pvFieldsIntern.SecondaryAmountBytes(hCnt163) = 0
        Next
        ' The single byte between the amounts and Remarks is reset on every write, so a value read
        ' earlier is not written back.
        pvFieldsIntern.z_031_filler_nullable = 0

        ' Pads to the 28-char width of Remarks, the same way GroupCode is padded to 20.
        pvFieldsIntern.Remarks = pvFields.fldfiller.PadRight(28).ToCharArray()
        ' Copies the structure into the unmanaged buffer. Each caller allocates 60 bytes, matching
        ' the declared size.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

#End Region

#Region "BTRV Functions"

    ''' <summary>
    ''' Builds a zero-terminated path buffer and, when an owner name is set, a zero-terminated owner
    ''' buffer. It sends operation code 0 with the owner in the data slot, the path in the key slot
    ''' with a fixed length of 255, and Mode as the key number, so OpenModes.Read_Only sends -2.
    ''' Both buffers are freed afterwards, and the status is returned unchanged.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, _
                                        ByVal ClientId() As Byte) As Int16
        ' The character appended here only takes up a byte; the zero terminator written below
        ' lands on its position.
        Dim hPath As String = pvDataPath & Translate.Cmmn_GetChar(
                                              32 _
                                              )
        ' hLen is the encoded byte count of the path, the appended character and one more byte.
        ' Example: a 20-byte path encodes to 21 bytes, so hLen is 22; bytes 0 to 20 are copied and
        ' byte 20 is then set to zero.
        Dim hLen As Int16 = System.Text.Encoding.Default.GetByteCount(hPath) + 1
        Dim hPtr As IntPtr = Marshal.AllocHGlobal(hLen)
        Dim hOLen As Int16
        Dim hOPtr As IntPtr
        ' An owner that is empty or only white space sends IntPtr.Zero with length 0, and nothing
        ' is allocated.
        If pvOwnerName.Trim.Length = 0 Then
            hOLen = 0
            hOPtr = IntPtr.Zero
        Else
            ' The length is the character count plus one, and the zero byte goes at hOLen - 1
            ' after the copied characters.
            hOLen = pvOwnerName.Length + 1
            hOPtr = Marshal.AllocHGlobal(hOLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                         0, _
                         hOPtr, _
                         hOLen - 1)
            Translate.Cmmn_WriteByte(hOPtr, hOLen - 1, 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(hPath), _
                     0, _
                     hPtr, _
                    hLen - 1)
        ' Overwrites the appended character with zero, so the path ends exactly where pvDataPath
        ' ends.
        Translate.Cmmn_WriteByte(hPtr, hLen - 2, 0)
        btrOpen = Func.BTRCALLID(0, _
                               pvPB, _
                               hOPtr, _
                               hOLen, _
                               hPtr, _
                               255, _
                               Mode, _
                               ClientId)
        ' The owner buffer is freed only when it was allocated, which hOLen > 0 tells.
        If hOLen > 0 Then Marshal.FreeHGlobal(hOPtr)
        Marshal.FreeHGlobal(hPtr)
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, sent through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) _
                                         As Int16
        Dim hPath As String = pvDataPath & Translate.Cmmn_GetChar(
                                              32 _
                                              )
        Dim hLen As Int16 = System.Text.Encoding.Default.GetByteCount(hPath) + 1
        Dim hPtr As IntPtr = Marshal.AllocHGlobal(hLen)
        Dim hOLen As Int16
        Dim hOPtr As IntPtr
        If pvOwnerName.Trim.Length = 0 Then
            hOLen = 0
            hOPtr = IntPtr.Zero
        Else
            hOLen = pvOwnerName.Length + 1
            hOPtr = Marshal.AllocHGlobal(hOLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), _
                         0, _
                         hOPtr, _
                         hOLen - 1)
            Translate.Cmmn_WriteByte(hOPtr, hOLen - 1, 0)
        End If


        Marshal.Copy(System.Text.Encoding.Default.GetBytes(hPath), _
                     0, _
                     hPtr, _
                     hLen - 1)

        Translate.Cmmn_WriteByte(hPtr, hLen - 2, 0)
        btrOpen = Func.BTRCALL(0, _
                               pvPB, _
                               hOPtr, _
                               hOLen, _
                               hPtr, _
                               255, _
                               Mode)
        If hOLen > 0 Then Marshal.FreeHGlobal(hOPtr)
        Marshal.FreeHGlobal(hPtr)
    End Function

    ''' <summary>
    ''' Operation code 1 sends only pvPB, with no data or key buffer and key number 0.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        btrClose = Func.BTRCALLID(1, _
                        pvPB, _
                        IntPtr.Zero, _
                        0, _
                        IntPtr.Zero, _
                        0, _
                        0, _
                        ClientId)
    End Function
    ''' <summary>
    ''' Same close call through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        btrClose = Func.BTRCALL(1, _
                        pvPB, _
                        IntPtr.Zero, _
                        0, _
                        IntPtr.Zero, _
                        0, _
                        0)
    End Function

    ''' <summary>
    ''' Encodes pvFields into a 60-byte data buffer and sends operation code 2 with a 255-byte key
    ''' buffer. On status 0 with a key number of 0 or more, KBtoVar reads the key buffer back;
    ''' KeyName.NoCurrencyChange (-1) skips that step. The Finally block frees both buffers even if
    ''' StructtoDB throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, _
                    ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(hDB)

            btrInsert = Func.BTRCALLID(2, _
                            pvPB, _
                            hDB, _
                            hDBL, _
                            hKBV, _
                            pbKBL, _
                            CInt(Key_nr), _
                            ClientId)
            ' A negative key number or a non-zero status leaves Keys unchanged.
            If (Key_nr) >= 0 AndAlso _
                   btrInsert = 0 Then
                KBtoVar(hKBV, CInt(Key_nr))
            End If

        Finally
            Marshal.FreeHGlobal(hKBV)
            Marshal.FreeHGlobal(hDB)
        End Try
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) _
                                          As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(hDB)
            btrInsert = Func.BTRCALL(2, _
                            pvPB, _
                            hDB, _
                            hDBL, _
                            hKBV, _
                            pbKBL, _
                            CInt(Key_nr))
            If (Key_nr) >= 0 AndAlso _
                   btrInsert = 0 Then
                KBtoVar(hKBV, CInt(Key_nr))
            End If

        Finally
            Marshal.FreeHGlobal(hKBV)
            Marshal.FreeHGlobal(hDB)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as btrInsert with operation code 3: the whole of pvFields is
    ''' encoded, and Keys is refreshed only on status 0 with a key number of 0 or more.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, _
                    ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(hDB)
            btrUpdate = Func.BTRCALLID(3, _
                            pvPB, _
                            hDB, _
                            hDBL, _
                            hKBV, _
                            pbKBL, _
                            CInt(Key_nr), _
                            ClientId)
            If (Key_nr) >= 0 AndAlso _
                   btrUpdate = 0 Then
                KBtoVar(hKBV, CInt(Key_nr))
            End If

        Finally
            Marshal.FreeHGlobal(hKBV)
            Marshal.FreeHGlobal(hDB)
        End Try

    End Function
    ''' <summary>
    ''' Same update through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) _
                                          As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(hDB)
            btrUpdate = Func.BTRCALL(3, _
                            pvPB, _
                            hDB, _
                            hDBL, _
                            hKBV, _
                            pbKBL, _
                            CInt(Key_nr))
            If (Key_nr) >= 0 AndAlso _
                   btrUpdate = 0 Then
                KBtoVar(hKBV, CInt(Key_nr))
            End If

        Finally
            Marshal.FreeHGlobal(hKBV)
            Marshal.FreeHGlobal(hDB)
        End Try
    End Function

    ''' <summary>
    ''' Operation code 4 sends only pvPB, with no record data and key number 0.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) _
                    As Int16
        btrDelete = Func.BTRCALLID(4, _
                        pvPB, _
                        IntPtr.Zero, _
                        0, _
                        IntPtr.Zero, _
                        0, _
                        0, _
                        ClientId)
    End Function
    ''' <summary>
    ''' Same delete through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        btrDelete = Func.BTRCALL(4, _
                        pvPB, _
                        IntPtr.Zero, _
                        0, _
                        IntPtr.Zero, _
                        0, _
                        0)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, whose value 0 leaves the operation code at 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                   ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, _
                                  RecordLocks.NoRecordLock, _
                                  ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) _
                                            As Int16
        btrGetEqual = btrGetEqual(Key_nr, _
                                  RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' VartoKB fills the key buffer for Key_nr, and then operation Lock_Bias + 5 is sent, so
    ''' Single_No_Wait_Record_Lock turns it into 205. On status 0 the record is decoded into Fields
    ''' and the key buffer back into Keys. On any other status both keep their earlier values. The
    ''' buffers are freed before the status is returned.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                        ByVal Lock_Bias As RecordLocks, _
                        ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 5, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetEqual = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
                ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 5, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetEqual = hRetValue
    End Function

    ''' <summary>
    ''' Same steps as btrGetEqual with base code 6, so Multiple_Wait_Record_Lock sends 306. The key
    ''' buffer is refilled from Keys before every call, and Keys is updated again on success.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
        ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) _
                                           As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 6, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetNext = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 6, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetNext = hRetValue
    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
                    ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, _
                                      RecordLocks.NoRecordLock, _
                       ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) _
                                           As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep the key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated, filled by VartoKB and handed back through the ByRef parameter;
    ''' otherwise the caller's buffer is sent as it stands. The method never frees it, so the caller
    ''' owns it and releases it with Marshal.FreeHGlobal. KBtoVar is not called, so Keys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks, _
                    ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        ' Only the first call of a sequence seeds the buffer from Keys. Later calls pass back
        ' whatever the previous call left in it.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CInt(Key_nr))
            btrGetNext = Func.BTRCALLID(Lock_Bias + 6, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr), _
                        ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        Else
            btrGetNext = Func.BTRCALLID(Lock_Bias + 6, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr), _
                        ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL. A buffer allocated here is returned to the
    ''' caller and not freed.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)


        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CInt(Key_nr))
            btrGetNext = Func.BTRCALL(Lock_Bias + 6, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        Else
            btrGetNext = Func.BTRCALL(Lock_Bias + 6, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr))
            If btrGetNext = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock while passing the caller's KeyBuffer through.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
        ByRef KeyBuffer As IntPtr, _
        ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, _
                                 KeyBuffer, _
                                 RecordLocks.NoRecordLock, _
                                 ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form with the caller's key buffer and no client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
       ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, _
                                KeyBuffer, _
                                RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same steps as btrGetEqual with base code 7, so Single_Wait_Record_Lock sends 107. Fields and
    ''' Keys change only on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 7, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetPrevious = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
           ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 7, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetPrevious = hRetValue
    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
        ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr,
                                        RecordLocks.NoRecordLock,
                                        ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) _
                                          As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Works like the KeyBuffer form of btrGetNext with base code 7. A zero KeyBuffer gets a new
    ''' 255-byte buffer seeded by VartoKB, which the caller then owns. Keys is not refreshed.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
     ByRef KeyBuffer As IntPtr, _
     ByVal Lock_Bias As RecordLocks, _
     ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CInt(Key_nr))
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr), _
                        ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        Else
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr), _
                        ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
            ByRef KeyBuffer As IntPtr, _
            ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)


        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CInt(Key_nr))
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        Else
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7, _
                        pvPB, _
                        hDB, _
                        hDBL, _
                        KeyBuffer, _
                        pbKBL, _
                        CInt(Key_nr))
            If btrGetPrevious = 0 Then
                DBtoStruct(hDB, hDBL)
            End If
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock while passing the caller's KeyBuffer through.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
        ByRef KeyBuffer As IntPtr, _
        ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, _
                                 KeyBuffer, _
                                 RecordLocks.NoRecordLock, _
                                 ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form with the caller's key buffer and no client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
          ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, _
                               KeyBuffer, _
                               RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
        ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, _
                                      RecordLocks.NoRecordLock, _
                                      ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) _
                                              As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with base code 8: the key buffer comes from Keys, and Fields and
    ''' Keys are refreshed only on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 8, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetGreater = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 8, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetGreater = hRetValue
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
        (ByVal Key_nr As KeyName, ByVal ClientId() As Byte) _
        As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual( _
                                            Key_nr, _
                                            RecordLocks.NoRecordLock, _
                                            ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
        (ByVal Key_nr As KeyName) _
        As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual( _
                                            Key_nr, _
                                            RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with base code 9. For example, Multiple_No_Wait_Record_Lock sends
    ''' 409.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
            (ByVal Key_nr As KeyName, _
            ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 9, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetGreaterThanOrEqual = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual _
        (ByVal Key_nr As KeyName, _
        ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 9, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetGreaterThanOrEqual = hRetValue
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
           ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, _
                                        RecordLocks.NoRecordLock, _
                                        ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) _
         As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, _
                                        RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same steps as btrGetEqual with base code 10: the key buffer is seeded from Keys, and both
    ''' Fields and Keys are updated only on status 0.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
                                          ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 10, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLessThan = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
           ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 10, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLessThan = hRetValue
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
    ByVal Key_nr As KeyName, _
           ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual( _
                                Key_nr, _
                                RecordLocks.NoRecordLock, _
                                ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual( _
                                Key_nr, _
                                RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with base code 11. For example, Single_Wait_Record_Lock sends 111.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
            ByVal Key_nr As KeyName, _
                ByVal Lock_Bias As RecordLocks, _
            ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 11, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLessThanOrEqual = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
        ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(hKBV, CInt(Key_nr))
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 11, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLessThanOrEqual = hRetValue
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
        ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, _
                                  ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) _
                                     As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends base code 12 plus the lock bias without calling VartoKB, so the key buffer goes out
    ''' unfilled. On status 0 the record fills Fields and KBtoVar reads the key buffer into Keys.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
                            ByVal Lock_Bias As RecordLocks, _
                            ByVal ClientId() As Byte) As Int16

        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 12, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetFirst = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
                            ByVal Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 12, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetFirst = hRetValue
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
        ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, _
                                ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Works like btrGetFirst with base code 13. The key buffer is not seeded, and Fields and Keys
    ''' are filled only on status 0.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
                                           ByVal Lock_Bias As RecordLocks, _
                  ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim hRetValue As Int16 = Func.BTRCALLID(Lock_Bias + 13, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr), _
                    ClientId)
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLast = hRetValue
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
                                           ByVal Lock_Bias As RecordLocks) As Int16

        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim hRetValue As Int16 = Func.BTRCALL(Lock_Bias + 13, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    CInt(Key_nr))
        If hRetValue = 0 Then
            DBtoStruct(hDB, hDBL)
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetLast = hRetValue
    End Function

    ''' <summary>
    ''' Sends operation code 15 with a data buffer of Short.MaxValue (32767) bytes and key number
    ''' -1. On success it reads fixed offsets into StatInformation: an Int16 at 0 for RecordLength,
    ''' an Int16 at 2 for PageSize, single bytes at 4 and 5 for NrOfIndexes and FileVersion, and an
    ''' Int32 at 6 for RecordCount. The repeated status checks amount to a single one. Only a
    ''' BTRCALL form exists, with no client id.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim hDBL As Int16 = Short.MaxValue
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim hRetValue As Int16 = Func.BTRCALL(15, _
                    pvPB, _
                    hDB, _
                    hDBL, _
                    hKBV, _
                    pbKBL, _
                    -1)
        If hRetValue = 0 Then
            pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(hDB, 0)
        End If
        If hRetValue = 0 Then
            pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(hDB, 2)
        End If
        If hRetValue = 0 Then
            pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(hDB, 4)
        End If
        If hRetValue = 0 Then
            pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(hDB, 5)
        End If
        If hRetValue = 0 Then
            pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(hDB, 6)
        End If

        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

        btrGetStat = hRetValue
    End Function


    ''' <summary>
    ''' Sends operation code 17 with Nothing instead of pvPB and the directory as a zero-terminated
    ''' string in the key slot. The buffer is the encoded byte count plus one: an 8-byte directory
    ''' gives a 9-byte buffer with zero at offset 8, and an empty pvDirectory sends a single zero
    ''' byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim hBuf As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, hBuf, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(hBuf, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALLID(17, _
                             Nothing, _
                             IntPtr.Zero, _
                             0, _
                             hBuf, _
                             0, _
                             0, _
                             ClientId)
        Marshal.FreeHGlobal(hBuf)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim hBuf As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, hBuf, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(hBuf, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALL(17, _
                             Nothing, _
                             IntPtr.Zero, _
                             0, _
                             hBuf, _
                             0, _
                             0)
        Marshal.FreeHGlobal(hBuf)
    End Function

    ''' <summary>
    ''' Sends operation code 18 with Disk_Drive_nr as the key number and a 255-byte buffer in the
    ''' key slot. On status 0 the buffer is read as ANSI text up to its first zero byte into
    ''' pvDirectory. On failure, Directory keeps its previous value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As _
                               Int16, ByVal ClientId() As Byte) As Int16
        Dim hBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18, _
                             Nothing, _
                             IntPtr.Zero, _
                             0, _
                             hBuf, _
                             pbKBL, _
                             Disk_Drive_nr, _
                             ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(hBuf)
        End If
        Marshal.FreeHGlobal(hBuf)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal _
        Disk_Drive_nr As Int16) As Int16
        Dim hBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18, _
                             Nothing, _
                             IntPtr.Zero, _
                             0, _
                             hBuf, _
                             pbKBL, _
                             Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(hBuf)
        End If
        Marshal.FreeHGlobal(hBuf)
    End Function

    ''' <summary>
    ''' Sends operation code 22 with Position as the data buffer and a length of 4. Position must
    ''' therefore point to at least 4 writable bytes that the caller allocated and frees. The IntPtr
    ''' itself is not reassigned here; the result lands in the memory it points to.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As _
                               IntPtr, ByVal ClientId() As Byte) As _
                               Int16
        btrGetPosition = Func.BTRCALLID(22, _
                               pvPB, _
                               Position, _
                               4, _
                               IntPtr.Zero, _
                               0, _
                               0, _
                               ClientId)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As _
          IntPtr) As Int16
        btrGetPosition = Func.BTRCALL(22, _
                               pvPB, _
                               Position, _
                               4, _
                               IntPtr.Zero, _
                               0, _
                               0)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As _
                    KeyName, ByVal Position As IntPtr, _
                    ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord( _
                                                Key_nr, _
                                                Position, _
                                                 RecordLocks.NoRecordLock, _
                                                 ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As _
                                                  KeyName, ByVal Position _
                                                  As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord( _
                                                Key_nr, _
                                                Position, _
                                                 RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Copies the 4 bytes at Position to the start of the data buffer and sends Lock_Bias + 23, so
    ''' a Position filled by btrGetPosition can be passed straight in. On status 0 the buffer, now
    ''' holding the record, is decoded into Fields. The key buffer is sent but never read back, so
    ''' Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As _
                   KeyName, ByVal Position As IntPtr, ByVal _
                   Lock_Bias As RecordLocks, ByVal ClientId( _
                   ) As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The 4-byte value at the front of the data buffer is the only input this call sends; the
        ' record comes back over it.
        Translate.Cmmn_WriteInt32(hDB, 0, Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = Func.BTRCALLID(Lock_Bias + 23, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr), _
                               ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As _
                   KeyName, ByVal Position As IntPtr, ByVal _
                   Lock_Bias As RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(hDB, 0, Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = Func.BTRCALL(Lock_Bias + 23, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr))
        If btrGetDirectRecord = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends Lock_Bias + 24 with a 60-byte data buffer, no key buffer and key number 0. On status 0
    ''' only Fields changes; Keys is not touched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, _
                  ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        btrStepNext = Func.BTRCALLID(Lock_Bias + 24, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0, _
                               ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) _
                                       As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        btrStepNext = Func.BTRCALL(Lock_Bias + 24, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0)
        If btrStepNext = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function

    ''' <summary>
    ''' Sends operation code 27 with UnlockKey as the key number (0, -1 or -2). Position goes in the
    ''' data slot with length 4 when it is set, and with length 0 when it is zero.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
             ByVal Position As IntPtr, _
                 ByVal ClientId() As Byte) As Int16
        Dim hLen As Int16
        ' For an IntPtr, Nothing is IntPtr.Zero, so both tests pick the same case.
        If Position = Nothing OrElse Position = IntPtr.Zero _
                                      Then
            hLen = 0
        Else
            hLen = 4
        End If
        btrUnlock = Func.BTRCALLID(27, _
                               pvPB, _
                               Position, _
                               hLen, _
                               IntPtr.Zero, _
                               0, _
                               UnlockKey, _
                               ClientId)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                 ByVal Position As IntPtr) As Int16
        Dim hLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero _
                                      Then
            hLen = 0
        Else
            hLen = 4
        End If
        btrUnlock = Func.BTRCALL(27, _
                               pvPB, _
                               Position, _
                               hLen, _
                               IntPtr.Zero, _
                               0, _
                               UnlockKey)
    End Function


    ''' <summary>
    ''' Operation code 30 sends only pvPB, with no buffers and key number 0.
    ''' </summary>
    Public Overridable Function btrClearOwner( _
            ByVal ClientId() As Byte) As Int16
        btrClearOwner = Func.BTRCALLID(30, _
                               pvPB, _
                               IntPtr.Zero, _
                               0, _
                               IntPtr.Zero, _
                               0, _
                               0, _
                               ClientId)
    End Function
    ''' <summary>
    ''' Same call through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = Func.BTRCALL(30, _
                               pvPB, _
                               IntPtr.Zero, _
                               0, _
                               IntPtr.Zero, _
                               0, _
                               0)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) _
                                            As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends Lock_Bias + 33 with a 60-byte data buffer, no key buffer and key number 0. On status 0
    ''' only Fields is refreshed.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As _
              RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        btrStepFirst = Func.BTRCALLID(Lock_Bias + 33, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0, _
                               ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As _
              RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        btrStepFirst = Func.BTRCALL(Lock_Bias + 33, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0)
        If btrStepFirst = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) _
                                       As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Sends Lock_Bias + 34 with a 60-byte data buffer and no key buffer. Fields changes only on
    ''' status 0, and Keys is never touched.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As _
            RecordLocks, _
            ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        btrStepLast = Func.BTRCALLID(Lock_Bias + 34, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0, _
                               ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As _
            RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        btrStepLast = Func.BTRCALL(Lock_Bias + 34, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               IntPtr.Zero, _
                               0, _
                               0)
        If btrStepLast = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) _
                                      As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends Lock_Bias + 35 with a 60-byte data buffer and no key buffer. Fields is decoded only on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As _
                RecordLocks, _
                ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)


        btrStepPrevious = Func.BTRCALLID(Lock_Bias + 35, _
                           pvPB, _
                           hDB, _
                           hDBL, _
                           IntPtr.Zero, _
                           0, _
                           0, _
                           ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As _
                    RecordLocks) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)

        btrStepPrevious = Func.BTRCALL(Lock_Bias + 35, _
                           pvPB, _
                           hDB, _
                           hDBL, _
                           IntPtr.Zero, _
                           0, _
                           0)
        If btrStepPrevious = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hDB)
    End Function

    ''' <summary>
    ''' Sizes the buffer at 62 bytes per Fields_ext entry plus 2, so 3 entries give 188 bytes.
    ''' VartoDB_ext fills it, and operation code 40 is sent. On status 0 with a key number of 0 or
    ''' more, KBtoVar reads the key buffer back. Fields_ext must be set. From 529 entries on, the
    ''' size exceeds 32767 and the conversion to Int16 throws OverflowException.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
            ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 62 * pvFieldsExtr.Length + 2
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(hDB)
        btrInsertExtended = Func.BTRCALLID(40, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr), _
                               ClientId)

        If (Key_nr) >= 0 AndAlso _
               btrInsertExtended = 0 Then
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        ' The Int16 at offset 0 is stored whatever the status, so after a failure AmountInserted
        ' holds whatever the buffer contains there.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(hDB, 0)
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
            ByVal Key_nr As KeyName) As Int16
        Dim hDBL As Int16 = 62 * pvFieldsExtr.Length + 2
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(hDB)
        btrInsertExtended = Func.BTRCALL(40, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr))

        If (Key_nr) >= 0 AndAlso _
               btrInsertExtended = 0 Then
            KBtoVar(hKBV, CInt(Key_nr))
        End If
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(hDB, 0)
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, which keeps operation code 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
            ByVal Key_nr As KeyName, ByVal Percentage As Int16, _
            ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage( _
                                    Key_nr, Percentage, _
                                    RecordLocks.NoRecordLock, _
                                    ClientId)
    End Function
    ''' <summary>
    ''' Lock-free form without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
        ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage( _
            Key_nr, _
            Percentage, _
            RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer and sends Lock_Bias + 44 for
    ''' Key_nr. On status 0 the returned record fills Fields. The key buffer is neither seeded nor
    ''' read back, so Keys is unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
        ByVal Key_nr As KeyName, ByVal Percentage As Int16, _
            ByVal Lock_Bias As RecordLocks, _
        ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        Translate.Cmmn_WriteInt16(hDB, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(Lock_Bias + 44, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr), _
                               ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
        ByVal Key_nr As KeyName, _
        ByVal Percentage As Int16, _
        ByVal Lock_Bias As RecordLocks) As Int16

        Dim hDBL As Int16 = 60
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        Translate.Cmmn_WriteInt16(hDB, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(Lock_Bias + 44, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr))
        If btrGetByPercentage = 0 Then
            DBtoStruct(hDB, hDBL)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function

    ''' <summary>
    ''' Seeds the key buffer from Keys with VartoKB and sends operation code 45 with a 4-byte data
    ''' buffer. Percentage receives the Int16 at offset 0 only on status 0; otherwise the caller's
    ''' value is left as it was.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
        ByVal Key_nr As KeyName, _
        ByRef Percentage As Int16, _
       ByVal ClientId() As Byte) As Int16
        Dim hDBL As Int16 = 4
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        btrFindPercentage = Func.BTRCALLID(45, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr), _
                               ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(hDB, 0)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
        ByVal Key_nr As KeyName, _
        ByRef Percentage As Int16) As Int16
        Dim hDBL As Int16 = 4
        Dim hDB As IntPtr = Marshal.AllocHGlobal(hDBL)
        Dim hKBV As IntPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(hKBV, CInt(Key_nr))
        btrFindPercentage = Func.BTRCALL(45, _
                               pvPB, _
                               hDB, _
                               hDBL, _
                               hKBV, _
                               pbKBL, _
                               CInt(Key_nr))
        If btrFindPercentage = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(hDB, 0)
        End If
        Marshal.FreeHGlobal(hKBV)
        Marshal.FreeHGlobal(hDB)

    End Function

#End Region

#Region "Public Enums "

    ''' <summary>
    ''' Passed as the key number of operation code 0 in btrOpen. Normal sends 0 and the other modes
    ''' send their negative values.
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
    ''' Passed as the key number of operation code 27 in btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Added to the base operation code of each read. The base codes used here are all below 100,
    ''' so each bias yields a distinct code: btrGetNext with Multiple_Wait_Record_Lock sends 6 + 300
    ''' = 306.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Values are sent as the key number with CInt. NoCurrencyChange (-1) makes btrInsert,
    ''' btrUpdate and btrInsertExtended skip KBtoVar even after a zero status.
    ''' </summary>
    Public Enum KeyName
        Key1 = 1
        Key2 = 2
        Key0 = 0
        NoCurrencyChange = -1
    End Enum
#End Region

#Region "Key Classes "
    ''' <summary>
    ''' A class despite its name, so the Keys property shares one instance. It holds one segment
    ''' object per key number.
    ''' </summary>
    Public Class KeysStruct
        Public Class Key0Segment
            Public Property Code() As String = String.Empty
        End Class

        Public Class Key1Segment
            Public Property PrimaryAmount() As Decimal = 0D
        End Class

        Public Class Key2Segment
            Public Property SecondaryAmount() As Decimal = 0D
        End Class


        ''' <summary>
        ''' Each segment property starts with its own new instance, so reading a segment right after
        ''' construction does not meet Nothing.
        ''' </summary>
        Public Property idx01_key1() As Key1Segment = New Key1Segment
        Public Property idx02_key2() As Key2Segment = New Key2Segment
        Public Property idx00_key0() As Key0Segment = New Key0Segment
    End Class
#End Region

#Region " recbuffer "
    ''' <summary>
    ''' The field widths add up to 20 + 3 + 8 + 1 + 28 = 60 bytes. That matches Size:=60 and the
    ''' 60-byte data buffers passed to every record call. With the default ANSI character set each Char
    ''' takes one byte. Changing any width means changing Size, every hDBL of 60 and the Insert
    ''' Extended stride of 62 together.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout( _
                  System.Runtime.InteropServices.LayoutKind.Sequential, _
                  pack:=1, Size:=60 _
                  )> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' 20-char text field at offset 0, filled from GroupCode padded to 20.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs _
                     (System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20 _
                     )> _
        Friend GroupCode() As Char
        ''' <summary>
        ''' Three bytes at offset 20 holding five packed digits and a sign nibble in the low half of
        ''' the last byte.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs _
                     (System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3 _
                     )> Friend PrimaryAmountBytes() As Byte
        ''' <summary>
        ''' Eight bytes at offset 23 holding fifteen packed digits and a sign nibble, laid out like
        ''' PrimaryAmountBytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs _
                     (System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8 _
                     )> Friend SecondaryAmountBytes() As Byte
        ''' <summary>
        ''' Single byte at offset 31, set to 0 by StructtoDB on every write.
        ''' </summary>
        Friend z_031_filler_nullable As Byte
        ''' <summary>
        ''' 28-char text field at offset 32 that ends the record; it maps to fldfiller.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs _
                     (System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=28 _
                     )> Friend Remarks() As Char
        ''' <summary>
        ''' Sizes the two amount arrays to their declared lengths. The constructors call it so
        ''' StructtoDB can index them before any read has replaced the structure.
        ''' </summary>
        Friend Sub initi()
            ReDim PrimaryAmountBytes(2)
            ReDim SecondaryAmountBytes(7)
        End Sub
    End Structure

    ''' <summary>
    ''' Public record values with change notification. Each setter stores and raises PropertyChanged
    ''' only when the new value differs from the stored one.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldztganr_priv As String = String.Empty
        Private fldztzinr_priv As Decimal = 0D
        Private fldzttinr_priv As Decimal = 0D
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' VB's = treats Nothing and String.Empty as equal, so switching between them stores
        ''' nothing and raises no event.
        ''' </summary>
        Property GroupCode() As String
            Get
                GroupCode = fldztganr_priv
            End Get
            Set(ByVal value As String)
                If fldztganr_priv = value Then
                    Return
                End If
                fldztganr_priv = value
                OnPropertyChanged("GroupCode")
            End Set
        End Property
        ''' <summary>
        ''' Decimal equality ignores scale, so setting 1.00 over a stored 1.0 keeps the old value
        ''' and raises no event.
        ''' </summary>
        Property PrimaryAmount() As Decimal
            Get
                PrimaryAmount = fldztzinr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldztzinr_priv = value Then
                    Return
                End If
                fldztzinr_priv = value
                OnPropertyChanged("PrimaryAmount")
            End Set
        End Property
        ''' <summary>
        ''' Same early-return rule as PrimaryAmount, so no event is raised when a read decodes an
        ''' unchanged amount.
        ''' </summary>
        Property SecondaryAmount() As Decimal
            Get
                SecondaryAmount = fldzttinr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldzttinr_priv = value Then
                    Return
                End If
                fldzttinr_priv = value
                OnPropertyChanged("SecondaryAmount")
            End Set
        End Property
        ''' <summary>
        ''' Same early-return rule as GroupCode. The name passed to the event is "fldfiller",
        ''' matching the property name.
        ''' </summary>
        Property fldfiller() As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(ByVal value As String)
                If fldfiller_priv = value Then
                    Return
                End If
                fldfiller_priv = value
                OnPropertyChanged("fldfiller")
            End Set
        End Property

        ''' <summary>
        ''' Raised only from OnPropertyChanged, after a setter has stored a changed value.
        ''' </summary>
        Public Event PropertyChanged( _
             ByVal sender As Object, _
             ByVal e As  _
             System.ComponentModel.PropertyChangedEventArgs _
             ) Implements _
             System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so code in this assembly and derived classes can raise the event for a
        ''' given property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged( _
            ByVal pPropName As String)
            RaiseEvent PropertyChanged( _
               Me, _
               New  _
               System.ComponentModel.PropertyChangedEventArgs(pPropName) _
               )
        End Sub
    End Class
#End Region

End Class
