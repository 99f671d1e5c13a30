' Wraps one file of fixed-length 100-byte records that is reached through BTRCALL and BTRCALLID.
' Each record field is exposed as a property, and each file operation is a btr method that returns
' the engine's status, where 0 counts as success. On a write, values flow from the public
' properties into the FieldsClass held in pvFields; StructtoDB then packs them into the
' FieldsClass_priv layout and marshals that into unmanaged memory for the call. On a read, the
' data takes the reverse path through DBtoStruct, which runs only after a status of 0. Every file
' operation shares the pvPB buffer, so btrOpen must come first on the same instance and btrClose
' last; most operations also have a twin that passes a ClientId through BTRCALLID.
Imports System.Runtime.InteropServices
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports System.ComponentModel
Imports System.Text

Partial Public Class tblkazesql

#Region "BDE_compatibel"
    ''' <summary>
    ''' Both btrOpen overloads pass these values, converted with CShort, in the key number argument
    ''' of the open call.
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
    ''' The read and step methods add these values to a base operation code. For example,
    ''' Single_Wait_Record_Lock (100) with btrGetEqual's base of 5 sends operation 105, and
    ''' NoRecordLock leaves the base code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' btrUnlock passes this value in the key number argument to choose which lock to release.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Holds the key values used by keyed calls. The three segments of idx00_key0 follow the types
    ''' and order of the first three record fields: a decimal, a two-character string and a decimal.
    ''' The Keys property can replace the whole object.
    ''' </summary>
    Public Class KeysStruct
        Public Class PrimaryKeySegments
            Public Property sgm00_zecomputerdatum As Decimal = Convert.ToDecimal(0)
            Public Property CommissionShortName As String = String.Empty
            Public Property sgm02_zesort As Decimal = Convert.ToDecimal(0)
        End Class
        Public Property idx00_key0 As New PrimaryKeySegments()
    End Class
#End Region
    ''' <summary>
    ''' Passed as the key number of keyed calls. btrInsert, btrUpdate and btrInsertExtended skip
    ''' KBtoVar for any negative value such as NoCurrencyChange, but the Get methods call KBtoVar on
    ''' every success.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum
#Region "Fieldstructure"
    ''' <summary>
    ''' Holds the raw record image exchanged with the engine. With Pack 1 and one-byte ANSI chars
    ''' (the default when no CharSet is given), the members sit at offsets 0, 4, 6, 12, 13, 38, 39,
    ''' 40, 41, 44 and 45, which exactly fills the 100 bytes that every record buffer here
    ''' allocates.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=100)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Stores packed decimal: two digits per byte, with the low half of the last byte holding
        ''' the sign. Four bytes therefore carry seven digits; StructtoDB writes 12 for positive and
        ''' 13 for negative.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend ComputerDateBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend CommissionShortNameChars() As Char
        ''' <summary>
        ''' Uses the same packed layout as the date, over six bytes, giving eleven digits plus the
        ''' sign half in byte 5.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
        Friend SortKeyBytes() As Byte
        ''' <summary>
        ''' StructtoDB writes 0 here on every write, and DBtoStruct never looks at it; the same
        ''' holds for the other three flag bytes.
        ''' </summary>
        Friend z_012_zebdcommisname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)>
        Friend CommissionNameChars() As Char
        Friend z_038_zestatus_nullable As Byte
        ''' <summary>
        ''' Has room for a single byte, so only its high half holds a digit and the value is limited
        ''' to one digit with a sign.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend StatusBytes() As Byte
        Friend z_040_zeuhrz_nullable As Byte
        ''' <summary>
        ''' Holds three packed bytes: five digits plus the sign half in byte 2.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend ClockTimeBytes() As Byte
        Friend z_044_filler_nullable As Byte
        ''' <summary>
        ''' The filler completes the 100-byte record with 55 one-byte characters.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=55)>
        Friend FillerChars() As Char
        ''' <summary>
        ''' Gives the byte arrays their exact lengths (4, 6, 1 and 3). StructtoDB writes into them
        ''' by index, so without this call its first write would meet Nothing; every constructor
        ''' calls it. The char arrays are not sized here because StructtoDB assigns them whole from
        ''' padded strings.
        ''' </summary>
        Friend Sub initi()
            ReDim Me.ComputerDateBytes(3)
            ReDim Me.SortKeyBytes(5)
            ReDim Me.StatusBytes(0)
            ReDim Me.ClockTimeBytes(2)
        End Sub
    End Structure
    ''' <summary>
    ''' Managed view of one record that raises change notifications. The outer class's properties,
    ''' DBtoStruct and StructtoDB all work on the instance held in pvFields, while Fields_ext holds
    ''' an array of these for the extended insert.
    ''' </summary>
    Public Class FieldsClass : Implements INotifyPropertyChanged
        Private fldzecomputerdatum_priv As Decimal = Convert.ToDecimal(0)
        Private CommissionShortName_priv As String = String.Empty
        Private fldzesort_priv As Decimal = Convert.ToDecimal(0)
        Private fldzebdcommisname_priv As String = String.Empty
        Private fldzestatus_priv As Decimal = Convert.ToDecimal(0)
        Private ClockTime_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty
        Public Property fldzecomputerdatum As Decimal
            Get
                Return fldzecomputerdatum_priv
            End Get
            Set(ByVal value As Decimal)
                ' The event fires only when the value really changes, so DBtoStruct reloading an
                ' identical record raises nothing. Decimal equality ignores scale, so setting 5.00
                ' over 5 keeps the stored 5 and raises no event.
                If fldzecomputerdatum_priv <> value Then
                    fldzecomputerdatum_priv = value
                    OnPropertyChanged("fldzecomputerdatum")
                End If
            End Set
        End Property
        Public Property CommissionShortName As String
            Get
                Return CommissionShortName_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so assigning
                ' Nothing over an empty value stores nothing and raises no event. StructtoDB calls
                ' PadRight on this value, so it needs a non-Nothing string when a record is
                ' written.
                If CommissionShortName_priv <> value Then
                    CommissionShortName_priv = value
                    OnPropertyChanged("CommissionShortName")
                End If
            End Set
        End Property
        Public Property fldzesort As Decimal
            Get
                Return fldzesort_priv
            End Get
            Set(ByVal value As Decimal)
                If fldzesort_priv <> value Then
                    fldzesort_priv = value
                    OnPropertyChanged("fldzesort")
                End If
            End Set
        End Property
        ''' <summary>
        ''' On write this string is padded to 25 characters for the name slot at offset 13; it must
        ''' fit within 25 characters.
        ''' </summary>
        Public Property fldzebdcommisname As String
            Get
                Return fldzebdcommisname_priv
            End Get
            Set(ByVal value As String)
                If fldzebdcommisname_priv <> value Then
                    fldzebdcommisname_priv = value
                    OnPropertyChanged("fldzebdcommisname")
                End If
            End Set
        End Property
        ''' <summary>
        ''' StructtoDB keeps only the last digit on write, so a value of 23 is stored and read back
        ''' as 3; only -9 to 9 survive a round trip.
        ''' </summary>
        Public Property fldzestatus As Decimal
            Get
                Return fldzestatus_priv
            End Get
            Set(ByVal value As Decimal)
                If fldzestatus_priv <> value Then
                    fldzestatus_priv = value
                    OnPropertyChanged("fldzestatus")
                End If
            End Set
        End Property
        ''' <summary>
        ''' StructtoDB keeps the lowest five digits on write; for example, 123456 is stored as
        ''' 23456.
        ''' </summary>
        Public Property ClockTime As Decimal
            Get
                Return ClockTime_priv
            End Get
            Set(ByVal value As Decimal)
                If ClockTime_priv <> value Then
                    ClockTime_priv = value
                    OnPropertyChanged("ClockTime")
                End If
            End Set
        End Property
        ''' <summary>
        ''' On write this string is padded to 55 characters to fill the rest of the record.
        ''' </summary>
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Derived classes and code in the same assembly can call this; it raises the event with
        ''' whatever name it is given, without checking it against a property.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
#End Region
#Region "Variables"
    ''' <summary>
    ''' Position block passed by reference to every file operation from btrOpen to btrClose. Its
    ''' contents carry over between calls, so one instance serves one open file at a time.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size in bytes of every key buffer allocated here, and the key length sent with it;
    ''' btrGetDirectory also uses it as the size of its result buffer.
    ''' </summary>
    Private pbKBL As Short = 255

    Private pvStBld As New System.Text.StringBuilder

    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    Private pvaBt(54) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' The DataPath constructors keep only this default's file name and place it under the given
    ''' folder; btrOpen sends whatever value is held at open time.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kazesql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty

    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the three text fields as it reads them; writes always pad them
    ''' back to 2, 25 and 55 characters.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. This must be set through Fields_ext before that call, because
    ''' its buffer size is computed from this array's Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Raw record image. DBtoStruct reassigns it from unmanaged memory, and StructtoDB fills it in
    ''' place before marshaling it out.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Only btrInsertExtended writes to this, setting AmountInserted.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' btrGetStat fills this on success; after a failure it keeps its previous values.
    ''' </summary>
    Private pvStatInfo As StatInfo

#End Region
#Region "Constructors"
    ''' <summary>
    ''' Every constructor ends by calling initi, so pvFieldsIntern's byte arrays exist before the
    ''' first write.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Sets TrimStrings up front; it can still be changed later through the property.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Path.Combine joins the given folder with the file name of the default path, so only the
    ''' folder changes.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the folder change of the previous constructor with the trimming choice.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' The record-field properties forward to whichever FieldsClass pvFields currently holds, so
    ''' once Fields is replaced they read and write the new instance.
    ''' </summary>
    Public Property fldzecomputerdatum As Decimal
        Get
            Return pvFields.fldzecomputerdatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldzecomputerdatum = value
        End Set
    End Property
    Public Property CommissionShortName As String
        Get
            Return pvFields.CommissionShortName
        End Get
        Set(ByVal value As String)
            pvFields.CommissionShortName = value
        End Set
    End Property
    Public Property fldzesort As Decimal
        Get
            Return pvFields.fldzesort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldzesort = value
        End Set
    End Property
    Public Property fldzebdcommisname As String
        Get
            Return pvFields.fldzebdcommisname
        End Get
        Set(ByVal value As String)
            pvFields.fldzebdcommisname = value
        End Set
    End Property
    Public Property fldzestatus As Decimal
        Get
            Return pvFields.fldzestatus
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldzestatus = value
        End Set
    End Property
    Public Property ClockTime As Decimal
        Get
            Return pvFields.ClockTime
        End Get
        Set(ByVal value As Decimal)
            pvFields.ClockTime = value
        End Set
    End Property
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property


    ''' <summary>
    ''' Setting DataPath replaces the whole path, unlike the DataPath constructors, which keep the
    ''' default file name. The new value takes effect at the next btrOpen.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' btrOpen sends this as a zero-terminated owner name when it contains non-blank text; a name
    ''' of only whitespace counts as none. It must not be Nothing when btrOpen runs, since btrOpen
    ''' calls Trim on it.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' btrSetDirectory sends this value, and a successful btrGetDirectory overwrites it with the
    ''' directory it reads back.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' KBtoVar and VartoKB are given only a key number, so they work on the instance this property
    ''' returns.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Takes effect on the next read; values already loaded into Fields are not retrimmed.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' DBtoStruct writes into, and StructtoDB reads from, the instance held here, so
    ''' PropertyChanged handlers attached to a replaced instance no longer see record loads. It must
    ''' not be Nothing during any record call.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' btrInsertExtended sizes its buffer from this array's Length, so it must not be Nothing when
    ''' that method runs.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value() As FieldsClass)
            pvFieldsExtr = value
        End Set
    End Property
    Public ReadOnly Property ExtendedStatInfo As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Unpacks a record buffer returned by a successful call into pvFields. It marshals the 100
    ''' bytes into pvFieldsIntern, rebuilds each packed decimal as a digit string, applies the sign
    ''' and copies the text fields, trimming them when pvTrimStrings is set.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure creates fresh arrays at their SizeConst lengths, replacing the ones initi
        ' sized.
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        Dim strbldr = New System.Text.StringBuilder(4), ii%, jj%

        ' The digits are built right to left with Insert(0): the high half of the last byte gives
        ' the lowest digit, then each earlier byte adds its low half and then its high half. For
        ' the bytes 01 23 45 6C, the string grows 6, 56, 456, 3456, 23456, 123456, 0123456 and
        ' parses as 123456.
        strbldr.Insert(0, CInt((pvFieldsIntern.ComputerDateBytes(3) And &HF0) / 16))
        For ii = 2 To 4
            jj = pvFieldsIntern.ComputerDateBytes(4 - ii)
            strbldr.Insert(0, (jj And &HF))
            strbldr.Insert(0, CInt((jj And &HF0) / 16))
        Next
        ' The string holds only digit characters, so no culture-specific separator enters the
        ' parse.
        pvFields.fldzecomputerdatum = Decimal.Parse(strbldr.ToString)
        ii = pvFieldsIntern.ComputerDateBytes(3) And &HF
        ' Only a sign half of 13 negates the value; 12 and any other value leave it positive, so
        ' bytes 01 23 45 6D read as -123456.
        If ii = &HD Then pvFields.fldzecomputerdatum = Decimal.Negate(pvFields.fldzecomputerdatum)
        ' Without trimming, the field keeps its full two characters, including the padding spaces
        ' StructtoDB wrote.
        If pvTrimStrings Then
            pvFields.CommissionShortName = (New String(pvFieldsIntern.CommissionShortNameChars)).Trim
        Else
            pvFields.CommissionShortName = New String(pvFieldsIntern.CommissionShortNameChars)
        End If
        ' Reads the sort value the same way as the date over six bytes, with byte 5 supplying the
        ' lowest digit and the sign.
        strbldr = New System.Text.StringBuilder(6)
        strbldr.Insert(0, CInt((pvFieldsIntern.SortKeyBytes(5) And &HF0) / 16))
        For ii = 2 To 6
            jj = pvFieldsIntern.SortKeyBytes(6 - ii)
            strbldr.Insert(0, (jj And &HF))
            strbldr.Insert(0, CInt((jj And &HF0) / 16))
        Next
        pvFields.fldzesort = Decimal.Parse(strbldr.ToString)
        ii = pvFieldsIntern.SortKeyBytes(5) And &HF
        If ii = &HD Then pvFields.fldzesort = Decimal.Negate(pvFields.fldzesort)
        If pvTrimStrings Then
            pvFields.fldzebdcommisname = (New String(pvFieldsIntern.CommissionNameChars)).Trim
        Else
            pvFields.fldzebdcommisname = New String(pvFieldsIntern.CommissionNameChars)
        End If
        ' The loop from 2 to 1 makes no passes because StatusBytes has one byte, so the single
        ' digit comes from the high half and the sign from the low half; 5C reads as 5 and 5D as
        ' -5.
        strbldr = New System.Text.StringBuilder(1)
        strbldr.Insert(0, CInt((pvFieldsIntern.StatusBytes(0) And &HF0) / 16))
        For ii = 2 To 1
            jj = pvFieldsIntern.StatusBytes(1 - ii)
            strbldr.Insert(0, (jj And &HF))
            strbldr.Insert(0, CInt((jj And &HF0) / 16))
        Next
        pvFields.fldzestatus = Decimal.Parse(strbldr.ToString)
        ii = pvFieldsIntern.StatusBytes(0) And &HF
        If ii = &HD Then pvFields.fldzestatus = Decimal.Negate(pvFields.fldzestatus)
        ' Reads the clock over three bytes. For example, 01 23 4C builds 4, 34, 234, 1234, 01234
        ' and parses as 1234.
        strbldr = New System.Text.StringBuilder(3)
        strbldr.Insert(0, CInt((pvFieldsIntern.ClockTimeBytes(2) And &HF0) / 16))
        For ii = 2 To 3
            jj = pvFieldsIntern.ClockTimeBytes(3 - ii)
            strbldr.Insert(0, (jj And &HF))
            strbldr.Insert(0, CInt((jj And &HF0) / 16))
        Next
        pvFields.ClockTime = Decimal.Parse(strbldr.ToString)
        ii = pvFieldsIntern.ClockTimeBytes(2) And &HF
        If ii = &HD Then pvFields.ClockTime = Decimal.Negate(pvFields.ClockTime)
        ' The filler follows the same trimming rule as the other two text fields.
        If pvTrimStrings Then
            pvFields.fldfiller = (New String(pvFieldsIntern.FillerChars)).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If
    End Sub
    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals the result to pPtr2, which must point to at
    ''' least 100 writable bytes. Each decimal is formatted without decimals and stripped to its
    ''' digits. Digits are then written right to left: the last digit with the sign in the final
    ''' byte, then two digits per byte, then a lone leading digit, with zeros in any bytes left
    ''' over.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' The F0 format rounds away any fraction, so 12.7 is stored as 13.
        Dim strng As String = pvFields.fldzecomputerdatum.ToString("F0")
        Dim i%, sb%, tmpi%, tmpsb%
        Dim isMinus As Integer

        ' The sign is taken from the formatted string before stripping: 13 marks a negative value
        ' and 12 a positive one.
        If strng(0) = "-"c Then
            isMinus = 13
        Else
            isMinus = 12
        End If
        ' Walks backward so that Remove does not shift characters still to be checked; it removes
        ' the minus sign and anything else Cmmn_IsDigit rejects.
        For i = strng.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(strng.Chars(i)) Then strng = strng.Remove(i, 1)
        Next
        ' Tracing 123456: the last byte gets 12 + 6*16 = 108 (6C). Then i = 4 and sb = 2 store 45
        ' in byte 2, i = 2 stores 23 in byte 1, and the loop stops at i = 0. The leftover '1' goes
        ' to byte 0, giving 01 23 45 6C, which DBtoStruct reads back as 123456.
        sb = 2
        tmpsb = Cmmn_ChrToInt(strng.Chars(strng.Length - 1))
        pvFieldsIntern.ComputerDateBytes(3) = isMinus + tmpsb * 16
        i = strng.Length - 2
        ' The test i > 0 makes sure two characters remain, at i and i - 1. When sb falls below 0
        ' first, the higher digits are dropped: 12345678 is stored as 2345678.
        While i > 0 And sb >= 0
            tmpi = Cmmn_ChrToInt(strng.Chars(i))
            tmpsb = Cmmn_ChrToInt(strng.Chars(i - 1))
            pvFieldsIntern.ComputerDateBytes(sb) = tmpi + tmpsb * 16
            sb -= 1 : i -= 2
        End While
        ' Places a lone leading digit, left at index 0 by an odd digit count, in the low half of
        ' the next byte down.
        If i >= 0 And sb >= 0 Then
            pvFieldsIntern.ComputerDateBytes(sb) = Cmmn_ChrToInt(strng.Chars(i))
            sb -= 1
        End If
        ' Zeroes the unused high bytes so short values are padded; for 5, the last byte becomes 5C
        ' and bytes 2, 1 and 0 become 0.
        For sb = sb To 0 Step -1
            pvFieldsIntern.ComputerDateBytes(sb) = 0
        Next
        ' PadRight only lengthens, so the name must be at most two characters to match the
        ' two-character slot.
        pvFieldsIntern.CommissionShortNameChars = pvFields.CommissionShortName.PadRight(2).ToCharArray
        strng = pvFields.fldzesort.ToString("F0")
        If strng(0) = "-"c Then
            isMinus = 13
        Else
            isMinus = 12
        End If
        For i = strng.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(strng.Chars(i)) Then strng = strng.Remove(i, 1)
        Next
        ' Sort pairs start at byte 4, so up to eleven digits fit before higher digits are dropped.
        sb = 4
        tmpsb = Cmmn_ChrToInt(strng.Chars(strng.Length - 1))
        pvFieldsIntern.SortKeyBytes(5) = isMinus + tmpsb * 16
        i = strng.Length - 2
        While i > 0 And sb >= 0
            tmpi = Cmmn_ChrToInt(strng.Chars(i))
            tmpsb = Cmmn_ChrToInt(strng.Chars(i - 1))
            pvFieldsIntern.SortKeyBytes(sb) = tmpi + tmpsb * 16
            sb -= 1 : i -= 2
        End While
        If i >= 0 And sb >= 0 Then
            pvFieldsIntern.SortKeyBytes(sb) = Cmmn_ChrToInt(strng.Chars(i))
            sb -= 1
        End If
        For sb = sb To 0 Step -1
            pvFieldsIntern.SortKeyBytes(sb) = 0
        Next
        pvFieldsIntern.z_012_zebdcommisname_nullable = 0
        ' The name is padded with spaces to its 25-character slot and must not be longer.
        pvFieldsIntern.CommissionNameChars = pvFields.fldzebdcommisname.PadRight(25).ToCharArray
        pvFieldsIntern.z_038_zestatus_nullable = 0
        strng = pvFields.fldzestatus.ToString("F0")
        If strng(0) = "-"c Then
            isMinus = 13
        Else
            isMinus = 12
        End If
        For i = strng.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(strng.Chars(i)) Then strng = strng.Remove(i, 1)
        Next
        ' Starting sb at -1 skips the pair loop, the lone-digit step and the zero fill, so status
        ' gets only the sign byte: 7 becomes 7C (124) and -7 becomes 7D (125).
        sb = -1
        tmpsb = Cmmn_ChrToInt(strng.Chars(strng.Length - 1))
        pvFieldsIntern.StatusBytes(0) = isMinus + tmpsb * 16
        i = strng.Length - 2
        While i > 0 And sb >= 0
            tmpi = Cmmn_ChrToInt(strng.Chars(i))
            tmpsb = Cmmn_ChrToInt(strng.Chars(i - 1))
            pvFieldsIntern.StatusBytes(sb) = tmpi + tmpsb * 16
            sb -= 1 : i -= 2
        End While
        If i >= 0 And sb >= 0 Then
            pvFieldsIntern.StatusBytes(sb) = Cmmn_ChrToInt(strng.Chars(i))
            sb -= 1
        End If
        For sb = sb To 0 Step -1
            pvFieldsIntern.StatusBytes(sb) = 0
        Next
        pvFieldsIntern.z_040_zeuhrz_nullable = 0
        strng = pvFields.ClockTime.ToString("F0")
        If strng(0) = "-"c Then
            isMinus = 13
        Else
            isMinus = 12
        End If
        For i = strng.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(strng.Chars(i)) Then strng = strng.Remove(i, 1)
        Next
        ' Clock pairs start at byte 1. For 1234, byte 2 gets 4C, byte 1 gets 23 and byte 0 gets
        ' the lone 1, giving 01 23 4C.
        sb = 1
        tmpsb = Cmmn_ChrToInt(strng.Chars(strng.Length - 1))
        pvFieldsIntern.ClockTimeBytes(2) = isMinus + tmpsb * 16
        i = strng.Length - 2
        While i > 0 And sb >= 0
            tmpi = Cmmn_ChrToInt(strng.Chars(i))
            tmpsb = Cmmn_ChrToInt(strng.Chars(i - 1))
            pvFieldsIntern.ClockTimeBytes(sb) = tmpi + tmpsb * 16
            sb -= 1 : i -= 2
        End While
        If i >= 0 And sb >= 0 Then
            pvFieldsIntern.ClockTimeBytes(sb) = Cmmn_ChrToInt(strng.Chars(i))
            sb -= 1
        End If
        For sb = sb To 0 Step -1
            pvFieldsIntern.ClockTimeBytes(sb) = 0
        Next
        pvFieldsIntern.z_044_filler_nullable = 0
        ' The filler is padded to 55 characters and must not be longer.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(55).ToCharArray
        ' Writes the full 100-byte image, including the byte arrays and the padded chars, into the
        ' caller's buffer.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

#Region "BDE_compatibel"

    ''' <summary>
    ''' Opens the file named by DataPath with operation 0. The path is sent zero-terminated in the
    ''' key buffer slot, the owner name (or a zero pointer with length 0 when the name is blank) in
    ''' the data slot, and Mode as the key number; both unmanaged buffers are freed before the
    ''' status is returned.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short
        ' If the appended character takes one byte, the terminator written below overwrites it.
        ' For a 20-byte path, dtP$ has 21 bytes, 22 are allocated, 21 are copied and a zero lands
        ' at index 20.
        Dim dtP$ = Me.pvDataPath & Cmmn_GetChar(32)
        Dim pARDPstr As IntPtr
        Dim pULDPstr As Short = CShort(System.Text.Encoding.Default.GetByteCount(dtP$) + 1)
        pARDPstr = Marshal.AllocHGlobal(pULDPstr)
        If Me.pvOwnerName.Trim.Length = 0 Then
            i2Ak = 0
            i1Ak = IntPtr.Zero
        Else
            ' The buffer is one byte longer than the name, so the terminator written at index
            ' Length still fits.
            i2Ak = CShort(pvOwnerName.Length + 1)
            i1Ak = Marshal.AllocHGlobal(i2Ak)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, i1Ak, i2Ak - 1)
            Cmmn_WriteByte(i1Ak, i2Ak - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(dtP$), 0, pARDPstr, pULDPstr - 1)
        Cmmn_WriteByte(pARDPstr, pULDPstr - 2, 0)
        ' The key length of 255 is sent regardless of the path's real length; the terminator marks
        ' where the path ends.
        pct = BTRCALLID(0, pvPB, i1Ak, i2Ak, pARDPstr, 255, CShort(Mode), ClientId)
        ' The owner buffer is freed only on the branch that allocated it, while the path buffer is
        ' always freed.
        If i2Ak > 0 Then Marshal.FreeHGlobal(i1Ak)
        Marshal.FreeHGlobal(pARDPstr)
        btrOpen = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL, with no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short
        Dim dtP$ = Me.pvDataPath & Cmmn_GetChar(32)
        Dim pARDPstr As IntPtr
        Dim pULDPstr As Short = CShort(System.Text.Encoding.Default.GetByteCount(dtP$) + 1)
        pARDPstr = Marshal.AllocHGlobal(pULDPstr)
        If Me.pvOwnerName.Trim.Length = 0 Then
            i2Ak = 0
            i1Ak = IntPtr.Zero
        Else
            i2Ak = CShort(pvOwnerName.Length + 1)
            i1Ak = Marshal.AllocHGlobal(i2Ak)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, i1Ak, i2Ak - 1)
            Cmmn_WriteByte(i1Ak, i2Ak - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(dtP$), 0, pARDPstr, pULDPstr - 1)
        Cmmn_WriteByte(pARDPstr, pULDPstr - 2, 0)
        pct = lybtrcom.Func.BTRCALL(0, pvPB, i1Ak, i2Ak, pARDPstr, 255, CShort(Mode))
        If i2Ak > 0 Then Marshal.FreeHGlobal(i1Ak)
        Marshal.FreeHGlobal(pARDPstr)
        btrOpen = pct
    End Function

    ''' <summary>
    ''' Closes with operation 1, sending only the position block; the record and key arguments are
    ''' empty.
    ''' </summary>
    Public Overridable Function btrClose(ClientId As Byte()) As Short
        btrClose = BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Inserts the record held in Fields with operation 2. StructtoDB fills a 100-byte buffer from
    ''' pvFields, and after a successful call with a non-negative key number the key buffer is
    ''' passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(i1Ak)
            pct = BTRCALLID(2, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        Finally
            Marshal.FreeHGlobal(pp4)
            Marshal.FreeHGlobal(i1Ak)
        End Try
        btrInsert = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(i1Ak)
            pct = lybtrcom.Func.BTRCALL(2, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        Finally
            Marshal.FreeHGlobal(pp4)
            Marshal.FreeHGlobal(i1Ak)
        End Try
        btrInsert = pct
    End Function
    ''' <summary>
    ''' Sends the record held in Fields with operation 3, using the same buffer handling and key
    ''' read-back rule as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(i1Ak)
            pct = BTRCALLID(3, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        Finally
            Marshal.FreeHGlobal(pp4)
            Marshal.FreeHGlobal(i1Ak)
        End Try
        btrUpdate = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(i1Ak)
            pct = lybtrcom.Func.BTRCALL(3, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        Finally
            Marshal.FreeHGlobal(pp4)
            Marshal.FreeHGlobal(i1Ak)
        End Try
        btrUpdate = pct
    End Function
    ''' <summary>
    ''' Uses operation 4 with only the position block; no record data or key is sent.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId As Byte()) As Short
        btrDelete = BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Calls the lock-taking overload with NoRecordLock, so the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Reads with operation 5 plus Lock_Bias. The key buffer goes through VartoKB before the call
    ''' and KBtoVar after it. DBtoStruct and KBtoVar sit together after Then on one single-line If,
    ''' so neither runs unless the status is 0, and a failed read leaves Fields unchanged.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 5, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetEqual = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 5, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetEqual = pct
    End Function

    ''' <summary>
    ''' Uses operation 6 plus Lock_Bias. A fresh key buffer is built with VartoKB on each call, and
    ''' Fields and Keys are refreshed only on a status of 0.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 6, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetNext = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetNext = pct
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Variant that lets the caller keep the key buffer across a series of calls. When KeyBuffer is
    ''' zero, it allocates pbKBL bytes, fills them with VartoKB and hands the pointer back through
    ''' ByRef. Later calls send that same buffer as the previous call left it. Neither branch calls
    ''' KBtoVar, so Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pct = BTRCALLID(Lock_Bias + 6, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Else
            pct = BTRCALLID(Lock_Bias + 6, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        End If
        ' Only the record buffer is freed here. Memory allocated into KeyBuffer stays with the
        ' caller, who must release it with Marshal.FreeHGlobal when the series ends.
        Marshal.FreeHGlobal(i1Ak)
        btrGetNext = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL, with the same KeyBuffer
    ''' ownership.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pct = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Else
            pct = lybtrcom.Func.BTRCALL(Lock_Bias + 6, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        End If
        Marshal.FreeHGlobal(i1Ak)
        btrGetNext = pct
    End Function
    ''' <summary>
    ''' Same as above with NoRecordLock, so operation 6 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Uses operation 7 plus Lock_Bias, with the same VartoKB, DBtoStruct and KBtoVar sequence as
    ''' btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 7, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetPrevious = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetPrevious = pct
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-held key buffer variant using operation 7. It allocates and fills the buffer only
    ''' when KeyBuffer is zero, never frees it, and never updates Keys.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pct = BTRCALLID(Lock_Bias + 7, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Else
            pct = BTRCALLID(Lock_Bias + 7, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr, ClientId)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        End If
        Marshal.FreeHGlobal(i1Ak)
        btrGetPrevious = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL; the caller still owns
    ''' KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            pct = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Else
            pct = lybtrcom.Func.BTRCALL(Lock_Bias + 7, pvPB, i1Ak, i2Ak, KeyBuffer, pbKBL, Key_nr)
            If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        End If
        Marshal.FreeHGlobal(i1Ak)
        btrGetPrevious = pct
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 8 plus Lock_Bias, with the key built by VartoKB and read back through KBtoVar
    ''' on success.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 8, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetGreater = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 8, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetGreater = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 9 plus Lock_Bias; it follows the same buffer steps as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 9, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetGreaterThanOrEqual = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 9, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetGreaterThanOrEqual = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 10 plus Lock_Bias; it follows the same buffer steps as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 10, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLessThan = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 10, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLessThan = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 11 plus Lock_Bias; it follows the same buffer steps as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(Lock_Bias + 11, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLessThanOrEqual = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 11, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLessThanOrEqual = pct
    End Function

    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 12 plus Lock_Bias. No VartoKB call comes before it, so the freshly allocated
    ''' key buffer is sent with whatever it contains, and on success it is passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = BTRCALLID(Lock_Bias + 12, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetFirst = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 12, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetFirst = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 13 plus Lock_Bias, the same as btrGetFirst: no VartoKB beforehand, and
    ''' KBtoVar runs after a status of 0.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = BTRCALLID(Lock_Bias + 13, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLast = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 13, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak) : KBtoVar(pp4, Key_nr)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetLast = pct
    End Function

    ''' <summary>
    ''' Runs operation 15 with key number -1 and reads fixed offsets of the 100-byte result: 16-bit
    ''' values at 0 and 2, single bytes at 4 and 5, and a 32-bit count at 6. This method has only a
    ''' BTRCALL form, with no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = lybtrcom.Func.BTRCALL(15, pvPB, i1Ak, i2Ak, pp4, pbKBL, -1)
        ' Each read is guarded by the same status test, so a failed call leaves all five StatInfo
        ' values as they were.
        If pct = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(i1Ak, 0)
        If pct = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(i1Ak, 2)
        If pct = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(i1Ak, 4)
        If pct = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(i1Ak, 5)
        If pct = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(i1Ak, 6)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetStat = pct
    End Function

    ''' <summary>
    ''' Sets the engine's current directory to Directory, sent zero-terminated. Directory must
    ''' not be Nothing.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId As Byte()) As Short
        Dim pct As Short
        ' The byte count in the default ANSI encoding plus one leaves room for the terminator. For
        ' a 4-byte directory, 5 bytes are allocated, 4 are copied and a zero is written at index
        ' 4.
        Dim pp2 As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pp2, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        Cmmn_WriteByte(pp2, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)
        ' Sends no position block; the directory travels in the key buffer slot with a key length
        ' of 0.
        pct = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pp2, 0, 0, ClientId)
        Marshal.FreeHGlobal(pp2)
        btrSetDirectory = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL; Directory must not be
    ''' Nothing here either.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pct As Short
        Dim pp2 As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, pp2, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        Cmmn_WriteByte(pp2, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), 0)
        pct = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, pp2, 0, 0)
        Marshal.FreeHGlobal(pp2)
        btrSetDirectory = pct
    End Function
    ''' <summary>
    ''' Uses operation 18 with Disk_Drive_nr in the key number slot and a pbKBL-byte buffer for the
    ''' result. On success, the buffer is read as a zero-terminated ANSI string into Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ClientId As Byte()) As Short
        Dim pct As Short
        Dim pp2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pp2, pbKBL, Disk_Drive_nr, ClientId)
        If pct = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pp2)
        Marshal.FreeHGlobal(pp2)
        btrGetDirectory = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pct As Short
        Dim pp2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        pct = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, pp2, pbKBL, Disk_Drive_nr)
        If pct = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pp2)
        Marshal.FreeHGlobal(pp2)
        btrGetDirectory = pct
    End Function

    ''' <summary>
    ''' Uses operation 22 with Position as a 4-byte data buffer, so it must point to at least 4
    ''' bytes of caller-owned memory. The pointer itself is not reassigned despite ByRef; passing
    ''' the same pointer to btrGetDirectRecord later reuses the value written there.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId As Byte()) As Short
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Copies 4 bytes from Position to the start of the record buffer, then runs operation 23 plus
    ''' Lock_Bias; the same buffer receives the record. Only DBtoStruct runs on success, so Keys is
    ''' not updated even though a key buffer is allocated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(i1Ak, 0, Cmmn_ReadInt32(Position, 0))
        pct = BTRCALLID(Lock_Bias + 23, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetDirectRecord = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(i1Ak, 0, Cmmn_ReadInt32(Position, 0))
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 23, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetDirectRecord = pct
    End Function

    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 24 plus Lock_Bias with no key buffer; the Nothing key number reaches the call
    ''' as 0. Only Fields changes, on a status of 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = BTRCALLID(Lock_Bias + 24, pvPB, i1Ak, i2Ak, Nothing, 0, Nothing, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepNext = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 24, pvPB, i1Ak, i2Ak, Nothing, 0, Nothing)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepNext = pct
    End Function

    ''' <summary>
    ''' Uses operation 27 with UnlockKey in the key number slot. For an IntPtr, Nothing equals
    ''' IntPtr.Zero, so both tests match the same zero pointer and send a data length of 0; any
    ''' other pointer is sent with length 4.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ClientId As Byte()) As Short
        Dim lenPos As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lenPos = 0
        Else
            lenPos = 4
        End If
        btrUnlock = BTRCALLID(27, pvPB, Position, lenPos, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim lenPos As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lenPos = 0
        Else
            lenPos = 4
        End If
        btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, lenPos, IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Uses operation 30 with only the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId As Byte()) As Short
        btrClearOwner = BTRCALLID(30, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 33 plus Lock_Bias with no key buffer and key number 0; only Fields changes,
    ''' and only on success.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = BTRCALLID(Lock_Bias + 33, pvPB, i1Ak, i2Ak, Nothing, 0, 0, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepFirst = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 33, pvPB, i1Ak, i2Ak, Nothing, 0, 0)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepFirst = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 34 plus Lock_Bias, with the same buffer handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = BTRCALLID(Lock_Bias + 34, pvPB, i1Ak, i2Ak, Nothing, 0, 0, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepLast = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 34, pvPB, i1Ak, i2Ak, Nothing, 0, 0)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepLast = pct
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Uses operation 35 plus Lock_Bias, with the same buffer handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = BTRCALLID(Lock_Bias + 35, pvPB, i1Ak, i2Ak, Nothing, 0, 0, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepPrevious = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 35, pvPB, i1Ak, i2Ak, Nothing, 0, 0)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(i1Ak)
        btrStepPrevious = pct
    End Function

    ''' <summary>
    ''' Sends the records in Fields_ext with operation 40, with the buffer filled by VartoDB_ext.
    ''' The size is 2 bytes plus 102 per record, so three records need 308 bytes. CShort limits this
    ''' to 321 records: 321 gives 32744 bytes, while 322 would need 32846 and overflow a Short.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = CShort(2 + 102 * pvFieldsExtr.Length)
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(i1Ak)
        pct = BTRCALLID(40, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        ' As with btrInsert, the key buffer is handed to KBtoVar only for a non-negative key
        ' number and a status of 0.
        If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        ' AmountInserted is read from offset 0 whether or not the call succeeded.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(i1Ak, 0)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrInsertExtended = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL; Fields_ext must be set
    ''' first here too.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = CShort(2 + 102 * pvFieldsExtr.Length)
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(i1Ak)
        pct = lybtrcom.Func.BTRCALL(40, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso pct = 0 Then KBtoVar(pp4, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(i1Ak, 0)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrInsertExtended = pct
    End Function

    ''' <summary>
    ''' Uses NoRecordLock, so the operation code stays 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Writes Percentage as a 16-bit value at the start of the record buffer, then runs operation
    ''' 44 plus Lock_Bias; the same buffer receives the record, which DBtoStruct unpacks on success.
    ''' Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(i1Ak, 0, Percentage)
        pct = BTRCALLID(Lock_Bias + 44, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetByPercentage = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 100
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(i1Ak, 0, Percentage)
        pct = lybtrcom.Func.BTRCALL(Lock_Bias + 44, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then DBtoStruct(i1Ak, i2Ak)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrGetByPercentage = pct
    End Function

    ''' <summary>
    ''' Builds the key with VartoKB and runs operation 45 with a 4-byte data buffer. On success, the
    ''' 16-bit value at offset 0 is written to Percentage; on failure the caller's value is left as
    ''' it was.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ClientId As Byte()) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 4
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = BTRCALLID(45, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr, ClientId)
        If pct = 0 Then Percentage = Cmmn_ReadInt16(i1Ak, 0)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrFindPercentage = pct
    End Function
    ''' <summary>
    ''' Works like the ClientId overload above but goes through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim pct As Short
        Dim i1Ak As IntPtr
        Dim i2Ak As Short = 4
        i1Ak = Marshal.AllocHGlobal(i2Ak)
        Dim pp4 As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pp4, Key_nr)
        pct = lybtrcom.Func.BTRCALL(45, pvPB, i1Ak, i2Ak, pp4, pbKBL, Key_nr)
        If pct = 0 Then Percentage = Cmmn_ReadInt16(i1Ak, 0)
        Marshal.FreeHGlobal(pp4)
        Marshal.FreeHGlobal(i1Ak)
        btrFindPercentage = pct
    End Function
#End Region

End Class
