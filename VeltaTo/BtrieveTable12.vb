' Wraps one Btrieve data file of 120-byte records behind typed .NET properties, calling the engine
' through Func.BTRCALL or, when a client id is given, Func.BTRCALLID. Record data flows through
' two converters: StructtoDB packs the public FieldsClass values into the fixed FieldsClass_priv
' layout and marshals it into unmanaged memory before an insert or update, and DBtoStruct
' unmarshals a returned record and unpacks it into FieldsClass after every successful read. Every
' record call passes the shared position block pvPB, so btrOpen must succeed before the others,
' and the file stays bound to that block until btrClose. Option Strict Off lets the code assign
' Integer results to Short and the Object from PtrToStructure to the structure without explicit
' casts.
Option Strict Off
Option Explicit On

Imports System.Text.Encoding
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports lybtrcom

Partial Public Class BtrieveTable12
    ''' <summary>
    ''' Position block passed to every engine call except the directory operations; btrOpen fills it
    ''' and each later call reads and updates it, so it must not be replaced or cleared while the
    ''' file is open.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length passed to the engine and used to size every key-buffer allocation; btrOpen
    ''' passes the same 255 as a literal instead of reading this field.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New Text.StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(59) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default file path read by btrOpen; the DataPath constructors keep only its file name and
    ''' place it under the directory they are given.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kafaupsql.mkd"
    ''' <summary>
    ''' Input string for btrSetDirectory and the place a successful btrGetDirectory stores its
    ''' result.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen; empty or whitespace-only means no owner buffer is passed at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Decoded key values; KBtoVar writes key 0 here after successful reads and after inserts or
    ''' updates made with a key number of 0 or more.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the fixed-width text fields; when False they keep their padding,
    ''' so an untrimmed description is as wide as its 60-character field.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record as seen by callers: DBtoStruct writes into it, StructtoDB reads from it, and
    ''' the class-level field properties forward to whatever object this holds.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended; Nothing until Fields_ext is set, and its length decides that
    ''' call's buffer size.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Raw image of one record; each constructor sizes its byte arrays through initi, and
    ''' DBtoStruct replaces the whole value with a freshly unmarshalled copy.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Receives the count that btrInsertExtended reads from the first two bytes of its returned
    ''' buffer.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled value by value by a successful btrGetStat; a failed call leaves the previous values
    ''' in place.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Holds decoded key values per index; key 0 has a single segment, the sort number, which
    ''' KBtoVar sets.
    ''' </summary>
    Public Class KeysStruct

        Public Class KeyZeroData
            ''' <summary>
            ''' Decoded from three packed bytes holding five digits and a sign, so the value lies
            ''' between -99999 and 99999.
            ''' </summary>
            Public Property sgm00_faupsortnr() As Decimal = Convert.ToDecimal(0)
        End Class

        Private idx00_key0_priv As New KeyZeroData
        ''' <summary>
        ''' Setting replaces the segment object; KBtoVar writes through this getter, so references
        ''' callers kept to the old object no longer receive later key values.
        ''' </summary>
        Public Property idx00_key0() As KeyZeroData
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeyZeroData)
                idx00_key0_priv = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Byte-exact image of one record. Pack 1 removes padding and CharSet Ansi marshals each Char
    ''' as one byte, so the fields add up to exactly the declared 120 bytes: 3+1+3+1+60, then nine
    ''' pairs of a null byte and one packed byte, then 1+33. The number in each z_ name equals that
    ''' byte's offset in the record, e.g. z_068 follows 3+1+3+1+60 = 68 bytes. Every z_ byte sits
    ''' directly before its data field, and StructtoDB always writes it as 0.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=120)> Friend Structure FieldsClass_priv

        ''' <summary>
        ''' Sizes the byte arrays to their SizeConst lengths so StructtoDB can write into them by
        ''' index even before any read has replaced the structure; the char arrays are left alone
        ''' because StructtoDB assigns whole new arrays to them.
        ''' </summary>
        Friend Sub initi()
            ReDim _sortNumberBytes(2)
            ReDim _authorization1Bytes(0)
            ReDim _authorization2Bytes(0)
            ReDim _authorization3Bytes(0)
            ReDim _authorization4Bytes(0)
            ReDim _authorization5Bytes(0)
            ReDim _authorization6Bytes(0)
            ReDim _authorization7Bytes(0)
            ReDim _authorization8Bytes(0)
            ReDim _authorization9Bytes(0)
        End Sub

        ''' <summary>
        ''' Three bytes of packed decimal: five digit nibbles, with the low nibble of the last byte
        ''' holding the sign, 12 written for positive and 13 for negative.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend _sortNumberBytes() As Byte
        Friend z_003_faupcodecobol_nullable As Byte
        ''' <summary>
        ''' Three one-byte characters in the record; StructtoDB pads the code to this width with
        ''' spaces.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend _codeCobolChars() As Char
        Friend z_007_faupbez_nullable As Byte
        ''' <summary>
        ''' Sixty one-byte characters; DBtoStruct turns them into Description, trimmed only when
        ''' pvTrimStrings is set.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend _descriptionChars() As Char
        Friend z_068_faupberechtigung1_nullable As Byte
        ''' <summary>
        ''' One packed byte: a single digit in the high nibble and the sign in the low nibble; the
        ''' other eight authorization fields use the same form.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization1Bytes() As Byte
        Friend z_070_faupberechtigung2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization2Bytes() As Byte
        Friend z_072_faupberechtigung3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization3Bytes() As Byte
        Friend z_074_faupberechtigung4_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization4Bytes() As Byte
        Friend z_076_faupberechtigung5_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization5Bytes() As Byte
        Friend z_078_faupberechtigung6_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization6Bytes() As Byte
        Friend z_080_faupberechtigung7_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization7Bytes() As Byte
        Friend z_082_faupberechtigung8_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization8Bytes() As Byte
        Friend z_084_faupberechtigung9_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _authorization9Bytes() As Byte
        Friend z_086_filler_nullable As Byte
        ''' <summary>
        ''' Thirty-three characters that complete the 120-byte record after offset 86.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=33)> Friend _fillerChars() As Char

    End Structure

    ''' <summary>
    ''' Bindable copy of one record. Each setter stores the value and raises PropertyChanged only
    ''' when it differs from the stored one, so when DBtoStruct loads a record identical to the
    ''' previous one no events fire.
    ''' </summary>
    Public Class FieldsClass : Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets derived classes and code in the same assembly raise the event for
        ''' any property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

        Private fldfaupsortnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupsortnr() As Decimal
            Get
                Return fldfaupsortnr_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality ignores trailing zeros, so setting 1.00 over a stored 1 neither
                ' stores nor notifies.
                If Not fldfaupsortnr_priv = value Then
                    fldfaupsortnr_priv = value
                    OnPropertyChanged("fldfaupsortnr")
                End If
            End Set
        End Property

        Private fldfaupcodecobol_priv As String = String.Empty
        Public Property fldfaupcodecobol() As String
            Get
                Return fldfaupcodecobol_priv
            End Get
            Set(ByVal value As String)
                ' VB string equality treats Nothing as equal to an empty string, so assigning
                ' Nothing while the value is empty changes nothing; assigning Nothing over other
                ' text stores Nothing, and StructtoDB's PadRight call then throws
                ' NullReferenceException.
                If Not fldfaupcodecobol_priv = value Then
                    fldfaupcodecobol_priv = value
                    OnPropertyChanged("fldfaupcodecobol")
                End If
            End Set
        End Property

        Private fldfaupbez_priv As String = String.Empty
        ''' <summary>
        ''' Backed by fldfaupbez_priv and written to the 60-character field; the event carries the
        ''' public name Description so bindings on that name update.
        ''' </summary>
        Public Property Description() As String
            Get
                Return fldfaupbez_priv
            End Get
            Set(ByVal value As String)
                If Not fldfaupbez_priv = value Then
                    fldfaupbez_priv = value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Private fldfaupberechtigung1_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Only one digit survives a round trip through the record: StructtoDB keeps the last digit
        ''' and the sign, so 12 is stored and read back as 2.
        ''' </summary>
        Public Property fldfaupberechtigung1() As Decimal
            Get
                Return fldfaupberechtigung1_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung1_priv = value Then
                    fldfaupberechtigung1_priv = value
                    OnPropertyChanged("fldfaupberechtigung1")
                End If
            End Set
        End Property

        Private fldfaupberechtigung2_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung2() As Decimal
            Get
                Return fldfaupberechtigung2_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung2_priv = value Then
                    fldfaupberechtigung2_priv = value
                    OnPropertyChanged("fldfaupberechtigung2")
                End If
            End Set
        End Property

        Private fldfaupberechtigung3_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung3() As Decimal
            Get
                Return fldfaupberechtigung3_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung3_priv = value Then
                    fldfaupberechtigung3_priv = value
                    OnPropertyChanged("fldfaupberechtigung3")
                End If
            End Set
        End Property

        Private fldfaupberechtigung4_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung4() As Decimal
            Get
                Return fldfaupberechtigung4_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung4_priv = value Then
                    fldfaupberechtigung4_priv = value
                    OnPropertyChanged("fldfaupberechtigung4")
                End If
            End Set
        End Property

        Private fldfaupberechtigung5_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung5() As Decimal
            Get
                Return fldfaupberechtigung5_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung5_priv = value Then
                    fldfaupberechtigung5_priv = value
                    OnPropertyChanged("fldfaupberechtigung5")
                End If
            End Set
        End Property

        Private fldfaupberechtigung6_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung6() As Decimal
            Get
                Return fldfaupberechtigung6_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung6_priv = value Then
                    fldfaupberechtigung6_priv = value
                    OnPropertyChanged("fldfaupberechtigung6")
                End If
            End Set
        End Property

        Private fldfaupberechtigung7_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung7() As Decimal
            Get
                Return fldfaupberechtigung7_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung7_priv = value Then
                    fldfaupberechtigung7_priv = value
                    OnPropertyChanged("fldfaupberechtigung7")
                End If
            End Set
        End Property

        Private fldfaupberechtigung8_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfaupberechtigung8() As Decimal
            Get
                Return fldfaupberechtigung8_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung8_priv = value Then
                    fldfaupberechtigung8_priv = value
                    OnPropertyChanged("fldfaupberechtigung8")
                End If
            End Set
        End Property

        Private fldfaupberechtigung9_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Last of the nine authorization values; like the others it is stored in a single packed
        ''' byte.
        ''' </summary>
        Public Property fldfaupberechtigung9() As Decimal
            Get
                Return fldfaupberechtigung9_priv
            End Get
            Set(ByVal value As Decimal)
                If Not fldfaupberechtigung9_priv = value Then
                    fldfaupberechtigung9_priv = value
                    OnPropertyChanged("fldfaupberechtigung9")
                End If
            End Set
        End Property

        Private fldfiller_priv As String = String.Empty
        ''' <summary>
        ''' Round-trips through the 33-character area at the end of the record; StructtoDB pads it
        ''' with spaces to that width.
        ''' </summary>
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If Not fldfiller_priv = value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Values go into the engine's key-number argument. NoCurrencyChange is -1, and btrInsert and
    ''' btrUpdate decode the returned key only when the key number is 0 or more, so this value
    ''' leaves pvKeys untouched.
    ''' </summary>
    Public Enum KeyName

        PrimaryKey = 0
        NoCurrencyChange = -1

    End Enum

    ''' <summary>
    ''' Open modes passed in the key-number argument of the open operation rather than as a separate
    ''' parameter.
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
    ''' Lock biases added to the operation code, e.g. btrGetEqual with Single_No_Wait_Record_Lock
    ''' sends 5 + 200 = 205; NoRecordLock adds nothing.
    ''' </summary>
    Public Enum RecordLocks

        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400

    End Enum

    ''' <summary>
    ''' Passed as the key number of the unlock operation; btrUnlock decides separately whether a
    ''' 4-byte position is sent with it.
    ''' </summary>
    Public Enum Unlock

        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2

    End Enum

    ''' <summary>
    ''' Decodes key 0 from the key buffer the engine returned into pvKeys, reading its first three
    ''' bytes in the same packed layout as the record's sort number. Any other key number leaves
    ''' pvKeys unchanged.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)

        If pKey = 0 Then
            Dim chrInt As Integer
            Dim dtInt As Integer
            Dim tmpTemp As Text.StringBuilder

            Dim ci As Integer
            Dim intTemp As Integer
            ' The high nibble of byte 2 is the last digit; it starts the string and earlier digits
            ' are inserted in front of it.
            chrInt = CInt((Translate.Cmmn_ReadByte(pPtr4, 2) And 240) / 16)
            tmpTemp = New Text.StringBuilder(3)
            tmpTemp.Insert(0, chrInt)
            ' ci = 2 reads byte 1 and ci = 3 reads byte 0; each byte inserts its low then its high
            ' nibble at the front. Bytes 01 23 4C build "4", then "234", then "01234".
            For ci = 2 To 3
                intTemp = Marshal.ReadByte(pPtr4, 3 - ci)
                chrInt = intTemp And 15
                tmpTemp.Insert(0, chrInt)
                chrInt = CInt((intTemp And 240) / 16)
                tmpTemp.Insert(0, chrInt)
            Next

            ' Decimal.Parse drops the leading zero, so the example yields 1234.
            pvKeys.idx00_key0.sgm00_faupsortnr = Decimal.Parse(tmpTemp.ToString())
            ' The low nibble of byte 2 is the sign: 13 negates, any other value leaves the number
            ' positive, so 01 23 4D yields -1234.
            dtInt = Translate.Cmmn_ReadByte(pPtr4, 2) And 15
            If dtInt = 13 Then
                pvKeys.idx00_key0.sgm00_faupsortnr = Decimal.Negate(pvKeys.idx00_key0.sgm00_faupsortnr)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns a 120-byte record returned by the engine into pvFields. The buffer is copied into
    ''' pvFieldsIntern with PtrToStructure, then each packed number is rebuilt digit by digit and
    ''' each text field converted, trimmed when pvTrimStrings is set. Writing through the pvFields
    ''' setters raises PropertyChanged for every value that differs from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        Dim chrInt As Integer
        Dim dtInt As Integer
        Dim tmpTemp As Text.StringBuilder

        ' Replaces the whole structure, including its arrays, with newly marshalled ones of the
        ' declared sizes, so earlier contents never leak into this record.
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        Dim ci As Integer
        Dim intTemp As Integer
        ' Same five-digit decoding as KBtoVar but from the record copy, e.g. 00 05 0C gives
        ' "00050" and thus 50.
        chrInt = CInt((pvFieldsIntern._sortNumberBytes(2) And 240) / 16)
        tmpTemp = New Text.StringBuilder(3)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 3
            intTemp = pvFieldsIntern._sortNumberBytes(3 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupsortnr = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._sortNumberBytes(2) And 15
        If dtInt = 13 Then
            pvFields.fldfaupsortnr = Decimal.Negate(pvFields.fldfaupsortnr)
        End If
        If pvTrimStrings Then
            ' New String over the three chars keeps trailing padding unless trimmed, so the
            ' untrimmed code is as long as the char array.
            pvFields.fldfaupcodecobol = New String(pvFieldsIntern._codeCobolChars).Trim()
        Else
            pvFields.fldfaupcodecobol = New String(pvFieldsIntern._codeCobolChars)
        End If

        If pvTrimStrings Then
            ' Trim removes white space from both ends, not only the right-side spaces StructtoDB
            ' adds.
            pvFields.Description = New String(pvFieldsIntern._descriptionChars).Trim()
        Else
            pvFields.Description = New String(pvFieldsIntern._descriptionChars)
        End If

        ' Each authorization byte holds one digit: its high nibble becomes the whole string, e.g.
        ' 0x7C gives "7".
        chrInt = CInt((pvFieldsIntern._authorization1Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        ' For 2 To 1 runs zero times because the start exceeds the end, so no other byte is read.
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization1Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung1 = Decimal.Parse(tmpTemp.ToString())
        ' A low nibble of 13 negates, so 0x7D gives -7.
        dtInt = pvFieldsIntern._authorization1Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung1 = Decimal.Negate(pvFields.fldfaupberechtigung1)
        End If

        ' The same single-digit decoding repeats for the remaining eight authorization bytes, each
        ' from its own one-element array.
        chrInt = CInt((pvFieldsIntern._authorization2Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization2Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung2 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization2Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung2 = Decimal.Negate(pvFields.fldfaupberechtigung2)
        End If

        chrInt = CInt((pvFieldsIntern._authorization3Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization3Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung3 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization3Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung3 = Decimal.Negate(pvFields.fldfaupberechtigung3)
        End If

        chrInt = CInt((pvFieldsIntern._authorization4Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization4Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung4 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization4Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung4 = Decimal.Negate(pvFields.fldfaupberechtigung4)
        End If

        chrInt = CInt((pvFieldsIntern._authorization5Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization5Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung5 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization5Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung5 = Decimal.Negate(pvFields.fldfaupberechtigung5)
        End If

        chrInt = CInt((pvFieldsIntern._authorization6Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization6Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung6 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization6Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung6 = Decimal.Negate(pvFields.fldfaupberechtigung6)
        End If

        chrInt = CInt((pvFieldsIntern._authorization7Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization7Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung7 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization7Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung7 = Decimal.Negate(pvFields.fldfaupberechtigung7)
        End If

        chrInt = CInt((pvFieldsIntern._authorization8Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization8Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung8 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization8Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung8 = Decimal.Negate(pvFields.fldfaupberechtigung8)
        End If

        chrInt = CInt((pvFieldsIntern._authorization9Bytes(0) And 240) / 16)
        tmpTemp = New Text.StringBuilder(1)
        tmpTemp.Insert(0, chrInt)
        For ci = 2 To 1
            intTemp = pvFieldsIntern._authorization9Bytes(1 - ci)
            chrInt = intTemp And 15
            tmpTemp.Insert(0, chrInt)
            chrInt = CInt((intTemp And 240) / 16)
            tmpTemp.Insert(0, chrInt)
        Next

        pvFields.fldfaupberechtigung9 = Decimal.Parse(tmpTemp.ToString())
        dtInt = pvFieldsIntern._authorization9Bytes(0) And 15
        If dtInt = 13 Then
            pvFields.fldfaupberechtigung9 = Decimal.Negate(pvFields.fldfaupberechtigung9)
        End If

        ' The filler is converted like the other text fields, 33 characters before any trimming.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals it into the caller's buffer, which must hold
    ''' at least 120 bytes. Numbers become packed nibbles with sign 12 or 13, text is right-padded
    ''' with spaces to its field width, and each null-indicator byte is set to 0. It depends on
    ''' initi having sized the byte arrays and on no text property being Nothing.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim cnt, pos, chrInt, intTemp, signi As Integer
        Dim tmpString As String
        ' F0 formats with no decimal places, so any fraction is rounded away, e.g. 12.6 becomes
        ' "13" before packing.
        tmpString = pvFields.fldfaupsortnr.ToString("F0")
        ' The sign goes into the low nibble of the last byte: 13 for a leading minus, otherwise
        ' 12.
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        ' Walking backwards removes every non-digit, chiefly the minus sign; going from the end
        ' keeps the remaining indexes valid after each Remove.
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        ' After byte 2 takes the last digit, the remaining digits fill bytes 1 then 0, two per
        ' byte.
        cnt = 1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        ' Last digit in the high nibble plus the sign: for 1234 this is 4*16 + 12 = 76, i.e. 0x4C.
        pvFieldsIntern._sortNumberBytes(2) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        ' Each pass packs two digits into one byte, the earlier digit high. For "1234" the pass at
        ' pos 2, cnt 1 packs '2' and '3' into 0x23; pos then drops to 0 and the loop ends.
        Do While pos > 0 And cnt >= 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._sortNumberBytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        ' A single leftover digit fills a low nibble, so "1234" puts 1 in byte 0 and the record
        ' holds 01 23 4C. With six or more digits cnt is already -1 here, so the leading digits
        ' are not stored: 123456 is written as 23456.
        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._sortNumberBytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        ' Zeroes the bytes no digit reached, e.g. 0 writes 0x0C to byte 2 and clears bytes 1 and
        ' 0; when cnt is already -1 the loop does nothing.
        For cnt = cnt To 0 Step -1
            pvFieldsIntern._sortNumberBytes(cnt) = 0
        Next

        pvFieldsIntern.z_003_faupcodecobol_nullable = 0
        ' PadRight fills to the field width with spaces; text already longer than the width is not
        ' shortened at this step.
        pvFieldsIntern._codeCobolChars = pvFields.fldfaupcodecobol.PadRight(3).ToCharArray()
        pvFieldsIntern.z_007_faupbez_nullable = 0
        ' The description is padded to its 60 one-byte characters.
        pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(60).ToCharArray()
        pvFieldsIntern.z_068_faupberechtigung1_nullable = 0
        tmpString = pvFields.fldfaupberechtigung1.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        ' cnt starts at -1 for these one-byte fields, so the pair loop and the leftover step never
        ' run and only the last digit with its sign is stored: 7 becomes 0x7C, -7 becomes 0x7D and
        ' 12 becomes 0x2C.
        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization1Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization1Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization1Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization1Bytes(cnt) = 0
        Next

        ' Fields 2 to 9 repeat the same single-byte packing, each from its own property into its
        ' own array.
        pvFieldsIntern.z_070_faupberechtigung2_nullable = 0
        tmpString = pvFields.fldfaupberechtigung2.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization2Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization2Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization2Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization2Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_072_faupberechtigung3_nullable = 0
        tmpString = pvFields.fldfaupberechtigung3.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization3Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization3Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization3Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization3Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_074_faupberechtigung4_nullable = 0
        tmpString = pvFields.fldfaupberechtigung4.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization4Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization4Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization4Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization4Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_076_faupberechtigung5_nullable = 0
        tmpString = pvFields.fldfaupberechtigung5.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization5Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization5Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization5Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization5Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_078_faupberechtigung6_nullable = 0
        tmpString = pvFields.fldfaupberechtigung6.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization6Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization6Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization6Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization6Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_080_faupberechtigung7_nullable = 0
        tmpString = pvFields.fldfaupberechtigung7.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization7Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization7Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization7Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization7Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_082_faupberechtigung8_nullable = 0
        tmpString = pvFields.fldfaupberechtigung8.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization8Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization8Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization8Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization8Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_084_faupberechtigung9_nullable = 0
        tmpString = pvFields.fldfaupberechtigung9.ToString("F0")
        If tmpString.Chars(0) = "-" Then
            signi = 13
        Else
            signi = 12
        End If
        For pos = tmpString.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpString.Chars(pos)) Then
                tmpString = tmpString.Remove(pos, 1)
            End If
        Next

        cnt = -1
        chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(tmpString.Length - 1))
        pvFieldsIntern._authorization9Bytes(0) = CByte(signi + (chrInt * 16))
        pos = tmpString.Length - 2
        Do While pos > 0 And cnt > 0
            intTemp = Translate.Cmmn_ChrToInt(tmpString.Chars(pos))
            chrInt = Translate.Cmmn_ChrToInt(tmpString.Chars(pos - 1))
            pvFieldsIntern._authorization9Bytes(cnt) = CByte(intTemp + (chrInt * 16))
            cnt -= 1
            pos -= 2
        Loop

        If pos >= 0 And cnt >= 0 Then
            pvFieldsIntern._authorization9Bytes(cnt) = CByte(Translate.Cmmn_ChrToInt(tmpString.Chars(pos)))
            cnt -= 1
        End If

        For cnt = cnt To 0 Step -1
            pvFieldsIntern._authorization9Bytes(cnt) = 0
        Next

        pvFieldsIntern.z_086_filler_nullable = 0
        ' Filler is padded to 33 characters, completing the 120-byte image.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(33).ToCharArray()
        ' Copies the packed structure into the unmanaged buffer that the insert or update call
        ' then hands to the engine.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Opens the file at pvDataPath with the open operation, through the client-id call. The path
    ''' goes in the key buffer and the owner name, if any, in the data buffer, each as
    ''' zero-terminated bytes in the system default encoding; the open mode travels in the
    ''' key-number argument. Both unmanaged buffers are freed before the status is returned.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        ' One character from Translate.Cmmn_GetChar(32) is appended before encoding; pl is its
        ' encoded byte count plus one.
        Dim tmpPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim pathPtr, ownerPtr As IntPtr
        Dim pl As Short = [Default].GetByteCount(tmpPath) + 1
        pathPtr = Marshal.AllocHGlobal(pl)
        Dim kl As Short
        ' Whitespace-only owner names count as none: no buffer is allocated and length 0 is passed
        ' with a zero pointer.
        If pvOwnerName.Trim.Length = 0 Then
            kl = 0
            ownerPtr = IntPtr.Zero
        Else
            ' kl counts characters rather than encoded bytes, plus one for the zero written at kl
            ' - 1.
            kl = pvOwnerName.Length + 1
            ownerPtr = Marshal.AllocHGlobal(kl)
            Marshal.Copy([Default].GetBytes(pvOwnerName), 0, ownerPtr, kl - 1)
            Translate.Cmmn_WriteByte(ownerPtr, kl - 1, 0)
        End If

        ' All pl - 1 encoded bytes are copied, then the last copied byte, at pl - 2, is
        ' overwritten with zero, so the terminator takes the place of the appended character's
        ' final byte.
        Marshal.Copy([Default].GetBytes(tmpPath), 0, pathPtr, pl - 1)
        Translate.Cmmn_WriteByte(pathPtr, pl - 2, 0)
        ' The engine writes the open file's state into pvPB, which every later record call relies
        ' on.
        Dim stat As Short = Func.BTRCALLID(0S, pvPB, ownerPtr, kl, pathPtr, 255S, Mode, ClientId)
        ' kl > 0 is exactly the case in which ownerPtr was allocated; the zero pointer is never
        ' freed.
        If kl > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If

        Marshal.FreeHGlobal(pathPtr)
        Return stat

    End Function

    ''' <summary>
    ''' Same steps as the overload above, but through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim tmpPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim pathPtr, ownerPtr As IntPtr
        Dim pl As Short = [Default].GetByteCount(tmpPath) + 1
        pathPtr = Marshal.AllocHGlobal(pl)
        Dim kl As Short
        If pvOwnerName.Trim.Length = 0 Then
            kl = 0
            ownerPtr = IntPtr.Zero
        Else
            kl = pvOwnerName.Length + 1
            ownerPtr = Marshal.AllocHGlobal(kl)
            Marshal.Copy([Default].GetBytes(pvOwnerName), 0, ownerPtr, kl - 1)
            Translate.Cmmn_WriteByte(ownerPtr, kl - 1, 0)
        End If

        Marshal.Copy([Default].GetBytes(tmpPath), 0, pathPtr, pl - 1)
        Translate.Cmmn_WriteByte(pathPtr, pl - 2, 0)
        Dim stat As Short = Func.BTRCALL(0S, pvPB, ownerPtr, kl, pathPtr, 255S, Mode)
        If kl > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If

        Marshal.FreeHGlobal(pathPtr)
        Return stat

    End Function

    ''' <summary>
    ''' Closes the file bound to pvPB; no data or key buffer is involved.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(1S, pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S, ClientId)

    End Function

    ''' <summary>
    ''' Close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short

        Return Func.BTRCALL(1S, pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S)

    End Function

    ''' <summary>
    ''' Writes pvFields as a new record. StructtoDB fills the 120-byte data buffer; the 255-byte key
    ''' buffer is allocated uninitialized and read back through KBtoVar only when the call succeeds
    ''' and Key_nr is 0 or more.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pBufDb)
        Dim stat As Short = Func.BTRCALLID(2S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr, ClientId)
        ' Negative key numbers, such as NoCurrencyChange, skip the key readback.
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        ' Both buffers are freed on every path, success or not.
        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Insert without a client id; same buffer and readback rules.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pBufDb)
        Dim stat As Short = Func.BTRCALL(2S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr)
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Rewrites the record last positioned on through pvPB with the contents of pvFields; the key
    ''' readback follows the same rule as btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pBufDb)
        Dim stat As Short = Func.BTRCALLID(3S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Update without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        StructtoDB(pBufDb)
        Dim stat As Short = Func.BTRCALL(3S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr)
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Deletes the record currently positioned on through pvPB, so a successful read must come
    ''' first.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(4S, pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S, ClientId)

    End Function

    ''' <summary>
    ''' Delete without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short

        Return Func.BTRCALL(4S, pvPB, Nothing, 0S, IntPtr.Zero, 0S, 0S)

    End Function

    ''' <summary>
    ''' Defaults to no lock, so the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the record whose key equals what VartoKB writes into the key buffer, using operation
    ''' 5 plus the lock bias. On success the data buffer is decoded into pvFields and the returned
    ''' key into pvKeys; on failure neither changes and only the status comes back.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        ' Example: a Multiple_Wait_Record_Lock request sends operation 305.
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 5S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Same as above without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 5S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Moves to the next record in the order of Key_nr, operation 6 plus the lock bias. The key
    ''' buffer is newly allocated and filled by VartoKB on each call and freed afterwards; the
    ''' overloads taking KeyBuffer keep it between calls instead.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 6S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get next without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 6S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Defaults to no lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep the key buffer across calls. When KeyBuffer is IntPtr.Zero a 255-byte
    ''' buffer is allocated, filled by VartoKB and handed back through the ByRef parameter;
    ''' otherwise the caller's buffer is passed with whatever the engine last wrote into it. This
    ''' method never frees KeyBuffer, so the caller owns it and must release it with
    ''' Marshal.FreeHGlobal. pvKeys is not updated here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDB As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short
        ' Only the first call of a sequence builds the key; later calls reuse the buffer's
        ' contents.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            stat = Func.BTRCALLID(CShort(Lock_Bias + 6S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        Else
            stat = Func.BTRCALLID(CShort(Lock_Bias + 6S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        End If

        ' Only the data buffer is freed; the key buffer outlives the call.
        Marshal.FreeHGlobal(pBufDB)
        Return stat

    End Function

    ''' <summary>
    ''' Same caller-owned key buffer scheme without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDB As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            stat = Func.BTRCALL(CShort(Lock_Bias + 6S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        Else
            stat = Func.BTRCALL(CShort(Lock_Bias + 6S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        End If

        Marshal.FreeHGlobal(pBufDB)
        Return stat

    End Function

    ''' <summary>
    ''' Defaults to no lock while keeping the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Moves to the previous record in key order, operation 7 plus the lock bias, with a fresh key
    ''' buffer per call.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 7S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get previous without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 7S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer scheme as the btrGetNext overload that takes KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDB As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            stat = Func.BTRCALLID(CShort(Lock_Bias + 7S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        Else
            stat = Func.BTRCALLID(CShort(Lock_Bias + 7S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        End If

        Marshal.FreeHGlobal(pBufDB)
        Return stat

    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant without a client id; the method frees only its data buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDB As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            stat = Func.BTRCALL(CShort(Lock_Bias + 7S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        Else
            stat = Func.BTRCALL(CShort(Lock_Bias + 7S), pvPB, pBufDB, dbl, KeyBuffer, pbKBL, CShort(Key_nr))
            If stat = 0 Then
                DBtoStruct(pBufDB, dbl)
            End If
        End If

        Marshal.FreeHGlobal(pBufDB)
        Return stat

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the first record whose key is greater than the value VartoKB writes, operation 8
    ''' plus the lock bias; pvFields and pvKeys change only on success.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 8S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get greater without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 8S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Greater-or-equal lookup, operation 9 plus the lock bias, with the same decode-on-success
    ''' rule.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 9S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Greater-or-equal without a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 9S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Less-than lookup, operation 10 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 10S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Less-than without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 10S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Less-or-equal lookup, operation 11 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 11S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Less-or-equal without a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 11S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the first record in key order, operation 12 plus the lock bias. No key value is
    ''' needed, so VartoKB is not called; the engine fills the key buffer with the record's key,
    ''' which KBtoVar then decodes.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 12S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get first without a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 12S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the last record in key order, operation 13 plus the lock bias, decoding record and
    ''' key on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 13S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get last without a client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 13S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
            KBtoVar(pBuf, Key_nr)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Requests file statistics with key number -1. On success five values are read from fixed
    ''' offsets of the data buffer: record length (bytes 0–1), page size (2–3), number of indexes
    ''' (4), file version (5) and record count (6–9). On failure StatInformation keeps its previous
    ''' values.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALL(15S, pvPB, pBufDb, dbl, pBuf, pbKBL, (-1S))
        ' Each read is guarded separately, though stat does not change between them.
        If stat = 0 Then
            pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(pBufDb, 0)
        End If

        If stat = 0 Then
            pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(pBufDb, 2)
        End If

        If stat = 0 Then
            pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(pBufDb, 4)
        End If

        If stat = 0 Then
            pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(pBufDb, 5)
        End If

        If stat = 0 Then
            pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(pBufDb, 6)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated string in the key buffer, with Nothing as the
    ''' position block and zero lengths elsewhere. An empty directory yields a one-byte buffer
    ''' holding only the terminator.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        Dim pBufDir As IntPtr = Marshal.AllocHGlobal([Default].GetByteCount(pvDirectory) + 1)
        Marshal.Copy([Default].GetBytes(pvDirectory), 0, pBufDir, [Default].GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(pBufDir, [Default].GetByteCount(pvDirectory), 0)

        Dim stat As Short = Func.BTRCALLID(17S, Nothing, IntPtr.Zero, 0S, pBufDir, 0S, 0S, ClientId)
        Marshal.FreeHGlobal(pBufDir)
        Return stat

    End Function

    ''' <summary>
    ''' Set directory without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        Dim pBufDir As IntPtr = Marshal.AllocHGlobal([Default].GetByteCount(pvDirectory) + 1)
        Marshal.Copy([Default].GetBytes(pvDirectory), 0, pBufDir, [Default].GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(pBufDir, [Default].GetByteCount(pvDirectory), 0)

        Dim stat As Short = Func.BTRCALL(17S, Nothing, IntPtr.Zero, 0S, pBufDir, 0S, 0S)
        Marshal.FreeHGlobal(pBufDir)
        Return stat

    End Function

    ''' <summary>
    ''' Disk_Drive_nr goes in the key-number slot; the engine writes a zero-terminated string into
    ''' the 255-byte key buffer, which is read as ANSI into pvDirectory only on success.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short

        Dim pBufDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALLID(18S, Nothing, IntPtr.Zero, 0S, pBufDir, pbKBL, Disk_Drive_nr, ClientId)
        If stat = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pBufDir)
        End If

        Marshal.FreeHGlobal(pBufDir)
        Return stat

    End Function

    ''' <summary>
    ''' Get directory without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim pBufDir As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim stat As Short = Func.BTRCALL(18S, Nothing, IntPtr.Zero, 0S, pBufDir, pbKBL, Disk_Drive_nr)
        If stat = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pBufDir)
        End If

        Marshal.FreeHGlobal(pBufDir)
        Return stat

    End Function

    ''' <summary>
    ''' The engine writes a 4-byte position into the memory Position points to; the caller supplies
    ''' at least 4 bytes and keeps ownership. Position is ByRef but not reassigned here.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return Func.BTRCALLID(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return Func.BTRCALL(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Defaults to no lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short

        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short

        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Fetches by a position from btrGetPosition: the 4 bytes at Position are copied to the start
    ''' of the data buffer, which the engine then overwrites with the record. Only pvFields is
    ''' refreshed; the key buffer is passed but not decoded.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The position must be in place before the call because the data buffer doubles as input.
        Translate.Cmmn_WriteInt32(pBufDb, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 23S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Direct record fetch without a client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(pBufDb, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 23S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Defaults to no lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Steps to the next record in physical order with no key, so the key buffer is a zero pointer
    ''' with length 0 and only pvFields changes.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 24S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S, ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Step next without a client id.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 24S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' UnlockKey travels in the key-number slot, and a position is sent as 4 bytes of data only
    ''' when one is given.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short

        Dim stat As Short
        Dim dataLen As Short
        ' For IntPtr, Nothing and IntPtr.Zero are the same value, so both tests detect a missing
        ' position; e.g. AllMultipleRecordLocks with IntPtr.Zero sends data length 0.
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            dataLen = 0S
        Else
            dataLen = 4S
        End If

        stat = Func.BTRCALLID(27S, pvPB, Position, dataLen, IntPtr.Zero, 0S, UnlockKey, ClientId)
        Return stat

    End Function

    ''' <summary>
    ''' Unlock without a client id; same data-length rule.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short

        Dim stat As Short
        Dim dataLen As Short
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            dataLen = 0S
        Else
            dataLen = 4S
        End If

        stat = Func.BTRCALL(27S, pvPB, Position, dataLen, IntPtr.Zero, 0S, UnlockKey)
        Return stat

    End Function

    ''' <summary>
    ''' Clears the owner of the file bound to pvPB; no buffers or key are involved.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short

        Return Func.BTRCALLID(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)

    End Function

    ''' <summary>
    ''' Clear owner without a client id.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short

        Return Func.BTRCALL(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)

    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Steps to the first record in physical order; no key buffer is passed and only pvFields
    ''' changes.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 33S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S, ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Step first without a client id.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 33S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Steps to the last record in physical order, decoding it into pvFields on success.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 34S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S, ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Step last without a client id.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 34S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Steps to the physically previous record, decoding it into pvFields on success.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 35S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S, ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Step previous without a client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 35S), pvPB, pBufDb, dbl, IntPtr.Zero, 0S, 0S)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Inserts every record in pvFieldsExtr in one call. The buffer is 2 bytes plus 122 per record,
    ''' room for a 2-byte count and a 2-byte length ahead of each 120-byte record, and VartoDB_ext
    ''' fills it. Because dbl is a Short, 268 records need 32698 bytes while 269 would need 32820,
    ''' beyond 32767, so the conversion overflows. pvFieldsExtr must be set before calling.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = pvFieldsExtr.Length * 122 + 2
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pBufDb)
        Dim stat As Short = Func.BTRCALLID(40S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        ' Read whatever the status, so after a failure the count is just whatever the buffer holds
        ' at offset 0.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pBufDb, 0)
        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Extended insert without a client id; same size limit and count readback.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim dbl As Short = pvFieldsExtr.Length * 122 + 2
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pBufDb)
        Dim stat As Short = Func.BTRCALL(40S, pvPB, pBufDb, dbl, pBuf, pbKBL, Key_nr)
        If Key_nr >= 0 Then
            If stat = 0 Then
                KBtoVar(pBuf, Key_nr)
            End If
        End If

        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pBufDb, 0)
        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Defaults to no lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes the requested percentage as a 16-bit value at the start of the data buffer; the
    ''' engine overwrites the buffer with the record found, which DBtoStruct decodes. pvKeys is left
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(pBufDb, 0, Percentage)
        Dim stat As Short = Func.BTRCALLID(CShort(Lock_Bias + 44S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Get by percentage without a client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim dbl As Short = 120
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(pBufDb, 0, Percentage)
        Dim stat As Short = Func.BTRCALL(CShort(Lock_Bias + 44S), pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            DBtoStruct(pBufDb, dbl)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Reports where the key written by VartoKB lies in the file: the 4-byte data buffer returns a
    ''' 16-bit value at offset 0, stored in Percentage on success and left untouched otherwise.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short

        Dim dbl As Short = 4
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALLID(45S, pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr), ClientId)
        If stat = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(pBufDb, 0)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Find percentage without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim dbl As Short = 4
        Dim pBufDb As IntPtr = Marshal.AllocHGlobal(dbl)
        Dim pBuf As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(pBuf, Key_nr)
        Dim stat As Short = Func.BTRCALL(45S, pvPB, pBufDb, dbl, pBuf, pbKBL, CShort(Key_nr))
        If stat = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(pBufDb, 0)
        End If

        Marshal.FreeHGlobal(pBuf)
        Marshal.FreeHGlobal(pBufDb)
        Return stat

    End Function

    ''' <summary>
    ''' Class-level shortcut to the same property on pvFields; it follows whichever object Fields
    ''' currently holds.
    ''' </summary>
    Public Property fldfaupsortnr() As Decimal
        Get
            Return pvFields.fldfaupsortnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupsortnr = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing here reaches FieldsClass, where the Nothing-versus-empty rule applies.
    ''' </summary>
    Public Property fldfaupcodecobol() As String
        Get
            Return pvFields.fldfaupcodecobol
        End Get
        Set(ByVal value As String)
            pvFields.fldfaupcodecobol = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the description held in pvFields.
    ''' </summary>
    Public Property Description() As String
        Get
            Return pvFields.Description
        End Get
        Set(ByVal value As String)
            pvFields.Description = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to pvFields; only the last digit and sign reach the record.
    ''' </summary>
    Public Property fldfaupberechtigung1() As Decimal
        Get
            Return pvFields.fldfaupberechtigung1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung1 = value
        End Set
    End Property

    Public Property fldfaupberechtigung2() As Decimal
        Get
            Return pvFields.fldfaupberechtigung2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung2 = value
        End Set
    End Property

    Public Property fldfaupberechtigung3() As Decimal
        Get
            Return pvFields.fldfaupberechtigung3
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung3 = value
        End Set
    End Property

    Public Property fldfaupberechtigung4() As Decimal
        Get
            Return pvFields.fldfaupberechtigung4
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung4 = value
        End Set
    End Property

    Public Property fldfaupberechtigung5() As Decimal
        Get
            Return pvFields.fldfaupberechtigung5
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung5 = value
        End Set
    End Property

    Public Property fldfaupberechtigung6() As Decimal
        Get
            Return pvFields.fldfaupberechtigung6
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung6 = value
        End Set
    End Property

    Public Property fldfaupberechtigung7() As Decimal
        Get
            Return pvFields.fldfaupberechtigung7
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung7 = value
        End Set
    End Property

    Public Property fldfaupberechtigung8() As Decimal
        Get
            Return pvFields.fldfaupberechtigung8
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung8 = value
        End Set
    End Property

    Public Property fldfaupberechtigung9() As Decimal
        Get
            Return pvFields.fldfaupberechtigung9
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaupberechtigung9 = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the filler text in pvFields.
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
    ''' Read by btrOpen at call time, so a change affects only later opens.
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
    ''' Read by btrOpen; whitespace-only means no owner is sent.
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
    ''' Shared input of btrSetDirectory and output of btrGetDirectory.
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
    ''' Setting replaces the object that KBtoVar writes decoded keys into.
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
    ''' Read on each DBtoStruct, so a change applies from the next fetched record.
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
    ''' Setting replaces the record object; later writes and reads use the new one, and handlers
    ''' attached to the old object receive no further events.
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
    ''' btrInsertExtended uses the array as given; its length sets the buffer size.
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
    ''' Holds the count read back by the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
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
    ''' Every constructor calls initi because StructtoDB writes into the byte arrays by index.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Trim_Strings decides whether decoded text fields are trimmed.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)

        MyBase.new()
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Keeps the default file name and replaces its directory, so a directory argument such as
    ''' C:\data yields that directory combined with the default file name.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)

        MyBase.new()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Applies both the directory replacement and the trim setting.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

        MyBase.new()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

End Class
