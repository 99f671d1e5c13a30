Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class ArticleTable
    Partial Public Class KeysStruct
        ''' <summary>
        ''' The segment for key 0 (see idx00_key0). It starts at 0, so a new segment holds article
        ''' number 0 rather than nothing.
        ''' </summary>
        Public Class ArticleNumberSegment
            Private sgm00_arnr_priv As Decimal = 0
            ''' <summary>
            ''' The property reads and writes the backing field with no check, so any Decimal value,
            ''' negative or fractional, is stored and read back exactly as given.
            ''' </summary>
            Public Property sgm00_arnr() As Decimal
                Get
                    Return sgm00_arnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arnr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Unlike the other segments, the property name does not repeat the field's sgm00_ name.
        ''' Anything that matches segments by that name sees Description instead. The text starts as
        ''' String.Empty, not Nothing.
        ''' </summary>
        Public Class DescriptionSegment
            Private sgm00_arbez_priv As String = String.Empty
            ''' <summary>
            ''' The setter stores Nothing as readily as text. After Description = Nothing, the
            ''' getter returns Nothing, and a caller expecting the String.Empty start meets a null
            ''' reference instead.
            ''' </summary>
            Public Property Description() As String
                Get
                    Return sgm00_arbez_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arbez_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' This is the only segment class with two parts. The sgm numbering puts the text part
        ''' sgm00 before the number part sgm01.
        ''' </summary>
        Public Class KeyIndex02
            ''' <summary>
            ''' This is the text part of the two-part key. A new KeyIndex02 therefore holds empty
            ''' text together with the number 0.
            ''' </summary>
            Private sgm00_arkua2_priv As String = String.Empty
            Private sgm01_arnra2_priv As Decimal = 0

            ''' <summary>
            ''' Neither property checks or adjusts the other. A caller building both parts of this
            ''' key must set both, because setting one leaves the other at its last stored value.
            ''' </summary>
            Public Property sgm00_arkua2() As String
                Get
                    Return sgm00_arkua2_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arkua2_priv = value
                End Set
            End Property
            Public Property sgm01_arnra2() As Decimal
                Get
                    Return sgm01_arnra2_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_arnra2_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Each EAN segment class holds one Decimal that starts at 0. EanBSegment to EanESegment
        ''' follow the same pattern under their own property names.
        ''' </summary>
        Public Class EanASegment
            ''' <summary>
            ''' Because the value is a Decimal, it keeps no leading zeros: 00123 and 123 are stored
            ''' as the same number.
            ''' </summary>
            Private sgm00_arean_a_priv As Decimal = 0
            Public Property sgm00_arean_a() As Decimal
                Get
                    Return sgm00_arean_a_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arean_a_priv = value
                End Set
            End Property
        End Class
        Public Class EanBSegment
            Private sgm00_arean_b_priv As Decimal = 0
            Public Property sgm00_arean_b() As Decimal
                Get
                    Return sgm00_arean_b_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arean_b_priv = value
                End Set
            End Property
        End Class
        Public Class EanCSegment
            Private sgm00_arean_c_priv As Decimal = 0
            ''' <summary>
            ''' EanCSegment is the type that idx05_key5 exposes, so this property holds the value
            ''' read and written through key 5.
            ''' </summary>
            Public Property sgm00_arean_c() As Decimal
                Get
                    Return sgm00_arean_c_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arean_c_priv = value
                End Set
            End Property
        End Class
        Public Class EanDSegment
            Private sgm00_arean_d_priv As Decimal = 0
            Public Property sgm00_arean_d() As Decimal
                Get
                    Return sgm00_arean_d_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arean_d_priv = value
                End Set
            End Property
        End Class
        Public Class EanESegment
            Private sgm00_arean_e_priv As Decimal = 0
            Public Property sgm00_arean_e() As Decimal
                Get
                    Return sgm00_arean_e_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arean_e_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' KeyIndex08 to KeyIndex21 each wrap one letter of the arku_ series, from a to n in order.
        ''' The letter position is the index minus 8, counting a as 0: for KeyIndex20, 20 − 8 = 12
        ''' gives arku_m.
        ''' </summary>
        Public Class KeyIndex08
            ''' <summary>
            ''' KeyIndex08 opens the series: 8 − 8 = 0 gives the first letter, a.
            ''' </summary>
            Private sgm00_arku_a_priv As String = String.Empty
            Public Property sgm00_arku_a() As String
                Get
                    Return sgm00_arku_a_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_a_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex09
            Private sgm00_arku_b_priv As String = String.Empty
            Public Property sgm00_arku_b() As String
                Get
                    Return sgm00_arku_b_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_b_priv = value
                End Set
            End Property
        End Class

        Public Class KeyIndex10
            ''' <summary>
            ''' KeyIndex10 is the type behind idx10_key10: 10 − 8 = 2 gives arku_c.
            ''' </summary>
            Private sgm00_arku_c_priv As String = String.Empty
            Public Property sgm00_arku_c() As String
                Get
                    Return sgm00_arku_c_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_c_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex11
            Private sgm00_arku_d_priv As String = String.Empty
            Public Property sgm00_arku_d() As String
                Get
                    Return sgm00_arku_d_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_d_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex12
            Private sgm00_arku_e_priv As String = String.Empty
            Public Property sgm00_arku_e() As String
                Get
                    Return sgm00_arku_e_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_e_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex13
            Private sgm00_arku_f_priv As String = String.Empty
            Public Property sgm00_arku_f() As String
                Get
                    Return sgm00_arku_f_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_f_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex14
            Private sgm00_arku_g_priv As String = String.Empty
            Public Property sgm00_arku_g() As String
                Get
                    Return sgm00_arku_g_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_g_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex15
            ''' <summary>
            ''' KeyIndex15 is the type behind idx15_key15: 15 − 8 = 7 gives arku_h.
            ''' </summary>
            Private sgm00_arku_h_priv As String = String.Empty
            Public Property sgm00_arku_h() As String
                Get
                    Return sgm00_arku_h_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_h_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex16
            Private sgm00_arku_i_priv As String = String.Empty
            Public Property sgm00_arku_i() As String
                Get
                    Return sgm00_arku_i_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_i_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex17
            Private sgm00_arku_j_priv As String = String.Empty
            Public Property sgm00_arku_j() As String
                Get
                    Return sgm00_arku_j_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_j_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex18
            Private sgm00_arku_k_priv As String = String.Empty
            Public Property sgm00_arku_k() As String
                Get
                    Return sgm00_arku_k_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_k_priv = value
                End Set
            End Property
        End Class
        Public Class KeyIndex19
            Private sgm00_arku_l_priv As String = String.Empty
            Public Property sgm00_arku_l() As String
                Get
                    Return sgm00_arku_l_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_l_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' KeyIndex20 is the type that idx20_key20 exposes, so sgm00_arku_m is the value of key 20.
        ''' </summary>
        Public Class KeyIndex20
            Private sgm00_arku_m_priv As String = String.Empty
            Public Property sgm00_arku_m() As String
                Get
                    Return sgm00_arku_m_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_m_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' KeyIndex21 closes the series: 21 − 8 = 13 gives n. KeyIndex08 to KeyIndex21 are
        ''' therefore 14 classes for 14 letters.
        ''' </summary>
        Public Class KeyIndex21
            Private sgm00_arku_n_priv As String = String.Empty
            Public Property sgm00_arku_n() As String
                Get
                    Return sgm00_arku_n_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arku_n_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Holds a single text segment that starts as String.Empty.
        ''' </summary>
        Public Class KeyIndex22
            Private sgm00_arsortkzinv_priv As String = String.Empty
            ''' <summary>
            ''' No length is enforced here, so the segment holds whatever string it is given, of any
            ''' length, and Nothing as well.
            ''' </summary>
            Public Property sgm00_arsortkzinv() As String
                Get
                    Return sgm00_arsortkzinv_priv
                End Get
                Set(ByVal value As String)
                    sgm00_arsortkzinv_priv = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Because KeyIndex20 is a class, the getter hands out the stored object itself, not a
        ''' copy. Setting sgm00_arku_m through it changes the key held here. Assigning Nothing is
        ''' accepted, after which reading idx20_key20.sgm00_arku_m throws a NullReferenceException.
        ''' </summary>
        Public Property idx20_key20() As KeyIndex20
            Get
                Return idx20_key20_priv
            End Get
            Set(ByVal value As KeyIndex20)
                idx20_key20_priv = value
            End Set
        End Property
        ''' <summary>
        ''' Works like idx20_key20: the getter returns the held KeyIndex15 object itself. Changes
        ''' made through it land here, and Nothing is accepted without a check.
        ''' </summary>
        Public Property idx15_key15() As KeyIndex15
            Get
                Return idx15_key15_priv
            End Get
            Set(ByVal value As KeyIndex15)
                idx15_key15_priv = value
            End Set
        End Property
        ''' <summary>
        ''' Works like idx20_key20: the getter returns the held KeyIndex10 object itself, and the
        ''' setter replaces it with no check.
        ''' </summary>
        Public Property idx10_key10() As KeyIndex10
            Get
                Return idx10_key10_priv
            End Get
            Set(ByVal value As KeyIndex10)
                idx10_key10_priv = value
            End Set
        End Property
        ''' <summary>
        ''' Key 5 is held by EanCSegment, not by a KeyIndex class.
        ''' </summary>
        Public Property idx05_key5() As EanCSegment
            Get
                ' The key 5 value is read as idx05_key5.sgm00_arean_c. Assigning a new EanCSegment
                ' resets that value to 0.
                Return idx05_key5_priv
            End Get
            Set(ByVal value As EanCSegment)
                idx05_key5_priv = value
            End Set
        End Property
        ''' <summary>
        ''' The key 0 value is idx00_key0.sgm00_arnr. Replacing the segment with a new
        ''' ArticleNumberSegment resets the key to 0, and assigning Nothing makes any later read of
        ''' sgm00_arnr through this property throw.
        ''' </summary>
        Public Property idx00_key0() As ArticleNumberSegment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As ArticleNumberSegment)
                idx00_key0_priv = value
            End Set
        End Property


    End Class
#Region "Fields Structure"

    
    ''' <summary>
    ''' Sequential with Pack:=1 keeps every field at the byte offset its name carries, with no
    ''' padding between the one-byte markers and the arrays after them. Size:=900 fixes the record
    ''' length. The offsets only add up if each Char takes one byte, as under the default Ansi
    ''' character set: 3 + 20 + 5 + 3 + 5×7 + 15×5 = 141, where z_141_arzeile2_nullable sits.
    ''' Setting CharSet to Unicode would double every Char array, shift every later offset and push
    ''' the layout past 900 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=900)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' The arrays are references inside this structure. Assigning the structure to another
        ''' variable copies those references, so both copies share and change the same bytes until
        ''' one of them runs initi.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Header() As Byte
        ''' <summary>
        ''' This field starts right after the 3-byte Header, at 0 + 3 = 3, and its 20 characters
        ''' fill bytes 3 to 22, so ReservedCode023 begins at 23. Being a Char array, it is not sized
        ''' by initi, and a new structure holds Nothing here until something assigns it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ReservedCode003() As Char
        ''' <summary>
        ''' Its 5 characters take bytes 23 to 27, and 23 + 5 = 28 is where ReservedCode028 begins.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode023() As Char
        ''' <summary>
        ''' This is the first Byte array after Header: 3 bytes at 28 to 30, so the 7-byte blocks
        ''' start at 31.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ReservedCode028() As Byte
        ''' <summary>
        ''' Five 7-byte blocks sit at 31, 38, 45, 52 and 59. Each name is the previous one plus 7,
        ''' and 59 + 7 = 66 opens the run of Char arrays.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ReservedCode031() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ReservedCode038() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ReservedCode045() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ReservedCode052() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ReservedCode059() As Byte
        ''' <summary>
        ''' Fifteen 5-character arrays follow, each name 5 above the previous one: 66 + 15 × 5 =
        ''' 141.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode066() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode071() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode076() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode081() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode086() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode091() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode096() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode101() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode106() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode111() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode116() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode121() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode126() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode131() As Char
        ''' <summary>
        ''' This is the last reserved array, at bytes 136 to 140, so the first marker sits at 141
        ''' with no gap.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ReservedCode136() As Char
        ''' <summary>
        ''' From here on every value has its own one-byte _nullable field in front of it. The number
        ''' in that name is the marker's byte offset, and the value starts one byte later. For
        ''' example, the marker is at 141 and Line2Value fills 142 and 143.
        ''' </summary>
        Friend z_141_arzeile2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Line2Value() As Byte
        ''' <summary>
        ''' Each marker number is the previous marker plus one plus the previous value's length: 141
        ''' + 1 + 2 = 144, and 144 + 1 + 2 = 147.
        ''' </summary>
        Friend z_144_arzeile3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Line3Value() As Byte
        Friend z_147_arbezlang_nullable As Byte
        ''' <summary>
        ''' Worked example: z_147_arbezlang_nullable is at byte 147 and these 60 characters fill 148
        ''' to 207, so the next marker lands at 208. Changing any SizeConst shifts every later z_
        ''' offset by the same amount.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend DescriptionLongText() As Char
        Friend z_208_arme_nullable As Byte
        ''' <summary>
        ''' Its 10 characters fill 209 to 218, so the next marker is at 208 + 1 + 10 = 219.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UnitOfMeasureText() As Char
        Friend z_219_arproduktinfo_nullable As Byte
        ''' <summary>
        ''' This is the largest field: 256 characters from 220 to 475, giving 219 + 1 + 256 = 476
        ''' for the next marker.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)> Friend ProductInfoText() As Char
        Friend z_476_arbon_nullable As Byte
        ''' <summary>
        ''' Its 4 characters fill 477 to 480, so 476 + 1 + 4 = 481.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReceiptText() As Char
        Friend z_481_arbonsort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReceiptSortValue() As Byte
        Friend z_484_arkalkekp_nullable As Byte
        ''' <summary>
        ''' Its 5 bytes fill 485 to 489, so 484 + 1 + 5 = 490. initi gives it the upper bound 4.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend CalcPurchaseValue() As Byte
        Friend z_490_arkalkekpbetrag_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CalcPurchaseAmountValue() As Byte
        Friend z_495_arkalkekpprozent_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend CalcPurchasePercentValue() As Byte
        Friend z_499_arsperretag_nullable As Byte
        ''' <summary>
        ''' Its 7 characters fill 500 to 506, so 499 + 1 + 7 = 507. As a Char array, it is not sized
        ''' by initi.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BlockDayText() As Char
        Friend z_507_arsperreuhrzv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BlockTimeFromValue() As Byte
        Friend z_511_arsperreuhrzb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BlockTimeToValue() As Byte
        Friend z_515_areanprintcode_nullable As Byte
        ''' <summary>
        ''' Its 20 characters fill 516 to 535, so 515 + 1 + 20 = 536.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EanPrintCodeText() As Char
        Friend z_536_arinhalt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ContentsValue() As Byte
        Friend z_542_areinheit_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UnitText() As Char
        Friend z_545_arschwund_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ShrinkageValue() As Byte
        Friend z_551_areinheitschwund_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UnitShrinkageText() As Char
        Friend z_554_areinheitoffen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UnitOpenText() As Char
        Friend z_557_arinvgesamtgew_nullable As Byte
        ''' <summary>
        ''' Three 5-byte values follow in a row, so their markers at 557, 563 and 569 are each 1 + 5
        ''' = 6 apart.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend InventoryTotalWeightValue() As Byte
        Friend z_563_arinvleergew_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend InventoryEmptyWeightValue() As Byte
        Friend z_569_arinvanzeinheiten_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend InventoryUnitCountValue() As Byte
        Friend z_575_arbestdatum_nullable As Byte
        ''' <summary>
        ''' Its 4 bytes fill 576 to 579, so 575 + 1 + 4 = 580.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OrderDateValue() As Byte
        Friend z_580_arletztlief_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LastDeliveryValue() As Byte
        Friend z_583_arwaagetara_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ScaleTareValue() As Byte
        Friend z_587_arlagernr_nullable As Byte
        ''' <summary>
        ''' Its 2 characters fill 588 to 589, so the purchase marker lands at 590.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StorageNumberText() As Char
        Friend z_590_areinkauf_nullable As Byte
        ''' <summary>
        ''' Each flag from here to the filler is a one-element array, and initi gives each one its
        ''' single element with ReDim (0).
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PurchaseFlag() As Byte
        ''' <summary>
        ''' From 590, each marker and its one-byte flag take 2 bytes, so these markers fall on even
        ''' numbers. Twenty-five marker-flag pairs reach 590 + 25 × 2 = 640.
        ''' </summary>
        Friend z_592_arneutral_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Neutral1Flag() As Byte
        Friend z_594_arneutral2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Neutral2Flag() As Byte
        Friend z_596_armenuebestellung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MenuOrderFlag() As Byte
        Friend z_598_arbeilage_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SideFlag() As Byte
        Friend z_600_arbusbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BusReceiptFlag() As Byte
        Friend z_602_arcolor_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ColorFlag() As Byte
        Friend z_604_arvorschalttaste_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrefixKeyFlag() As Byte
        Friend z_606_armengenach_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend QuantityAfterFlag() As Byte
        Friend z_608_arekvkardispvanzeig_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EkvDisplayFlag() As Byte
        Friend z_610_arsperrebistagesab_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BlockUntilDayFlag() As Byte
        Friend z_612_arkredit_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CreditFlag() As Byte
        Friend z_614_arbonanschankkredit_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReceiptCreditFlag() As Byte
        Friend z_616_arscti_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SctiFlag() As Byte
        Friend z_618_arpreisnachbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceAfterReceiptFlag() As Byte
        Friend z_620_arpreis0erl_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceZeroDeliveredFlag() As Byte
        Friend z_622_arpreis0rech_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceZeroInvoiceFlag() As Byte
        Friend z_624_arkeabr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend KeAbrFlag() As Byte
        Friend z_626_arminus_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MinusFlag() As Byte
        Friend z_628_arinvgrammverw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend InventoryGramUsageFlag() As Byte
        Friend z_630_arwaageartikel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ScaleArticleFlag() As Byte
        Friend z_632_arsperrbest_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BlockOrderFlag() As Byte
        Friend z_634_arrabattfaehig_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountEligibleFlag() As Byte
        Friend z_636_aretikettedrucken_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintLabelFlag() As Byte
        Friend z_638_arverbucht_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BookedFlag() As Byte
        Friend z_640_arfixebeilmaxmenge_nullable As Byte
        ''' <summary>
        ''' This two-byte value at 641 to 642 breaks the even run: 640 + 1 + 2 = 643. The next
        ''' markers then fall at 643, 645, 648 and 650.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FixedSideMaxQuantityValue() As Byte
        Friend z_643_arexportmarketing_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ExportMarketingFlag() As Byte
        Friend z_645_arpreisabzugprozent_nullable As Byte
        ''' <summary>
        ''' Its 2 bytes fill 646 to 647, so 645 + 1 + 2 = 648, and the single flag at 649 brings the
        ''' filler marker to 650.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PriceDeductionPercentValue() As Byte
        Friend z_648_arpreisabzugprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceDeductionLevelFlag() As Byte
        ''' <summary>
        ''' The last marker at 650 puts the filler at 651. The 900-byte total matches btrDBL, the
        ''' 900-byte data buffer that btrInsert, btrUpdate and every read method allocate.
        ''' </summary>
        Friend z_650_filler_nullable As Byte
        ''' <summary>
        ''' 651 + 249 = 900, so the filler runs to the last byte of the record. Growing any earlier
        ''' field means shrinking this one by the same amount, or the total no longer matches
        ''' Size:=900.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=249)> Friend FillerText() As Char

        ''' <summary>
        ''' ReDim takes the upper bound, not the length, so ReDim Header(2) gives 3 elements to
        ''' match SizeConst:=3. Every bound here is SizeConst minus one. ReDim without Preserve
        ''' drops what the arrays held, so calling this on a filled record leaves its Byte fields
        ''' all zero. Only the Byte arrays are sized here; the Char arrays keep whatever they
        ''' referenced.
        ''' </summary>
        Friend Sub initi()
            ' The ReDims follow field order, each with the bound SizeConst − 1. The one-byte
            ' _nullable markers are plain Byte fields, not arrays, so initi never resets them, and
            ' they keep their values across a call.
            ReDim Header(2)
            ReDim ReservedCode028(2)
            ' Each of the five 7-byte blocks gets the bound 6, which gives 7 elements.
            ReDim ReservedCode031(6)
            ReDim ReservedCode038(6)
            ReDim ReservedCode045(6)
            ReDim ReservedCode052(6)
            ReDim ReservedCode059(6)
            ' Line2Value and Line3Value are 2 bytes each, so both get the bound 1.
            ReDim Line2Value(1)
            ReDim Line3Value(1)
            ReDim ReceiptSortValue(1)
            ' CalcPurchaseValue has SizeConst 5 and bound 4; CalcPurchaseAmountValue has 4 and
            ' bound 3; CalcPurchasePercentValue has 3 and bound 2.
            ReDim CalcPurchaseValue(4)
            ReDim CalcPurchaseAmountValue(3)
            ReDim CalcPurchasePercentValue(2)
            ReDim BlockTimeFromValue(2)
            ReDim BlockTimeToValue(2)
            ReDim ContentsValue(4)
            ReDim ShrinkageValue(4)
            ReDim InventoryTotalWeightValue(4)
            ReDim InventoryEmptyWeightValue(4)
            ReDim InventoryUnitCountValue(4)
            ' OrderDateValue has SizeConst 4, giving bound 3, and LastDeliveryValue below has 2,
            ' giving bound 1.
            ReDim OrderDateValue(3)
            ReDim LastDeliveryValue(1)
            ReDim ScaleTareValue(2)
            ' Twenty-five one-element flags follow, each with bound 0, from PurchaseFlag down to
            ' BookedFlag.
            ReDim PurchaseFlag(0)
            ReDim Neutral1Flag(0)
            ReDim Neutral2Flag(0)
            ReDim MenuOrderFlag(0)
            ReDim SideFlag(0)
            ReDim BusReceiptFlag(0)
            ReDim ColorFlag(0)
            ReDim PrefixKeyFlag(0)
            ReDim QuantityAfterFlag(0)
            ReDim EkvDisplayFlag(0)
            ReDim BlockUntilDayFlag(0)
            ReDim CreditFlag(0)
            ReDim ReceiptCreditFlag(0)
            ReDim SctiFlag(0)
            ReDim PriceAfterReceiptFlag(0)
            ReDim PriceZeroDeliveredFlag(0)
            ReDim PriceZeroInvoiceFlag(0)
            ReDim KeAbrFlag(0)
            ReDim MinusFlag(0)
            ReDim InventoryGramUsageFlag(0)
            ReDim ScaleArticleFlag(0)
            ReDim BlockOrderFlag(0)
            ReDim DiscountEligibleFlag(0)
            ReDim PrintLabelFlag(0)
            ReDim BookedFlag(0)
            ' This two-byte value sits inside the flag area, so its bound is 1, not 0.
            ' PriceDeductionPercentValue follows the same rule.
            ReDim FixedSideMaxQuantityValue(1)
            ReDim ExportMarketingFlag(0)
            ReDim PriceDeductionPercentValue(1)
            ' This is the last ReDim. FillerText, like the other Char arrays, is left as it
            ' stands.
            ReDim PriceDeductionLevelFlag(0)

        End Sub

    End Structure
    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "variablen definitionen"
#End Region
#Region "Fields Property"

#End Region
    End Class
#End Region
 
End Class
