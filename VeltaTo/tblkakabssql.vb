' Maps one fixed 50-byte record to .NET properties and drives the file that holds it through
' BTRCALL and BTRCALLID. The record is a 4-character code, two 2-byte packed signed numbers each
' followed by a null-indicator byte, and a 40-character filler. Reads marshal the returned data
' buffer into FieldsClass_priv and decode it into pvFields in DBtoStruct, and writes run the
' reverse path through StructtoDB. Every call that acts on the open file passes the same pvPB
' array, so btrOpen has to run first on an instance and the later calls reuse whatever that block
' holds. The code treats a returned status of 0 as success, and a record is decoded into the
' fields only when the status is 0.
Option Explicit On
Option Strict On

Imports lybtrcom, lybtrcom.Func, lybtrcom.Translate
Imports System.Runtime.InteropServices

Partial Public Class tblkakabssql

#Region "Private Vars"
    '   File Interface Block
    Private pvPB(127) As Byte
    '   Key buffer length
    Private pbKBL As Short = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    '   array used for file position
    Private pvaBt(39) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path of the file. The DataPath constructors keep only its file name and put it
    ''' under the directory they are given. btrOpen sends whatever this holds at the moment it is
    ''' called, so a later change affects only the next open.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kakabssql.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory; no other method
    ''' reads it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name that btrOpen sends as its data buffer. An empty or blank value means no owner
    ''' buffer is passed at all: a zero pointer with length 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Holds the key-0 segment values and is exposed unchanged through the Keys property.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct. When True, the two character fields lose surrounding white space as
    ''' they are read. Writes pad them back to full width either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    '   Fields
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. The array's length sets the size of that call's data buffer,
    ''' so it must be assigned through Fields_ext before that call is made.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshaling image of one record. initi must run before StructtoDB writes the packed bytes
    ''' into it by index, which is why every constructor calls initi.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Only AmountInserted is written here, by btrInsertExtended after its call returns.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled one field at a time by btrGetStat, and only when that call returns 0.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo
#End Region

#Region "Declarations Public"

    ''' <summary>
    ''' Key numbers passed to the calls. NoCurrencyChange (-1) is the only negative value. The
    ''' insert, update and extended-insert methods skip KBtoVar for it because they test Key_nr
    ''' &gt;= 0.
    ''' </summary>
    Public Enum KeyName
        Primary
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Passed as the key number of the open call after a cast to Short. Normal is 0 and every other
    ''' mode is negative.
    ''' </summary>
    Public Enum OpenModes
        Normal
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    ''' <summary>
    ''' Added to the operation number by the lock-aware read and step methods. GetEqual (5) with
    ''' Single_Wait_Record_Lock becomes 105, and with NoRecordLock it stays 5.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' The three values 0, -1 and -2 travel unchanged as the key number of btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region

#Region "KeysStruct"
    ''' <summary>
    ''' Holds the key-0 segment values as one PrimaryKeyFields object, which the idx00_key0 property
    ''' can replace as a whole.
    ''' </summary>
    Public Class KeysStruct

        Private idx00_key0_priv As New PrimaryKeyFields
        Public Property idx00_key0() As PrimaryKeyFields
            Get
                Return (Me.idx00_key0_priv)

            End Get
            Set(ByVal Value As PrimaryKeyFields)
                Me.idx00_key0_priv = Value
            End Set
        End Property
        ''' <summary>
        ''' The two segments of key 0: a code string starting empty and a whole number starting at
        ''' zero. The setters store values without checks or change events.
        ''' </summary>
        Public Class PrimaryKeyFields
            Private sgm00_kabskurz_priv As String = String.Empty
            ' decimal(4,0)
            Private sgm01_kabswsnr_priv As Decimal = Convert.ToDecimal(0)

            Public Property ShortCode() As String

                Get
                    Return (Me.sgm00_kabskurz_priv)
                End Get
                Set(ByVal Value As String)
                    Me.sgm00_kabskurz_priv = Value
                End Set

            End Property

            Public Property WsNumber() As Decimal
                Get
                    Return (Me.sgm01_kabswsnr_priv)
                End Get
                Set(ByVal Value As Decimal)
                    Me.sgm01_kabswsnr_priv = Value
                End Set
            End Property

        End Class

    End Class
#End Region

#Region "Structure for marshaling"
    ''' <summary>
    ''' Size 50 with Pack 1 makes the layout match the record byte for byte: 4 + 2 + 1 + 2 + 1 + 40
    ''' = 50, with no padding between fields. CharSet.Ansi turns each Char into a single byte in the
    ''' unmanaged copy.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Size:=50, Pack:=1, CharSet:=CharSet.Ansi)> _
    Friend Structure FieldsClass_priv
        '   Kurzbezeichner (ACCESS)
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend CodeChars() As Char              '   char[4]
        '   Wert zum Sortieren der Datei (Wert mit Rechenzeichen)
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend PackedWsNumber() As Byte         '   decimal(4)
        ''' <summary>
        ''' Single byte after the first packed number. StructtoDB always writes 0 here, and
        ''' DBtoStruct does not read it.
        ''' </summary>
        Friend z_006_kabsnr_nullable As Byte
        '   Wert zum Sortieren der Datei ohne Rechentzeichen
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend PackedNumber() As Byte           '   decimal(4)
        ''' <summary>
        ''' Single byte after the second packed number. Like the first, it is cleared on every write
        ''' and ignored on read.
        ''' </summary>
        Friend z_009_filler_nullable As Byte
        '   FILLER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Friend FillerChars() As Char            '   char[40]

        ''' <summary>
        ''' Gives the two packed arrays two bytes each. A default structure holds Nothing in its
        ''' array fields, and StructtoDB assigns into these arrays by index rather than replacing
        ''' them. The character arrays need no preparation because StructtoDB assigns whole new
        ''' arrays to them.
        ''' </summary>
        Friend Sub initi()
            ReDim PackedWsNumber(1), PackedNumber(1)
        End Sub

    End Structure

#End Region

#Region "FieldsClass"

    ''' <summary>
    ''' Managed copy of one record. Each setter stores the value and raises PropertyChanged only
    ''' when the new value differs, so decoding an unchanged record raises no events. VB string
    ''' comparison treats Nothing as an empty string, so assigning Nothing over an empty value
    ''' changes nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        'Element: ShortCode ----------------------------------------------------------------------------
        '   ACCESS
        Private fldkabskurz_priv As String = String.Empty
        '   Element: WsNumber ----------------------------------------------------------------------------
        '   Wert zum Sortieren der Datei (Wert mit Rechenzeichen)
        '   decimal(4,0)
        Private fldkabswsnr_priv As Decimal = Convert.ToDecimal(0)
        '   Element: Number ----------------------------------------------------------------------------
        '   Wert zum Sortieren der Datei ohne Rechentzeichen
        '   decimal(4,0)
        Private fldkabsnr_priv As Decimal = Convert.ToDecimal(0)
        '   Element: fldfiller ----------------------------------------------------------------------------
        '   FILLER
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' Raised with the property name as written in OnPropertyChanged. For the filler that name
        ''' is "fldfiller".
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        'Element: ShortCode ----------------------------------------------------------------------------
        Public Property ShortCode() As String
            '   ACCESS
            Get
                Return (fldkabskurz_priv)
            End Get
            Set(ByVal pValue As String)
                If (fldkabskurz_priv <> pValue) Then
                    fldkabskurz_priv = pValue
                    '   Raise PropertyChanged. 
                    OnPropertyChanged("ShortCode")
                End If
            End Set
        End Property

        'Element: WsNumber ----------------------------------------------------------------------------
        Public Property WsNumber() As Decimal
            '   Wert zum Sortieren der Datei (Wert mit Rechenzeichen)
            Get
                Return (fldkabswsnr_priv)
            End Get
            Set(ByVal pValue As Decimal)
                If (fldkabswsnr_priv <> pValue) Then
                    fldkabswsnr_priv = pValue
                    '   Raise PropertyChanged. 
                    OnPropertyChanged("WsNumber")
                End If
            End Set
        End Property

        'Element: Number ----------------------------------------------------------------------------
        Public Property Number() As Decimal
            '   Wert zum Sortieren der Datei ohne Rechentzeichen
            Get
                Return (fldkabsnr_priv)
            End Get
            Set(ByVal pValue As Decimal)
                If (fldkabsnr_priv <> pValue) Then
                    fldkabsnr_priv = pValue
                    '   Raise PropertyChanged. 
                    OnPropertyChanged("Number")
                End If
            End Set
        End Property

        'Element: fldfiller ----------------------------------------------------------------------------
        Public Property fldfiller() As String
            '   FILLER
            Get
                Return (fldfiller_priv)
            End Get
            Set(ByVal pValue As String)
                If (fldfiller_priv <> pValue) Then
                    fldfiller_priv = pValue
                    '   Raise PropertyChanged. 
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Protected Friend, so other code in the assembly can raise the event for any property
        ''' name it chooses.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            '   Raise the event
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Keeps the built-in default path and reads strings untrimmed.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Keeps the default path and only sets whether strings are trimmed on read.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)

        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Replaces only the directory part of the default path. New("D:\Data") makes the file
    ''' D:\Data\kakabssql.mkd.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Combines the directory replacement of the previous constructor with the trimming switch.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The four record properties forward to pvFields, so their changes raise that object's
    ''' PropertyChanged. Replacing Fields switches them to the new object.
    ''' </summary>
    Public Property ShortCode() As String

        Get
            Return (pvFields.ShortCode)
        End Get
        Set(ByVal Value As String)
            pvFields.ShortCode = Value

        End Set

    End Property

    Public Property WsNumber() As Decimal

        Get
            Return (pvFields.WsNumber)
        End Get
        Set(ByVal Value As Decimal)

            pvFields.WsNumber = Value
        End Set

    End Property

    Public Property Number() As Decimal

        Get
            Return (pvFields.Number)
        End Get
        Set(ByVal Value As Decimal)

            pvFields.Number = Value
        End Set

    End Property

    Public Property fldfiller() As String

        Get
            Return (pvFields.fldfiller)
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value

        End Set

    End Property

    ''' <summary>
    ''' Taken as the complete file path, unlike the constructor argument, which supplies only a
    ''' directory. It is read only when btrOpen runs.
    ''' </summary>
    Public Property DataPath() As String

        Get
            Return (pvDataPath)
        End Get
        Set(ByVal Value As String)

            pvDataPath = Value
        End Set

    End Property

    ''' <summary>
    ''' Used only by btrOpen. A value of only spaces counts as no owner.
    ''' </summary>
    Public Property Owner() As String

        Get
            Return (pvOwnerName)
        End Get
        Set(ByVal Value As String)

            pvOwnerName = Value
        End Set

    End Property

    ''' <summary>
    ''' Input to btrSetDirectory and output of btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String

        Get
            Return (pvDirectory)
        End Get
        Set(ByVal Value As String)

            pvDirectory = Value
        End Set

    End Property

    ''' <summary>
    ''' Returns the held object itself, so callers can change its segments in place or replace it.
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
    ''' Affects only records decoded after the change. Values already in Fields keep their current
    ''' form.
    ''' </summary>
    Public Property TrimStrings() As Boolean

        Get
            Return (pvTrimStrings)
        End Get
        Set(ByVal Value As Boolean)

            pvTrimStrings = Value
        End Set

    End Property

    ''' <summary>
    ''' Replacing the object means later reads and writes use the new instance. Handlers attached to
    ''' the old instance stop receiving events.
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
    ''' Stores the caller's array reference without copying it, so whatever the array holds when
    ''' btrInsertExtended runs is what gets sent.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()

        Get
            Return (pvFieldsExtr)
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value

        End Set

    End Property

    ''' <summary>
    ''' Only AmountInserted is set in this class, by btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return (pvStatExt)
        End Get
    End Property

    ''' <summary>
    ''' Filled by btrGetStat. Its fields keep their previous values when that call fails.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return (pvStatInfo)
        End Get
    End Property

#End Region

#Region "Helper-Routines"
    ''' <summary>
    ''' Decodes the data buffer at pPtr1 into pvFields. It marshals the 50 bytes into
    ''' pvFieldsIntern, turns each character array into a string and turns each packed pair back
    ''' into a Decimal. A packed field holds three digits and a sign: byte 0 has the hundreds digit
    ''' high and the tens digit low, and byte 1 has the units digit high and the sign nibble low.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim PackedByte As Integer
        Dim WertA As Integer
        Dim LBuilder As Text.StringBuilder
        Dim Wert As Integer

        ' PtrToStructure returns a new structure whose arrays have the SizeConst lengths. It
        ' replaces the one initi prepared, and StructtoDB can still index the new arrays.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        '   <<< 0_1=ACCESS
        If pvTrimStrings Then
            ' Trim removes the padding spaces StructtoDB adds. Without trimming, the code always
            ' keeps the full four characters.
            pvFields.ShortCode = New String(pvFieldsIntern.CodeChars).Trim
        Else
            pvFields.ShortCode = New String(pvFieldsIntern.CodeChars)
        End If

        '   Wert zum Sortieren der Datei (Wert mit Rechenzeichen)
        '   <<< 1_1=decimal(4,0)
        LBuilder = New Text.StringBuilder(2)
        ' Starts with the units digit from the high nibble of byte 1. Inserting at position 0 each
        ' time builds the digit string from right to left.
        Wert = CInt((pvFieldsIntern.PackedWsNumber(1) And CInt(&HF0)) / 16)
        LBuilder.Insert(0, Wert)
        ' Runs once, for byte 0: its low nibble is the tens digit and its high nibble the hundreds
        ' digit. Bytes &H12 and &H3D give "3", then "23", then "123".
        For WertA = 2 To 2
            '   *** Next for procedure-section
            PackedByte = pvFieldsIntern.PackedWsNumber(2 - WertA)
            Wert = PackedByte And &HF
            LBuilder.Insert(0, Wert)
            Wert = CInt((PackedByte And CInt(&HF0)) / 16)
            LBuilder.Insert(0, Wert)
        Next WertA
        ' The string always has three digits, so leading zeros can appear. "045" parses as 45.
        pvFields.WsNumber = Decimal.Parse(LBuilder.ToString())
        Wert = pvFieldsIntern.PackedWsNumber(1) And &HF
        ' Only a sign nibble of 13 (&HD) makes the value negative; any other nibble reads as
        ' positive. With &H12 &H3D the result is -123, and StructtoDB writes 12 for values that
        ' are not negative.
        If Wert = 13 Then
            pvFields.WsNumber = -pvFields.WsNumber
        End If

        '   Wert zum Sortieren der Datei ohne Rechentzeichen
        '   <<< 1_1=decimal(4,0)
        LBuilder = New Text.StringBuilder(2)
        ' Same three-digit decoding as above, applied to the second packed field.
        Wert = CInt((pvFieldsIntern.PackedNumber(1) And CInt(&HF0)) / 16)
        LBuilder.Insert(0, Wert)
        For WertA = 2 To 2
            '   *** Next for procedure-section
            PackedByte = pvFieldsIntern.PackedNumber(2 - WertA)
            Wert = PackedByte And &HF
            LBuilder.Insert(0, Wert)
            Wert = CInt((PackedByte And CInt(&HF0)) / 16)
            LBuilder.Insert(0, Wert)
        Next WertA
        pvFields.Number = Decimal.Parse(LBuilder.ToString())
        Wert = pvFieldsIntern.PackedNumber(1) And &HF
        If Wert = 13 Then
            pvFields.Number = -pvFields.Number
        End If

        '   <<< 3_1=char[40]
        If pvTrimStrings Then
            ' Untrimmed, the filler is always 40 characters wide, including its padding.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and marshals it into the 50-byte buffer at pPtr2, the
    ''' reverse of DBtoStruct. Strings are right-padded with spaces. Each Decimal is written as two
    ''' packed bytes from the lowest digit up, and leading nibbles that get no digit are set to
    ''' zero.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' PadRight(4) widens a shorter code to exactly four characters to match the char[4] field.
        ' PadRight never shortens, so a longer code reaches the marshaler at its full length.
        pvFieldsIntern.CodeChars = pvFields.ShortCode.PadRight(4).ToCharArray
        Dim Index As Integer
        Dim IndxD As Integer
        Dim LBuilder As String
        Dim Wert As Integer
        Dim Digit As Integer
        Dim WertA As Integer
        '   Wert zum Sortieren der Datei (Wert mit Rechenzeichen)
        LBuilder = pvFields.WsNumber.ToString("F0")
        ' F0 formats the Decimal with no decimal places, so any fraction is rounded away first. A
        ' leading minus selects sign nibble 13; otherwise 12 is used.
        If LBuilder.Chars(0) = "-" Then
            WertA = 13
        Else
            WertA = 12
        End If
        ' Characters that fail Cmmn_IsDigit are removed. Walking from the end means a removal
        ' never shifts an index still to be visited.
        For IndxD = LBuilder.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(LBuilder.Chars(IndxD)) = False Then _
                    LBuilder = LBuilder.Remove(IndxD, 1)
        Next IndxD
        Index = 0
        ' The units digit goes into the high nibble of byte 1, beside the sign. For -123 that is
        ' 13 + 3 * 16 = 61, which is &H3D.
        Wert = Cmmn_ChrToInt(LBuilder.Chars(LBuilder.Length - 1))
        pvFieldsIntern.PackedWsNumber(1) = CByte(WertA + (Wert * 16))
        IndxD = LBuilder.Length - 2
        ' Writes a digit pair into byte 0. Index starts at 0 and drops to -1 after one pair, so at
        ' most one pair is written. For "123", digits 1 and 2 give 2 + 1 * 16 = &H12. Digits
        ' beyond the third are never written, so 1234 is stored as 234.
        Do While IndxD > 0 And Index >= 0
            Digit = Cmmn_ChrToInt(LBuilder.Chars(IndxD))
            Wert = Cmmn_ChrToInt(LBuilder.Chars(IndxD - 1))
            pvFieldsIntern.PackedWsNumber(Index) = CByte(Digit + (Wert * 16))
            Index = Index - 1
            IndxD = IndxD - 2
        Loop
        ' A single digit left over fills only the low nibble. For "45", byte 0 becomes &H04 and
        ' byte 1 becomes &H5C, which decodes back to 45.
        If IndxD >= 0 And Index >= 0 Then
            pvFieldsIntern.PackedWsNumber(Index) = CByte(Cmmn_ChrToInt(LBuilder.Chars(IndxD)))
            Index = Index - 1
        End If
        ' Zeroes any byte the digits did not reach. For "7", byte 0 becomes 0 while byte 1 is
        ' &H7C. When Index is already -1 the loop does not run.
        For Index = Index To 0 Step -1
            pvFieldsIntern.PackedWsNumber(Index) = 0
        Next Index
        ' The null-indicator byte is cleared on every write.
        pvFieldsIntern.z_006_kabsnr_nullable = 0

        '   Wert zum Sortieren der Datei ohne Rechentzeichen
        LBuilder = pvFields.Number.ToString("F0")
        ' Same sign selection, digit stripping and packing as for WsNumber, applied to Number and
        ' its two bytes.
        If LBuilder.Chars(0) = "-" Then
            WertA = 13
        Else
            WertA = 12
        End If
        For IndxD = LBuilder.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(LBuilder.Chars(IndxD)) = False Then _
                    LBuilder = LBuilder.Remove(IndxD, 1)
        Next IndxD
        Index = 0
        Wert = Cmmn_ChrToInt(LBuilder.Chars(LBuilder.Length - 1))
        pvFieldsIntern.PackedNumber(1) = CByte(WertA + (Wert * 16))
        IndxD = LBuilder.Length - 2
        Do While IndxD > 0 And Index >= 0
            Digit = Cmmn_ChrToInt(LBuilder.Chars(IndxD))
            Wert = Cmmn_ChrToInt(LBuilder.Chars(IndxD - 1))
            pvFieldsIntern.PackedNumber(Index) = CByte(Digit + (Wert * 16))
            Index = Index - 1
            IndxD = IndxD - 2
        Loop
        If IndxD >= 0 And Index >= 0 Then
            pvFieldsIntern.PackedNumber(Index) = CByte(Cmmn_ChrToInt(LBuilder.Chars(IndxD)))
            Index = Index - 1
        End If
        For Index = Index To 0 Step -1
            pvFieldsIntern.PackedNumber(Index) = 0
        Next Index
        pvFieldsIntern.z_009_filler_nullable = 0

        ' The filler is padded to 40 characters the same way the code is padded to four.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(40).ToCharArray
        ' Copies the fixed layout into the unmanaged buffer, converting each Char to one ANSI byte
        ' as declared by the structure's CharSet.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#Region "BTRV Base Routines"

    ''' <summary>
    ''' Opens the file named by DataPath in the given mode. It sends operation 0, the owner name as
    ''' data buffer, the zero-terminated path as key buffer and the mode cast to Short as key
    ''' number. Both unmanaged buffers are freed right after the call, so only pvPB stays with the
    ''' instance for later calls.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As tblkakabssql.OpenModes, ByVal ClientId As Byte()) As Short

        Dim pDataPath As String
        Dim KeyBuffer As IntPtr
        Dim tmpKBL As Short
        Dim tmpOener As IntPtr
        Dim tmpOLen As Short

        ' The file name is passed null-terminated. The extra character appended here is copied and
        ' then overwritten with 0 at tmpKBL - 2, directly after the path. The owner's length counts
        ' characters, so the owner must encode to one byte per character in the system ANSI code
        ' page.
        pDataPath = pvDataPath & Cmmn_GetChar(32S)
        ' Counts the path plus its appended character, plus one. For a 5-byte path, 6 bytes are
        ' counted and 7 allocated; bytes 0 to 5 are copied, byte 5 is then set to 0, and byte 6 is
        ' not written.
        tmpKBL = CShort(System.Text.Encoding.Default.GetByteCount(pDataPath) + 1)
        KeyBuffer = Marshal.AllocHGlobal(CInt(tmpKBL))

        ' The blank test runs on the trimmed name, but a non-blank name is sent untrimmed, spaces
        ' included.
        If pvOwnerName.Trim.Length = 0 Then
            tmpOLen = 0
            tmpOener = IntPtr.Zero
        Else
            ' Length plus one, for the zero written directly after the copied bytes.
            tmpOLen = CShort(pvOwnerName.Length + 1)
            tmpOener = Marshal.AllocHGlobal(CInt(tmpOLen))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, _
                tmpOener, tmpOLen - 1)
            Cmmn_WriteByte(tmpOener, CInt(tmpOLen - 1), 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath), 0, _
            KeyBuffer, tmpKBL - 1)
        Cmmn_WriteByte(KeyBuffer, CInt(tmpKBL - 2), 0)

        btrOpen = BTRCALLID(0S, pvPB, tmpOener, tmpOLen, KeyBuffer, 255S, _
            CShort(Mode), ClientId)
        ' Frees the owner buffer only when the branch above allocated one. A zero pointer was
        ' passed otherwise.
        If tmpOLen > 0 Then _
            Marshal.FreeHGlobal(tmpOener)
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    ''' <summary>
    ''' Builds the same owner and path buffers as the overload above, but calls BTRCALL without a
    ''' client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As tblkakabssql.OpenModes) As Short

        Dim pDataPath As String
        Dim KeyBuffer As IntPtr
        Dim tmpKBL As Short
        Dim tmpOener As IntPtr
        Dim tmpOLen As Short

        pDataPath = pvDataPath & Cmmn_GetChar(32S)
        tmpKBL = CShort(System.Text.Encoding.Default.GetByteCount(pDataPath) + 1)
        KeyBuffer = Marshal.AllocHGlobal(CInt(tmpKBL))

        If pvOwnerName.Trim.Length = 0 Then
            tmpOLen = 0
            tmpOener = IntPtr.Zero
        Else
            tmpOLen = CShort(pvOwnerName.Length + 1)
            tmpOener = Marshal.AllocHGlobal(CInt(tmpOLen))
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, _
                tmpOener, tmpOLen - 1)
            Cmmn_WriteByte(tmpOener, CInt(tmpOLen - 1), 0)
        End If

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pDataPath), 0, _
            KeyBuffer, tmpKBL - 1)
        Cmmn_WriteByte(KeyBuffer, CInt(tmpKBL - 2), 0)

        btrOpen = BTRCALL(0S, pvPB, tmpOener, tmpOLen, KeyBuffer, 255S, _
            CShort(Mode))
        If tmpOLen > 0 Then _
            Marshal.FreeHGlobal(tmpOener)
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    ''' <summary>
    ''' Operation 1 with no data or key buffer, so only the position block identifies the file.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short

        btrClose = BTRCALLID(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                    0S, 0S, ClientId)

    End Function

    ''' <summary>
    ''' Same close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short

        btrClose = BTRCALL(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                    0S, 0S)

    End Function

    ''' <summary>
    ''' Writes the current Fields as a new record. StructtoDB fills a 50-byte data buffer and
    ''' operation 2 sends it. On success with a real key number, KBtoVar is handed the key buffer
    ''' the call returned. The key buffer goes out unfilled, and Try/Finally frees both buffers even
    ''' if encoding throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        ' btrInsert --> Variablen initialisieren
        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            '   <<< btrInsert --> Store
            StructtoDB(lPtr)
            Dim tmpret As Short = BTRCALLID(2S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
            ' NoCurrencyChange is -1, so this test skips KBtoVar for it. A failed call also leaves
            ' the key values alone.
            If Key_nr >= 0 AndAlso tmpret = 0S Then
                KBtoVar(KeyBuffer, CShort(Key_nr))
            End If
            btrInsert = tmpret
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(lPtr)
        End Try
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL, with the same buffer handling.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As tblkakabssql.KeyName) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(lPtr)
            Dim tmpret As Short = BTRCALL(2S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso tmpret = 0S Then
                KBtoVar(KeyBuffer, CShort(Key_nr))
            End If
            btrInsert = tmpret
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(lPtr)
        End Try

    End Function

    ''' <summary>
    ''' Operation 3, with the same encoding and buffer handling as btrInsert. No key value or
    ''' position is supplied, so the record affected depends on the state held in pvPB from earlier
    ''' calls.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short
        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(lPtr)
            Dim tmpret As Short = BTRCALLID(3S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso tmpret = 0S Then
                KBtoVar(KeyBuffer, CShort(Key_nr))
            End If
            btrUpdate = tmpret
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(lPtr)
        End Try
    End Function

    ''' <summary>
    ''' Same update through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As tblkakabssql.KeyName) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Try
            StructtoDB(lPtr)
            Dim tmpret As Short = BTRCALL(3S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso tmpret = 0S Then
                KBtoVar(KeyBuffer, CShort(Key_nr))
            End If
            btrUpdate = tmpret
        Finally
            Marshal.FreeHGlobal(KeyBuffer)
            Marshal.FreeHGlobal(lPtr)
        End Try

    End Function

    ''' <summary>
    ''' Operation 4 with no buffers. Like btrUpdate, it acts only through the state in pvPB.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short

        btrDelete = BTRCALLID(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                    0S, 0S, ClientId)

    End Function

    Public Overridable Function btrDelete() As Short

        btrDelete = BTRCALL(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                    0S, 0S)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, which adds 0 to the operation number.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetEqual = btrGetEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetEqual = btrGetEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Looks a record up by key. VartoKB writes the search value into the key buffer, and operation
    ''' 5 plus the lock value runs. On success, the record is decoded into Fields and KBtoVar
    ''' receives the returned key buffer. Both buffers are freed before returning. On failure,
    ''' Fields keeps its previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        ' With Single_No_Wait_Record_Lock the number sent is 200 + 5 = 205.
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 5S, pvPB, lPtr, pDBL, _
                                        KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetEqual = tmpret

    End Function

    ''' <summary>
    ''' Same lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 5S, pvPB, lPtr, pDBL, _
                                        KeyBuffer, pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetEqual = tmpret

    End Function

    ''' <summary>
    ''' Operation 6 plus the lock value, built like btrGetEqual. The key buffer is refilled by
    ''' VartoKB on every call, so each call starts from what VartoKB writes, not from the buffer of
    ''' the previous call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, _
                                        KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetNext = tmpret

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, KeyBuffer, _
                                        pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetNext = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 6 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetNext = btrGetNext(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a new
    ''' 255-byte buffer is allocated, filled by VartoKB and handed back through the ByRef argument.
    ''' The method never frees that buffer, so the caller owns it and must release it with
    ''' Marshal.FreeHGlobal. KBtoVar is called in neither branch.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim tmpret As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))
            tmpret = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        Else
            ' Sends the caller's buffer exactly as the previous call left it, without VartoKB.
            tmpret = BTRCALLID(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        End If
        Marshal.FreeHGlobal(lPtr)
        btrGetNext = tmpret

    End Function

    ''' <summary>
    ''' Same caller-owned key buffer scheme through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim tmpret As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))
            tmpret = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr))
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        Else
            tmpret = BTRCALL(CShort(Lock_Bias) + 6S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr))
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        End If

        Marshal.FreeHGlobal(lPtr)
        btrGetNext = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock and passes the caller's buffer through unchanged.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 7 plus the lock value, otherwise identical to the matching btrGetNext overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetPrevious = tmpret

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetPrevious = tmpret

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Same caller-owned key buffer scheme as the btrGetNext variant, with operation 7. A buffer
    ''' allocated here is also the caller's to free.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim tmpret As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))
            tmpret = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        Else
            tmpret = BTRCALLID(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        End If
        Marshal.FreeHGlobal(lPtr)
        btrGetPrevious = tmpret

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim tmpret As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))
            VartoKB(KeyBuffer, CShort(Key_nr))
            tmpret = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr))
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        Else
            tmpret = BTRCALL(CShort(Lock_Bias) + 7S, pvPB, lPtr, pDBL, _
                                            KeyBuffer, pbKBL, CShort(Key_nr))
            If tmpret = 0S Then
                DBtoStruct(lPtr, pDBL)
            End If
        End If
        Marshal.FreeHGlobal(lPtr)
        btrGetPrevious = tmpret

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As tblkakabssql.KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreater = btrGetGreater(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetGreater = btrGetGreater(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 8 plus the lock value. The key buffer is filled by VartoKB first, and on success
    ''' the record and key buffer are taken over as in btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks,
                    ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 8S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetGreater = tmpret

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 8S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetGreater = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 9 plus the lock value, with the same key preparation and success handling as
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 9S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetGreaterThanOrEqual = tmpret

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 9S, pvPB, lPtr, pDBL, KeyBuffer,
                            pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetGreaterThanOrEqual = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 10 plus the lock value, with the same key preparation and success handling as
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 10S, pvPB, lPtr, pDBL, KeyBuffer, _
                        pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLessThan = tmpret

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 10S, pvPB, lPtr, pDBL, KeyBuffer, _
                        pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLessThan = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 11 plus the lock value, with the same key preparation and success handling as
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 11S, pvPB, lPtr, pDBL, KeyBuffer, _
                        pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLessThanOrEqual = tmpret

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 11S, pvPB, lPtr, pDBL, KeyBuffer, _
                        pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLessThanOrEqual = tmpret

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetFirst = btrGetFirst(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetFirst = btrGetFirst(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 12 plus the lock value. Unlike the searches, VartoKB is not called, so the key
    ''' buffer goes out unfilled and only its returned content is used, by KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 12S, pvPB, lPtr, pDBL, KeyBuffer, _
                                pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetFirst = tmpret

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 12S, pvPB, lPtr, pDBL, KeyBuffer, _
                                pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetFirst = tmpret

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        btrGetLast = btrGetLast(Key_nr, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As tblkakabssql.KeyName) As Short

        btrGetLast = btrGetLast(Key_nr, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 13 plus the lock value. The key buffer is likewise sent unfilled and read back
    ''' only on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 13S, pvPB, lPtr, pDBL, KeyBuffer, _
                                pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLast = tmpret

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As tblkakabssql.KeyName, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 13S, pvPB, lPtr, pDBL, KeyBuffer, _
                            pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetLast = tmpret

    End Function

    ''' <summary>
    ''' Operation 15 with key number -1 fills the 50-byte data buffer. On success, five values are
    ''' read from fixed offsets: Int16 at 0 and 2, bytes at 4 and 5, and an Int32 at 6.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))

        Dim tmpret As Short = BTRCALL(15S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, -1S)
        ' All five checks test the same status, so either every StatInfo field is updated or none
        ' is.
        If tmpret = 0S Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(lPtr, 0)
        End If
        If tmpret = 0S Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(lPtr, 2)
        End If
        If tmpret = 0S Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lPtr, 4)
        End If
        If tmpret = 0S Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(lPtr, 5)
        End If
        If tmpret = 0S Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(lPtr, 6)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetStat = tmpret

    End Function

    ''' <summary>
    ''' Sends Directory null-terminated. No position block is passed, because this call does not act
    ''' on an open file.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short

        Dim KeyBuffer As System.IntPtr
        ' Byte count plus one for the terminator. A directory of 4 ANSI bytes gets 5 bytes, with 0
        ' written at offset 4; an empty directory gets a single zero byte.
        KeyBuffer = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, _
                KeyBuffer, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(KeyBuffer, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        ' Key length 0 is sent, so the end of the string is marked only by the zero byte.
        btrSetDirectory = BTRCALLID(17S, Nothing, IntPtr.Zero, 0S, KeyBuffer, _
                                0S, 0S, ClientId)
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    ''' <summary>
    ''' Same zero-terminated directory buffer, sent through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        Dim KeyBuffer As System.IntPtr
        KeyBuffer = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, _
                KeyBuffer, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(KeyBuffer, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        btrSetDirectory = BTRCALL(17S, Nothing, IntPtr.Zero, 0S, KeyBuffer, _
                                0S, 0S)
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot and no position block.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short

        Dim KeyBuffer As System.IntPtr
        KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))

        btrGetDirectory = BTRCALLID(18S, Nothing, IntPtr.Zero, 0S, KeyBuffer, _
                            pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0S Then
            ' Reads the returned key buffer as an ANSI string up to its first zero byte. On
            ' failure, Directory keeps its previous value.
            pvDirectory = Marshal.PtrToStringAnsi(KeyBuffer)
        End If
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim KeyBuffer As System.IntPtr
        KeyBuffer = Marshal.AllocHGlobal(CInt(pbKBL))

        btrGetDirectory = BTRCALL(18S, Nothing, IntPtr.Zero, 0S, KeyBuffer, _
                            pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0S Then
            pvDirectory = Marshal.PtrToStringAnsi(KeyBuffer)
        End If
        Marshal.FreeHGlobal(KeyBuffer)

    End Function

    ''' <summary>
    ''' Operation 22 with Position as a 4-byte data buffer. The caller must supply at least 4 bytes
    ''' of unmanaged memory; btrGetDirectRecord later reads that memory as an Int32.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPosition = BTRCALLID(22S, pvPB, Position, 4S, _
                        IntPtr.Zero, 0S, 0S, ClientId)

    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

        btrGetPosition = BTRCALL(22S, pvPB, Position, 4S, _
                        IntPtr.Zero, 0S, 0S)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock and passes the position pointer through.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As tblkakabssql.KeyName,
                    ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, tblkakabssql.RecordLocks.NoRecordLock,
                        ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As tblkakabssql.KeyName, ByVal Position As IntPtr) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Copies the 4 bytes at Position into the start of the data buffer, then runs operation 23
    ''' plus the lock value. On success, the whole 50-byte buffer is decoded into Fields. The key
    ''' buffer is allocated but neither filled nor read back.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As tblkakabssql.KeyName,
            ByVal Position As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        ' Position must point to at least 4 readable bytes, such as memory filled by
        ' btrGetPosition.
        Cmmn_WriteInt32(lPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 23S, pvPB, lPtr, pDBL, KeyBuffer, _
                                        pbKBL, CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetDirectRecord = tmpret

    End Function

    ''' <summary>
    ''' Same position copy and decoding through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As tblkakabssql.KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Cmmn_WriteInt32(lPtr, 0, Cmmn_ReadInt32(Position, 0))
        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 23S, pvPB, lPtr, pDBL, KeyBuffer, _
                                        pbKBL, CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)
        btrGetDirectRecord = tmpret

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short

        btrStepNext = btrStepNext(tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepNext() As Short

        btrStepNext = btrStepNext(tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 24 plus the lock value, with no key buffer and key number 0. On success the record
    ''' is decoded into Fields, and the key values are not touched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepNext = BTRCALLID(CShort(Lock_Bias) + 24S, pvPB, lPtr, pDBL, IntPtr.Zero, _
                                0S, 0S, ClientId)
        If btrStepNext = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Same step through BTRCALL, freeing its data buffer before returning.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S

        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepNext = BTRCALL(CShort(Lock_Bias) + 24S, pvPB, lPtr, pDBL, _
                    IntPtr.Zero, 0S, 0S)
        If btrStepNext = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Operation 27 with the Unlock value as key number. A position is passed with length 4 when
    ''' one is given, otherwise length 0. Comparing an IntPtr with Nothing is the same test as
    ''' comparing it with IntPtr.Zero.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As tblkakabssql.Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short

        Dim pdbl As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pdbl = 0
        Else
            pdbl = 4
        End If

        btrUnlock = BTRCALLID(27S, pvPB, Position, pdbl, IntPtr.Zero, _
                    0S, CShort(UnlockKey), ClientId)

    End Function

    ''' <summary>
    ''' Same unlock through BTRCALL, with the same length choice.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As tblkakabssql.Unlock, ByVal Position As IntPtr) As Short

        Dim pdbl As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            pdbl = 0
        Else
            pdbl = 4
        End If

        btrUnlock = BTRCALL(27S, pvPB, Position, pdbl, IntPtr.Zero, _
                    0S, CShort(UnlockKey))

    End Function

    ''' <summary>
    ''' Operation 30 with no buffers, so only pvPB identifies the file.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short

        btrClearOwner = BTRCALLID(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                        0S, 0S, ClientId)

    End Function

    Public Overridable Function btrClearOwner() As Short

        btrClearOwner = BTRCALL(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, _
                        0S, 0S)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short

        btrStepFirst = btrStepFirst(tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepFirst() As Short

        btrStepFirst = btrStepFirst(tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 33 plus the lock value, with no key buffer. On success only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepFirst = BTRCALLID(CShort(Lock_Bias) + 33S, pvPB, lPtr, pDBL, IntPtr.Zero, _
                            0S, 0S, ClientId)
        If btrStepFirst = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepFirst = BTRCALL(CShort(Lock_Bias) + 33S, pvPB, lPtr, pDBL, IntPtr.Zero, _
                            0S, 0S)
        If btrStepFirst = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short

        btrStepLast = btrStepLast(tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepLast() As Short

        btrStepLast = btrStepLast(tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 34 plus the lock value, built exactly like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepLast = BTRCALLID(CShort(Lock_Bias) + 34S, pvPB, lPtr, pDBL, IntPtr.Zero, _
                0S, 0S, ClientId)
        If btrStepLast = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S

        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepLast = BTRCALL(CShort(Lock_Bias) + 34S, pvPB, lPtr, pDBL, IntPtr.Zero, _
                            0S, 0S)
        If btrStepLast = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        btrStepPrevious = btrStepPrevious(tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepPrevious() As Short

        btrStepPrevious = btrStepPrevious(tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 35 plus the lock value, built exactly like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As tblkakabssql.RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepPrevious = BTRCALLID(CShort(Lock_Bias) + 35S, pvPB, lPtr, pDBL, _
                                    IntPtr.Zero, 0S, 0S, ClientId)
        If btrStepPrevious = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        btrStepPrevious = BTRCALL(CShort(Lock_Bias) + 35S, pvPB, lPtr, pDBL, _
                        IntPtr.Zero, 0S, 0S)
        If btrStepPrevious = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Sends every entry of Fields_ext in one call. VartoDB_ext fills the buffer and operation 40
    ''' runs. KBtoVar follows on success when the key number is not negative. The Int16 at offset 0
    ''' of the returned buffer is stored as AmountInserted whatever the status was.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As tblkakabssql.KeyName, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short
        ' Uses 52 bytes per entry plus 2, so three entries need 158 bytes. CShort throws
        ' OverflowException above 630 entries, since 631 * 52 + 2 = 32814.
        pDBL = CShort((pvFieldsExtr.Length * 52) + 2)
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoDB_ext(lPtr)
        btrInsertExtended = BTRCALLID(40S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                                        CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso btrInsertExtended = 0S Then
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr, 0)
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Same extended insert through BTRCALL, with the same size rule and AmountInserted update.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As tblkakabssql.KeyName) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short
        pDBL = CShort((pvFieldsExtr.Length * 52) + 2)
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoDB_ext(lPtr)
        btrInsertExtended = BTRCALL(40S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                            CShort(Key_nr))
        If Key_nr >= 0 AndAlso btrInsertExtended = 0S Then
            KBtoVar(KeyBuffer, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lPtr, 0)
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock for operation 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, tblkakabssql.RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByVal Percentage As Short) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, tblkakabssql.RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer and runs operation 44 plus the
    ''' lock value. On success, the buffer is decoded as a record into Fields. The key buffer is not
    ''' filled first and not read afterwards.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByVal Percentage As Short, ByVal Lock_Bias As tblkakabssql.RecordLocks,
                    ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Cmmn_WriteInt16(lPtr, 0, Percentage)

        Dim tmpret As Short = BTRCALLID(CShort(Lock_Bias) + 44S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

        btrGetByPercentage = tmpret

    End Function

    ''' <summary>
    ''' Same positioning request through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByVal Percentage As Short, ByVal Lock_Bias As tblkakabssql.RecordLocks) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 50S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        Cmmn_WriteInt16(lPtr, 0, Percentage)

        Dim tmpret As Short = BTRCALL(CShort(Lock_Bias) + 44S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr))
        If tmpret = 0S Then
            DBtoStruct(lPtr, pDBL)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

        btrGetByPercentage = tmpret

    End Function

    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer, and VartoKB supplies the key value. On success, the
    ''' Int16 at offset 0 is written back to Percentage. On failure, Percentage keeps the caller's
    ''' value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 4S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))

        btrFindPercentage = BTRCALLID(45S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr), ClientId)
        If btrFindPercentage = 0S Then
            Percentage = Cmmn_ReadInt16(lPtr, 0)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

    End Function

    ''' <summary>
    ''' Same lookup through BTRCALL, with the same write-back only on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As tblkakabssql.KeyName, ByRef Percentage As Short) As Short

        Dim lPtr As IntPtr
        Dim pDBL As Short = 4S
        lPtr = Marshal.AllocHGlobal(CInt(pDBL))
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(CInt(pbKBL))
        VartoKB(KeyBuffer, CShort(Key_nr))

        btrFindPercentage = BTRCALL(45S, pvPB, lPtr, pDBL, KeyBuffer, pbKBL, _
                        CShort(Key_nr))
        If btrFindPercentage = 0S Then
            Percentage = Cmmn_ReadInt16(lPtr, 0)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(lPtr)

    End Function

#End Region

End Class
