' Maps one fixed 498-byte record layout to .NET properties and drives a record engine through
' Func.BTRCALL and Func.BTRCALLID; most public btr* methods come in pairs, where the ID form also
' passes a client id. Writes copy the public Fields object into the marshaled FieldsClass_priv
' structure with StructtoDB. That step packs decimals into sign-nibble digits and pads strings
' with spaces, and the resulting buffer goes to the engine. Reads run the reverse path through
' DBtoStruct and, for keyed calls, through KBtoVar into Keys. btrOpen and every later record call
' on the instance pass the same pvPB array and use the DataPath, Owner and Directory settings, so
' opening, record calls and closing must run on one instance. Every btr* method returns the engine
' status, and 0 is the only value the code treats as success.
Option Explicit On
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Text

Imports System.ComponentModel
Imports lybtrcom

Partial Public Class tblkalisql

    Public Sub New()

        ' initi sizes the byte arrays of pvFieldsIntern, so StructtoDB can index them before any
        ' record has been read. Every constructor ends with this call, and PtrToStructure in
        ' DBtoStruct later replaces the whole structure.
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Keeps the default DataPath; Trim_Strings only decides whether DBtoStruct trims the text
    ''' fields it reads.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)

        pvTrimStrings = Trim_Strings

        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Keeps the file name of the default path and swaps only its folder, so a DataPath of D:\data
    ''' yields D:\data\kalisql.mkd.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))

        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Applies the same folder replacement as the DataPath-only constructor and also sets the
    ''' trimming switch.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))

        pvTrimStrings = Trim_Strings

        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Passed as the key-number argument. KBtoVar decodes only key 0, so NoCurrencyChange (-1)
    ''' leaves Keys unchanged, and btrInsert, btrUpdate and btrInsertExtended skip the key read-back
    ''' for it.
    ''' </summary>
    Public Enum KeyName
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Datapath to DataFile
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kalisql.mkd"

    ''' <summary>
    ''' Passed as the position block to btrOpen and to every later file call on this instance;
    ''' btrSetDirectory and btrGetDirectory pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size in bytes of every key buffer allocated here and the length sent with it; it equals the
    ''' 255 literal that btrOpen passes with the path buffer.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As StringBuilder = New StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(239) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double


    ''' <summary>
    ''' Sent unchanged in the key-number slot of btrOpen.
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
    ''' Added to the base operation code of read calls. For example, Single_Wait_Record_Lock on
    ''' btrGetEqual sends 100 + 5 = 105, and NoRecordLock leaves the base code as it is.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent in the key-number slot of btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Holds decoded key values. KBtoVar writes the primary key segment after successful keyed
    ''' calls, and no other shown code writes it.
    ''' </summary>
    Public Class KeysStruct
        Public Class PrimaryKeySegment
            Private sgm00_lisqlnr_priv As Decimal = Convert.ToDecimal(0)
            Public Property Number() As Decimal
                Get
                    Return sgm00_lisqlnr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_lisqlnr_priv = Value
                End Set
            End Property
        End Class

        Private idx00_key0_priv As New PrimaryKeySegment
        Public Property idx00_key0() As PrimaryKeySegment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As PrimaryKeySegment)
                idx00_key0_priv = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Replaced through the Keys property; KBtoVar always writes into whichever object is current
    ''' at the time of the call.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Read only by DBtoStruct. Writing is unaffected, because StructtoDB always pads text to the
    ''' full width.
    ''' </summary>
    Private pvTrimStrings As Boolean = False


    ''' <summary>
    ''' Byte-for-byte image of one record. Pack:=1 removes alignment gaps and CharSet.Ansi marshals
    ''' each Char as one byte, so the member sizes add up to exactly the 498 bytes used for every
    ''' data buffer. Each value follows a flag byte that StructtoDB sets to 0, and the number in
    ''' each flag's name equals its offset: the name field fills bytes 3 to 27, so z_028 sits at 28.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=498, CharSet:=CharSet.Ansi)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Two packed bytes, holding three decimal digits and a sign nibble, decoded in DBtoStruct
        ''' and encoded in StructtoDB.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend _numberBytes() As Byte
        Friend z_002_lisqlname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _nameChars() As Char
        Friend z_028_lisqlname2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _name2Chars() As Char
        Friend z_054_lisqlstr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _streetChars() As Char
        Friend z_080_lisqlort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _cityChars() As Char
        Friend z_106_lisqltel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _phoneChars() As Char
        Friend z_132_lisqlbem_nullable As Byte
        ''' <summary>
        ''' Occupies bytes 133 to 372, which places the next flag byte at offset 373.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=240)> Friend _remarksChars() As Char
        Friend z_373_lisqlziel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend _targetBytes() As Byte
        Friend z_376_lisqlkunr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend _customerNumberChars() As Char
        Friend z_392_lisqlfax_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend _faxChars() As Char
        Friend z_418_lisqlemail_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend _emailChars() As Char
        Friend z_449_lisqlminbest_nullable As Byte
        ''' <summary>
        ''' Five packed bytes carrying nine digits, the last two of which DBtoStruct treats as
        ''' decimals.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend _minimumOrderBytes() As Byte
        Friend z_455_lisqldrnetto_nullable As Byte
        ''' <summary>
        ''' One packed byte: a single digit in the high nibble and the sign in the low nibble. The
        ''' field after it uses the same form.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _netAmountBytes() As Byte
        Friend z_457_lisqlimportpfeiffer_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend _importAmountBytes() As Byte
        Friend z_459_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=38)> Friend _fillerChars() As Char
        ''' <summary>
        ''' Each ReDim gives an array its SizeConst length (upper bound = size - 1). StructtoDB
        ''' writes these arrays by index, so they must exist before the first write, while the Char
        ''' arrays need no sizing because StructtoDB assigns new arrays to them.
        ''' </summary>
        Friend Sub initi()
            ReDim _numberBytes(1)
            ReDim _targetBytes(1)
            ReDim _minimumOrderBytes(4)
            ReDim _netAmountBytes(0)
            ReDim _importAmountBytes(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Bindable copy of one record: DBtoStruct fills it after reads and StructtoDB reads it before
    ''' writes. Every setter compares against the stored value and raises PropertyChanged, named
    ''' exactly like the property, only on a real change. VB string equality treats Nothing as an
    ''' empty string, so assigning Nothing to an empty field keeps String.Empty and raises nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldlisqlnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldlisqlname_priv As String = String.Empty
        Private fldlisqlname2_priv As String = String.Empty
        Private fldlisqlstr_priv As String = String.Empty
        Private fldlisqlort_priv As String = String.Empty
        Private fldlisqltel_priv As String = String.Empty
        Private fldlisqlbem_priv As String = String.Empty
        Private fldlisqlziel_priv As Decimal = Convert.ToDecimal(0)
        Private fldlisqlkunr_priv As String = String.Empty
        Private fldlisqlfax_priv As String = String.Empty
        Private fldlisqlemail_priv As String = String.Empty
        Private fldlisqlminbest_priv As Decimal = Convert.ToDecimal(0)
        Private fldlisqldrnetto_priv As Decimal = Convert.ToDecimal(0)
        Private fldlisqlimportpfeiffer_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        ''' <summary>
        ''' Decimal.Compare sees 5 and 5.00 as equal, so switching between those scales raises no
        ''' event and keeps the stored scale.
        ''' </summary>
        Public Property RecordNumber() As Decimal
            Get
                Return fldlisqlnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (Decimal.Compare(fldlisqlnr_priv, Value) = 0) Then
                    fldlisqlnr_priv = Value
                    OnPropertyChanged("RecordNumber")
                End If
            End Set
        End Property
        Public Property fldlisqlname() As String
            Get
                Return fldlisqlname_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlname_priv = Value) Then
                    fldlisqlname_priv = Value
                    OnPropertyChanged("fldlisqlname")
                End If
            End Set
        End Property
        Public Property fldlisqlname2() As String
            Get
                Return fldlisqlname2_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlname2_priv = Value) Then
                    fldlisqlname2_priv = Value
                    OnPropertyChanged("fldlisqlname2")
                End If
            End Set
        End Property
        Public Property fldlisqlstr() As String
            Get
                Return fldlisqlstr_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlstr_priv = Value) Then
                    fldlisqlstr_priv = Value
                    OnPropertyChanged("fldlisqlstr")
                End If
            End Set
        End Property
        Public Property fldlisqlort() As String
            Get
                Return fldlisqlort_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlort_priv = Value) Then
                    fldlisqlort_priv = Value
                    OnPropertyChanged("fldlisqlort")
                End If
            End Set
        End Property
        Public Property fldlisqltel() As String
            Get
                Return fldlisqltel_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqltel_priv = Value) Then
                    fldlisqltel_priv = Value
                    OnPropertyChanged("fldlisqltel")
                End If
            End Set
        End Property
        Public Property fldlisqlbem() As String
            Get
                Return fldlisqlbem_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlbem_priv = Value) Then
                    fldlisqlbem_priv = Value
                    OnPropertyChanged("fldlisqlbem")
                End If
            End Set
        End Property
        Public Property fldlisqlziel() As Decimal
            Get
                Return fldlisqlziel_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (Decimal.Compare(fldlisqlziel_priv, Value) = 0) Then
                    fldlisqlziel_priv = Value
                    OnPropertyChanged("fldlisqlziel")
                End If
            End Set
        End Property
        Public Property fldlisqlkunr() As String
            Get
                Return fldlisqlkunr_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlkunr_priv = Value) Then
                    fldlisqlkunr_priv = Value
                    OnPropertyChanged("fldlisqlkunr")
                End If
            End Set
        End Property
        Public Property Fax() As String
            Get
                Return fldlisqlfax_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlfax_priv = Value) Then
                    fldlisqlfax_priv = Value
                    OnPropertyChanged("Fax")
                End If
            End Set
        End Property
        Public Property fldlisqlemail() As String
            Get
                Return fldlisqlemail_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldlisqlemail_priv = Value) Then
                    fldlisqlemail_priv = Value
                    OnPropertyChanged("fldlisqlemail")
                End If
            End Set
        End Property
        Public Property fldlisqlminbest() As Decimal
            Get
                Return fldlisqlminbest_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (Decimal.Compare(fldlisqlminbest_priv, Value) = 0) Then
                    fldlisqlminbest_priv = Value
                    OnPropertyChanged("fldlisqlminbest")
                End If
            End Set
        End Property
        Public Property fldlisqldrnetto() As Decimal
            Get
                Return fldlisqldrnetto_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (Decimal.Compare(fldlisqldrnetto_priv, Value) = 0) Then
                    fldlisqldrnetto_priv = Value
                    OnPropertyChanged("fldlisqldrnetto")
                End If
            End Set
        End Property
        Public Property fldlisqlimportpfeiffer() As Decimal
            Get
                Return fldlisqlimportpfeiffer_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (Decimal.Compare(fldlisqlimportpfeiffer_priv, Value) = 0) Then
                    fldlisqlimportpfeiffer_priv = Value
                    OnPropertyChanged("fldlisqlimportpfeiffer")
                End If
            End Set
        End Property
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldfiller_priv = Value) Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' PropertyChanged is raised synchronously. DBtoStruct therefore runs subscribers' handlers
        ''' during the btr* read call that loaded the record.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))

        End Sub

    End Class

    ''' <summary>
    ''' Target of every DBtoStruct call and source of every StructtoDB call; the outer field
    ''' properties forward to it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It must be set before that call, because the call computes
    ''' its buffer length from Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Staging copy between pvFields and the unmanaged buffers; DBtoStruct overwrites it as a
    ''' whole.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Written only by btrInsertExtended (pvStatExt) and btrGetStat (pvStatInfo), member by member.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty


    ''' <summary>
    ''' Every field property below forwards to pvFields, so values set here go into the next write
    ''' and read results show up here. Replacing Fields redirects all of them to the new object.
    ''' </summary>
    Public Property RecordNumber() As Decimal
        Get
            Return pvFields.RecordNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.RecordNumber = Value
        End Set
    End Property
    Public Property fldlisqlname() As String
        Get
            Return pvFields.fldlisqlname
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlname = Value
        End Set
    End Property
    Public Property fldlisqlname2() As String
        Get
            Return pvFields.fldlisqlname2
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlname2 = Value
        End Set
    End Property
    Public Property fldlisqlstr() As String
        Get
            Return pvFields.fldlisqlstr
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlstr = Value
        End Set
    End Property
    Public Property fldlisqlort() As String
        Get
            Return pvFields.fldlisqlort
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlort = Value
        End Set
    End Property
    Public Property fldlisqltel() As String
        Get
            Return pvFields.fldlisqltel
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqltel = Value
        End Set
    End Property
    Public Property fldlisqlbem() As String
        Get
            Return pvFields.fldlisqlbem
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlbem = Value
        End Set
    End Property
    Public Property fldlisqlziel() As Decimal
        Get
            Return pvFields.fldlisqlziel
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldlisqlziel = Value
        End Set
    End Property
    Public Property fldlisqlkunr() As String
        Get
            Return pvFields.fldlisqlkunr
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlkunr = Value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return pvFields.Fax
        End Get
        Set(ByVal Value As String)
            pvFields.Fax = Value
        End Set
    End Property
    Public Property fldlisqlemail() As String
        Get
            Return pvFields.fldlisqlemail
        End Get
        Set(ByVal Value As String)
            pvFields.fldlisqlemail = Value
        End Set
    End Property
    Public Property fldlisqlminbest() As Decimal
        Get
            Return pvFields.fldlisqlminbest
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldlisqlminbest = Value
        End Set
    End Property
    Public Property fldlisqldrnetto() As Decimal
        Get
            Return pvFields.fldlisqldrnetto
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldlisqldrnetto = Value
        End Set
    End Property
    Public Property fldlisqlimportpfeiffer() As Decimal
        Get
            Return pvFields.fldlisqlimportpfeiffer
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldlisqlimportpfeiffer = Value
        End Set
    End Property
    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property
    ''' <summary>
    ''' Read when btrOpen builds its path buffer, so a change takes effect at the next open.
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
    ''' A blank or whitespace-only owner makes btrOpen pass a null pointer with length 0; any other
    ''' owner is sent untrimmed and zero-terminated.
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
    ''' Input of btrSetDirectory and output of a successful btrGetDirectory.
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
    ''' KBtoVar writes into the object returned here, so a replacement set through this property
    ''' receives later key read-backs.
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
    ''' Affects only later reads; values already loaded keep their padding or trimming.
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
    ''' After a replacement, all later reads and writes use the new instance, and handlers on the
    ''' old one no longer see changes made by reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Decodes the key buffer into Keys, and only for key 0. The key uses the two-byte packed form
    ''' of the record number: the high nibble of byte 1 comes first, then the low and high nibbles
    ''' of byte 0 are inserted in front, giving three digits. A low nibble of 13 in byte 1 negates
    ''' the result, so bytes 0x45 0x6D give "456" and then -456.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)

        If pKey = 0 Then

            Dim pvInt32 As Int32
            Dim pvStringBuilder As StringBuilder = New StringBuilder(2)

            Dim pvi As Int32
            Dim pva As Int32

            ' The / is floating division, but (x And 240) is always a multiple of 16, so the
            ' quotient converts to a whole nibble value without rounding.
            pva = (Translate.Cmmn_ReadByte(pPtr4, 1) And 240) / 16
            pvStringBuilder.Insert(0, pva)
            ' Runs once, for the single byte in front of the sign byte; the bound 2 is the field
            ' size in bytes.
            For pvi = 2 To 2
                pvInt32 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - pvi)
                pva = pvInt32 And 15
                pvStringBuilder.Insert(0, pva)
                pva = (pvInt32 And 240) / 16
                pvStringBuilder.Insert(0, pva)
            Next pvi
            ' Decimal.Parse sees only digits, so leading zeros drop out: bytes 0x00 0x7C give
            ' "007" and then 7.
            pvKeys.idx00_key0.Number = Decimal.Parse(pvStringBuilder.ToString)
            pva = Translate.Cmmn_ReadByte(pPtr4, 1) And 15
            If pva = 13 Then
                pvKeys.idx00_key0.Number = -pvKeys.idx00_key0.Number
            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies the 498-byte buffer at pPtr1 into pvFieldsIntern, then fills pvFields field by field
    ''' in record order, and each assignment raises PropertyChanged if the value changed. Packed
    ''' fields are read from the last byte's high nibble back to the first byte, and the last byte's
    ''' low nibble gives the sign, 13 meaning negative. Text fields become strings of their full
    ''' declared width unless TrimStrings is set.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure builds a fresh structure, replacing the arrays created by initi with
        ' arrays sized by each SizeConst.
        pvFieldsIntern = Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        Dim pvInt32 As Int32
        Dim pvStringBuilder As StringBuilder = New StringBuilder(2)
        Dim pvi As Int32
        Dim pva As Int32

        pva = (pvFieldsIntern._numberBytes(1) And 240) / 16
        pvStringBuilder.Insert(0, pva)
        For pvi = 2 To 2
            pvInt32 = pvFieldsIntern._numberBytes(2 - pvi)
            pva = pvInt32 And 15
            pvStringBuilder.Insert(0, pva)
            pva = (pvInt32 And 240) / 16
            pvStringBuilder.Insert(0, pva)
        Next pvi
        ' For example, bytes 0x01 0x2C give the digits "012", so RecordNumber becomes 12; with
        ' sign nibble 13 (0x2D) it becomes -12.
        pvFields.RecordNumber = Decimal.Parse(pvStringBuilder.ToString)
        pva = pvFieldsIntern._numberBytes(1) And 15
        If pva = 13 Then
            pvFields.RecordNumber = -pvFields.RecordNumber
        End If


        ' Without trimming, the string keeps all 25 characters, including the spaces StructtoDB
        ' padded with.
        If pvTrimStrings Then
            pvFields.fldlisqlname = New String(pvFieldsIntern._nameChars).Trim()
        Else
            pvFields.fldlisqlname = New String(pvFieldsIntern._nameChars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqlname2 = New String(pvFieldsIntern._name2Chars).Trim()
        Else
            pvFields.fldlisqlname2 = New String(pvFieldsIntern._name2Chars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqlstr = New String(pvFieldsIntern._streetChars).Trim()
        Else
            pvFields.fldlisqlstr = New String(pvFieldsIntern._streetChars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqlort = New String(pvFieldsIntern._cityChars).Trim()
        Else
            pvFields.fldlisqlort = New String(pvFieldsIntern._cityChars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqltel = New String(pvFieldsIntern._phoneChars).Trim()
        Else
            pvFields.fldlisqltel = New String(pvFieldsIntern._phoneChars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqlbem = New String(pvFieldsIntern._remarksChars).Trim()
        Else
            pvFields.fldlisqlbem = New String(pvFieldsIntern._remarksChars)
        End If

        ' Each packed field gets a fresh builder because the previous one still holds the earlier
        ' field's digits; the capacity argument only sizes its initial storage.
        pvStringBuilder = New StringBuilder(2)

        pva = (pvFieldsIntern._targetBytes(1) And 240) / 16
        pvStringBuilder.Insert(0, pva)
        For pvi = 2 To 2
            pvInt32 = pvFieldsIntern._targetBytes(2 - pvi)
            pva = pvInt32 And 15
            pvStringBuilder.Insert(0, pva)
            pva = (pvInt32 And 240) / 16
            pvStringBuilder.Insert(0, pva)
        Next pvi
        pvFields.fldlisqlziel = Decimal.Parse(pvStringBuilder.ToString)
        pva = pvFieldsIntern._targetBytes(1) And 15
        If pva = 13 Then
            pvFields.fldlisqlziel = -pvFields.fldlisqlziel
        End If


        If pvTrimStrings Then
            pvFields.fldlisqlkunr = New String(pvFieldsIntern._customerNumberChars).Trim()
        Else
            pvFields.fldlisqlkunr = New String(pvFieldsIntern._customerNumberChars)
        End If

        If pvTrimStrings Then
            pvFields.Fax = New String(pvFieldsIntern._faxChars).Trim()
        Else
            pvFields.Fax = New String(pvFieldsIntern._faxChars)
        End If

        If pvTrimStrings Then
            pvFields.fldlisqlemail = New String(pvFieldsIntern._emailChars).Trim()
        Else
            pvFields.fldlisqlemail = New String(pvFieldsIntern._emailChars)
        End If

        ' Nine digits in total: the high nibble of byte 4, plus two digits from each of bytes 3
        ' down to 0.
        pvStringBuilder = New StringBuilder(5)

        pva = (pvFieldsIntern._minimumOrderBytes(4) And 240) / 16
        pvStringBuilder.Insert(0, pva)
        For pvi = 2 To 5
            pvInt32 = pvFieldsIntern._minimumOrderBytes(5 - pvi)
            pva = pvInt32 And 15
            pvStringBuilder.Insert(0, pva)
            pva = (pvInt32 And 240) / 16
            pvStringBuilder.Insert(0, pva)
        Next pvi
        ' The separator goes after the seventh digit, leaving two decimals. It comes from the
        ' current culture, so Decimal.Parse, which uses the same culture, reads it back. Bytes 00
        ' 00 01 23 4C give "000001234", then "0000012.34", and so 12.34.
        pvFields.fldlisqlminbest = Decimal.Parse(pvStringBuilder.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        pva = pvFieldsIntern._minimumOrderBytes(4) And 15
        If pva = 13 Then
            pvFields.fldlisqlminbest = -pvFields.fldlisqlminbest
        End If

        pvStringBuilder = New StringBuilder(1)

        pva = (pvFieldsIntern._netAmountBytes(0) And 240) / 16
        pvStringBuilder.Insert(0, pva)
        ' In a one-byte field this loop from 2 to 1 never runs, so the value is just the
        ' high-nibble digit.
        For pvi = 2 To 1
            pvInt32 = pvFieldsIntern._netAmountBytes(1 - pvi)
            pva = pvInt32 And 15
            pvStringBuilder.Insert(0, pva)
            pva = (pvInt32 And 240) / 16
            pvStringBuilder.Insert(0, pva)
        Next pvi
        pvFields.fldlisqldrnetto = Decimal.Parse(pvStringBuilder.ToString)
        pva = pvFieldsIntern._netAmountBytes(0) And 15
        If pva = 13 Then
            pvFields.fldlisqldrnetto = -pvFields.fldlisqldrnetto
        End If

        pvStringBuilder = New StringBuilder(1)

        ' Same single-digit decoding as the previous field: one high nibble for the value and the
        ' low nibble for the sign.
        pva = (pvFieldsIntern._importAmountBytes(0) And 240) / 16
        pvStringBuilder.Insert(0, pva)
        For pvi = 2 To 1
            pvInt32 = pvFieldsIntern._importAmountBytes(1 - pvi)
            pva = pvInt32 And 15
            pvStringBuilder.Insert(0, pva)
            pva = (pvInt32 And 240) / 16
            pvStringBuilder.Insert(0, pva)
        Next pvi
        pvFields.fldlisqlimportpfeiffer = Decimal.Parse(pvStringBuilder.ToString)
        pva = pvFieldsIntern._importAmountBytes(0) And 15
        If pva = 13 Then
            pvFields.fldlisqlimportpfeiffer = -pvFields.fldlisqlimportpfeiffer
        End If

        ' The filler is decoded like any other text field, so with trimming off it keeps its full
        ' 38 characters.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
        End If

    End Sub

    ''' <summary>
    ''' Builds the 498-byte record at pPtr2 from pvFields. Each decimal is formatted, reduced to its
    ''' digits, and packed from right to left. The last digit and the sign nibble (13 after a
    ''' leading minus, 12 otherwise) share the last byte, digit pairs fill earlier bytes, a leftover
    ''' single digit takes a byte of its own, and remaining leading bytes become 0. Text fields are
    ''' right-padded with spaces to their width, every flag byte is set to 0, and the structure is
    ''' then marshaled into the buffer.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim pvStr As String
        Dim pva As Int32
        Dim pvi As Int32
        Dim pvb As Int32

        ' F0 formats without decimals, so the value is stored as a whole number; 123 gives "123".
        pvStr = pvFields.RecordNumber.ToString("F0")

        ' The sign is taken from the formatted string before the digit filter below removes the
        ' minus.
        If pvStr(0) = "-" Then
            pvb = 13
        Else
            pvb = 12
        End If

        ' Walking backwards keeps Remove from shifting characters that are still to be checked.
        ' This strips the minus sign and, for F2 output, the decimal separator.
        For pvi = pvStr.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvStr(pvi))) Then
                pvStr = pvStr.Remove(pvi, 1)
            End If

        Next pvi

        ' pva is the index of the next byte to fill. It counts down from the byte in front of the
        ' sign byte.
        pva = 0
        ' For "123" the 3 goes into the high nibble of byte 1 next to sign 12, giving 3 * 16 + 12
        ' = 60 (0x3C).
        pvi = Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
        pvFieldsIntern._numberBytes(1) = CByte(pvb + pvi * 16)

        ' Continuing "123": at pvi = 1, '2' goes into the low nibble and '1' into the high nibble
        ' of byte 0, giving 0x12. pva drops to -1 and pvi to -1, which ends the loop, so the
        ' single-digit branch below is skipped.
        For pvi = pvStr.Length - 2 To 0 Step -2

            ' Stops when only one digit is left, since its partner at pvi - 1 would not exist. It
            ' also stops once byte 0 has been filled and pva is below 0.
            If pvi <= 0 Or pva < 0 Then
                Exit For
            End If
            Dim pvj, pvx, pvc As Int32
            pvx = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi))
            pvc = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi - 1))
            pvj = pvx + pvc * 16
            pvFieldsIntern._numberBytes(pva) = CByte(pvj)
            pva -= 1

        Next pvi

        ' Covers an even digit count: for "12" the loop exits at pvi = 0 and this writes the lone
        ' '1' into byte 0 as 0x01. When the field is already full (pva < 0), leftover digits are
        ' not written, so 1234 in this two-byte field is stored as 0x23 0x4C and reads back as
        ' 234.
        If pvi >= 0 AndAlso pva >= 0 Then
            pvFieldsIntern._numberBytes(pva) = CByte(Translate.Cmmn_ChrToInt(pvStr.Chars(pvi)))
            pva -= 1

        End If

        'Auffüllung des Keyfeldes auf K-Bufferlänge
        While pva >= 0
            pvFieldsIntern._numberBytes(pva) = 0
            pva -= 1
        End While

        ' Flag bytes are written as 0 on every write, whatever value the record had when it was
        ' read.
        pvFieldsIntern.z_002_lisqlname_nullable = 0

        ' PadRight fills with spaces up to 25 characters but never shortens a string, and the
        ' property value must not be Nothing here.
        pvFieldsIntern._nameChars = pvFields.fldlisqlname.PadRight(25).ToCharArray

        pvFieldsIntern.z_028_lisqlname2_nullable = 0

        pvFieldsIntern._name2Chars = pvFields.fldlisqlname2.PadRight(25).ToCharArray

        pvFieldsIntern.z_054_lisqlstr_nullable = 0

        pvFieldsIntern._streetChars = pvFields.fldlisqlstr.PadRight(25).ToCharArray

        pvFieldsIntern.z_080_lisqlort_nullable = 0

        pvFieldsIntern._cityChars = pvFields.fldlisqlort.PadRight(25).ToCharArray

        pvFieldsIntern.z_106_lisqltel_nullable = 0

        pvFieldsIntern._phoneChars = pvFields.fldlisqltel.PadRight(25).ToCharArray

        pvFieldsIntern.z_132_lisqlbem_nullable = 0

        ' The remarks field is padded to its 240-character width, the widest text field in the
        ' record.
        pvFieldsIntern._remarksChars = pvFields.fldlisqlbem.PadRight(240).ToCharArray

        pvFieldsIntern.z_373_lisqlziel_nullable = 0

        ' Packs into the two-byte target field exactly like the record number, including the sign
        ' nibble and the zero fill.
        pvStr = pvFields.fldlisqlziel.ToString("F0")

        If pvStr(0) = "-" Then
            pvb = 13
        Else
            pvb = 12
        End If

        For pvi = pvStr.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvStr(pvi))) Then
                pvStr = pvStr.Remove(pvi, 1)
            End If

        Next pvi

        pva = 0
        pvi = Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
        pvFieldsIntern._targetBytes(1) = CByte(pvb + pvi * 16)

        For pvi = pvStr.Length - 2 To 0 Step -2

            If pvi <= 0 Or pva < 0 Then
                Exit For
            End If
            Dim pvj, pvx, pvc As Int32
            pvx = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi))
            pvc = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi - 1))
            pvj = pvx + pvc * 16
            pvFieldsIntern._targetBytes(pva) = CByte(pvj)
            pva -= 1

        Next pvi

        If pvi >= 0 AndAlso pva >= 0 Then
            pvFieldsIntern._targetBytes(pva) = CByte(Translate.Cmmn_ChrToInt(pvStr.Chars(pvi)))
            pva -= 1

        End If

        While pva >= 0
            pvFieldsIntern._targetBytes(pva) = 0
            pva -= 1
        End While

        pvFieldsIntern.z_376_lisqlkunr_nullable = 0

        ' The customer number is padded to 15 characters, its declared width in the structure.
        pvFieldsIntern._customerNumberChars = pvFields.fldlisqlkunr.PadRight(15).ToCharArray

        pvFieldsIntern.z_392_lisqlfax_nullable = 0

        pvFieldsIntern._faxChars = pvFields.Fax.PadRight(25).ToCharArray

        pvFieldsIntern.z_418_lisqlemail_nullable = 0

        pvFieldsIntern._emailChars = pvFields.fldlisqlemail.PadRight(30).ToCharArray

        pvFieldsIntern.z_449_lisqlminbest_nullable = 0

        ' F2 rounds to two decimals. 12.34 formats as "12.34", and once the separator is stripped,
        ' the digits "1234" carry two implied decimals, which matches the seven-plus-two split
        ' that DBtoStruct uses when reading.
        pvStr = pvFields.fldlisqlminbest.ToString("F2")

        If pvStr(0) = "-" Then
            pvb = 13
        Else
            pvb = 12
        End If

        For pvi = pvStr.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvStr(pvi))) Then
                pvStr = pvStr.Remove(pvi, 1)
            End If

        Next pvi

        ' pva starts at 3 because byte 4 holds the last digit and the sign. "1234" yields 0x4C in
        ' byte 4, 0x23 in byte 3, 0x01 in byte 2 from the single-digit branch, and zeros in bytes
        ' 1 and 0.
        pva = 3
        pvi = Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
        pvFieldsIntern._minimumOrderBytes(4) = CByte(pvb + pvi * 16)

        For pvi = pvStr.Length - 2 To 0 Step -2

            If pvi <= 0 Or pva < 0 Then
                Exit For
            End If
            Dim pvj, pvx, pvc As Int32
            pvx = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi))
            pvc = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi - 1))
            pvj = pvx + pvc * 16
            pvFieldsIntern._minimumOrderBytes(pva) = CByte(pvj)
            pva -= 1

        Next pvi

        If pvi >= 0 AndAlso pva >= 0 Then
            pvFieldsIntern._minimumOrderBytes(pva) = CByte(Translate.Cmmn_ChrToInt(pvStr.Chars(pvi)))
            pva -= 1

        End If

        While pva >= 0
            pvFieldsIntern._minimumOrderBytes(pva) = 0
            pva -= 1
        End While

        pvFieldsIntern.z_455_lisqldrnetto_nullable = 0

        ' This field is a single sign byte, so pva starts at -1 and neither the pair loop nor the
        ' single-digit branch writes anything. A value of 25 is stored as 0x5C and reads back as
        ' 5.
        pvStr = pvFields.fldlisqldrnetto.ToString("F0")

        If pvStr(0) = "-" Then
            pvb = 13
        Else
            pvb = 12
        End If

        For pvi = pvStr.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvStr(pvi))) Then
                pvStr = pvStr.Remove(pvi, 1)
            End If

        Next pvi

        pva = -1
        pvi = Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
        pvFieldsIntern._netAmountBytes(0) = CByte(pvb + pvi * 16)

        For pvi = pvStr.Length - 2 To 0 Step -2

            If pvi <= 0 Or pva < 0 Then
                Exit For
            End If
            Dim pvj, pvx, pvc As Int32
            pvx = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi))
            pvc = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi - 1))
            pvj = pvx + pvc * 16
            pvFieldsIntern._netAmountBytes(pva) = CByte(pvj)
            pva -= 1

        Next pvi

        If pvi >= 0 AndAlso pva >= 0 Then
            pvFieldsIntern._netAmountBytes(pva) = CByte(Translate.Cmmn_ChrToInt(pvStr.Chars(pvi)))
            pva -= 1

        End If

        While pva >= 0
            pvFieldsIntern._netAmountBytes(pva) = 0
            pva -= 1
        End While

        pvFieldsIntern.z_457_lisqlimportpfeiffer_nullable = 0

        ' Same single-byte packing as the previous field: only the last digit and the sign are
        ' stored.
        pvStr = pvFields.fldlisqlimportpfeiffer.ToString("F0")

        If pvStr(0) = "-" Then
            pvb = 13
        Else
            pvb = 12
        End If

        For pvi = pvStr.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(pvStr(pvi))) Then
                pvStr = pvStr.Remove(pvi, 1)
            End If

        Next pvi

        pva = -1
        pvi = Translate.Cmmn_ChrToInt(pvStr.Chars(pvStr.Length - 1))
        pvFieldsIntern._importAmountBytes(0) = CByte(pvb + pvi * 16)

        For pvi = pvStr.Length - 2 To 0 Step -2

            If pvi <= 0 Or pva < 0 Then
                Exit For
            End If
            Dim pvj, pvx, pvc As Int32
            pvx = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi))
            pvc = Translate.Cmmn_ChrToInt(pvStr.Chars(pvi - 1))
            pvj = pvx + pvc * 16
            pvFieldsIntern._importAmountBytes(pva) = CByte(pvj)
            pva -= 1

        Next pvi

        If pvi >= 0 AndAlso pva >= 0 Then
            pvFieldsIntern._importAmountBytes(pva) = CByte(Translate.Cmmn_ChrToInt(pvStr.Chars(pvi)))
            pva -= 1

        End If

        While pva >= 0
            pvFieldsIntern._importAmountBytes(pva) = 0
            pva -= 1
        End While

        pvFieldsIntern.z_459_filler_nullable = 0

        ' The filler is written back padded to 38 characters, so whatever fldfiller holds goes
        ' into the record.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(38).ToCharArray


        ' Copies the managed structure, each Char as one byte, into the 498-byte buffer the caller
        ' allocated.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Opens the file named by DataPath with operation code 0, sending Mode in the key-number slot.
    ''' The path and the optional owner are copied into zero-terminated unmanaged buffers in the
    ''' default ANSI code page. The path buffer is passed as the key buffer with length 255, and
    ''' both buffers are freed after the call returns.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim pvPP As String
        ' One character from Translate.Cmmn_GetChar(32) is appended; the terminator written
        ' further down lands on its last byte.
        pvPP = pvDataPath & Translate.Cmmn_GetChar(32)


        Dim pvPtrP As IntPtr
        ' The byte count plus one, so a 40-byte path string allocates 41 bytes and copies 40.
        Dim pvLenP As Short = Encoding.Default.GetByteCount(pvPP) + 1S
        pvPtrP = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenP)

        Dim pvPtrO As IntPtr
        Dim pvLenO As Short
        ' Trim only decides whether the owner is blank; a non-blank owner is sent with its spaces.
        If (pvOwnerName.Trim.Length = 0) Then
            pvLenO = 0S
            pvPtrO = IntPtr.Zero
        Else
            ' The length counts characters, so the copy assumes one byte per character in the
            ' default code page.
            pvLenO = CShort(pvOwnerName.Length + 1)
            pvPtrO = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenO)
            Runtime.InteropServices.Marshal.Copy( _
                        Encoding.Default.GetBytes(pvOwnerName), _
                        0, pvPtrO, pvLenO - 1)
            Translate.Cmmn_WriteByte(pvPtrO, pvLenO - 1, 0)
        End If

        Runtime.InteropServices.Marshal.Copy( _
                    Encoding.Default.GetBytes(pvPP), _
                    0, pvPtrP, pvLenP - 1)
        ' The zero goes to index pvLenP - 2, the last byte copied, which belongs to the appended
        ' character, so the path ends in a terminator at that point.
        Translate.Cmmn_WriteByte(pvPtrP, pvLenP - 2, 0)

        ' The owner pointer travels in the data-buffer slot and the path in the key-buffer slot;
        ' ClientId goes to BTRCALLID only.
        btrOpen = Func.BTRCALLID(0S, pvPB, pvPtrO, pvLenO, pvPtrP, 255S, Mode, ClientId)

        ' The owner buffer is freed only when one was allocated, matching the null pointer passed
        ' for a blank owner.
        If (pvLenO > 0) Then _
                Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrO)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrP)
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, but sent through Func.BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pvPP As String
        pvPP = pvDataPath & Translate.Cmmn_GetChar(32)


        Dim pvPtrP As IntPtr
        Dim pvLenP As Short = Encoding.Default.GetByteCount(pvPP) + 1S
        pvPtrP = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenP)

        Dim pvPtrO As IntPtr
        Dim pvLenO As Short
        If (pvOwnerName.Trim.Length = 0) Then
            pvLenO = 0S
            pvPtrO = IntPtr.Zero
        Else
            pvLenO = CShort(pvOwnerName.Length + 1)
            pvPtrO = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenO)
            Runtime.InteropServices.Marshal.Copy( _
                        Encoding.Default.GetBytes(pvOwnerName), _
                        0, pvPtrO, pvLenO - 1)
            Translate.Cmmn_WriteByte(pvPtrO, pvLenO - 1, 0)
        End If

        Runtime.InteropServices.Marshal.Copy( _
                    Encoding.Default.GetBytes(pvPP), _
                    0, pvPtrP, pvLenP - 1)
        Translate.Cmmn_WriteByte(pvPtrP, pvLenP - 2, 0)

        btrOpen = Func.BTRCALL(0S, pvPB, pvPtrO, pvLenO, pvPtrP, 255S, Mode)

        If (pvLenO > 0) Then _
                Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrO)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrP)
    End Function

    ''' <summary>
    ''' Operation 1, passing only pvPB with no data buffer, key buffer or key number.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        btrClose = Func.BTRCALLID(1S, pvPB, Nothing, 0S, System.IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrClose() As Short
        btrClose = Func.BTRCALL(1S, pvPB, Nothing, 0S, System.IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Writes pvFields as a new record with operation 2: StructtoDB fills a 498-byte data buffer
    ''' first. After status 0 with a non-negative key number, KBtoVar reads the returned key into
    ''' Keys, which for PrimaryKey sets Keys.idx00_key0.Number. Both buffers are freed in Finally,
    ''' so they are released even when StructtoDB throws, for example on a Nothing string.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrD)
            btrInsert = Func.BTRCALLID(2S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
            ' NoCurrencyChange (-1) skips the key read-back, so Keys keeps its earlier value.
            If (Key_nr >= 0 AndAlso btrInsert = 0) Then _
                KBtoVar(pvPtrK, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
        End Try
    End Function

    ''' <summary>
    ''' Same insert flow without a client id, including the Finally block that frees both buffers.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrD)
            btrInsert = Func.BTRCALL(2S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
            If (Key_nr >= 0 AndAlso btrInsert = 0) Then _
                KBtoVar(pvPtrK, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as btrInsert but with operation 3: pvFields is packed by StructtoDB, and Keys is
    ''' refreshed from the returned key only on status 0 with a non-negative key number.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrD)
            btrUpdate = Func.BTRCALLID(3S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0 AndAlso btrUpdate = 0) Then _
                KBtoVar(pvPtrK, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
        End Try
    End Function

    ''' <summary>
    ''' Update without a client id, with the same buffer handling and key read-back rules.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrD)
            btrUpdate = Func.BTRCALL(3S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
            If (Key_nr >= 0 AndAlso btrUpdate = 0) Then _
                KBtoVar(pvPtrK, Key_nr)
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
        End Try
    End Function

    ''' <summary>
    ''' Sends operation 4 with only pvPB: no data buffer, no key buffer and key number 0.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        btrDelete = Func.BTRCALLID(4S, pvPB, Nothing, 0S, System.IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrDelete() As Short
        btrDelete = Func.BTRCALL(4S, pvPB, Nothing, 0S, System.IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so the operation code stays at the base value 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up a record by key. VartoKB prepares the key buffer for Key_nr, then operation 5 plus
    ''' the lock bias is sent. On status 0, DBtoStruct loads the record into Fields and KBtoVar
    ''' loads the returned key into Keys; on any other status both keep their previous values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        ' With Multiple_No_Wait_Record_Lock the code sent is 400 + 5 = 405.
        btrGetEqual = Func.BTRCALLID(Lock_Bias + 5S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same lookup through Func.BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetEqual = Func.BTRCALL(Lock_Bias + 5S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias, following the btrGetEqual pattern. VartoKB prepares a fresh
    ''' key buffer on each call, and Fields and Keys are reloaded only on status 0.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetNext = Func.BTRCALLID(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetNext = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, sent through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetNext = Func.BTRCALL(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetNext = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 6 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keeps the key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte buffer is
    ''' allocated, prepared with VartoKB, and handed back through the ByRef argument; later calls
    ''' pass it back, and its contents are sent again as they are. The buffer is never freed here,
    ''' so the caller owns it and releases it with Marshal.FreeHGlobal. A buffer the caller supplies
    ''' must hold at least 255 bytes, and Keys is not updated by this overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)


        ' IntPtr.Zero marks the first call of a scan, and only then is VartoKB applied, so later
        ' calls do not rewrite the buffer's contents.
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALLID(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (btrGetNext = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        Else
            ' A buffer from an earlier call is passed on untouched; only the returned record is
            ' decoded.
            btrGetNext = Func.BTRCALLID(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (btrGetNext = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        End If

        ' Only the data buffer is freed; KeyBuffer stays allocated for the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same caller-owned buffer handling as the ClientId overload, sent through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)


        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALL(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr)
            If (btrGetNext = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        Else
            btrGetNext = Func.BTRCALL(Lock_Bias + 6S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr)
            If (btrGetNext = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock while keeping the caller's key buffer, which may be allocated and
    ''' returned on the first call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias, otherwise the same as btrGetNext: VartoKB prepares the key,
    ''' and Fields and Keys are reloaded only on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetPrevious = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same backward step through Func.BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetPrevious = Func.BTRCALL(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetPrevious = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 7 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant of btrGetPrevious, with the same allocation-on-zero and
    ''' ownership rules as the matching btrGetNext overload; Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)


        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (btrGetPrevious = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        Else
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr, ClientId)
            If (btrGetPrevious = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same caller-owned buffer variant without a client id; the caller frees a buffer allocated
    ''' here.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)


        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr)
            If (btrGetPrevious = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        Else
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7S, pvPB, pvPtrD, pvLenD, KeyBuffer, pbKBL, Key_nr)
            If (btrGetPrevious = 0) Then _
                    DBtoStruct(pvPtrD, pvLenD)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock while passing the caller's key buffer through ByRef.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 8 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias. VartoKB prepares the key buffer, and on status 0 the record
    ''' goes into Fields and the returned key into Keys.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetGreater = Func.BTRCALLID(Lock_Bias + 8S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetGreater = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetGreater = Func.BTRCALL(Lock_Bias + 8S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetGreater = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 9 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same key preparation and status-0 reload as
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALLID(Lock_Bias + 9S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetGreaterThanOrEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALL(Lock_Bias + 9S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetGreaterThanOrEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 10 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias, with the same key preparation and status-0 reload as the
    ''' other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetLessThan = Func.BTRCALLID(Lock_Bias + 10S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetLessThan = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetLessThan = Func.BTRCALL(Lock_Bias + 10S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetLessThan = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 11 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same key preparation and status-0 reload as the
    ''' other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALLID(Lock_Bias + 11S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetLessThanOrEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALL(Lock_Bias + 11S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetLessThanOrEqual = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 12 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. No key is prepared, so the key buffer only receives the
    ''' returned key, which KBtoVar decodes on status 0 together with the record.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALLID(Lock_Bias + 12S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetFirst = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALL(Lock_Bias + 12S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetFirst = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 13 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias. Like btrGetFirst, nothing is written into the key buffer
    ''' before the call; Fields and Keys are loaded on status 0.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALLID(Lock_Bias + 13S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetLast = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALL(Lock_Bias + 13S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetLast = 0) Then
            DBtoStruct(pvPtrD, pvLenD)
            KBtoVar(pvPtrK, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. On status 0 it reads fixed offsets of the data buffer into
    ''' StatInformation: 16-bit values at 0 and 2, single bytes at 4 and 5, and a 32-bit value at 6.
    ''' On any other status StatInformation keeps its earlier contents, and the key buffer is passed
    ''' but never read.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetStat = Func.BTRCALL(15S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, -1S)
        If (btrGetStat = 0) Then _
                pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(pvPtrD, 0)
        If (btrGetStat = 0) Then _
                pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(pvPtrD, 2)
        If (btrGetStat = 0) Then _
                pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(pvPtrD, 4)
        If (btrGetStat = 0) Then _
                pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(pvPtrD, 5)
        If (btrGetStat = 0) Then _
                pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(pvPtrD, 6)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Sends Directory as a zero-terminated ANSI string in the key-buffer slot with operation 17,
    ''' passing no position block and no data buffer. The buffer holds the byte count plus one, with
    ''' the terminator at index byte count, so an empty Directory sends just the terminator.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        Dim pvPtr As IntPtr
        pvPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(pvPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALLID(17S, Nothing, System.IntPtr.Zero, 0S, pvPtr, 0S, 0S, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Same directory buffer handling without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pvPtr As IntPtr
        pvPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(pvPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALL(17S, Nothing, System.IntPtr.Zero, 0S, pvPtr, 0S, 0S)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot. On status 0 the key buffer is read
    ''' up to its first zero byte as an ANSI string into Directory; otherwise Directory is left
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short


        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18S, Nothing, System.IntPtr.Zero, 0S, pvPtrK, pbKBL, Disk_Drive_nr, ClientId)
        If (btrGetDirectory = 0) Then _
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short


        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18S, Nothing, System.IntPtr.Zero, 0S, pvPtrK, pbKBL, Disk_Drive_nr)
        If (btrGetDirectory = 0) Then _
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
    End Function

    ''' <summary>
    ''' Operation 22 with Position as a data buffer of length 4, so Position must point to at least
    ''' four writable bytes owned by the caller, which this method neither allocates nor frees.
    ''' btrGetDirectRecord later reads its first four bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetPosition = Func.BTRCALLID(22S, pvPB, Position, 4S, System.IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = Func.BTRCALL(22S, pvPB, Position, 4S, System.IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 23 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads a record by a stored position. The four bytes at Position are copied to the start of
    ''' the data buffer, operation 23 plus the lock bias is sent, and on status 0 the returned
    ''' record replaces Fields. Keys is not updated, and Position itself is only read.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The data buffer doubles as input here; only its first four bytes are set before the
        ' call.
        Translate.Cmmn_WriteInt32(pvPtrD, 0, Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALLID(Lock_Bias + 23S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetDirectRecord = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(pvPtrD, 0, Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALL(Lock_Bias + 23S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetDirectRecord = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 24 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Moves without a key: only the data buffer is passed, with a null key buffer of length 0 and
    ''' key number 0. Fields is reloaded on status 0, and Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepNext = Func.BTRCALLID(Lock_Bias + 24S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S, ClientId)
        If (btrStepNext = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepNext = Func.BTRCALL(Lock_Bias + 24S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S)
        If (btrStepNext = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Operation 27 with UnlockKey in the key-number slot. A zero Position sends no data buffer
    ''' (length 0), while any other pointer is passed with length 4.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short


        Dim pvLenF As Short
        If (Position = IntPtr.Zero OrElse Position = System.IntPtr.Zero) Then
            pvLenF = 0S
        Else
            pvLenF = 4S
        End If
        btrUnlock = Func.BTRCALLID(27S, pvPB, Position, pvLenF, System.IntPtr.Zero, 0S, UnlockKey, ClientId)
    End Function

    ''' <summary>
    ''' Same unlock call without a client id.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short


        Dim pvLenF As Short
        If (Position = IntPtr.Zero OrElse Position = System.IntPtr.Zero) Then
            pvLenF = 0S
        Else
            pvLenF = 4S
        End If
        btrUnlock = Func.BTRCALL(27S, pvPB, Position, pvLenF, System.IntPtr.Zero, 0S, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 with only pvPB. The Owner property is not cleared, so the next btrOpen still
    ''' sends it.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        btrClearOwner = Func.BTRCALLID(30S, pvPB, IntPtr.Zero, 0S, System.IntPtr.Zero, 0S, 0S, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = Func.BTRCALL(30S, pvPB, IntPtr.Zero, 0S, System.IntPtr.Zero, 0S, 0S)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 33 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias, with no key buffer; Fields is reloaded on status 0 and Keys
    ''' is untouched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepFirst = Func.BTRCALLID(Lock_Bias + 33S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S, ClientId)
        If (btrStepFirst = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepFirst = Func.BTRCALL(Lock_Bias + 33S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S)
        If (btrStepFirst = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 34 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias, with the same keyless handling as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepLast = Func.BTRCALLID(Lock_Bias + 34S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S, ClientId)
        If (btrStepLast = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepLast = Func.BTRCALL(Lock_Bias + 34S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S)
        If (btrStepLast = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 35 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, with the same keyless handling as btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepPrevious = Func.BTRCALLID(Lock_Bias + 35S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S, ClientId)
        If (btrStepPrevious = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        btrStepPrevious = Func.BTRCALL(Lock_Bias + 35S, pvPB, pvPtrD, pvLenD, System.IntPtr.Zero, 0S, 0S)
        If (btrStepPrevious = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Inserts the records of Fields_ext in one call with operation 40. The buffer is 500 bytes per
    ''' record plus 2 and is handed to VartoDB_ext before the call. With a non-negative key number
    ''' and status 0, the returned key is decoded into Keys.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        ' The length must fit in a Short: 65 records need 500 * 65 + 2 = 32502 bytes, while 66
        ' would need 33002, above 32767. Fields_ext must not be Nothing.
        Dim pvLenD As Short = 500S * pvFieldsExtr.Length + 2S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pvPtrD)
        btrInsertExtended = Func.BTRCALLID(40S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0 AndAlso btrInsertExtended = 0) Then _
            KBtoVar(pvPtrK, Key_nr)
        ' The 16-bit value at offset 0 is read regardless of the returned status.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtrD, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same batch insert without a client id, under the same length limit and AmountInserted
    ''' read-back.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 500S * pvFieldsExtr.Length + 2S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pvPtrD)
        btrInsertExtended = Func.BTRCALL(40S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (Key_nr >= 0 AndAlso btrInsertExtended = 0) Then _
            KBtoVar(pvPtrK, Key_nr)
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtrD, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, so operation 44 is sent unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Writes Percentage as a 16-bit value into the first two bytes of the data buffer and sends
    ''' operation 44 plus the lock bias. On status 0 the returned record replaces Fields; Keys is
    ''' not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(pvPtrD, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(Lock_Bias + 44S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrGetByPercentage = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 498S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(pvPtrD, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(Lock_Bias + 44S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrGetByPercentage = 0) Then _
                DBtoStruct(pvPtrD, pvLenD)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Works the other way from btrGetByPercentage. VartoKB prepares the key buffer and operation
    ''' 45 is sent without any lock bias. On status 0 the 16-bit value at offset 0 of a 4-byte data
    ''' buffer is returned through Percentage; otherwise Percentage keeps the caller's value, and
    ''' neither Fields nor Keys changes in either case.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 4S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrFindPercentage = Func.BTRCALLID(45S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr, ClientId)
        If (btrFindPercentage = 0) Then _
            Percentage = Translate.Cmmn_ReadInt16(pvPtrD, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

    ''' <summary>
    ''' Same percentage lookup through Func.BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short


        Dim pvPtrD As IntPtr
        Dim pvLenD As Short = 4S
        pvPtrD = Runtime.InteropServices.Marshal.AllocHGlobal(pvLenD)
        Dim pvPtrK As IntPtr
        pvPtrK = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtrK, Key_nr)
        btrFindPercentage = Func.BTRCALL(45S, pvPB, pvPtrD, pvLenD, pvPtrK, pbKBL, Key_nr)
        If (btrFindPercentage = 0) Then _
            Percentage = Translate.Cmmn_ReadInt16(pvPtrD, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrK)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrD)
    End Function

End Class
