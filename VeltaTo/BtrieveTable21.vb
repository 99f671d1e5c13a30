' Holds one record of a table, with a file path, owner name, directory, key values and status
' results, and exposes each record field as a public property that reads or writes the matching
' member of one shared FieldsClass instance. The constructors set the data path and the
' string-trimming flag, then call initi on the internal field set. KBtoVar fills the key structure
' by decoding packed-decimal key bytes at an unmanaged pointer. Every field property goes through
' pvFields, so replacing Fields changes what all of them read and write.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BtrieveTable21

    ''' <summary>
    ''' Fixed 128-byte working buffer allocated with the instance; VB array bounds are inclusive, so
    ''' New Byte(127) gives 128 elements.
    ''' </summary>
    Private _pageBuffer As Byte() = New Byte(127) {}
    ''' <summary>
    ''' Starts at 255; kept as Short to match the width of the key buffer length.
    ''' </summary>
    Private _keyBufferLength As Short = 255
    Private pvPtr As IntPtr
    ''' <summary>
    ''' One builder reused by the instance instead of allocating a new one per use.
    ''' </summary>
    Private _stringBuilder As New StringBuilder()
    Private pvPtr2 As IntPtr
    ''' <summary>
    ''' A GCHandle pins a managed object so its address can be handed to native code; it must be
    ''' freed after use or the object stays pinned.
    ''' </summary>
    Private _gcHandle As GCHandle
    ''' <summary>
    ''' New Byte(97) gives 98 elements, because the bound is inclusive.
    ''' </summary>
    Private _byteBuffer As Byte() = New Byte(97) {}
    ''' <summary>
    ''' Each of these typed arrays holds exactly one element (bound 0), so each works as a single
    ''' value of its type.
    ''' </summary>
    Private _ushortBuffer As UShort() = New UShort(0) {}
    Private _uintBuffer As UInteger() = New UInteger(0) {}
    Private _ulongBuffer As ULong() = New ULong(0) {}
    Private _floatBuffer As Single() = New Single(0) {}
    Private _doubleBuffer As Double() = New Double(0) {}
    ''' <summary>
    ''' Default full path. The directory constructors keep only its file name and swap in the
    ''' caller's directory.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\karzsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Created up front, so KBtoVar can write into its key members without a null check.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct()
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Shared backing store for every field property below; swapping it through Fields redirects
    ''' all of them at once.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass()
    ''' <summary>
    ''' No array is created here, so Fields_ext reads Nothing until a caller assigns one.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Default path and no trimming; only the internal field set is initialised.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Sets trimming through the property, which only stores the flag, then initialises the
    ''' internal field set.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        Me.TrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Only the directory of the argument is used. For example, "d:\data" becomes "d:\data" joined
    ''' with the default file name, so a full file path passed here would get that name appended
    ''' after it.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        Me.DataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Same path rule as the single-path constructor, plus the trimming flag; initi runs last in
    ''' every constructor.
    ''' </summary>
    Public Sub New(ByVal DataPath As String,
                   ByVal Trim_Strings As Boolean)
        Me.DataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Me.TrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Each field property below is a plain pass-through to pvFields with no validation or
    ''' conversion; several public names differ from the member they map to, so look up the backing
    ''' member name when changing one.
    ''' </summary>
    Public Property ReceiptDate As Decimal
        Get
            Return pvFields.[Date]
        End Get
        Set
            pvFields.[Date] = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the InvoiceNumber member, not a member named ReceiptNumber.
    ''' </summary>
    Public Property ReceiptNumber As Decimal
        Get
            Return pvFields.InvoiceNumber
        End Get
        Set
            pvFields.InvoiceNumber = Value
        End Set
    End Property
    Public Property fldrzadatum As Decimal
        Get
            Return pvFields.fldrzadatum
        End Get
        Set
            pvFields.fldrzadatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to ReferenceNumber.
    ''' </summary>
    Public Property AlphaNumber As Decimal
        Get
            Return pvFields.ReferenceNumber
        End Get
        Set
            pvFields.ReferenceNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to GuestCode.
    ''' </summary>
    Public Property GaShortName As String
        Get
            Return pvFields.GuestCode
        End Get
        Set
            pvFields.GuestCode = Value
        End Set
    End Property
    Public Property fldrzanrede As String
        Get
            Return pvFields.fldrzanrede
        End Get
        Set
            pvFields.fldrzanrede = Value
        End Set
    End Property
    Public Property fldrztitelname As String
        Get
            Return pvFields.fldrztitelname
        End Get
        Set
            pvFields.fldrztitelname = Value
        End Set
    End Property
    Public Property SecondName As String
        Get
            Return pvFields.SecondName
        End Get
        Set
            pvFields.SecondName = Value
        End Set
    End Property
    Public Property ThirdName As String
        Get
            Return pvFields.ThirdName
        End Get
        Set
            pvFields.ThirdName = Value
        End Set
    End Property
    Public Property Street As String
        Get
            Return pvFields.Street
        End Get
        Set
            pvFields.Street = Value
        End Set
    End Property
    Public Property AddressLine2 As String
        Get
            Return pvFields.AddressLine2
        End Get
        Set
            pvFields.AddressLine2 = Value
        End Set
    End Property
    Public Property fldrzpostfach As String
        Get
            Return pvFields.fldrzpostfach
        End Get
        Set
            pvFields.fldrzpostfach = Value
        End Set
    End Property
    Public Property ZipCity As String
        Get
            Return pvFields.ZipCity
        End Get
        Set
            pvFields.ZipCity = Value
        End Set
    End Property
    Public Property Country As String
        Get
            Return pvFields.Country
        End Get
        Set
            pvFields.Country = Value
        End Set
    End Property
    Public Property VatId As String
        Get
            Return pvFields.VatId
        End Get
        Set
            pvFields.VatId = Value
        End Set
    End Property
    Public Property fldrzemail As String
        Get
            Return pvFields.fldrzemail
        End Get
        Set
            pvFields.fldrzemail = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to GuestNumber.
    ''' </summary>
    Public Property GaCustomerNumber As String
        Get
            Return pvFields.GuestNumber
        End Get
        Set
            pvFields.GuestNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to InterestText, despite the property name.
    ''' </summary>
    Public Property TextInvoiceNumber As String
        Get
            Return pvFields.InterestText
        End Get
        Set
            pvFields.InterestText = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to InterestRate, despite the property name.
    ''' </summary>
    Public Property InvoiceAmountWithDecimals As Decimal
        Get
            Return pvFields.InterestRate
        End Get
        Set
            pvFields.InterestRate = Value
        End Set
    End Property
    Public Property fldrzzisaldo As Decimal
        Get
            Return pvFields.fldrzzisaldo
        End Get
        Set
            pvFields.fldrzzisaldo = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to InterestDocumentNo.
    ''' </summary>
    Public Property InvoiceVoucherNumber As Decimal
        Get
            Return pvFields.InterestDocumentNo
        End Get
        Set
            pvFields.InterestDocumentNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to InterestAccountNo.
    ''' </summary>
    Public Property InvoiceGaNumber As String
        Get
            Return pvFields.InterestAccountNo
        End Get
        Set
            pvFields.InterestAccountNo = Value
        End Set
    End Property
    Public Property fldrzretr As String
        Get
            Return pvFields.fldrzretr
        End Get
        Set
            pvFields.fldrzretr = Value
        End Set
    End Property
    Public Property TiDescription As String
        Get
            Return pvFields.TextDescription
        End Get
        Set
            pvFields.TextDescription = Value
        End Set
    End Property
    Public Property TextDateShort As String
        Get
            Return pvFields.ShortDateText
        End Get
        Set
            pvFields.ShortDateText = Value
        End Set
    End Property
    Public Property fldrztextdatumlang As String
        Get
            Return pvFields.fldrztextdatumlang
        End Get
        Set
            pvFields.fldrztextdatumlang = Value
        End Set
    End Property
    Public Property TextTime As String
        Get
            Return pvFields.TimeText
        End Get
        Set
            pvFields.TimeText = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to BookingDate, and is typed String on both sides.
    ''' </summary>
    Public Property OperatorId As String
        Get
            Return pvFields.BookingDate
        End Get
        Set
            pvFields.BookingDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to BookingDateAlt.
    ''' </summary>
    Public Property OperatorId2 As String
        Get
            Return pvFields.BookingDateAlt
        End Get
        Set
            pvFields.BookingDateAlt = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to BookingDateName.
    ''' </summary>
    Public Property OperatorName As String
        Get
            Return pvFields.BookingDateName
        End Get
        Set
            pvFields.BookingDateName = Value
        End Set
    End Property
    Public Property RoundingDifferencePrior As Decimal
        Get
            Return pvFields.RoundingDiffBefore
        End Get
        Set
            pvFields.RoundingDiffBefore = Value
        End Set
    End Property
    Public Property Cancellation As Decimal
        Get
            Return pvFields.Cancellation
        End Get
        Set
            pvFields.Cancellation = Value
        End Set
    End Property
    Public Property ServiceAmountNet As Decimal
        Get
            Return pvFields.NetAmount
        End Get
        Set
            pvFields.NetAmount = Value
        End Set
    End Property
    Public Property AmountExcludingTax As Decimal
        Get
            Return pvFields.AmountExclVat
        End Get
        Set
            pvFields.AmountExclVat = Value
        End Set
    End Property
    Public Property fldrzfibuverbucht As Decimal
        Get
            Return pvFields.fldrzfibuverbucht
        End Get
        Set
            pvFields.fldrzfibuverbucht = Value
        End Set
    End Property
    Public Property fldrzhotelverbucht As String
        Get
            Return pvFields.fldrzhotelverbucht
        End Get
        Set
            pvFields.fldrzhotelverbucht = Value
        End Set
    End Property
    Public Property fldrzreart As String
        Get
            Return pvFields.fldrzreart
        End Get
        Set
            pvFields.fldrzreart = Value
        End Set
    End Property
    Public Property PaymentDate As Decimal
        Get
            Return pvFields.PaymentDate
        End Get
        Set
            pvFields.PaymentDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to GuestCount.
    ''' </summary>
    Public Property ItemCount As Decimal
        Get
            Return pvFields.GuestCount
        End Get
        Set
            pvFields.GuestCount = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to GlAccount.
    ''' </summary>
    Public Property GaAccount As Decimal
        Get
            Return pvFields.GlAccount
        End Get
        Set
            pvFields.GlAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to WorkstationNo.
    ''' </summary>
    Public Property WaiterNumber As Decimal
        Get
            Return pvFields.WorkstationNo
        End Get
        Set
            pvFields.WorkstationNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to WorkstationName.
    ''' </summary>
    Public Property WaiterName As String
        Get
            Return pvFields.WorkstationName
        End Get
        Set
            pvFields.WorkstationName = Value
        End Set
    End Property
    Public Property ServiceName As String
        Get
            Return pvFields.ServiceName
        End Get
        Set
            pvFields.ServiceName = Value
        End Set
    End Property
    Public Property fldrznamemanuell As String
        Get
            Return pvFields.fldrznamemanuell
        End Get
        Set
            pvFields.fldrznamemanuell = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to TransactionNo.
    ''' </summary>
    Public Property TinNumber As Decimal
        Get
            Return pvFields.TransactionNo
        End Get
        Set
            pvFields.TransactionNo = Value
        End Set
    End Property
    Public Property fldrztinrvorumbuintern As Decimal
        Get
            Return pvFields.fldrztinrvorumbuintern
        End Get
        Set
            pvFields.fldrztinrvorumbuintern = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to DuplicateText.
    ''' </summary>
    Public Property TextDuplicate As String
        Get
            Return pvFields.DuplicateText
        End Get
        Set
            pvFields.DuplicateText = Value
        End Set
    End Property
    Public Property fldrzsalecodehks As String
        Get
            Return pvFields.fldrzsalecodehks
        End Get
        Set
            pvFields.fldrzsalecodehks = Value
        End Set
    End Property
    Public Property ChipPersonalNumber As String
        Get
            Return pvFields.ChipPersonnelNo
        End Get
        Set
            pvFields.ChipPersonnelNo = Value
        End Set
    End Property
    Public Property ChipUniqueId As String
        Get
            Return pvFields.ChipUniqueId
        End Get
        Set
            pvFields.ChipUniqueId = Value
        End Set
    End Property
    Public Property ChipUserNumber As Decimal
        Get
            Return pvFields.ChipUserNo
        End Get
        Set
            pvFields.ChipUserNo = Value
        End Set
    End Property
    Public Property ChipUserCategory As Decimal
        Get
            Return pvFields.ChipUserCategory
        End Get
        Set
            pvFields.ChipUserCategory = Value
        End Set
    End Property
    Public Property ChipCostCenterNumber As Decimal
        Get
            Return pvFields.ChipCostCenterNo
        End Get
        Set
            pvFields.ChipCostCenterNo = Value
        End Set
    End Property
    Public Property ChipPriceCategory As Decimal
        Get
            Return pvFields.ChipPriceCategory
        End Get
        Set
            pvFields.ChipPriceCategory = Value
        End Set
    End Property
    Public Property ChipSubOne As Decimal
        Get
            Return pvFields.ChipSub1
        End Get
        Set
            pvFields.ChipSub1 = Value
        End Set
    End Property
    Public Property ChipSubTwo As Decimal
        Get
            Return pvFields.ChipSub2
        End Get
        Set
            pvFields.ChipSub2 = Value
        End Set
    End Property
    Public Property ChipSubThree As Decimal
        Get
            Return pvFields.ChipSub3
        End Get
        Set
            pvFields.ChipSub3 = Value
        End Set
    End Property
    Public Property ChipAmountBefore As Decimal
        Get
            Return pvFields.ChipAmountBefore
        End Get
        Set
            pvFields.ChipAmountBefore = Value
        End Set
    End Property
    Public Property ChipAmountAfter As Decimal
        Get
            Return pvFields.ChipAmountAfter
        End Get
        Set
            pvFields.ChipAmountAfter = Value
        End Set
    End Property
    Public Property ChipDebitType As Decimal
        Get
            Return pvFields.ChipDebitType
        End Get
        Set
            pvFields.ChipDebitType = Value
        End Set
    End Property
    Public Property fldrzanzrepositionen As Decimal
        Get
            Return pvFields.fldrzanzrepositionen
        End Get
        Set
            pvFields.fldrzanzrepositionen = Value
        End Set
    End Property
    Public Property fldrzanzreposkueche As Decimal
        Get
            Return pvFields.fldrzanzreposkueche
        End Get
        Set
            pvFields.fldrzanzreposkueche = Value
        End Set
    End Property
    Public Property fldrzanzreposgetraenke As Decimal
        Get
            Return pvFields.fldrzanzreposgetraenke
        End Get
        Set
            pvFields.fldrzanzreposgetraenke = Value
        End Set
    End Property
    Public Property fldrzexportmarketing As Decimal
        Get
            Return pvFields.fldrzexportmarketing
        End Get
        Set
            pvFields.fldrzexportmarketing = Value
        End Set
    End Property
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the whole path. Unlike the constructors, it does not recombine the
    ''' value with the default file name.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set
            pvDataPath = Value
        End Set
    End Property
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set
            pvOwnerName = Value
        End Set
    End Property
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set
            pvDirectory = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the values that KBtoVar decodes from the key buffer.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set
            pvKeys = Value
        End Set
    End Property
    ''' <summary>
    ''' Only stores the flag; any trimming happens where field values are converted, not here.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set
            pvTrimStrings = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a new FieldsClass makes every field property read and write that object from then
    ''' on.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set
            pvFields = Value
        End Set
    End Property
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set
            pvFieldsExtr = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only. The value can only be set by code inside this class, never by callers.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Decodes packed-decimal (BCD) key bytes at pPtr4 into pvKeys. Key 0 and key 1 use the same
    ''' byte layout and differ only in which members they fill; any other key number leaves pvKeys
    ''' unchanged. Each byte holds two decimal digits, high nibble first. The last byte of each
    ''' number holds one final digit in its high nibble and the sign in its low nibble.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        Dim byteValue, index As Integer
        Dim digits As StringBuilder
        Dim digit As Integer
        ' Bytes 4 to 9 form an 11-digit number, and bytes 0 to 3 form a 7-digit number, for both
        ' keys.
        If pKey = 0 Then
            digits = New StringBuilder(6)
            ' High nibble of byte 9, read through lybtrcom.Translate.Cmmn_ReadByte, is the least
            ' significant digit. The mask keeps a multiple of 16, so dividing by 16 gives an exact
            ' whole number before CInt.
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And 240) / 16)
            digits.Insert(0, digit)
            ' Walks from byte 8 down to byte 4. Each digit is inserted at the front, so the low
            ' nibble goes in first and ends up to the right of the high nibble, which keeps the
            ' digits in normal reading order.
            For index = 2 To 6
                byteValue = Marshal.ReadByte(pPtr4, 10 - index)
                digit = byteValue And 15
                digits.Insert(0, digit)
                digit = CInt((byteValue And 240) / 16)
                digits.Insert(0, digit)
            Next
            ' Leading zero digits are harmless to Decimal.Parse; for example, "00000012345" parses
            ' as 12345.
            pvKeys.idx00_key0.RecordNumber = Decimal.Parse(digits.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And 15
            ' A sign nibble of 13 (hex D) marks a negative value. Any other sign nibble leaves the
            ' value positive.
            If digit = 13 Then
                pvKeys.idx00_key0.RecordNumber = -pvKeys.idx00_key0.RecordNumber
            End If
            ' Same scheme over bytes 0 to 3. For example, bytes 01 23 45 6D give "0123456", which
            ' parses as 123456 and becomes -123456 because the sign nibble is D.
            digits = New StringBuilder(4)
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 240) / 16)
            digits.Insert(0, digit)
            ' Reads bytes 2, 1 and 0, in that order, as the higher-order digit pairs.
            For index = 2 To 4
                byteValue = Marshal.ReadByte(pPtr4, 4 - index)
                digit = byteValue And 15
                digits.Insert(0, digit)
                digit = CInt((byteValue And 240) / 16)
                digits.Insert(0, digit)
            Next
            pvKeys.idx00_key0.[Date] = Decimal.Parse(digits.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.[Date] = -pvKeys.idx00_key0.[Date]
            End If
        ElseIf pKey = 1 Then
            digits = New StringBuilder(6)
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And 240) / 16)
            digits.Insert(0, digit)
            For index = 2 To 6
                byteValue = Marshal.ReadByte(pPtr4, 10 - index)
                digit = byteValue And 15
                digits.Insert(0, digit)
                digit = CInt((byteValue And 240) / 16)
                digits.Insert(0, digit)
            Next
            pvKeys.idx01_key1.AlphaRecordNumber = Decimal.Parse(digits.ToString())
            ' Same sign rule as key 0: a nibble of 13 negates the value parsed just above.
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And 15
            If digit = 13 Then
                pvKeys.idx01_key1.AlphaRecordNumber = -pvKeys.idx01_key1.AlphaRecordNumber
            End If
            digits = New StringBuilder(4)
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 240) / 16)
            digits.Insert(0, digit)
            ' Reads bytes 2, 1 and 0 to complete the 7-digit value, exactly as for key 0.
            For index = 2 To 4
                byteValue = Marshal.ReadByte(pPtr4, 4 - index)
                digit = byteValue And 15
                digits.Insert(0, digit)
                digit = CInt((byteValue And 240) / 16)
                digits.Insert(0, digit)
            Next
            pvKeys.idx01_key1.sgm00_rzadatum = Decimal.Parse(digits.ToString())
            ' Sign of the 7-digit value comes from the low nibble of byte 3.
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And 15
            If digit = 13 Then
                pvKeys.idx01_key1.sgm00_rzadatum = -pvKeys.idx01_key1.sgm00_rzadatum
            End If
        End If
    End Sub
End Class
