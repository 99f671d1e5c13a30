' Maps one 80-byte record layout onto .NET values and wraps the record-manager operations made
' through Func.BTRCALL and Func.BTRCALLID for a single data file. Writes take this path: Fields,
' then StructtoDB, then an unmanaged buffer, then the call. Reads take the reverse path: the call,
' then DBtoStruct, then Fields, where the fld properties and FieldsClass change events expose the
' values. Every call on the file passes the same pvPB array, so one instance handles one file.
' btrOpen is the call that first sends that array together with the file name. Overloads taking
' ClientId go through BTRCALLID and the rest through BTRCALL, otherwise unchanged. Buffers a
' method allocates are freed before it returns normally, except key buffers handed back by the
' KeyBuffer overloads.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports System.Globalization
Imports lybtrcom

Partial Public Class tblkafastsql
    ''' <summary>
    ''' 128-byte array passed as the second argument of every call on the file, from btrOpen through
    ''' btrClose. It is one field per instance, so all record, step and lock calls of an instance
    ''' share whatever state it carries between calls, and working on two files needs two instances.
    ''' btrSetDirectory and btrGetDirectory pass Nothing in its place and so do not depend on an
    ''' open file.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of 255 sent with every key buffer, and the size each method allocates for its own key
    ''' buffer. A buffer the caller passes to a KeyBuffer overload is sent with this same length, so
    ''' it must be at least 255 bytes long.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvStBld As New StringBuilder
    Private pvPtr As System.IntPtr
    Private pvPtr2 As System.IntPtr
    Private pvGC As GCHandle
    Private pvaBt(38) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Full path of the data file that btrOpen sends. The DataPath constructors keep only the file
    ''' name part of this default and place it under the given folder. The DataPath property
    ''' replaces the whole path instead.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafastsql.mkd"
    ''' <summary>
    ''' Input of btrSetDirectory and output of a successful btrGetDirectory. It must not be Nothing
    ''' when btrSetDirectory runs, because Encoding.GetByteCount throws on a null string.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Sent by btrOpen only when it holds non-blank text; empty or white-space-only means no owner
    ''' buffer at all. A Nothing value makes btrOpen throw at its Trim call.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct. When True, the key and filler texts of a read record lose leading
    ''' and trailing white space. StructtoDB pads them back to 4 and 39 characters, so trimming does
    ''' not change what a later write stores.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Values of the current record. DBtoStruct writes into it after each successful read, and
    ''' StructtoDB reads from it before insert or update. The fld pass-through properties and Fields
    ''' all reach this one object, so replacing it through Fields redirects all of them.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended, assigned through Fields_ext. It starts as Nothing, and
    ''' btrInsertExtended reads its Length before anything else, so it must be assigned before that
    ''' call.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Byte image of one 80-byte record, packed with no gaps. The key sits at offsets 0–3. Each
    ''' numeric then has a flag byte followed by its packed bytes: 3 bytes for the four mwpr fields
    ''' at 5, 9, 13 and 17, and 1 byte for the ten others at 21, 23 and so on up to 39. Last come a
    ''' flag byte at 40 and 39 filler characters at 41–79. The number in each z_ name is that flag
    ''' byte's offset, and Ansi marshaling stores each Char as one byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=80, CharSet:=CharSet.Ansi)> Friend Structure FieldsClass_priv
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend KeyChars() As Char
        Friend z_004_fastmwpr1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Mwpr1Packed() As Byte
        Friend z_008_fastmwpr2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Mwpr2Packed() As Byte
        Friend z_012_fastmwpr3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Mwpr3Packed() As Byte
        Friend z_016_fastmwpr4_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Mwpr4Packed() As Byte
        Friend z_020_fastbsmw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BsmwPacked() As Byte
        Friend z_022_fastbsbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BsbdPacked() As Byte
        Friend z_024_fastpemw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PemwPacked() As Byte
        Friend z_026_fastpebd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PebdPacked() As Byte
        Friend z_028_fastevmw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EvmwPacked() As Byte
        Friend z_030_fastevbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EvbdPacked() As Byte
        Friend z_032_fastkumw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend KumwPacked() As Byte
        Friend z_034_fastkubd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend KubdPacked() As Byte
        Friend z_036_fastaimw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AimwPacked() As Byte
        Friend z_038_fastaibd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AibdPacked() As Byte
        Friend z_040_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=39)> Friend FillerChars() As Char
        ''' <summary>
        ''' Gives each packed array its declared length. StructtoDB stores into these arrays by
        ''' index, so an insert or update before the first read would fail on a Nothing array
        ''' without this. KeyChars and FillerChars are not sized here, because StructtoDB assigns
        ''' them whole new arrays.
        ''' </summary>
        Friend Sub initi()
            ReDim Mwpr1Packed(2)
            ReDim Mwpr2Packed(2)
            ReDim Mwpr3Packed(2)
            ReDim Mwpr4Packed(2)
            ReDim BsmwPacked(0)
            ReDim BsbdPacked(0)
            ReDim PemwPacked(0)
            ReDim PebdPacked(0)
            ReDim EvmwPacked(0)
            ReDim EvbdPacked(0)
            ReDim KumwPacked(0)
            ReDim KubdPacked(0)
            ReDim AimwPacked(0)
            ReDim AibdPacked(0)
        End Sub
    End Structure
    ''' <summary>
    ''' Staging copy between the unmanaged record buffer and pvFields, shared by DBtoStruct and
    ''' StructtoDB. After a read it keeps that record's bytes until the next StructtoDB, which
    ''' overwrites every member.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Decodes the 80 bytes at pPtr1 into pvFields. Each numeric is packed decimal, with two digit
    ''' nibbles per byte and the sign in the low nibble of the last byte: hex D means negative, and
    ''' any other value is taken as positive. pDBL is not read, so the decode length is fixed by the
    ''' structure, not by the caller. Writing goes through the FieldsClass setters, so
    ''' PropertyChanged fires only for fields whose value differs from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As System.IntPtr, ByVal pDBL As Int16)
        Dim myField As Int32
        Dim myByte As Int32
        Dim mySB3 As StringBuilder
        Dim mySB1 As Int32
        ' PtrToStructure builds a fresh structure with arrays of the declared lengths, replacing
        ' the arrays that initi created.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        If pvTrimStrings Then
            ' Key characters come from offsets 0–3. With trimming on, a stored key "AB" followed
            ' by two spaces comes back as "AB".
            pvFields.fldfastkey = (New String(pvFieldsIntern.KeyChars)).Trim  'field key is an alphanumeric
        Else
            pvFields.fldfastkey = New String(pvFieldsIntern.KeyChars) 'field key is an alphanumeric
        End If
        ' Builds the five digits of the 3-byte field from right to left. First comes the high
        ' nibble of byte 2, since its low nibble is the sign, then the nibbles of bytes 1 and 0.
        mySB3 = New StringBuilder(3)
        ' The masked value is a multiple of 16, so dividing by 16 gives a whole digit before CInt.
        ' Hex 4C yields 4.
        mySB1 = CInt((pvFieldsIntern.Mwpr1Packed(2) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        ' myByte 2 and 3 map to bytes 1 and 0 through 3 − myByte. Each Insert at position 0 pushes
        ' earlier digits right, low nibble first and then high nibble. Bytes 01 23 4C produce the
        ' string 01234.
        For myByte = 2 To 3
            myField = pvFieldsIntern.Mwpr1Packed(3 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        ' The separator goes after the third digit, so the field holds three integer digits and
        ' two decimals: 01234 becomes 012.34 and parses to 12.34. The separator is taken from the
        ' current culture, and Parse uses that same culture, so both steps agree on the separator.
        pvFields.fldfastmwpr1 = Decimal.Parse(mySB3.Insert(3, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        mySB1 = pvFieldsIntern.Mwpr1Packed(2) And &HF
        ' Only a sign nibble of hex D negates. Bytes 01 23 4D give −12.34, while C or any other
        ' nibble leaves the value positive.
        If mySB1 = &HD Then
            pvFields.fldfastmwpr1 = Decimal.Negate(pvFields.fldfastmwpr1)
        End If
        ' Same five-digit decode as fldfastmwpr1, here for the bytes at offsets 9–11.
        mySB3 = New StringBuilder(3)
        mySB1 = CInt((pvFieldsIntern.Mwpr2Packed(2) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 3
            myField = pvFieldsIntern.Mwpr2Packed(3 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastmwpr2 = Decimal.Parse(mySB3.Insert(3, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        mySB1 = pvFieldsIntern.Mwpr2Packed(2) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastmwpr2 = Decimal.Negate(pvFields.fldfastmwpr2)
        End If
        ' Same five-digit decode, for the bytes at offsets 13–15.
        mySB3 = New StringBuilder(3)
        mySB1 = CInt((pvFieldsIntern.Mwpr3Packed(2) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 3
            myField = pvFieldsIntern.Mwpr3Packed(3 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastmwpr3 = Decimal.Parse(mySB3.Insert(3, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        mySB1 = pvFieldsIntern.Mwpr3Packed(2) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastmwpr3 = Decimal.Negate(pvFields.fldfastmwpr3)
        End If
        ' Same five-digit decode, for the bytes at offsets 17–19.
        mySB3 = New StringBuilder(3)
        mySB1 = CInt((pvFieldsIntern.Mwpr4Packed(2) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 3
            myField = pvFieldsIntern.Mwpr4Packed(3 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastmwpr4 = Decimal.Parse(mySB3.Insert(3, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        mySB1 = pvFieldsIntern.Mwpr4Packed(2) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastmwpr4 = Decimal.Negate(pvFields.fldfastmwpr4)
        End If
        ' A one-byte field holds a single digit in the high nibble and the sign in the low nibble,
        ' so 7C reads as 7 and 3D as −3. The loop from 2 To 1 never runs because its start is past
        ' its end, and no separator is inserted. These fields are therefore whole numbers from −9
        ' to 9.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.BsmwPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.BsmwPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastbsmw = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.BsmwPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastbsmw = Decimal.Negate(pvFields.fldfastbsmw)
        End If
        ' Same one-digit decode for the byte at offset 23.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.BsbdPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.BsbdPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastbsbd = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.BsbdPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastbsbd = Decimal.Negate(pvFields.fldfastbsbd)
        End If
        ' Same one-digit decode for the byte at offset 25.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.PemwPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.PemwPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastpemw = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.PemwPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastpemw = Decimal.Negate(pvFields.fldfastpemw)
        End If
        ' Same one-digit decode for the byte at offset 27.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.PebdPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.PebdPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastpebd = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.PebdPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastpebd = Decimal.Negate(pvFields.fldfastpebd)
        End If
        ' Same one-digit decode for the byte at offset 29.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.EvmwPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.EvmwPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastevmw = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.EvmwPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastevmw = Decimal.Negate(pvFields.fldfastevmw)
        End If
        ' Same one-digit decode for the byte at offset 31.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.EvbdPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.EvbdPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastevbd = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.EvbdPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastevbd = Decimal.Negate(pvFields.fldfastevbd)
        End If
        ' Same one-digit decode for the byte at offset 33.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.KumwPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.KumwPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastkumw = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.KumwPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastkumw = Decimal.Negate(pvFields.fldfastkumw)
        End If
        ' Same one-digit decode for the byte at offset 35.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.KubdPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.KubdPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastkubd = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.KubdPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastkubd = Decimal.Negate(pvFields.fldfastkubd)
        End If
        ' Same one-digit decode for the byte at offset 37.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.AimwPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.AimwPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastaimw = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.AimwPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastaimw = Decimal.Negate(pvFields.fldfastaimw)
        End If
        ' Same one-digit decode for the byte at offset 39, the last numeric in the record.
        mySB3 = New StringBuilder(1)
        mySB1 = CInt((pvFieldsIntern.AibdPacked(0) And &HF0) / 16)
        mySB3.Insert(0, mySB1)
        For myByte = 2 To 1
            myField = pvFieldsIntern.AibdPacked(1 - myByte)
            mySB1 = myField And &HF
            mySB3.Insert(0, mySB1)
            mySB1 = CInt((myField And &HF0) / 16)
            mySB3.Insert(0, mySB1)
        Next
        pvFields.fldfastaibd = Decimal.Parse(mySB3.ToString)
        mySB1 = pvFieldsIntern.AibdPacked(0) And &HF
        If mySB1 = &HD Then
            pvFields.fldfastaibd = Decimal.Negate(pvFields.fldfastaibd)
        End If
        ' Filler comes from offsets 41–79. With trimming on, a filler of only spaces comes back as
        ' an empty string.
        If pvTrimStrings Then
            pvFields.fldfiller = (New String(pvFieldsIntern.FillerChars)).Trim  'field filler is an alphanumeric
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars) 'field filler is an alphanumeric
        End If
    End Sub
    ''' <summary>
    ''' Reverse of DBtoStruct: encodes pvFields into pvFieldsIntern and copies the result to the
    ''' memory at pPtr2, which must hold at least 80 bytes. Every flag byte is set to 0. For each
    ''' numeric, the value is formatted as text and the sign is chosen from a leading minus.
    ''' Non-digits are then removed, and the digits are packed two per byte from the right, with the
    ''' last digit sharing the final byte with the sign nibble.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As System.IntPtr)
        Dim myField As Int32
        Dim myByte As Int32
        Dim mySb4 As String
        Dim myReg1 As Integer
        Dim myReg2 As Integer
        Dim myReg3 As Integer
        ' PadRight(4) turns a shorter key into exactly four space-filled characters, matching the
        ' four-character array. A key of Nothing throws here. FieldsClass lets a non-empty key be
        ' set to Nothing, but setting Nothing over an empty key keeps it empty, because VB
        ' compares the two as equal.
        pvFieldsIntern.KeyChars = pvFields.fldfastkey.PadRight(4).ToCharArray    'field key is a string
        pvFieldsIntern.z_004_fastmwpr1_nullable = 0
        ' F2 rounds to two decimals, so the packed field always gets two decimal digits: 12.3
        ' becomes the text 12.30 and later the digits 1230.
        mySb4 = pvFields.fldfastmwpr1.ToString("F2")
        ' A leading minus selects sign nibble D, otherwise C. The minus itself is then removed
        ' along with the decimal separator by the scan below.
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        ' Scans from the end so that Remove does not shift characters that are still to be
        ' checked. Every character for which Translate.Cmmn_IsDigit returns False is dropped.
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        ' myField is the next packed byte to fill. It starts at 1 because byte 2 takes the last
        ' digit together with the sign.
        myField = 1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        ' The last digit goes into the high nibble and the sign into the low one: last digit 4
        ' with sign C gives 4C.
        pvFieldsIntern.Mwpr1Packed(2) = CByte(myReg3 + (myReg1 * 16))
        ' Walks the remaining digits in pairs from the right, each pair filling one byte with the
        ' left digit high. For the digits 1234, byte 1 becomes 23, then myByte reaches 0 and the
        ' loop exits.
        For myByte = mySb4.Length - 2 To 0 Step -2
            ' At myByte 0 the digit has no left partner, so it is left for the single-digit step
            ' below. The myField test stops the loop once bytes 1 and 0 are both filled.
            If myByte <= 0 Then Exit For
            If myField < 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.Mwpr1Packed(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        ' Stores a leftover single digit in the low nibble of the next free byte: for 1234 this
        ' puts 01 in byte 0, giving 01 23 4C. When the digits paired evenly, myByte ends at −1 and
        ' nothing is written.
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.Mwpr1Packed(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        ' Zeroes the bytes still unfilled. For 5.00 the digits 500 fill only bytes 2 and 1 (0C and
        ' 50), so byte 0 becomes 00. With six or more digits, that is magnitude 1000 and above,
        ' the leading digits are dropped: 1234.56 is stored as 23 45 6C and reads back as 234.56.
        For myField = myField To 0 Step -1
            pvFieldsIntern.Mwpr1Packed(myField) = 0
        Next
        ' Same three-byte encoding for fldfastmwpr2, with the same range of below 1000 in
        ' magnitude.
        pvFieldsIntern.z_008_fastmwpr2_nullable = 0
        mySb4 = pvFields.fldfastmwpr2.ToString("F2")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = 1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.Mwpr2Packed(2) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField < 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.Mwpr2Packed(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.Mwpr2Packed(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.Mwpr2Packed(myField) = 0
        Next
        ' Same three-byte encoding for fldfastmwpr3.
        pvFieldsIntern.z_012_fastmwpr3_nullable = 0
        mySb4 = pvFields.fldfastmwpr3.ToString("F2")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = 1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.Mwpr3Packed(2) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField < 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.Mwpr3Packed(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.Mwpr3Packed(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.Mwpr3Packed(myField) = 0
        Next
        ' Same three-byte encoding for fldfastmwpr4.
        pvFieldsIntern.z_016_fastmwpr4_nullable = 0
        mySb4 = pvFields.fldfastmwpr4.ToString("F2")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = 1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.Mwpr4Packed(2) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField < 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.Mwpr4Packed(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.Mwpr4Packed(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.Mwpr4Packed(myField) = 0
        Next
        pvFieldsIntern.z_020_fastbsmw_nullable = 0
        ' F0 rounds to a whole number. After rounding, only values between −9 and 9 fit,
        ' because the field is one byte holding one digit and the sign: 7 becomes 7C and −3
        ' becomes 3D.
        mySb4 = pvFields.fldfastbsmw.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        ' myField starts at −1, so the pair loop exits at once. With one digit, myByte is left
        ' at −1 and the write after the loop is skipped. With more digits, myField −1 skips
        ' that write as well, so only the last digit is kept.
        myField = -1
        ' For 12 the last digit 2 is taken, so the byte becomes 2C; a value of 0 gives 0C.
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.BsmwPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.BsmwPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.BsmwPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        ' myField is still −1 here, so this loop does not run and the byte written above stays as
        ' it is.
        For myField = myField To 0 Step -1
            pvFieldsIntern.BsmwPacked(myField) = 0
        Next
        pvFieldsIntern.z_022_fastbsbd_nullable = 0
        ' Same one-digit encoding for fldfastbsbd, stored at offset 23.
        mySb4 = pvFields.fldfastbsbd.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.BsbdPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.BsbdPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.BsbdPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.BsbdPacked(myField) = 0
        Next
        pvFieldsIntern.z_024_fastpemw_nullable = 0
        ' Same one-digit encoding for fldfastpemw, stored at offset 25.
        mySb4 = pvFields.fldfastpemw.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.PemwPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.PemwPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.PemwPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.PemwPacked(myField) = 0
        Next
        pvFieldsIntern.z_026_fastpebd_nullable = 0
        ' Same one-digit encoding for fldfastpebd, stored at offset 27.
        mySb4 = pvFields.fldfastpebd.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.PebdPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.PebdPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.PebdPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.PebdPacked(myField) = 0
        Next
        pvFieldsIntern.z_028_fastevmw_nullable = 0
        ' Same one-digit encoding for fldfastevmw, stored at offset 29.
        mySb4 = pvFields.fldfastevmw.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.EvmwPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.EvmwPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.EvmwPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.EvmwPacked(myField) = 0
        Next
        pvFieldsIntern.z_030_fastevbd_nullable = 0
        ' Same one-digit encoding for fldfastevbd, stored at offset 31.
        mySb4 = pvFields.fldfastevbd.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.EvbdPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.EvbdPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.EvbdPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.EvbdPacked(myField) = 0
        Next
        pvFieldsIntern.z_032_fastkumw_nullable = 0
        ' Same one-digit encoding for fldfastkumw, stored at offset 33.
        mySb4 = pvFields.fldfastkumw.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.KumwPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.KumwPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.KumwPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.KumwPacked(myField) = 0
        Next
        pvFieldsIntern.z_034_fastkubd_nullable = 0
        ' Same one-digit encoding for fldfastkubd, stored at offset 35.
        mySb4 = pvFields.fldfastkubd.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.KubdPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.KubdPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.KubdPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.KubdPacked(myField) = 0
        Next
        pvFieldsIntern.z_036_fastaimw_nullable = 0
        ' Same one-digit encoding for fldfastaimw, stored at offset 37.
        mySb4 = pvFields.fldfastaimw.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.AimwPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.AimwPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.AimwPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.AimwPacked(myField) = 0
        Next
        pvFieldsIntern.z_038_fastaibd_nullable = 0
        ' Same one-digit encoding for fldfastaibd, stored at offset 39.
        mySb4 = pvFields.fldfastaibd.ToString("F0")
        If (mySb4(0) = "-") Then
            myReg3 = &HD
        Else
            myReg3 = &HC
        End If
        For myByte = mySb4.Length - 1 To 0 Step -1
            If (Not Translate.Cmmn_IsDigit(mySb4(myByte))) Then
                mySb4 = mySb4.Remove(myByte, 1)
            End If
        Next
        myField = -1
        myReg1 = Translate.Cmmn_ChrToInt(mySb4(mySb4.Length - 1))
        pvFieldsIntern.AibdPacked(0) = CByte(myReg3 + (myReg1 * 16))
        For myByte = mySb4.Length - 2 To 0 Step -2
            If myByte <= 0 Then Exit For
            If myField <= 0 Then Exit For
            myReg2 = Translate.Cmmn_ChrToInt(mySb4(myByte))
            myReg1 = Translate.Cmmn_ChrToInt(mySb4(myByte - 1))
            pvFieldsIntern.AibdPacked(myField) = CByte(myReg2 + (myReg1 * 16))
            myField = myField - 1
        Next
        If (myByte >= 0) AndAlso (myField >= 0) Then
            pvFieldsIntern.AibdPacked(myField) = CType(Translate.Cmmn_ChrToInt(mySb4(myByte)), Byte)
            myField = myField - 1
        End If
        For myField = myField To 0 Step -1
            pvFieldsIntern.AibdPacked(myField) = 0
        Next
        pvFieldsIntern.z_040_filler_nullable = 0
        ' Filler is padded to the 39 declared characters. Like the key, a Nothing value throws at
        ' PadRight.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(39).ToCharArray    'field filler is a string
        ' Copies the finished image to pPtr2. Each Char is marshaled as one byte, so the whole
        ' structure is the 80 bytes the callers allocate.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Every constructor calls initi so that the packed arrays exist before the first StructtoDB.
    ''' Otherwise the instance starts with the default path and without trimming.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Trim_Strings sets how DBtoStruct returns the key and filler. It can be changed later through
    ''' TrimStrings.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the default file name kafastsql.mkd and joins it to DataPath with Path.Combine, so
    ''' only the folder changes.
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
    ''' <summary>
    ''' Pass-through to pvFields, so setting it raises FieldsClass.PropertyChanged when the value
    ''' differs. Any successful read overwrites it.
    ''' </summary>
    Public Property fldfastkey As String
        Get
            Return pvFields.fldfastkey
        End Get
        Set(ByVal Value As String)
            pvFields.fldfastkey = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds three integer digits and two decimals once written and read back. StructtoDB rounds to
    ''' two decimals and keeps only the lowest three integer digits, as worked out in StructtoDB.
    ''' </summary>
    Public Property fldfastmwpr1 As Decimal
        Get
            Return pvFields.fldfastmwpr1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastmwpr1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Same packed range as fldfastmwpr1.
    ''' </summary>
    Public Property fldfastmwpr2 As Decimal
        Get
            Return pvFields.fldfastmwpr2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastmwpr2 = Value
        End Set
    End Property
    Public Property fldfastmwpr3 As Decimal
        Get
            Return pvFields.fldfastmwpr3
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastmwpr3 = Value
        End Set
    End Property
    Public Property fldfastmwpr4 As Decimal
        Get
            Return pvFields.fldfastmwpr4
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastmwpr4 = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as one digit: StructtoDB rounds to a whole number and keeps only the last digit. Only
    ''' −9 to 9 survive a write and read unchanged; the same holds for the nine one-byte fields that
    ''' follow.
    ''' </summary>
    Public Property fldfastbsmw As Decimal
        Get
            Return pvFields.fldfastbsmw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastbsmw = Value
        End Set
    End Property
    Public Property fldfastbsbd As Decimal
        Get
            Return pvFields.fldfastbsbd
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastbsbd = Value
        End Set
    End Property
    Public Property fldfastpemw As Decimal
        Get
            Return pvFields.fldfastpemw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastpemw = Value
        End Set
    End Property
    Public Property fldfastpebd As Decimal
        Get
            Return pvFields.fldfastpebd
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastpebd = Value
        End Set
    End Property
    Public Property fldfastevmw As Decimal
        Get
            Return pvFields.fldfastevmw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastevmw = Value
        End Set
    End Property
    Public Property fldfastevbd As Decimal
        Get
            Return pvFields.fldfastevbd
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastevbd = Value
        End Set
    End Property
    Public Property fldfastkumw As Decimal
        Get
            Return pvFields.fldfastkumw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastkumw = Value
        End Set
    End Property
    Public Property fldfastkubd As Decimal
        Get
            Return pvFields.fldfastkubd
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastkubd = Value
        End Set
    End Property
    Public Property fldfastaimw As Decimal
        Get
            Return pvFields.fldfastaimw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastaimw = Value
        End Set
    End Property
    Public Property fldfastaibd As Decimal
        Get
            Return pvFields.fldfastaibd
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfastaibd = Value
        End Set
    End Property
    ''' <summary>
    ''' Written as up to 39 characters; a longer text is not cut here before marshaling.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property
    ''' <summary>
    ''' These values are sent in the key number argument of the open call, not as the operation
    ''' code, which is always 0 for open.
    ''' </summary>
    Public Enum OpenModes As Int32
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' Builds a zero-terminated owner buffer, when there is an owner, and a file name buffer. It
    ''' then makes operation 0 with pvPB and frees both buffers. The owner goes where record calls
    ''' pass the record buffer, the file name where they pass the key buffer (with length 255), and
    ''' Mode where they pass the key number. The status from the call is returned unchanged.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
        Dim myKeyB As IntPtr
        Dim myKLen As Int16
        ' A character from Translate.Cmmn_GetChar(32) is appended to the path. The terminator step
        ' below decides whether it reaches the call.
        Dim myFName As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim myPPtr As IntPtr
        ' The buffer is one byte longer than the name's byte count in Encoding.Default.
        Dim myplen As Int16 = CType(System.Text.Encoding.Default.GetByteCount(myFName) + 1, Int16)
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myplen)
        If pvOwnerName.Trim.Length = 0 Then
            myKLen = 0
            myKeyB = IntPtr.Zero
        Else
            ' The owner buffer is sized from the character count plus one. The copy takes that
            ' many bytes minus one, and a zero follows them.
            myKLen = (pvOwnerName.Length + 1)
            myKeyB = System.Runtime.InteropServices.Marshal.AllocHGlobal(myKLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, myKeyB, myKLen - 1)
            Translate.Cmmn_WriteByte(myKeyB, myKLen - 1, CByte(0))
        End If
        ' The name's bytes fill offsets 0 to myplen − 2, and the zero then overwrites the last of
        ' them, the appended character. For a 10-byte path, myFName is 11 bytes and myplen is 12;
        ' bytes 0–10 are copied and byte 10 becomes 0, so the text ends right after the path.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(myFName), 0, myPPtr, myplen - 1)
        Translate.Cmmn_WriteByte(myPPtr, myplen - 2, CByte(0))
        btrOpen = Func.BTRCALLID(0S, pvPB, myKeyB, myKLen, myPPtr, 255S, Mode, ClientId)
        ' Only frees the owner buffer when myKLen is above zero, matching the branch that
        ' allocated it. With no owner, myKeyB is IntPtr.Zero.
        If myKLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim myKeyB As IntPtr
        Dim myKLen As Int16
        Dim myFName As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim myPPtr As IntPtr
        Dim myplen As Int16 = CType(System.Text.Encoding.Default.GetByteCount(myFName) + 1, Int16)
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myplen)
        If pvOwnerName.Trim.Length = 0 Then
            myKLen = 0
            myKeyB = IntPtr.Zero
        Else
            myKLen = (pvOwnerName.Length + 1)
            myKeyB = System.Runtime.InteropServices.Marshal.AllocHGlobal(myKLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, myKeyB, myKLen - 1)
            Translate.Cmmn_WriteByte(myKeyB, myKLen - 1, CByte(0))
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(myFName), 0, myPPtr, myplen - 1)
        Translate.Cmmn_WriteByte(myPPtr, myplen - 2, CByte(0))
        btrOpen = Func.BTRCALL(0S, pvPB, myKeyB, myKLen, myPPtr, 255S, Mode)
        If myKLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Operation 1 with pvPB only; no record or key buffer is sent. pvPB is not cleared, so a later
    ''' btrOpen on the same instance sends the array as it stands.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Int16
        btrClose = Func.BTRCALLID(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function
    Public Overridable Function btrClose() As Int16
        btrClose = Func.BTRCALL(1S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
    End Function
    ''' <summary>
    ''' Only index 0 has a name here. NoCurrencyChange −1 is sent as the key number, and btrInsert,
    ''' btrUpdate and btrInsertExtended skip KBtoVar for it through their Key_nr ≥ 0 test.
    ''' </summary>
    Public Enum KeyName As Int32
        PrimaryIndex = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Encodes pvFields into an 80-byte buffer with StructtoDB and makes operation 2 with a
    ''' 255-byte key buffer. On status 0 with a non-negative key number, the key buffer goes to
    ''' KBtoVar. The Finally block frees both buffers even when StructtoDB throws, for example on a
    ''' Nothing key or filler.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(myPPtr)
            btrInsert = Func.BTRCALLID(2S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(myKeyB, Key_nr)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
        End Try
    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(myPPtr)
            btrInsert = Func.BTRCALL(2S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(myKeyB, Key_nr)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as btrInsert but with operation 3. pvFields must hold the complete record, since
    ''' StructtoDB writes every field, not just the changed ones.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(myPPtr)
            btrUpdate = Func.BTRCALLID(3S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(myKeyB, Key_nr)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
        End Try
    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(myPPtr)
            btrUpdate = Func.BTRCALL(3S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(myKeyB, Key_nr)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
        End Try
    End Function
    ''' <summary>
    ''' Operation 4 with no record or key buffer, so what it acts on is carried only by pvPB.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Int16
        btrDelete = Func.BTRCALLID(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = Func.BTRCALL(4S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
    End Function
    ''' <summary>
    ''' Lock-free shortcut: RecordLocks.NoRecordLock adds 0, keeping operation 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' These values are added to each read's base operation code. For btrGetEqual,
    ''' Single_No_Wait_Record_Lock gives 200 + 5 = 205, while NoRecordLock keeps 5. The sum is
    ''' narrowed to Int16; the largest case, 400 + 44 = 444, fits.
    ''' </summary>
    Public Enum RecordLocks As Int32
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Fills the key buffer through VartoKB and makes operation 5 plus Lock_Bias. On status 0 it
    ''' decodes the returned 80 bytes with DBtoStruct, then passes the key buffer to KBtoVar. On any
    ''' other status pvFields keeps the previous record's values.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetEqual = Func.BTRCALLID(CType(Lock_Bias + 5S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetEqual = 0 Then
            ' myPLen is passed but DBtoStruct does not read it; the decode always covers the
            ' structure's 80 bytes.
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetEqual = Func.BTRCALL(CType(Lock_Bias + 5S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetEqual = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same steps as btrGetEqual with base operation 6. The key buffer is a fresh allocation each
    ''' time, so VartoKB fills it before every call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same as above through Func.BTRCALL; 6 plus Lock_Bias, so Multiple_Wait_Record_Lock sends
    ''' 306.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetNext = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets a caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated, filled by VartoKB and returned through the ByRef argument. Later calls
    ''' with that pointer reuse its contents as the previous call left them, without VartoKB.
    ''' KBtoVar is not called in this overload. The method never frees KeyBuffer, so the caller must
    ''' release it with Marshal.FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        ' Any pointer other than IntPtr.Zero is sent as a key buffer of length 255, so a
        ' caller-made buffer needs at least that size.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then DBtoStruct(myPPtr, myPLen)
        Else
            btrGetNext = Func.BTRCALLID(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then DBtoStruct(myPPtr, myPLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same KeyBuffer handling through Func.BTRCALL, with the same rule that the caller frees the
    ''' buffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(myPPtr, myPLen)
        Else
            btrGetNext = Func.BTRCALL(CType(Lock_Bias + 6S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(myPPtr, myPLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base operation 7; otherwise the same steps as btrGetNext, including VartoKB before and
    ''' KBtoVar after a successful call.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' KeyBuffer variant for operation 7 with the same ownership rule: a buffer allocated here is
    ''' returned to the caller and never freed by this method.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        Else
            btrGetPrevious = Func.BTRCALLID(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same as above through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        Else
            btrGetPrevious = Func.BTRCALL(CType(Lock_Bias + 7S, Int16), pvPB, myPPtr, myPLen, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base operation 8 plus Lock_Bias, for example 108 with Single_Wait_Record_Lock. VartoKB runs
    ''' before the call, and DBtoStruct and KBtoVar run on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetGreater = Func.BTRCALLID(CType(Lock_Bias + 8S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetGreater = Func.BTRCALL(CType(Lock_Bias + 8S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base operation 9, with the same key and decode steps as btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALLID(CType(Lock_Bias + 9S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetGreaterThanOrEqual = Func.BTRCALL(CType(Lock_Bias + 9S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base operation 10, with the same key and decode steps.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetLessThan = Func.BTRCALLID(CType(Lock_Bias + 10S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetLessThan = Func.BTRCALL(CType(Lock_Bias + 10S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Base operation 11, with the same key and decode steps.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALLID(CType(Lock_Bias + 11S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrGetLessThanOrEqual = Func.BTRCALL(CType(Lock_Bias + 11S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus Lock_Bias. VartoKB is not called, so the key buffer goes in as freshly
    ''' allocated. On status 0 the record is decoded and the key buffer is passed to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALLID(CType(Lock_Bias + 12S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetFirst = Func.BTRCALL(CType(Lock_Bias + 12S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus Lock_Bias. Like btrGetFirst, the key buffer is sent unfilled and then
    ''' given to KBtoVar on success.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALLID(CType(Lock_Bias + 13S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetLast = Func.BTRCALL(CType(Lock_Bias + 13S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(myPPtr, myPLen)
            KBtoVar(myKeyB, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Updated only by btrGetStat, and only when that call returns 0; exposed through
    ''' StatInformation.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo
    ''' <summary>
    ''' Operation 15 with key number −1 and an 80-byte data buffer. On success it reads, by byte
    ''' offset: record length (Int16 at 0), page size (Int16 at 2), number of indexes (byte at 4),
    ''' file version (byte at 5) and record count (Int32 at 6). On failure all five values keep
    ''' their previous contents. There is no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetStat = Func.BTRCALL(15S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, -1S)
        If btrGetStat = 0 Then pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(myPPtr, 0)
        If btrGetStat = 0 Then pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(myPPtr, 2)
        If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(myPPtr, 4)
        If btrGetStat = 0 Then pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(myPPtr, 5)
        If btrGetStat = 0 Then pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(myPPtr, 6)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Passes Nothing as the position block, so no open file is needed. The directory goes
    ''' zero-terminated in the key buffer, which is sized as its byte count plus one.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' The byte count is the same in each step, so the copy fills every byte but the last,
        ' where the zero goes. An 8-byte directory makes a 9-byte buffer: bytes 0–7 are copied and
        ' byte 8 is 0. The key length sent is 0.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, myKeyB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(myKeyB, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        btrSetDirectory = Func.BTRCALLID(17S, Nothing, IntPtr.Zero, 0S, myKeyB, 0S, 0S, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, myKeyB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(myKeyB, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
        btrSetDirectory = Func.BTRCALL(17S, Nothing, IntPtr.Zero, 0S, myKeyB, 0S, 0S)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
    End Function
    ''' <summary>
    ''' Operation 18 with Nothing for pvPB and the drive number in the key number slot. On status 0
    ''' it reads a zero-terminated ANSI string from the 255-byte key buffer into pvDirectory, which
    ''' Directory returns. On failure pvDirectory is unchanged.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId As Byte()) As Int16
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18S, Nothing, IntPtr.Zero, 0S, myKeyB, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18S, Nothing, IntPtr.Zero, 0S, myKeyB, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
    End Function
    ''' <summary>
    ''' Operation 22 writing into the memory at Position with length 4, so the caller supplies at
    ''' least 4 bytes there and frees them later. Position itself is not reassigned despite being
    ''' ByRef. The value left there is what btrGetDirectRecord and btrUnlock read.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetPosition = Func.BTRCALLID(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = Func.BTRCALL(22S, pvPB, Position, 4S, IntPtr.Zero, 0S, 0S)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Copies the 4-byte value at Position into the start of the record buffer, then makes
    ''' operation 23 plus Lock_Bias. On status 0, DBtoStruct decodes that same buffer. The key
    ''' buffer is sent unfilled, and KBtoVar is not called.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(myPPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALLID(CType(Lock_Bias + 23S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same as above through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(myPPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALL(CType(Lock_Bias + 23S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus Lock_Bias with no key buffer and key number 0, so the step relies only on
    ''' pvPB. On success pvFields is refreshed by DBtoStruct, and KBtoVar is not called.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepNext = Func.BTRCALLID(CType(Lock_Bias + 24S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S, ClientId)
        If btrStepNext = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepNext = Func.BTRCALL(CType(Lock_Bias + 24S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S)
        If btrStepNext = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Sent as the key number of operation 27, not added to the operation code.
    ''' </summary>
    Public Enum Unlock As Int32
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Operation 27 with Position as the data buffer. For IntPtr, Nothing equals IntPtr.Zero, so
    ''' both tests check the same case. A zero pointer sends length 0, and any other pointer sends
    ''' 4, the size btrGetPosition writes.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId As Byte()) As Int16
        Dim myLen As Int16
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            myLen = 0S
        Else
            myLen = 4S
        End If
        btrUnlock = Func.BTRCALLID(27S, pvPB, Position, myLen, IntPtr.Zero, 0S, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Int16
        Dim myLen As Int16
        If (Position = Nothing) OrElse (Position = IntPtr.Zero) Then
            myLen = 0S
        Else
            myLen = 4S
        End If
        btrUnlock = Func.BTRCALL(27S, pvPB, Position, myLen, IntPtr.Zero, 0S, UnlockKey)
    End Function
    ''' <summary>
    ''' Operation 30 with pvPB only; no buffers are sent.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
        btrClearOwner = Func.BTRCALLID(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = Func.BTRCALL(30S, pvPB, IntPtr.Zero, 0S, IntPtr.Zero, 0S, 0S)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus Lock_Bias, with no key buffer; refreshes pvFields on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepFirst = Func.BTRCALLID(CType(Lock_Bias + 33S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S, ClientId)
        If btrStepFirst = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepFirst = Func.BTRCALL(CType(Lock_Bias + 33S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S)
        If btrStepFirst = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus Lock_Bias, with the same buffer use as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepLast = Func.BTRCALLID(CType(Lock_Bias + 34S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S, ClientId)
        If btrStepLast = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepLast = Func.BTRCALL(CType(Lock_Bias + 34S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S)
        If btrStepLast = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus Lock_Bias, with the same buffer use as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepPrevious = Func.BTRCALLID(CType(Lock_Bias + 35S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S, ClientId)
        If btrStepPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        btrStepPrevious = Func.BTRCALL(CType(Lock_Bias + 35S, Int16), pvPB, myPPtr, myPLen, IntPtr.Zero, 0S, 0S)
        If btrStepPrevious = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Set by btrInsertExtended after every call, whatever the status; exposed through
    ''' ExtendedStatInfo.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Sends all records of pvFieldsExtr in one operation 40, in a buffer filled by VartoDB_ext
    ''' with 82 bytes per record plus 2: five records need 412 bytes. The size is narrowed to Int16,
    ''' which holds at most 32767, so 399 records (32720 bytes) is the most that fits. After the
    ''' call, the first Int16 of the buffer is stored as AmountInserted whatever the status.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = CType(82 * pvFieldsExtr.Length + 2, Int16)
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(myPPtr)
        btrInsertExtended = Func.BTRCALLID(40S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(myKeyB, Key_nr)
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(myPPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Same as above through Func.BTRCALL, with the same size limit and AmountInserted update.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = CType(82 * pvFieldsExtr.Length + 2, Int16)
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(myPPtr)
        btrInsertExtended = Func.BTRCALL(40S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(myKeyB, Key_nr)
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(myPPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId As Byte()) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Writes Percentage as an Int16 at the start of the record buffer, then makes operation 44
    ''' plus Lock_Bias. On status 0 the same buffer is decoded by DBtoStruct. The range of
    ''' Percentage is not checked here, and KBtoVar is not called.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(myPPtr, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(CType(Lock_Bias + 44S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 80
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(myPPtr, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(CType(Lock_Bias + 44S, Int16), pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then DBtoStruct(myPPtr, myPLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Operation 45 with a 4-byte data buffer and a key filled by VartoKB. On status 0, the Int16
    ''' at offset 0 is returned through Percentage; otherwise Percentage keeps the caller's value.
    ''' pvFields is not touched.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 4
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrFindPercentage = Func.BTRCALLID(45S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then Percentage = Translate.Cmmn_ReadInt16(myPPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim myPPtr As IntPtr
        Dim myPLen As Int16 = 4
        myPPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myPLen)
        Dim myKeyB As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(myKeyB, Key_nr)
        btrFindPercentage = Func.BTRCALL(45S, pvPB, myPPtr, myPLen, myKeyB, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then Percentage = Translate.Cmmn_ReadInt16(myPPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myKeyB)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPPtr)
    End Function
    ''' <summary>
    ''' Replaces the whole path, unlike the constructors, which keep the file name; the new path is
    ''' used at the next btrOpen.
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
    ''' Must not be Nothing when btrOpen runs, since btrOpen calls Trim on it. White space alone
    ''' counts as no owner.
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
    ''' Set before btrSetDirectory to choose the folder sent. After a successful btrGetDirectory it
    ''' holds the returned text.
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
    ''' Starts with a new FastKeyIndex, so Keys.idx00_key0.sgm00_fastkey can be set without creating
    ''' anything first. Its one string segment starts empty.
    ''' </summary>
    Public Class KeysStruct
        Public Class FastKeyIndex
            Private sgm00_fastkey_priv As String = String.Empty
            Public Property sgm00_fastkey As String
                Get
                    Return sgm00_fastkey_priv
                End Get
                Set(ByVal value As String)
                    sgm00_fastkey_priv = value
                End Set
            End Property
        End Class
        Private idx00_key0_priv As New FastKeyIndex
        Public Property idx00_key0 As FastKeyIndex
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As FastKeyIndex)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Replaces the whole key object of the instance. A Nothing value is stored as given.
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
    ''' Can be changed between reads; the new setting applies at the next DBtoStruct.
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
    ''' Values of one record, raising PropertyChanged with the property name only when a setter
    ''' receives a different value, so repeated reads of the same record raise nothing. Decimal
    ''' comparison ignores scale: setting 12.30 over 12.3 counts as no change and keeps 12.3. For
    ''' strings, VB treats Nothing and an empty string as equal.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged
        Private fldfastkey_priv As String = String.Empty
        Private fldfastmwpr1_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastmwpr2_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastmwpr3_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastmwpr4_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastbsmw_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastbsbd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastpemw_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastpebd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastevmw_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastevbd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastkumw_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastkubd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastaimw_priv As Decimal = Convert.ToDecimal(0)
        Private fldfastaibd_priv As Decimal = Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so the setters may call this
        ''' freely.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
        Public Property fldfastkey As String
            Get
                Return fldfastkey_priv
            End Get
            Set(ByVal Value As String)
                If (fldfastkey_priv <> Value) Then
                    fldfastkey_priv = Value
                    OnPropertyChanged("fldfastkey")
                End If
            End Set
        End Property
        Public Property fldfastmwpr1 As Decimal
            Get
                Return fldfastmwpr1_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastmwpr1_priv <> Value) Then
                    fldfastmwpr1_priv = Value
                    OnPropertyChanged("fldfastmwpr1")
                End If
            End Set
        End Property
        Public Property fldfastmwpr2 As Decimal
            Get
                Return fldfastmwpr2_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastmwpr2_priv <> Value) Then
                    fldfastmwpr2_priv = Value
                    OnPropertyChanged("fldfastmwpr2")
                End If
            End Set
        End Property
        Public Property fldfastmwpr3 As Decimal
            Get
                Return fldfastmwpr3_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastmwpr3_priv <> Value) Then
                    fldfastmwpr3_priv = Value
                    OnPropertyChanged("fldfastmwpr3")
                End If
            End Set
        End Property
        Public Property fldfastmwpr4 As Decimal
            Get
                Return fldfastmwpr4_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastmwpr4_priv <> Value) Then
                    fldfastmwpr4_priv = Value
                    OnPropertyChanged("fldfastmwpr4")
                End If
            End Set
        End Property
        Public Property fldfastbsmw As Decimal
            Get
                Return fldfastbsmw_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastbsmw_priv <> Value) Then
                    fldfastbsmw_priv = Value
                    OnPropertyChanged("fldfastbsmw")
                End If
            End Set
        End Property
        Public Property fldfastbsbd As Decimal
            Get
                Return fldfastbsbd_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastbsbd_priv <> Value) Then
                    fldfastbsbd_priv = Value
                    OnPropertyChanged("fldfastbsbd")
                End If
            End Set
        End Property
        Public Property fldfastpemw As Decimal
            Get
                Return fldfastpemw_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastpemw_priv <> Value) Then
                    fldfastpemw_priv = Value
                    OnPropertyChanged("fldfastpemw")
                End If
            End Set
        End Property
        Public Property fldfastpebd As Decimal
            Get
                Return fldfastpebd_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastpebd_priv <> Value) Then
                    fldfastpebd_priv = Value
                    OnPropertyChanged("fldfastpebd")
                End If
            End Set
        End Property
        Public Property fldfastevmw As Decimal
            Get
                Return fldfastevmw_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastevmw_priv <> Value) Then
                    fldfastevmw_priv = Value
                    OnPropertyChanged("fldfastevmw")
                End If
            End Set
        End Property
        Public Property fldfastevbd As Decimal
            Get
                Return fldfastevbd_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastevbd_priv <> Value) Then
                    fldfastevbd_priv = Value
                    OnPropertyChanged("fldfastevbd")
                End If
            End Set
        End Property
        Public Property fldfastkumw As Decimal
            Get
                Return fldfastkumw_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastkumw_priv <> Value) Then
                    fldfastkumw_priv = Value
                    OnPropertyChanged("fldfastkumw")
                End If
            End Set
        End Property
        Public Property fldfastkubd As Decimal
            Get
                Return fldfastkubd_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastkubd_priv <> Value) Then
                    fldfastkubd_priv = Value
                    OnPropertyChanged("fldfastkubd")
                End If
            End Set
        End Property
        Public Property fldfastaimw As Decimal
            Get
                Return fldfastaimw_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastaimw_priv <> Value) Then
                    fldfastaimw_priv = Value
                    OnPropertyChanged("fldfastaimw")
                End If
            End Set
        End Property
        Public Property fldfastaibd As Decimal
            Get
                Return fldfastaibd_priv
            End Get
            Set(ByVal Value As Decimal)
                If (fldfastaibd_priv <> Value) Then
                    fldfastaibd_priv = Value
                    OnPropertyChanged("fldfastaibd")
                End If
            End Set
        End Property
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If (fldfiller_priv <> Value) Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Returns the object itself, so code bound to it sees the changes later reads make. An object
    ''' set here receives the next read, while Nothing makes the fld properties and any read or
    ''' write throw.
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
    ''' btrInsertExtended uses this array as a whole; its Length sets the buffer size.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the count read back by the last btrInsertExtended, successful or not.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Holds the values from the last successful btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
End Class
