Option Strict On
Option Explicit On


Imports lybtrcom
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class tblkagasql

    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = 32 * (-1)
        Multi_Engine_File_Sharing = 64 * (-1)
    End Enum

    Public Enum KeyName
        key1 = 1
        key2 = 2
        key0 = 0
        NoCurrencyChange = -1
    End Enum

    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = (-1)
        AllMultipleRecordLocks = (-2)
    End Enum


    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=4000)> _
    Friend Structure FieldsClass_priv
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend ShortNameChars() As Char                     '  0 - start:  0, length:   8, desc: gasqlkurz
        Friend z_008_gasqlanrede_nullable As Byte           '  8 - start:  8, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend SalutationChars() As Char                    '  9 - start:  9, length:   2, desc: gasqlanrede
        Friend z_011_gasqltitel_nullable As Byte            ' 10 - start: 11, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend TitleChars() As Char                         ' 11 - start: 12, length:   2, desc: gasqltitel
        Friend z_014_gasqlnachname_nullable As Byte         ' 12 - start: 14, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend LastNameChars() As Char                      ' 13 - start: 15, length:  60, desc: gasqlnachname
        Friend z_075_gasqlvorname_nullable As Byte          ' 14 - start: 75, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend FirstNameChars() As Char                     ' 15 - start: 76, length:  60, desc: gasqlvorname
        Friend z_136_gasqlname2_nullable As Byte            ' 16 - start: 136, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Name2Chars() As Char                         ' 17 - start: 137, length:  60, desc: gasqlname2
        Friend z_197_gasqlname3_nullable As Byte            ' 18 - start: 197, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Name3Chars() As Char                         ' 19 - start: 198, length:  60, desc: gasqlname3
        Friend z_258_gasqlstr_nullable As Byte              ' 20 - start: 258, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend StreetChars() As Char                        ' 21 - start: 259, length:  60, desc: gasqlstr
        Friend z_319_gasqlstr2_nullable As Byte             ' 22 - start: 319, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend Street2Chars() As Char                       ' 23 - start: 320, length:  60, desc: gasqlstr2
        Friend z_380_gasqlpostfach_nullable As Byte         ' 24 - start: 380, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend PostOfficeBoxChars() As Char                 ' 25 - start: 381, length:  60, desc: gasqlpostfach
        Friend z_441_gasqlstaat_nullable As Byte            ' 26 - start: 441, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend CountryCodeChars() As Char                   ' 27 - start: 442, length:   4, desc: gasqlstaat
        Friend z_446_gasqlplz_nullable As Byte              ' 28 - start: 446, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend PostalCodeChars() As Char                    ' 29 - start: 447, length:   6, desc: gasqlplz
        Friend z_453_gasqlort_nullable As Byte              ' 30 - start: 453, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend CityChars() As Char                          ' 31 - start: 454, length:  30, desc: gasqlort
        Friend z_484_gasqltel_nullable As Byte              ' 32 - start: 484, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend PhoneChars() As Char                         ' 33 - start: 485, length:  16, desc: gasqltel
        Friend z_501_gasqlfax_nullable As Byte              ' 34 - start: 501, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend FaxChars() As Char                           ' 35 - start: 502, length:  16, desc: gasqlfax
        Friend z_518_gasqlemail_nullable As Byte            ' 36 - start: 518, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend EmailChars() As Char                         ' 37 - start: 519, length:  50, desc: gasqlemail
        Friend z_569_gasqlkundennr_nullable As Byte         ' 38 - start: 569, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend CustomerNumberChars() As Char                ' 39 - start: 570, length:  20, desc: gasqlkundennr
        Friend z_590_gasqluid_nullable As Byte              ' 40 - start: 590, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend VatIdChars() As Char                         ' 41 - start: 591, length:  20, desc: gasqluid
        Friend z_611_gasqlbem_nullable As Byte              ' 42 - start: 611, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=120)> _
        Friend RemarksChars() As Char                       ' 43 - start: 612, length: 120, desc: gasqlbem
        Friend z_732_gasqlbem2_nullable As Byte             ' 44 - start: 732, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=120)> _
        Friend Remarks2Chars() As Char                      ' 45 - start: 733, length: 120, desc: gasqlbem2
        Friend z_853_gasqlkonto_nullable As Byte            ' 46 - start: 853, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend AccountBytes() As Byte                       ' 47 - start: 854, length:   5, desc: gasqlkonto
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ClassCodeChars() As Char                     ' 48 - start: 859, length:   2, desc: gasqlke
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend TaxNumberBytes() As Byte                     ' 49 - start: 861, length:   9, desc: gasqltinrka
        Friend z_870_gasqlverrechnet_nullable As Byte       ' 50 - start: 870, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend SettledBytes() As Byte                       ' 51 - start: 871, length:   5, desc: gasqlverrechnet
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> _
        Friend CardNumberChars() As Char                    ' 52 - start: 876, length:  18, desc: gasqlkartennr
        Friend z_894_gasqlkarteauf_nullable As Byte         ' 53 - start: 894, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend CardOpenAmountBytes() As Byte                ' 54 - start: 895, length:   5, desc: gasqlkarteauf
        Friend z_900_gasqlkarteab_nullable As Byte          ' 55 - start: 900, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend CardCloseAmountBytes() As Byte               ' 56 - start: 901, length:   5, desc: gasqlkarteab
        Friend z_906_gasqlpreisebene_nullable As Byte       ' 57 - start: 906, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend PriceLevelBytes() As Byte                    ' 58 - start: 907, length:   2, desc: gasqlpreisebene
        Friend z_909_gasqlmwebene_nullable As Byte          ' 59 - start: 909, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend VatLevelBytes() As Byte                      ' 60 - start: 910, length:   1, desc: gasqlmwebene
        Friend z_911_gasqlrabbetr_nullable As Byte          ' 61 - start: 911, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DiscountAmountBytes() As Byte                ' 62 - start: 912, length:   4, desc: gasqlrabbetr
        Friend z_916_gasqlrabstandard_nullable As Byte      ' 63 - start: 916, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend StandardDiscountBytes() As Byte              ' 64 - start: 917, length:   3, desc: gasqlrabstandard
        Friend z_920_gasqlstammga_nullable As Byte          ' 65 - start: 920, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BaseAccountBytes() As Byte                   ' 66 - start: 921, length:   1, desc: gasqlstammga
        Friend z_922_gasqlgesperrt_nullable As Byte         ' 67 - start: 922, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BlockedBytes() As Byte                       ' 68 - start: 923, length:   1, desc: gasqlgesperrt
        Friend z_924_gasqlakonto_nullable As Byte           ' 69 - start: 924, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend OnAccountBytes() As Byte                     ' 70 - start: 925, length:   4, desc: gasqlakonto
        Friend z_929_gasqlrahmen_nullable As Byte           ' 71 - start: 929, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend CreditLimitBytes() As Byte                   ' 72 - start: 930, length:   4, desc: gasqlrahmen
        Friend z_934_gasqlliform_nullable As Byte           ' 73 - start: 934, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend DeliveryFormBytes() As Byte                  ' 74 - start: 935, length:   1, desc: gasqlliform
        Friend z_936_gasqlexportmarketing_nullable As Byte  ' 75 - start: 936, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ExportMarketingBytes() As Byte               ' 76 - start: 937, length:   1, desc: gasqlexportmarketing
        Friend z_938_filler1_nullable As Byte               ' 77 - start: 938, length:   1
        <Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3061)> _
        Friend FillerChars() As Char                        ' 78 - start: 939, length: 3061, desc: filler1

        Friend Sub initi()
            ReDim AccountBytes(4)
            ReDim TaxNumberBytes(8)
            ReDim SettledBytes(4)
            ReDim CardOpenAmountBytes(4)
            ReDim CardCloseAmountBytes(4)
            ReDim PriceLevelBytes(1)
            ReDim VatLevelBytes(0)
            ReDim DiscountAmountBytes(3)
            ReDim StandardDiscountBytes(2)
            ReDim BaseAccountBytes(0)
            ReDim BlockedBytes(0)
            ReDim OnAccountBytes(3)
            ReDim CreditLimitBytes(3)
            ReDim DeliveryFormBytes(0)
            ReDim ExportMarketingBytes(0)
        End Sub
    End Structure


    Public Class FieldsClass : Implements ComponentModel.INotifyPropertyChanged
        Private fldgasqlkurz_priv As String = String.Empty                 '  0 - length:   8, desc: gasqlkurz
        Private fldgasqlanrede_priv As String = String.Empty               '  1 - length:   2, desc: gasqlanrede
        Private fldgasqltitel_priv As String = String.Empty                '  2 - length:   2, desc: gasqltitel
        Private fldgasqlnachname_priv As String = String.Empty             '  3 - length:  60, desc: gasqlnachname
        Private fldgasqlvorname_priv As String = String.Empty              '  4 - length:  60, desc: gasqlvorname
        Private fldgasqlname2_priv As String = String.Empty                '  5 - length:  60, desc: gasqlname2
        Private fldgasqlname3_priv As String = String.Empty                '  6 - length:  60, desc: gasqlname3
        Private fldgasqlstr_priv As String = String.Empty                  '  7 - length:  60, desc: gasqlstr
        Private fldgasqlstr2_priv As String = String.Empty                 '  8 - length:  60, desc: gasqlstr2
        Private fldgasqlpostfach_priv As String = String.Empty             '  9 - length:  60, desc: gasqlpostfach
        Private fldgasqlstaat_priv As String = String.Empty                ' 10 - length:   4, desc: gasqlstaat
        Private fldgasqlplz_priv As String = String.Empty                  ' 11 - length:   6, desc: gasqlplz
        Private fldgasqlort_priv As String = String.Empty                  ' 12 - length:  30, desc: gasqlort
        Private fldgasqltel_priv As String = String.Empty                  ' 13 - length:  16, desc: gasqltel
        Private fldgasqlfax_priv As String = String.Empty                  ' 14 - length:  16, desc: gasqlfax
        Private fldgasqlemail_priv As String = String.Empty                ' 15 - length:  50, desc: gasqlemail
        Private fldgasqlkundennr_priv As String = String.Empty             ' 16 - length:  20, desc: gasqlkundennr
        Private fldgasqluid_priv As String = String.Empty                  ' 17 - length:  20, desc: gasqluid
        Private fldgasqlbem_priv As String = String.Empty                  ' 18 - length: 120, desc: gasqlbem
        Private fldgasqlbem2_priv As String = String.Empty                 ' 19 - length: 120, desc: gasqlbem2
        Private fldgasqlkonto_priv As Decimal = Convert.ToDecimal(0)       ' 20 - length:   5, desc: gasqlkonto
        Private fldgasqlke_priv As String = String.Empty                   ' 21 - length:   2, desc: gasqlke
        Private fldgasqltinrka_priv As Decimal = Convert.ToDecimal(0)      ' 22 - length:   9, desc: gasqltinrka
        Private fldgasqlverrechnet_priv As Decimal = Convert.ToDecimal(0)  ' 23 - length:   5, desc: gasqlverrechnet
        Private fldgasqlkartennr_priv As String = String.Empty             ' 24 - length:  18, desc: gasqlkartennr
        Private fldgasqlkarteauf_priv As Decimal = Convert.ToDecimal(0)    ' 25 - length:   5, desc: gasqlkarteauf
        Private fldgasqlkarteab_priv As Decimal = Convert.ToDecimal(0)     ' 26 - length:   5, desc: gasqlkarteab
        Private fldgasqlpreisebene_priv As Decimal = Convert.ToDecimal(0)  ' 27 - length:   2, desc: gasqlpreisebene
        Private fldgasqlmwebene_priv As Decimal = Convert.ToDecimal(0)     ' 28 - length:   1, desc: gasqlmwebene
        Private fldgasqlrabbetr_priv As Decimal = Convert.ToDecimal(0)     ' 29 - length:   4, desc: gasqlrabbetr
        Private fldgasqlrabstandard_priv As Decimal = Convert.ToDecimal(0)  ' 30 - length:   3, desc: gasqlrabstandard
        Private fldgasqlstammga_priv As Decimal = Convert.ToDecimal(0)     ' 31 - length:   1, desc: gasqlstammga
        Private fldgasqlgesperrt_priv As Decimal = Convert.ToDecimal(0)    ' 32 - length:   1, desc: gasqlgesperrt
        Private fldgasqlakonto_priv As Decimal = Convert.ToDecimal(0)      ' 33 - length:   4, desc: gasqlakonto
        Private fldgasqlrahmen_priv As Decimal = Convert.ToDecimal(0)      ' 34 - length:   4, desc: gasqlrahmen
        Private fldgasqlliform_priv As Decimal = Convert.ToDecimal(0)      ' 35 - length:   1, desc: gasqlliform
        Private fldgasqlexportmarketing_priv As Decimal = Convert.ToDecimal(0)  ' 36 - length:   1, desc: gasqlexportmarketing
        Private fldfiller1_priv As String = String.Empty                   ' 37 - length: 3061, desc: filler1


        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged


        Public Property ShortName() As String      '  0 - length:   8, desc: gasqlkurz
            Get
                Return fldgasqlkurz_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlkurz_priv = value Then
                Else
                    fldgasqlkurz_priv = value
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property

        Public Property fldgasqlanrede() As String    '  1 - length:   2, desc: gasqlanrede
            Get
                Return fldgasqlanrede_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlanrede_priv = value Then
                Else
                    fldgasqlanrede_priv = value
                    OnPropertyChanged("fldgasqlanrede")
                End If
            End Set
        End Property

        Public Property fldgasqltitel() As String     '  2 - length:   2, desc: gasqltitel
            Get
                Return fldgasqltitel_priv
            End Get
            Set(ByVal value As String)
                If fldgasqltitel_priv = value Then
                Else
                    fldgasqltitel_priv = value
                    OnPropertyChanged("fldgasqltitel")
                End If
            End Set
        End Property

        Public Property fldgasqlnachname() As String  '  3 - length:  60, desc: gasqlnachname
            Get
                Return fldgasqlnachname_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlnachname_priv = value Then
                Else
                    fldgasqlnachname_priv = value
                    OnPropertyChanged("fldgasqlnachname")
                End If
            End Set
        End Property

        Public Property fldgasqlvorname() As String   '  4 - length:  60, desc: gasqlvorname
            Get
                Return fldgasqlvorname_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlvorname_priv = value Then
                Else
                    fldgasqlvorname_priv = value
                    OnPropertyChanged("fldgasqlvorname")
                End If
            End Set
        End Property

        Public Property fldgasqlname2() As String     '  5 - length:  60, desc: gasqlname2
            Get
                Return fldgasqlname2_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlname2_priv = value Then
                Else
                    fldgasqlname2_priv = value
                    OnPropertyChanged("fldgasqlname2")
                End If
            End Set
        End Property

        Public Property fldgasqlname3() As String     '  6 - length:  60, desc: gasqlname3
            Get
                Return fldgasqlname3_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlname3_priv = value Then
                Else
                    fldgasqlname3_priv = value
                    OnPropertyChanged("fldgasqlname3")
                End If
            End Set
        End Property

        Public Property fldgasqlstr() As String       '  7 - length:  60, desc: gasqlstr
            Get
                Return fldgasqlstr_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlstr_priv = value Then
                Else
                    fldgasqlstr_priv = value
                    OnPropertyChanged("fldgasqlstr")
                End If
            End Set
        End Property

        Public Property fldgasqlstr2() As String      '  8 - length:  60, desc: gasqlstr2
            Get
                Return fldgasqlstr2_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlstr2_priv = value Then
                Else
                    fldgasqlstr2_priv = value
                    OnPropertyChanged("fldgasqlstr2")
                End If
            End Set
        End Property

        Public Property fldgasqlpostfach() As String  '  9 - length:  60, desc: gasqlpostfach
            Get
                Return fldgasqlpostfach_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlpostfach_priv = value Then
                Else
                    fldgasqlpostfach_priv = value
                    OnPropertyChanged("fldgasqlpostfach")
                End If
            End Set
        End Property

        Public Property fldgasqlstaat() As String     ' 10 - length:   4, desc: gasqlstaat
            Get
                Return fldgasqlstaat_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlstaat_priv = value Then
                Else
                    fldgasqlstaat_priv = value
                    OnPropertyChanged("fldgasqlstaat")
                End If
            End Set
        End Property

        Public Property PostalCode() As String       ' 11 - length:   6, desc: gasqlplz
            Get
                Return fldgasqlplz_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlplz_priv = value Then
                Else
                    fldgasqlplz_priv = value
                    OnPropertyChanged("PostalCode")
                End If
            End Set
        End Property

        Public Property fldgasqlort() As String       ' 12 - length:  30, desc: gasqlort
            Get
                Return fldgasqlort_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlort_priv = value Then
                Else
                    fldgasqlort_priv = value
                    OnPropertyChanged("fldgasqlort")
                End If
            End Set
        End Property

        Public Property fldgasqltel() As String       ' 13 - length:  16, desc: gasqltel
            Get
                Return fldgasqltel_priv
            End Get
            Set(ByVal value As String)
                If fldgasqltel_priv = value Then
                Else
                    fldgasqltel_priv = value
                    OnPropertyChanged("fldgasqltel")
                End If
            End Set
        End Property

        Public Property Fax() As String       ' 14 - length:  16, desc: gasqlfax
            Get
                Return fldgasqlfax_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlfax_priv = value Then
                Else
                    fldgasqlfax_priv = value
                    OnPropertyChanged("Fax")
                End If
            End Set
        End Property

        Public Property fldgasqlemail() As String     ' 15 - length:  50, desc: gasqlemail
            Get
                Return fldgasqlemail_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlemail_priv = value Then
                Else
                    fldgasqlemail_priv = value
                    OnPropertyChanged("fldgasqlemail")
                End If
            End Set
        End Property

        Public Property fldgasqlkundennr() As String  ' 16 - length:  20, desc: gasqlkundennr
            Get
                Return fldgasqlkundennr_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlkundennr_priv = value Then
                Else
                    fldgasqlkundennr_priv = value
                    OnPropertyChanged("fldgasqlkundennr")
                End If
            End Set
        End Property

        Public Property fldgasqluid() As String       ' 17 - length:  20, desc: gasqluid
            Get
                Return fldgasqluid_priv
            End Get
            Set(ByVal value As String)
                If fldgasqluid_priv = value Then
                Else
                    fldgasqluid_priv = value
                    OnPropertyChanged("fldgasqluid")
                End If
            End Set
        End Property

        Public Property Remarks() As String       ' 18 - length: 120, desc: gasqlbem
            Get
                Return fldgasqlbem_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlbem_priv = value Then
                Else
                    fldgasqlbem_priv = value
                    OnPropertyChanged("Remarks")
                End If
            End Set
        End Property

        Public Property Remarks2() As String      ' 19 - length: 120, desc: gasqlbem2
            Get
                Return fldgasqlbem2_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlbem2_priv = value Then
                Else
                    fldgasqlbem2_priv = value
                    OnPropertyChanged("Remarks2")
                End If
            End Set
        End Property

        Public Property fldgasqlkonto() As Decimal         ' 20 - length:   5, desc: gasqlkonto
            Get
                Return fldgasqlkonto_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlkonto_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlkonto_priv = value
                    OnPropertyChanged("fldgasqlkonto")
                End If
            End Set
        End Property

        Public Property fldgasqlke() As String             ' 21 - length:   2, desc: gasqlke
            Get
                Return fldgasqlke_priv
            End Get
            Set(ByVal value As String)
                If fldgasqlke_priv = value Then
                Else
                    fldgasqlke_priv = value
                    OnPropertyChanged("fldgasqlke")
                End If
            End Set
        End Property

        Public Property fldgasqltinrka() As Decimal        ' 22 - length:   9, desc: gasqltinrka
            Get
                Return fldgasqltinrka_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqltinrka_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqltinrka_priv = value
                    OnPropertyChanged("fldgasqltinrka")
                End If
            End Set
        End Property

        Public Property fldgasqlverrechnet() As Decimal    ' 23 - length:   5, desc: gasqlverrechnet
            Get
                Return fldgasqlverrechnet_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlverrechnet_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlverrechnet_priv = value
                    OnPropertyChanged("fldgasqlverrechnet")
                End If
            End Set
        End Property

        Public Property fldgasqlkartennr() As String            ' 24 - length:  18, desc: gasqlkartennr
            Get
                Return fldgasqlkartennr_priv
            End Get
            Set(ByVal value As String)

                If fldgasqlkartennr_priv = value Then
                Else
                    fldgasqlkartennr_priv = value
                    OnPropertyChanged("fldgasqlkartennr")
                End If
            End Set
        End Property

        Public Property fldgasqlkarteauf() As Decimal           ' 25 - length:   5, desc: gasqlkarteauf
            Get
                Return fldgasqlkarteauf_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlkarteauf_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlkarteauf_priv = value
                    OnPropertyChanged("fldgasqlkarteauf")
                End If
            End Set
        End Property

        Public Property fldgasqlkarteab() As Decimal            ' 26 - length:   5, desc: gasqlkarteab
            Get
                Return fldgasqlkarteab_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlkarteab_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlkarteab_priv = value
                    OnPropertyChanged("fldgasqlkarteab")
                End If
            End Set
        End Property

        Public Property fldgasqlpreisebene() As Decimal    ' 27 - length:   2, desc: gasqlpreisebene
            Get
                Return fldgasqlpreisebene_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlpreisebene_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlpreisebene_priv = value
                    OnPropertyChanged("fldgasqlpreisebene")
                End If
            End Set
        End Property

        Public Property VatLevel() As Decimal         ' 28 - length:   1, desc: gasqlmwebene
            Get
                Return fldgasqlmwebene_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlmwebene_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlmwebene_priv = value
                    OnPropertyChanged("VatLevel")
                End If
            End Set
        End Property

        Public Property fldgasqlrabbetr() As Decimal         ' 29 - length:   4, desc: gasqlrabbetr
            Get
                Return fldgasqlrabbetr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlrabbetr_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlrabbetr_priv = value
                    OnPropertyChanged("fldgasqlrabbetr")
                End If
            End Set
        End Property

        Public Property fldgasqlrabstandard() As Decimal    ' 30 - length:   3, desc: gasqlrabstandard
            Get
                Return fldgasqlrabstandard_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlrabstandard_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlrabstandard_priv = value
                    OnPropertyChanged("fldgasqlrabstandard")
                End If
            End Set
        End Property

        Public Property BaseAccount() As Decimal         ' 31 - length:   1, desc: gasqlstammga
            Get
                Return fldgasqlstammga_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlstammga_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlstammga_priv = value
                    OnPropertyChanged("BaseAccount")
                End If
            End Set
        End Property

        Public Property fldgasqlgesperrt() As Decimal         ' 32 - length:   1, desc: gasqlgesperrt
            Get
                Return fldgasqlgesperrt_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlgesperrt_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlgesperrt_priv = value
                    OnPropertyChanged("fldgasqlgesperrt")
                End If
            End Set
        End Property

        Public Property fldgasqlakonto() As Decimal        ' 33 - length:   4, desc: gasqlakonto
            Get
                Return fldgasqlakonto_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlakonto_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlakonto_priv = value
                    OnPropertyChanged("fldgasqlakonto")
                End If
            End Set
        End Property

        Public Property CreditLimit() As Decimal        ' 34 - length:   4, desc: gasqlrahmen
            Get
                Return fldgasqlrahmen_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlrahmen_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlrahmen_priv = value
                    OnPropertyChanged("CreditLimit")
                End If
            End Set
        End Property

        Public Property fldgasqlliform() As Decimal        ' 35 - length:   1, desc: gasqlliform
            Get
                Return fldgasqlliform_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlliform_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlliform_priv = value
                    OnPropertyChanged("fldgasqlliform")
                End If
            End Set
        End Property

        Public Property fldgasqlexportmarketing() As Decimal  ' 36 - length:   1, desc: gasqlexportmarketing
            Get
                Return fldgasqlexportmarketing_priv
            End Get
            Set(ByVal value As Decimal)
                If fldgasqlexportmarketing_priv.CompareTo(value) = 0 Then
                Else
                    fldgasqlexportmarketing_priv = value
                    OnPropertyChanged("fldgasqlexportmarketing")
                End If
            End Set
        End Property

        Public Property fldfiller1() As String                ' 37 - length: 3061, desc: filler1
            Get
                Return fldfiller1_priv
            End Get
            Set(ByVal value As String)
                If fldfiller1_priv = value Then
                Else
                    fldfiller1_priv = value
                    OnPropertyChanged("fldfiller1")
                End If
            End Set
        End Property

        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class


    Public Class KeysStruct
        Private idx01_key1_priv As KeysStruct.KeyOneFields = New KeysStruct.KeyOneFields
        Private idx02_key2_priv As KeysStruct.KeyTwoFields = New KeysStruct.KeyTwoFields
        Private idx00_key0_priv As KeysStruct.KeyZeroFields = New KeysStruct.KeyZeroFields

        'index: 01 - key1 
        ' 00 - start: 859, length:   2, desc: gasqlke
        ' 01 - start: 861, length:   9, desc: gasqltinrka
        Public Class KeyOneFields
            Private sgm00_gasqlke_priv As String = String.Empty
            Public Property sgm00_gasqlke() As String
                Get
                    Return sgm00_gasqlke_priv
                End Get
                Set(ByVal value As String)
                    sgm00_gasqlke_priv = value
                End Set
            End Property
            Private sgm01_gasqltinrka_priv As Decimal = Convert.ToDecimal(0)
            Public Property sgm01_gasqltinrka() As Decimal
                Get
                    Return sgm01_gasqltinrka_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_gasqltinrka_priv = value
                End Set
            End Property
        End Class
        Public Property idx01_key1() As KeysStruct.KeyOneFields
            Get
                Return idx01_key1_priv
            End Get
            Set(ByVal Value As KeysStruct.KeyOneFields)
                idx01_key1_priv = Value
            End Set
        End Property


        'index: 02 - key2 
        ' 00 - start: 876, length:  18, desc: gasqlkartennr
        Public Class KeyTwoFields
            Private sgm00_gasqlkartennr_priv As String = String.Empty
            Public Property sgm00_gasqlkartennr() As String
                Get
                    Return sgm00_gasqlkartennr_priv
                End Get
                Set(ByVal value As String)
                    sgm00_gasqlkartennr_priv = value
                End Set
            End Property
        End Class
        Public Property idx02_key2() As KeysStruct.KeyTwoFields
            Get
                Return idx02_key2_priv
            End Get
            Set(ByVal Value As KeysStruct.KeyTwoFields)
                idx02_key2_priv = Value
            End Set
        End Property


        'index: 00 - key0 
        ' 00 - start: 0, length:  8, desc: gasqlkurz
        Public Class KeyZeroFields
            Private sgm00_gasqlkurz_priv As String = String.Empty
            Public Property ShortName() As String
                Get
                    Return sgm00_gasqlkurz_priv
                End Get
                Set(ByVal value As String)
                    sgm00_gasqlkurz_priv = value
                End Set
            End Property
        End Class
        Public Property idx00_key0() As KeysStruct.KeyZeroFields
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As KeysStruct.KeyZeroFields)
                idx00_key0_priv = Value
            End Set
        End Property

    End Class

End Class
