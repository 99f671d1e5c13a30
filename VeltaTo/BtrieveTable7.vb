' Reads and writes one Btrieve-style record file whose 121-byte records hold five packed-decimal
' numbers and two fixed-width text fields, and keeps one current record in managed form. Callers
' set values through the forwarding properties or Fields, call a btr* method, and read the results
' back from the same properties. Each method hands its buffers to Func.BTRCALL or, in the
' overloads taking a ClientId, to Func.BTRCALLID, and returns the engine's status unchanged.
' Writes run StructtoDB, which packs pvFields into pvFieldsIntern and then into an unmanaged
' buffer. Successful reads run DBtoStruct the other way and, for most keyed reads, KBtoVar to copy
' the returned key into Keys. The position block pvPB is shared by every call on the open file, so
' btrOpen comes first and one instance follows one open file.
Imports System.Text
Imports System.ComponentModel
Imports lybtrcom
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Partial Public Class BtrieveTable7

#Region "BtrClass-Structures"
    ''' <summary>
    ''' Holds the key values for index 0. KBtoVar writes the category number found in a returned key
    ''' buffer into idx00_key0, so after a successful keyed call on key 0 it shows the key the
    ''' engine positioned on. A new instance already holds a PrimaryKeyFields object, so callers can
    ''' set idx00_key0.CategoryNumber without creating one.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As PrimaryKeyFields

        Public Sub New()
            idx00_key0_priv = New PrimaryKeyFields
        End Sub

        Public Property idx00_key0() As PrimaryKeyFields
            Get
                Return idx00_key0_priv
            End Get
            Set(value As PrimaryKeyFields)
                idx00_key0_priv = value
            End Set
        End Property

        ''' <summary>
        ''' The single segment of key 0: a category number that starts at zero and that KBtoVar
        ''' reads back from nine packed digits, so only whole numbers of up to nine digits come
        ''' through that path.
        ''' </summary>
        Public Class PrimaryKeyFields
            Private sgm00_cgnr_priv As Decimal = Convert.ToDecimal(0)

            Public Property CategoryNumber() As Decimal
                Get
                    Return sgm00_cgnr_priv
                End Get
                Set(value As Decimal)
                    sgm00_cgnr_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Managed copy of one record. DBtoStruct fills it after a successful read, and StructtoDB
    ''' reads it before an insert or update. Each setter stores the value and raises PropertyChanged
    ''' only when the new value differs from the stored one. Reloading a record that matches the
    ''' current values therefore raises no events, and each changed field raises one event named
    ''' after its property.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        Private fldcgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldcgname_priv As String = String.Empty
        Private fldcgpreiskat_priv As Decimal = Convert.ToDecimal(0)
        Private fldcgbenutzerkat_priv As Decimal = Convert.ToDecimal(0)
        Private fldcgkostenstellennr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty

        Public Property CategoryNumber() As Decimal
            Get
                Return fldcgnr_priv
            End Get
            Set(value As Decimal)
                ' Decimal comparison ignores scale, so setting 5.00 over a stored 5 counts as no
                ' change: no event is raised and the stored 5 keeps its scale.
                If fldcgnr_priv <> value Then
                    fldcgnr_priv = value
                    OnPropertyChanged("CategoryNumber")
                End If
            End Set
        End Property
        Public Property CategoryName() As String
            Get
                Return fldcgname_priv
            End Get
            Set(value As String)
                ' VB's <> on strings treats Nothing and an empty string as equal, so assigning
                ' Nothing over an empty name raises no event and the field keeps String.Empty.
                If fldcgname_priv <> value Then
                    fldcgname_priv = value
                    OnPropertyChanged("CategoryName")
                End If
            End Set
        End Property
        Public Property PriceCategory() As Decimal
            Get
                Return fldcgpreiskat_priv
            End Get
            Set(value As Decimal)
                If fldcgpreiskat_priv <> value Then
                    fldcgpreiskat_priv = value
                    OnPropertyChanged("PriceCategory")
                End If
            End Set
        End Property
        Public Property UserCategory() As Decimal
            Get
                Return fldcgbenutzerkat_priv
            End Get
            Set(value As Decimal)
                If fldcgbenutzerkat_priv <> value Then
                    fldcgbenutzerkat_priv = value
                    OnPropertyChanged("UserCategory")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This property keeps the raw field name, and the string passed to OnPropertyChanged
        ''' matches it. That string must stay equal to the property name for listeners that look the
        ''' property up by the name in the event.
        ''' </summary>
        Public Property fldcgkostenstellennr() As Decimal
            Get
                Return fldcgkostenstellennr_priv
            End Get
            Set(value As Decimal)
                If fldcgkostenstellennr_priv <> value Then
                    fldcgkostenstellennr_priv = value
                    OnPropertyChanged("fldcgkostenstellennr")
                End If
            End Set
        End Property
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets code in the same assembly raise the event for a chosen name, not
        ''' only the setters above.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Key numbers passed as the key-number argument of the engine calls. FirstKey selects index 0,
    ''' which is the only key KBtoVar decodes.
    ''' </summary>
    Public Enum KeyName As Integer
        FirstKey = 0
        ''' <summary>
        ''' The insert and update methods test Key_nr &gt;= 0 before calling KBtoVar, so this
        ''' negative value skips reading back the key buffer after a successful call.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    ''' <summary>
    ''' Passed unchanged by btrOpen as the key-number argument of operation 0. Any integer the enum
    ''' variable holds reaches the engine as is.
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
    ''' Added to the base operation code in the reading methods. With Single_No_Wait_Record_Lock
    ''' (200), btrGetEqual sends 200 + 5 = 205 and btrStepNext sends 200 + 24 = 224. NoRecordLock
    ''' leaves the base code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Passed to btrUnlock as the key-number argument. The position buffer length is set to 4 only
    ''' when a position pointer is supplied.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#End Region

    ''' <summary>
    ''' 128-byte position block handed to every call on the open file. It is kept between calls and
    ''' is the only thing that identifies the file in close, delete, unlock and clear-owner, so this
    ''' instance must be the one that opened the file.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Size in bytes of every key buffer this class allocates. It is also passed to the engine as
    ''' that buffer's length, and btrOpen passes the same 255 for its path buffer.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    Private pvaBt(59) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Full path of the data file that btrOpen sends. The DataPath constructors keep only its file
    ''' name and put it under the given directory, while the DataPath property replaces the whole
    ''' value.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasseuser\psql\kacgsql.mkd"
    Private pvDirectory As String = String.Empty
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key values decoded by KBtoVar after successful keyed calls on key 0.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the name and filler read from the fixed-width record. When False
    ''' they keep their full 60 and 39 characters, padding included.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record values. The public field properties forward to this object, DBtoStruct writes
    ''' into it, and StructtoDB reads from it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its length sets that call's buffer size, so it must be
    ''' assigned before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Byte-level mirror of one record, marshalled to and from the unmanaged data buffer. It is a
    ''' structure, so initi must create its packed arrays before StructtoDB writes into them by
    ''' index.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Receives the count btrInsertExtended reads from the returned buffer, and is exposed
    ''' read-only through ExtendedStatInfo.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Filled field by field by a successful btrGetStat. After a failed call the earlier values
    ''' stay.
    ''' </summary>
    Private pvStatInfo As StatInfo

    ''' <summary>
    ''' Every constructor calls initi because pvFieldsIntern is a value-type field whose packed
    ''' arrays start as Nothing. Without it, the first StructtoDB would fail on indexing them.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        ' Only the file name of the default path is kept. The given directory plus that name
        ' becomes the path btrOpen sends.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String,
                   ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' These properties forward to the current pvFields object. They read and write the same values
    ''' as Fields, and they follow Fields whenever it is replaced.
    ''' </summary>
    Public Property CategoryNumber() As Decimal
        Get
            Return pvFields.CategoryNumber
        End Get
        Set(value As Decimal)
            pvFields.CategoryNumber = value
        End Set
    End Property
    Public Property CategoryName() As String
        Get
            Return pvFields.CategoryName
        End Get
        Set(value As String)
            pvFields.CategoryName = value
        End Set
    End Property
    Public Property PriceCategory() As Decimal
        Get
            Return pvFields.PriceCategory
        End Get
        Set(value As Decimal)
            pvFields.PriceCategory = value
        End Set
    End Property
    Public Property UserCategory() As Decimal
        Get
            Return pvFields.UserCategory
        End Get
        Set(value As Decimal)
            pvFields.UserCategory = value
        End Set
    End Property
    Public Property fldcgkostenstellennr() As Decimal
        Get
            Return pvFields.fldcgkostenstellennr
        End Get
        Set(value As Decimal)
            pvFields.fldcgkostenstellennr = value
        End Set
    End Property
    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning here replaces the full path. The constructors, by contrast, combine a directory
    ''' with the default file name.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' btrOpen sends this owner name only when it holds more than whitespace. Otherwise the file is
    ''' opened with no owner buffer and length 0.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Directory sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing Keys swaps the object that KBtoVar writes into. Callers still holding the old
    ''' object stop seeing later keys.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object redirects DBtoStruct and StructtoDB to the new instance.
    ''' PropertyChanged handlers attached to the old one no longer receive events from reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' The array btrInsertExtended works from. If it is Nothing, that call throws when it reads the
    ''' length to size its buffer.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Decodes the key buffer after a successful call, but only for key 0; other key numbers leave
    ''' Keys unchanged. The first five bytes hold nine packed digits and a sign nibble, read the
    ''' same way DBtoStruct reads the record's category number.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, _
                        pKey As Short)
        If pKey = 0 Then
            Dim T, Z, A As Integer
            Dim StBld As New StringBuilder(5)
            ' Byte 4 carries the last digit in its high nibble and the sign in its low nibble.
            ' Masking with 240 leaves a multiple of 16, so the division by 16 is exact. For
            ' example, key bytes 00 00 00 12 3C build the string 000000123.
            A = (Cmmn_ReadByte(pPtr4, 4) And 240) / 16
            StBld.Insert(0, A)
            ' Z from 2 to 5 walks bytes 3 down to 0. Each byte puts its low digit and then its
            ' high digit at the front, so eight digits go ahead of the last one, nine in all.
            For Z = 2 To 5
                T = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - Z)
                A = (T And 15)
                StBld.Insert(0, A)
                A = (T And 240) / 16
                StBld.Insert(0, A)
            Next Z
            ' Decimal.Parse accepts the leading zeros, so 000000123 becomes 123.
            pvKeys.idx00_key0.CategoryNumber = Decimal.Parse(StBld.ToString)
            A = Cmmn_ReadByte(pPtr4, 4) And 15
            ' A low nibble of 13 marks a negative number. Any other value, including the 12 that
            ' StructtoDB writes for positives, leaves it positive. With 3D in place of 3C in the
            ' example above, the key reads as -123.
            If A = 13 Then
                pvKeys.idx00_key0.CategoryNumber = Decimal.Negate(pvKeys.idx00_key0.CategoryNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Native image of one 121-byte record, packed without gaps. Char arrays marshal as one byte
    ''' each under the structure's default ANSI character set, so the sizes add up: 5 + 1 + 60 + 1 +
    ''' 4 + 1 + 4 + 1 + 4 + 1 + 39 = 121. The numbers in the flag names are their byte offsets: 5,
    ''' 66, 71, 76 and 81.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential,
                                          Pack:=1,
                                          Size:=121)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Category number as five bytes of packed decimal: nine digits, with the sign in the low
        ''' nibble of the last byte.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend _categoryNumberPacked() As Byte
        Friend z_005_cgname_nullable As Byte
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend _categoryNamePadded() As Char
        Friend z_066_cgpreiskat_nullable As Byte
        ''' <summary>
        ''' Four packed bytes hold seven digits plus a sign. The user category and cost-center
        ''' fields after it use the same layout.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend _priceCategoryPacked() As Byte
        Friend z_071_cgbenutzerkat_nullable As Byte
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend _userCategoryPacked() As Byte
        Friend z_076_cgkostenstellennr_nullable As Byte
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend _costCenterPacked() As Byte
        Friend z_081_filler_nullable As Byte
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=39)> Friend _fillerPadded() As Char
        ''' <summary>
        ''' Creates the packed arrays at their marshalled sizes, 5 bytes and three times 4, so
        ''' StructtoDB can write them by index. The name and filler arrays are replaced whole in
        ''' StructtoDB and need no setup.
        ''' </summary>
        Friend Sub initi()
            ReDim _categoryNumberPacked(4)
            ReDim _priceCategoryPacked(3)
            ReDim _userCategoryPacked(3)
            ReDim _costCenterPacked(3)
        End Sub
    End Structure
    ''' <summary>
    ''' Copies the record at pPtr1 into pvFieldsIntern, then converts it into pvFields. Each packed
    ''' number is rebuilt as a digit string, parsed, and negated when its sign nibble is 13. The two
    ''' text fields become strings, trimmed if pvTrimStrings is set. The buffer must hold at least
    ''' 121 bytes; pDBL is not read.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, _
                           pDBL As Short)
        With Me
            ' PtrToStructure creates new arrays of the declared sizes, replacing the ones initi
            ' made, so the indexing below always matches the layout.
            pvFieldsIntern = Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        End With
        Dim T, A, Z As Integer
        Dim StBld As StringBuilder
        StBld = New StringBuilder(5)
        ' Example: packed bytes 00 00 01 23 4C. Byte 4 gives the digit 4, byte 3 adds 3 and then 2
        ' in front, byte 2 adds 1 and 0, and bytes 1 and 0 add zeros. The string is 000001234 and
        ' the value 1234.
        A = (pvFieldsIntern._categoryNumberPacked(4) And 240) / 16
        StBld.Insert(0, A)
        Z = 2
        Do While Z <= 5
            T = pvFieldsIntern._categoryNumberPacked(5 - Z)
            A = (T And 15)
            StBld.Insert(0, A)
            A = (T And 240) / 16
            StBld.Insert(0, A)
            Z += 1
        Loop
        pvFields.CategoryNumber = Decimal.Parse(StBld.ToString)
        A = (pvFieldsIntern._categoryNumberPacked(4) And 15)
        If A = 13 Then
            pvFields.CategoryNumber = Decimal.Negate(pvFields.CategoryNumber)
        End If
        ' Without trimming, the name keeps all 60 characters, so a short name comes back padded
        ' with the spaces StructtoDB added.
        If pvTrimStrings Then
            pvFields.CategoryName = New String(pvFieldsIntern._categoryNamePadded).Trim
        Else
            pvFields.CategoryName = New String(pvFieldsIntern._categoryNamePadded)
        End If
        ' The three 4-byte numbers use the same scheme on a shorter array. Byte 3 gives the last
        ' digit and the sign, and Z from 2 to 4 reads bytes 2 down to 0, so each field carries
        ' seven digits. Example: 00 00 12 5C reads as 0000125, value 125.
        StBld = New StringBuilder(4)
        A = (pvFieldsIntern._priceCategoryPacked(3) And 240) / 16
        StBld.Insert(0, A)
        Z = 2
        Do While Z <= 4
            T = pvFieldsIntern._priceCategoryPacked(4 - Z)
            A = (T And 15)
            StBld.Insert(0, A)
            A = (T And 240) / 16
            StBld.Insert(0, A)
            Z += 1
        Loop
        pvFields.PriceCategory = Decimal.Parse(StBld.ToString)
        A = (pvFieldsIntern._priceCategoryPacked(3) And 15)
        If A = 13 Then
            pvFields.PriceCategory = Decimal.Negate(pvFields.PriceCategory)
        End If
        StBld = New StringBuilder(4)
        A = (pvFieldsIntern._userCategoryPacked(3) And 240) / 16
        StBld.Insert(0, A)
        Z = 2
        Do While Z <= 4
            T = pvFieldsIntern._userCategoryPacked(4 - Z)
            A = (T And 15)
            StBld.Insert(0, A)
            A = (T And 240) / 16
            StBld.Insert(0, A)
            Z += 1
        Loop
        pvFields.UserCategory = Decimal.Parse(StBld.ToString)
        A = (pvFieldsIntern._userCategoryPacked(3) And 15)
        If A = 13 Then
            pvFields.UserCategory = Decimal.Negate(pvFields.UserCategory)
        End If
        StBld = New StringBuilder(4)
        A = (pvFieldsIntern._costCenterPacked(3) And 240) / 16
        StBld.Insert(0, A)
        Z = 2
        Do While Z <= 4
            T = pvFieldsIntern._costCenterPacked(4 - Z)
            A = (T And 15)
            StBld.Insert(0, A)
            A = (T And 240) / 16
            StBld.Insert(0, A)
            Z += 1
        Loop
        pvFields.fldcgkostenstellennr = Decimal.Parse(StBld.ToString)
        A = (pvFieldsIntern._costCenterPacked(3) And 15)
        If A = 13 Then
            pvFields.fldcgkostenstellennr = Decimal.Negate(pvFields.fldcgkostenstellennr)
        End If
        ' The filler is read back like the name: 39 characters, trimmed only when pvTrimStrings is
        ' set.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern._fillerPadded).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern._fillerPadded)
        End If

    End Sub

    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and copies the structure to pPtr2, which must point to at
    ''' least 121 writable bytes. Each number is written from the right: the last digit and the sign
    ''' share the last byte, then two digits go into each byte toward the front, and any leading
    ''' bytes left over are zeroed. Every flag and text field is set as well, so the whole record is
    ''' overwritten.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim Z, Y As Integer
        ' F0 formats with no decimal places, so no fraction reaches the record. The sign nibble is
        ' 13 when the string starts with a minus sign and 12 otherwise.
        Dim A As String = pvFields.CategoryNumber.ToString("F0")
        Dim B, D, S As Integer
        If A(0) = "-" Then
            S = 13
        Else
            S = 12
        End If
        ' Removes every non-digit, here the minus sign. The loop runs backwards so Remove does not
        ' shift characters that have not been checked yet.
        Z = A.Length - 1
        Do While Z >= 0
            If Not Cmmn_IsDigit(A(Z)) Then
                A = A.Remove(Z, 1)
            End If
            Z -= 1
        Loop
        ' Y starts at byte 3 because byte 4 is filled right below with the last digit in its high
        ' nibble and the sign in its low one. For 123, byte 4 becomes 12 + 3 * 16 = 60, hex 3C.
        Y = 3
        B = Cmmn_ChrToInt(A(A.Length - 1))
        pvFieldsIntern._categoryNumberPacked(4) = S + (B * 16)
        ' Each pass puts digit Z - 1 in the high nibble and digit Z in the low nibble of byte Y.
        ' For 123, Z = 1 gives byte 3 = 2 + 1 * 16 = 18, hex 12, and then Z = -1 ends the loop.
        ' The loop also stops once Y drops below 0, so digits beyond the ninth from the right are
        ' dropped: 1234567890 is stored as 234567890.
        Z = A.Length - 2
        Do While Z > 0 And Y >= 0
            D = Cmmn_ChrToInt(A(Z))
            B = Cmmn_ChrToInt(A(Z - 1))
            pvFieldsIntern._categoryNumberPacked(Y) = D + (B * 16)
            Y -= 1 : Z -= 2
        Loop
        ' An odd digit left at position 0 goes alone into the low nibble. For 1234, the loop fills
        ' byte 3 with 23 and stops at Z = 0, so byte 2 becomes 01, giving 00 00 01 23 4C.
        If Z >= 0 And Y >= 0 Then
            pvFieldsIntern._categoryNumberPacked(Y) = Cmmn_ChrToInt(A(Z))
            Y -= 1
        End If
        ' Zeroes the unused leading bytes, starting where Y was left. When every byte is used, Y
        ' is -1 and the loop does nothing. Without this, digits from an earlier record would stay
        ' in front.
        For Y = Y To 0 Step -1
            pvFieldsIntern._categoryNumberPacked(Y) = 0
        Next Y
        ' The flag byte before each of the following fields is always written as 0.
        pvFieldsIntern.z_005_cgname_nullable = 0
        ' PadRight fills the name to 60 characters with spaces. It only lengthens, so a name
        ' longer than 60 keeps its length here, and a Nothing name throws.
        pvFieldsIntern._categoryNamePadded = pvFields.CategoryName.PadRight(60).ToCharArray
        pvFieldsIntern.z_066_cgpreiskat_nullable = 0
        A = pvFields.PriceCategory.ToString("F0")
        If A(0) = "-" Then
            S = 13
        Else
            S = 12
        End If
        Z = A.Length - 1
        Do While Z >= 0
            If Not Cmmn_IsDigit(A(Z)) Then
                A = A.Remove(Z, 1)
            End If
            Z -= 1
        Loop
        ' The 4-byte fields start one byte earlier: byte 3 holds the last digit and the sign, and
        ' Y begins at 2, so seven digits fit. For -45, S is 13, byte 3 becomes 13 + 5 * 16 = 93
        ' (hex 5D), byte 2 becomes 4, and bytes 1 and 0 are zeroed.
        Y = 2
        B = Cmmn_ChrToInt(A(A.Length - 1))
        pvFieldsIntern._priceCategoryPacked(3) = S + (B * 16)
        Z = A.Length - 2
        Do While Z > 0 And Y >= 0
            D = Cmmn_ChrToInt(A(Z))
            B = Cmmn_ChrToInt(A(Z - 1))
            pvFieldsIntern._priceCategoryPacked(Y) = D + (B * 16)
            Y -= 1 : Z -= 2
        Loop
        If Z >= 0 And Y >= 0 Then
            pvFieldsIntern._priceCategoryPacked(Y) = Cmmn_ChrToInt(A(Z))
            Y -= 1
        End If
        For Y = Y To 0 Step -1
            pvFieldsIntern._priceCategoryPacked(Y) = 0
        Next Y
        pvFieldsIntern.z_071_cgbenutzerkat_nullable = 0
        A = pvFields.UserCategory.ToString("F0")
        If A(0) = "-" Then
            S = 13
        Else
            S = 12
        End If
        Z = A.Length - 1
        Do While Z >= 0
            If Not Cmmn_IsDigit(A(Z)) Then
                A = A.Remove(Z, 1)
            End If
            Z -= 1
        Loop
        Y = 2
        B = Cmmn_ChrToInt(A(A.Length - 1))
        pvFieldsIntern._userCategoryPacked(3) = S + (B * 16)
        Z = A.Length - 2
        Do While Z > 0 And Y >= 0
            D = Cmmn_ChrToInt(A(Z))
            B = Cmmn_ChrToInt(A(Z - 1))
            pvFieldsIntern._userCategoryPacked(Y) = D + (B * 16)
            Y -= 1 : Z -= 2
        Loop
        If Z >= 0 And Y >= 0 Then
            pvFieldsIntern._userCategoryPacked(Y) = Cmmn_ChrToInt(A(Z))
            Y -= 1
        End If
        For Y = Y To 0 Step -1
            pvFieldsIntern._userCategoryPacked(Y) = 0
        Next Y
        pvFieldsIntern.z_076_cgkostenstellennr_nullable = 0
        ' The cost-center number is packed exactly like the two category numbers above it.
        A = pvFields.fldcgkostenstellennr.ToString("F0")
        If A(0) = "-" Then
            S = 13
        Else
            S = 12
        End If
        Z = A.Length - 1
        Do While Z >= 0
            If Not Cmmn_IsDigit(A(Z)) Then
                A = A.Remove(Z, 1)
            End If
            Z -= 1
        Loop
        Y = 2
        B = Cmmn_ChrToInt(A(A.Length - 1))
        pvFieldsIntern._costCenterPacked(3) = S + (B * 16)
        Z = A.Length - 2
        Do While Z > 0 And Y >= 0
            D = Cmmn_ChrToInt(A(Z))
            B = Cmmn_ChrToInt(A(Z - 1))
            pvFieldsIntern._costCenterPacked(Y) = D + (B * 16)
            Y -= 1 : Z -= 2
        Loop
        If Z >= 0 And Y >= 0 Then
            pvFieldsIntern._costCenterPacked(Y) = Cmmn_ChrToInt(A(Z))
            Y -= 1
        End If
        For Y = Y To 0 Step -1
            pvFieldsIntern._costCenterPacked(Y) = 0
        Next Y
        pvFieldsIntern.z_081_filler_nullable = 0
        ' The filler is padded to its 39 characters in the same way as the name.
        pvFieldsIntern._fillerPadded = pvFields.fldfiller.PadRight(39).ToCharArray
        ' With fDeleteOld True, StructureToPtr first runs cleanup on the old contents at pPtr2.
        ' This layout holds only inline arrays and bytes, so there are no pointers there to
        ' release.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, _
                                                        pPtr2, _
                                                        True)
    End Sub

    ''' <summary>
    ''' Opens the file at pvDataPath with operation 0. Mode goes in as the key number, and ClientId
    ''' is passed to BTRCALLID. The path travels in a null-terminated key buffer and the owner name,
    ''' if any, in a null-terminated data buffer. Both buffers are freed after the call, and the
    ''' position block filled by a successful open is the one later calls use.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes,
                                        ByVal ClientId() As Byte) As Short
        Dim TmpCId As String = pvDataPath & Cmmn_GetChar(32)
        Dim OwnerLen As Short
        Dim TmpIntP As IntPtr
        ' The path is extended by one character from Cmmn_GetChar(32), one byte is added to the
        ' length, and the terminator is written at PathLen - 2, over that added character. For a
        ' 10-byte path, the string has 11 bytes and PathLen is 12; 11 bytes are copied and offset
        ' 10 becomes 0.
        Dim PathLen As Short = Text.Encoding.Default.GetByteCount(TmpCId) + 1
        Dim TmpPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(PathLen)
        ' A blank or all-space owner sends no data buffer and length 0. Otherwise the length is
        ' the name's character count plus one for the terminator, which is written at OwnerLen -
        ' 1.
        If pvOwnerName.Trim.Length = 0 Then
            OwnerLen = 0
            TmpIntP = IntPtr.Zero
        Else
            OwnerLen = pvOwnerName.Length + 1
            TmpIntP = Runtime.InteropServices.Marshal.AllocHGlobal(OwnerLen)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, TmpIntP, OwnerLen - 1)
            Cmmn_WriteByte(TmpIntP, OwnerLen - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(TmpCId), 0, TmpPtr, PathLen - 1)
        Cmmn_WriteByte(TmpPtr, PathLen - 2, 0)
        ' The key buffer length is given as 255 whatever the path length, and the open mode
        ' travels in the key-number argument.
        btrOpen = Func.BTRCALLID(0, pvPB, TmpIntP, OwnerLen, TmpPtr, 255, Mode, ClientId)
        ' The owner buffer exists only when OwnerLen > 0, matching the branch above, so only then
        ' is it freed.
        If OwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(TmpIntP)
        Runtime.InteropServices.Marshal.FreeHGlobal(TmpPtr)
    End Function
    ''' <summary>
    ''' Same steps as the overload above, but calls BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim TmpCId As String = pvDataPath & Cmmn_GetChar(32)
        Dim OwnerLen As Short
        Dim TmpIntP As IntPtr
        Dim PathLen As Short = Text.Encoding.Default.GetByteCount(TmpCId) + 1
        Dim TmpPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(PathLen)
        If pvOwnerName.Trim.Length = 0 Then
            OwnerLen = 0
            TmpIntP = IntPtr.Zero
        Else
            OwnerLen = pvOwnerName.Length + 1
            TmpIntP = Runtime.InteropServices.Marshal.AllocHGlobal(OwnerLen)
            Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvOwnerName), 0, TmpIntP, OwnerLen - 1)
            Cmmn_WriteByte(TmpIntP, OwnerLen - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(TmpCId), 0, TmpPtr, PathLen - 1)
        Cmmn_WriteByte(TmpPtr, PathLen - 2, 0)
        btrOpen = Func.BTRCALL(0, pvPB, TmpIntP, OwnerLen, TmpPtr, 255, Mode)
        If OwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(TmpIntP)
        Runtime.InteropServices.Marshal.FreeHGlobal(TmpPtr)
    End Function

    ''' <summary>
    ''' Operation 1 with no data or key buffer. Only the position block identifies the file to
    ''' close.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClose() As Short
        btrClose = Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function


    ''' <summary>
    ''' Packs pvFields into a new 121-byte buffer and inserts it with operation 2. On status 0 with
    ''' a key number of 0 or more, the key buffer is decoded into Keys; NoCurrencyChange skips that
    ''' step. Try/Finally frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName,
                                          ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DBufPtr)
            btrInsert = Func.BTRCALLID(2, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
            ' Fields is not reloaded after an insert. Only Keys can change here, and only on
            ' success.
            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(KBufPtr, Key_nr)
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
            Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same insert without a client id, with the same packing, key read-back and cleanup.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DBufPtr)
            btrInsert = Func.BTRCALL(2, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso btrInsert = 0 Then
                KBtoVar(KBufPtr, Key_nr)
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
            Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the current record with operation 3 from the values in pvFields. It uses the same
    ''' buffers, key read-back rule and Try/Finally cleanup as btrInsert. The record changed is the
    ''' one held in the position block, so it must have been read first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName,
                                          ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DBufPtr)
            btrUpdate = Func.BTRCALLID(3, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(KBufPtr, Key_nr)
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
            Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same update without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(DBufPtr)
            btrUpdate = Func.BTRCALL(3, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso btrUpdate = 0 Then
                KBtoVar(KBufPtr, Key_nr)
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
            Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4 sends no buffers. The record removed is the current one held in the position
    ''' block.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        btrDelete = Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function


    ''' <summary>
    ''' Convenience overloads pass NoRecordLock, so the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Allocates a 121-byte data buffer and a key buffer, lets VartoKB write the key for Key_nr,
    ''' and calls operation 5 plus the lock bias. On status 0 the record goes into Fields and the
    ''' returned key into Keys. On any other status both keep their earlier values. Both buffers are
    ''' freed after the call.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        ' CType narrows the enum-plus-integer sum to the Short the call takes. With
        ' Multiple_Wait_Record_Lock, the code sent is 300 + 5 = 305.
        btrGetEqual = Func.BTRCALLID(CType(Lock_Bias + 5, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    ''' <summary>
    ''' Same lookup without a client id. It is also what the one-argument overload reaches through
    ''' NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetEqual = Func.BTRCALL(CType(Lock_Bias + 5, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function


    ''' <summary>
    ''' Operation 6 plus the lock bias. The key buffer is filled by VartoKB before the call and
    ''' decoded by KBtoVar on success, as in btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    ''' <summary>
    ''' Same step without a client id. The key buffer is new on each call, so the next key comes
    ''' from what VartoKB writes, not from the engine's previous answer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetNext = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a
    ''' pbKBL-byte buffer is allocated, filled by VartoKB and handed back through the ByRef
    ''' argument. Later calls pass the same pointer, so the engine receives the key it returned last
    ''' time. This method never frees that buffer, so the caller owns it and must release it with
    ''' FreeHGlobal. Keys is not updated in these overloads.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        Else
            ' An existing buffer is passed as it is, without VartoKB, so whatever the caller or
            ' the engine left in it is what the engine receives.
            btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    ''' <summary>
    ''' Same ByRef key-buffer handling without a client id. Only the data buffer is freed here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        Else
            btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr,
                                           ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName,
                                           ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 plus the lock bias. Otherwise it behaves like btrGetNext, with VartoKB before
    ''' the call and KBtoVar after success.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same ByRef key-buffer handling as the btrGetNext overload taking KeyBuffer: allocated when
    ''' Zero, then reused, and left for the caller to free. Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        Else
            btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        Else
            btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, DBufPtr, DataBufLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(DBufPtr, DataBufLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr,
                                               ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName,
                                               ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias. The key written by VartoKB is the value to search above, and
    ''' on success Fields and Keys receive the record found.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks,
                                              ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetGreater = Func.BTRCALLID(CType(Lock_Bias + 8, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetGreater = Func.BTRCALL(CType(Lock_Bias + 8, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName,
                                              ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same buffer handling and success rule as
    ''' btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks,
                                                         ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALLID(CType(Lock_Bias + 9, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALL(CType(Lock_Bias + 9, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName,
                                                         ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias. On status 0 Fields and Keys take the record and key found
    ''' below the key VartoKB wrote.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks,
                                               ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetLessThan = Func.BTRCALLID(CType(Lock_Bias + 10, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetLessThan = Func.BTRCALL(CType(Lock_Bias + 10, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName,
                                               ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function


    ''' <summary>
    ''' Operation 11 plus the lock bias, handled like btrGetLessThan.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks,
                                                      ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALLID(CType(Lock_Bias + 11, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALL(CType(Lock_Bias + 11, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName,
                                                      ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus the lock bias. VartoKB is not called because no key value is needed, but a
    ''' key buffer is still passed so KBtoVar can decode the key the engine returns.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALLID(CType(Lock_Bias + 12, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALL(CType(Lock_Bias + 12, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                            ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus the lock bias, handled like btrGetFirst: no key is written, and the
    ''' returned key is decoded on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALLID(CType(Lock_Bias + 13, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALL(CType(Lock_Bias + 13, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
            KBtoVar(KBufPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1; there is no ClientId overload. On status 0, the first ten
    ''' bytes of the data buffer go into pvStatInfo. Record length and page size are 16-bit values
    ''' at offsets 0 and 2, the index count and file version are single bytes at 4 and 5, and the
    ''' record count is a 32-bit value at 6.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetStat = Func.BTRCALL(15, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, -1)
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(DBufPtr, 0)
        End If
        ' Each field is guarded by the same status check, so a failed call leaves every earlier
        ' value in pvStatInfo.
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(DBufPtr, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(DBufPtr, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(DBufPtr, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(DBufPtr, 6)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function

    ''' <summary>
    ''' Writes pvDirectory as a null-terminated string in Encoding.Default bytes. For a 12-byte
    ''' directory, the buffer has 13 bytes and the terminator sits at offset 12. An empty directory
    ''' sends a single zero byte.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim DirPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, DirPtr, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(DirPtr, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        ' Set Directory needs no open file, so no position block is sent. pvDirectory is written
        ' null-terminated into the key buffer.
        btrSetDirectory = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, DirPtr, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(DirPtr)
    End Function
    ''' <summary>
    ''' Same as above without a client id. The allocation, the copy and the terminator offset all
    ''' use the same Encoding.Default byte count, so they agree.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim DirPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, DirPtr, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(DirPtr, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, DirPtr, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(DirPtr)
    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr as the key number. On status 0, the null-terminated ANSI
    ''' string left in the key buffer replaces pvDirectory. Otherwise Directory keeps its value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short,
                                                ByVal ClientId() As Byte) As Short
        Dim DirPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, DirPtr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(DirPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DirPtr)
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim DirPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, DirPtr, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(DirPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DirPtr)
    End Function

    ''' <summary>
    ''' Operation 22 writes the current record's position into the buffer at Position, given as four
    ''' bytes long, so the caller must supply at least four writable bytes.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr,
                                               ByVal ClientId() As Byte) As Short
        btrGetPosition = Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Copies the four-byte position at Position into the start of the data buffer, then calls
    ''' operation 23 plus the lock bias with Key_nr. The record comes back in the same buffer, and
    ''' DBtoStruct reads it on status 0. Keys is not updated here.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The data buffer doubles as input: its first four bytes must hold the position before the
        ' call, typically one taken from btrGetPosition.
        Cmmn_WriteInt32(DBufPtr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALLID(CType(Lock_Bias + 23, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(DBufPtr, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALL(CType(Lock_Bias + 23, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias, with no key buffer and key number 0. Only Fields changes on
    ''' success; Keys is never touched by the step methods.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepNext = Func.BTRCALLID(CType(Lock_Bias + 24, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepNext = Func.BTRCALL(CType(Lock_Bias + 24, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 27 with UnlockKey as the key number. When Position is given, its four bytes are
    ''' sent as the data buffer. IntPtr.Zero sends no data buffer, with length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock,
                                          ByVal Position As IntPtr,
                                          ByVal ClientId() As Byte) As Short
        Dim LenBufLen As Short
        If Position = IntPtr.Zero Then
            LenBufLen = 0
        Else
            LenBufLen = 4
        End If
        btrUnlock = Func.BTRCALLID(27, pvPB, Position, LenBufLen, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock,
                                          ByVal Position As IntPtr) As Short
        Dim LenBufLen As Short
        If Position = IntPtr.Zero Then
            LenBufLen = 0
        Else
            LenBufLen = 4
        End If
        btrUnlock = Func.BTRCALL(27, pvPB, Position, LenBufLen, IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 with no buffers, acting on the file held in the position block.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias. Like btrStepNext, it uses no key buffer and fills only
    ''' Fields on success.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks,
                                             ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepFirst = Func.BTRCALLID(CType(Lock_Bias + 33, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepFirst = Func.BTRCALL(CType(Lock_Bias + 33, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias, handled like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepLast = Func.BTRCALLID(CType(Lock_Bias + 34, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepLast = Func.BTRCALL(CType(Lock_Bias + 34, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias, handled like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks,
                                                ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepPrevious = Func.BTRCALLID(CType(Lock_Bias + 35, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        btrStepPrevious = Func.BTRCALL(CType(Lock_Bias + 35, Short), pvPB, DBufPtr, DataBufLen, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Inserts the records in pvFieldsExtr in one call with operation 40, after VartoDB_ext fills
    ''' the data buffer. The first 16-bit value of the buffer is then stored as AmountInserted
    ''' whatever the status. The key buffer is decoded into Keys only on status 0 with a key number
    ''' of 0 or more.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName,
                                                  ByVal ClientId() As Byte) As Short
        ' 123 bytes per record plus 2, so three records need 371 bytes. The result must fit a
        ' Short: 266 records (32720 bytes) is the most that fits, and at 267 the total of 32843
        ' overflows the conversion.
        Dim DataBufLen As Short = 123 * pvFieldsExtr.Length + 2
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(DBufPtr)
        btrInsertExtended = Func.BTRCALLID(40, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(KBufPtr, Key_nr)
        End If
        ' Read before the buffers are freed; after FreeHGlobal the count could not be taken from
        ' DBufPtr.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DBufPtr, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim DataBufLen As Short = 123 * pvFieldsExtr.Length + 2
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(DBufPtr)
        btrInsertExtended = Func.BTRCALL(40, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then
            KBtoVar(KBufPtr, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DBufPtr, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function

    ''' <summary>
    ''' Writes Percentage as a 16-bit value at the start of the data buffer and calls operation 44
    ''' plus the lock bias. On status 0 the returned record replaces Fields; Keys is not touched.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Short,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(DBufPtr, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(CType(Lock_Bias + 44, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Short,
                                                   ByVal Lock_Bias As RecordLocks) As Short
        Dim DataBufLen As Short = 121
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(DBufPtr, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(CType(Lock_Bias + 44, Short), pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then
            DBtoStruct(DBufPtr, DataBufLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Short,
                                                   ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer and the key written by VartoKB. On status 0, the
    ''' 16-bit value at offset 0 comes back through Percentage. Otherwise Percentage keeps the
    ''' caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName,
                                                  ByRef Percentage As Short,
                                                  ByVal ClientId() As Byte) As Short
        Dim DataBufLen As Short = 4
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrFindPercentage = Func.BTRCALLID(45, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(DBufPtr, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName,
                                                  ByRef Percentage As Short) As Short
        Dim DataBufLen As Short = 4
        Dim DBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(DataBufLen)
        Dim KBufPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(KBufPtr, Key_nr)
        btrFindPercentage = Func.BTRCALL(45, pvPB, DBufPtr, DataBufLen, KBufPtr, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(DBufPtr, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(KBufPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(DBufPtr)
    End Function

End Class
