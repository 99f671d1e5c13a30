' Holds one record's values as private backing fields, each exposed through a public String or
' Decimal property so that bound views and other listeners can observe edits. Every setter
' compares the incoming value with the stored one and, only when they differ, stores it and then
' calls the class's OnPropertyChanged with that property's own name. The properties are
' independent of one another: no setter reads or writes another field, and no call order is
' required. String fields start as String.Empty and Decimal fields as zero, so a new instance
' reads as blank values.
Imports System.ComponentModel

Partial Public Class BtrieveTable6

    Partial Public Class FieldsClass : Implements INotifyPropertyChanged

        ''' <summary>
        ''' Starts at String.Empty so that a new instance returns an empty string from ShortName,
        ''' and callers can use string methods on it without first checking for Nothing.
        ''' </summary>
        Private fldbdsqlkurz_priv As String = String.Empty
        Public Property ShortName() As String
            Get
                Return fldbdsqlkurz_priv
            End Get
            Set(value As String)
                ' VB's string <> treats Nothing and String.Empty as equal. Assigning Nothing while
                ' the field holds "" therefore stores nothing and raises no event, but assigning
                ' Nothing over "abc" does store Nothing. The comparison follows the project's
                ' Option Compare setting, so under Text, changing "abc" to "ABC" would not count
                ' as a change.
                If fldbdsqlkurz_priv <> value Then
                    ' The field is written before the notification, so any handler that reads
                    ' ShortName while handling the event already sees the new value.
                    fldbdsqlkurz_priv = value
                    ' Listeners match the event by this exact string. If the property is renamed
                    ' and this literal is not, bound views stop refreshing for it.
                    OnPropertyChanged("ShortName")
                End If
            End Set
        End Property
        Private fldbdsqlname_priv As String = String.Empty
        ''' <summary>
        ''' Name has the same guarded shape as ShortName. The two fields are separate, so renaming
        ''' one leaves the other unchanged.
        ''' </summary>
        Public Property Name() As String
            Get
                Return fldbdsqlname_priv
            End Get
            Set(value As String)
                ' This guard also stops re-entry. A PropertyChanged handler that writes the same
                ' value back to Name fails the <> test and returns without raising again, so the
                ' handler cannot loop.
                If fldbdsqlname_priv <> value Then
                    fldbdsqlname_priv = value
                    OnPropertyChanged("Name")
                End If
            End Set
        End Property
        Private fldbdsqlcode_priv As String = String.Empty
        Public Property Code() As String
            Get
                Return fldbdsqlcode_priv
            End Get
            Set(value As String)
                If fldbdsqlcode_priv <> value Then
                    fldbdsqlcode_priv = value
                    OnPropertyChanged("Code")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Code2 has its own field and notification name. Setting Code never touches Code2, and the
        ''' reverse is also true, so a caller that keeps them in step must set both.
        ''' </summary>
        Private fldbdsqlcode2_priv As String = String.Empty
        Public Property Code2() As String
            Get
                Return fldbdsqlcode2_priv
            End Get
            Set(value As String)
                If fldbdsqlcode2_priv <> value Then
                    fldbdsqlcode2_priv = value
                    OnPropertyChanged("Code2")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Commission is stored as text, not as a number, so no numeric parsing or formatting
        ''' happens here. For example, "5" and "5.0" are different strings, and switching between
        ''' them stores the new string and raises the event.
        ''' </summary>
        Private fldbdsqlcommis_priv As String = String.Empty
        Public Property Commission() As String
            Get
                Return fldbdsqlcommis_priv
            End Get
            Set(value As String)
                If fldbdsqlcommis_priv <> value Then
                    fldbdsqlcommis_priv = value
                    OnPropertyChanged("Commission")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal fields start at Convert.ToDecimal(0), which is zero with scale 0, the same as
        ''' the type's default. A new instance therefore compares equal to one whose numeric
        ''' properties were all set back to 0.
        ''' </summary>
        Private fldbdsqlzinr_priv As Decimal = Convert.ToDecimal(0)
        Public Property RoomNumber() As Decimal
            Get
                Return fldbdsqlzinr_priv
            End Get
            Set(value As Decimal)
                ' Decimal <> compares value, not scale. With 1.0D stored, assigning 1.00D is not a
                ' change: the field keeps 1.0, no event is raised, and ToString still gives "1.0".
                If fldbdsqlzinr_priv <> value Then
                    fldbdsqlzinr_priv = value
                    OnPropertyChanged("RoomNumber")
                End If
            End Set
        End Property
        Private fldbdsqlabgerechnet_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' The setter imposes no range on Settled. Negative or fractional values such as -1 or 0.5
        ''' are stored like any other, so any limits depend on the code that assigns it.
        ''' </summary>
        Public Property Settled() As Decimal
            Get
                Return fldbdsqlabgerechnet_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlabgerechnet_priv <> value Then
                    fldbdsqlabgerechnet_priv = value
                    OnPropertyChanged("Settled")
                End If
            End Set
        End Property
        Private fldbdsqlerlaubtewsnr_priv As String = String.Empty
        ''' <summary>
        ''' This workstation number is a String, unlike the Decimal numbers around it. Leading zeros
        ''' are kept, so "07" and "7" are different values, and changing one to the other raises the
        ''' event.
        ''' </summary>
        Public Property AllowedWorkstationNumber() As String
            Get
                Return fldbdsqlerlaubtewsnr_priv
            End Get
            Set(value As String)
                If fldbdsqlerlaubtewsnr_priv <> value Then
                    fldbdsqlerlaubtewsnr_priv = value
                    OnPropertyChanged("AllowedWorkstationNumber")
                End If
            End Set
        End Property
        Private fldbdsqlbonsteuerungnr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' BonControlNumber is a plain Decimal with no bounds. A value of 3.5 is stored exactly as
        ''' given, because nothing here rounds it to a whole number.
        ''' </summary>
        Public Property BonControlNumber() As Decimal
            Get
                Return fldbdsqlbonsteuerungnr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlbonsteuerungnr_priv <> value Then
                    fldbdsqlbonsteuerungnr_priv = value
                    OnPropertyChanged("BonControlNumber")
                End If
            End Set
        End Property
        Private fldbdsqlmwstre_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' VatRate is stored without conversion. Both 19 and 0.19 are accepted and are different
        ''' values, and nothing here translates between a percentage and a fraction.
        ''' </summary>
        Public Property VatRate() As Decimal
            Get
                Return fldbdsqlmwstre_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlmwstre_priv <> value Then
                    fldbdsqlmwstre_priv = value
                    OnPropertyChanged("VatRate")
                End If
            End Set
        End Property
        Private fldbdsqlzeit_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Time is a Decimal and is not converted to or from a date type here, so comparisons are
        ''' numeric. Assigning 1200.0 when 1200 is stored is not a change and raises no event.
        ''' </summary>
        Public Property Time() As Decimal
            Get
                Return fldbdsqlzeit_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlzeit_priv <> value Then
                    fldbdsqlzeit_priv = value
                    OnPropertyChanged("Time")
                End If
            End Set
        End Property
        Private fldbdsqlpocketpcwsnr_priv As String = String.Empty
        ''' <summary>
        ''' PocketPcWorkstationNumber is independent of AllowedWorkstationNumber. Neither setter
        ''' checks or updates the other, so the two can hold different strings.
        ''' </summary>
        Public Property PocketPcWorkstationNumber() As String
            Get
                Return fldbdsqlpocketpcwsnr_priv
            End Get
            Set(value As String)
                If fldbdsqlpocketpcwsnr_priv <> value Then
                    fldbdsqlpocketpcwsnr_priv = value
                    OnPropertyChanged("PocketPcWorkstationNumber")
                End If
            End Set
        End Property
        Private fldbdsqlfunkt2standard_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' This property's name is spelled exactly like its field prefix, in lower case. Bindings
        ''' and listeners must use "fldbdsqlfunkt2standard" exactly as it appears in the
        ''' notification.
        ''' </summary>
        Public Property fldbdsqlfunkt2standard() As Decimal
            Get
                Return fldbdsqlfunkt2standard_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlfunkt2standard_priv <> value Then
                    fldbdsqlfunkt2standard_priv = value
                    OnPropertyChanged("fldbdsqlfunkt2standard")
                End If
            End Set
        End Property
        Private fldbdsqlbestand_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Stock accepts any Decimal, including negatives. For example, assigning -3 from 0 stores
        ''' -3 and raises "Stock".
        ''' </summary>
        Public Property Stock() As Decimal
            Get
                Return fldbdsqlbestand_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlbestand_priv <> value Then
                    fldbdsqlbestand_priv = value
                    OnPropertyChanged("Stock")
                End If
            End Set
        End Property
        Private fldbdsqlfassungaufla0_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' fldbdsqlfassungaufla0 has its own field, separate from the one behind Edition. Setting
        ''' one never changes the other.
        ''' </summary>
        Public Property fldbdsqlfassungaufla0() As Decimal
            Get
                Return fldbdsqlfassungaufla0_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlfassungaufla0_priv <> value Then
                    fldbdsqlfassungaufla0_priv = value
                    OnPropertyChanged("fldbdsqlfassungaufla0")
                End If
            End Set
        End Property
        Private fldbdsqllabestnichtaend_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' LabelStockUnchanged is a Decimal, like the other setting-style properties here. Any
        ''' value is stored, and 1 and 1.0 count as the same value.
        ''' </summary>
        Public Property LabelStockUnchanged() As Decimal
            Get
                Return fldbdsqllabestnichtaend_priv
            End Get
            Set(value As Decimal)
                If fldbdsqllabestnichtaend_priv <> value Then
                    fldbdsqllabestnichtaend_priv = value
                    OnPropertyChanged("LabelStockUnchanged")
                End If
            End Set
        End Property
        Private fldbdsqlumbulavorgabe_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' TransferDefault, TransferDefaultV and TransferDefaultN are three unrelated fields.
        ''' Setting all three to 1 from 0 raises three separate events, one for each property name.
        ''' </summary>
        Public Property TransferDefault() As Decimal
            Get
                Return fldbdsqlumbulavorgabe_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbulavorgabe_priv <> value Then
                    fldbdsqlumbulavorgabe_priv = value
                    OnPropertyChanged("TransferDefault")
                End If
            End Set
        End Property
        Private fldbdsqlumbulavorgabev_priv As Decimal = Convert.ToDecimal(0)
        Public Property TransferDefaultV() As Decimal
            Get
                Return fldbdsqlumbulavorgabev_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbulavorgabev_priv <> value Then
                    fldbdsqlumbulavorgabev_priv = value
                    OnPropertyChanged("TransferDefaultV")
                End If
            End Set
        End Property
        Private fldbdsqlumbulavorgaben_priv As Decimal = Convert.ToDecimal(0)
        Public Property TransferDefaultN() As Decimal
            Get
                Return fldbdsqlumbulavorgaben_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbulavorgaben_priv <> value Then
                    fldbdsqlumbulavorgaben_priv = value
                    OnPropertyChanged("TransferDefaultN")
                End If
            End Set
        End Property
        Private fldbdsqlsond_priv As String = String.Empty
        ''' <summary>
        ''' Special is compared as an exact string, so whitespace counts. Changing "A" to "A "
        ''' stores the new value and raises the event.
        ''' </summary>
        Public Property Special() As String
            Get
                Return fldbdsqlsond_priv
            End Get
            Set(value As String)
                If fldbdsqlsond_priv <> value Then
                    fldbdsqlsond_priv = value
                    OnPropertyChanged("Special")
                End If
            End Set
        End Property
        Private fldbdsqlbs_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' ValueBs is the first of eight parallel Decimal properties running through ValueVw, each
        ''' backed by its own field. None of them is derived from the others, and no total is kept
        ''' here, so any sum must be computed by whoever reads them.
        ''' </summary>
        Public Property ValueBs() As Decimal
            Get
                Return fldbdsqlbs_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlbs_priv <> value Then
                    fldbdsqlbs_priv = value
                    OnPropertyChanged("ValueBs")
                End If
            End Set
        End Property
        Private fldbdsqlpe_priv As Decimal = Convert.ToDecimal(0)
        Public Property ValuePe() As Decimal
            Get
                Return fldbdsqlpe_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlpe_priv <> value Then
                    fldbdsqlpe_priv = value
                    OnPropertyChanged("ValuePe")
                End If
            End Set
        End Property
        Private fldbdsqlev_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' ValueEv follows the same value comparison as the others, so 2.50 replacing 2.5 is
        ''' ignored and the stored scale stays at one decimal place.
        ''' </summary>
        Public Property ValueEv() As Decimal
            Get
                Return fldbdsqlev_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlev_priv <> value Then
                    fldbdsqlev_priv = value
                    OnPropertyChanged("ValueEv")
                End If
            End Set
        End Property
        Private fldbdsqlku_priv As Decimal = Convert.ToDecimal(0)
        Public Property ValueKu() As Decimal
            Get
                Return fldbdsqlku_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlku_priv <> value Then
                    fldbdsqlku_priv = value
                    OnPropertyChanged("ValueKu")
                End If
            End Set
        End Property
        Private fldbdsqlai_priv As Decimal = Convert.ToDecimal(0)
        Public Property ValueAi() As Decimal
            Get
                Return fldbdsqlai_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlai_priv <> value Then
                    fldbdsqlai_priv = value
                    OnPropertyChanged("ValueAi")
                End If
            End Set
        End Property
        Private fldbdsqlbr_priv As Decimal = Convert.ToDecimal(0)
        Public Property ValueBr() As Decimal
            Get
                Return fldbdsqlbr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlbr_priv <> value Then
                    fldbdsqlbr_priv = value
                    OnPropertyChanged("ValueBr")
                End If
            End Set
        End Property
        Private fldbdsqlsc_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' ValueSc raises its own name only. A view showing a total of the eight values refreshes
        ''' for ValueSc only if it is listening for "ValueSc".
        ''' </summary>
        Public Property ValueSc() As Decimal
            Get
                Return fldbdsqlsc_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlsc_priv <> value Then
                    fldbdsqlsc_priv = value
                    OnPropertyChanged("ValueSc")
                End If
            End Set
        End Property
        Private fldbdsqlvw_priv As Decimal = Convert.ToDecimal(0)
        Public Property ValueVw() As Decimal
            Get
                Return fldbdsqlvw_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlvw_priv <> value Then
                    fldbdsqlvw_priv = value
                    OnPropertyChanged("ValueVw")
                End If
            End Set
        End Property
        Private fldbdsqlbedentgelt_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' StaffPayment stores the exact Decimal given. No currency rounding is applied, so 10.005
        ''' is kept with three decimal places.
        ''' </summary>
        Public Property StaffPayment() As Decimal
            Get
                Return fldbdsqlbedentgelt_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlbedentgelt_priv <> value Then
                    fldbdsqlbedentgelt_priv = value
                    OnPropertyChanged("StaffPayment")
                End If
            End Set
        End Property
        Private fldbdsqltinrsa_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' TicketRoomSa and TicketRoomDefault are not linked. Changing the default does not alter
        ''' TicketRoomSa, and the reverse is also true.
        ''' </summary>
        Public Property TicketRoomSa() As Decimal
            Get
                Return fldbdsqltinrsa_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltinrsa_priv <> value Then
                    fldbdsqltinrsa_priv = value
                    OnPropertyChanged("TicketRoomSa")
                End If
            End Set
        End Property
        Private fldbdsqlvorgabetinr_priv As Decimal = Convert.ToDecimal(0)
        Public Property TicketRoomDefault() As Decimal
            Get
                Return fldbdsqlvorgabetinr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlvorgabetinr_priv <> value Then
                    fldbdsqlvorgabetinr_priv = value
                    OnPropertyChanged("TicketRoomDefault")
                End If
            End Set
        End Property
        Private fldbdsqlpersonalnr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' PersonnelNumber is numeric, so 12 and 12.0 count as the same value, while values like
        ''' 12.5 are accepted because the type allows them.
        ''' </summary>
        Public Property PersonnelNumber() As Decimal
            Get
                Return fldbdsqlpersonalnr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlpersonalnr_priv <> value Then
                    fldbdsqlpersonalnr_priv = value
                    OnPropertyChanged("PersonnelNumber")
                End If
            End Set
        End Property
        Private fldbdsqlladenr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' StoreNumber follows the same pattern, with no lookup or range check. It starts at 0
        ''' until something assigns it.
        ''' </summary>
        Public Property StoreNumber() As Decimal
            Get
                Return fldbdsqlladenr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlladenr_priv <> value Then
                    fldbdsqlladenr_priv = value
                    OnPropertyChanged("StoreNumber")
                End If
            End Set
        End Property
        Private fldbdsqlminus_priv As Decimal = Convert.ToDecimal(0)
        Public Property Minus() As Decimal
            Get
                Return fldbdsqlminus_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlminus_priv <> value Then
                    fldbdsqlminus_priv = value
                    OnPropertyChanged("Minus")
                End If
            End Set
        End Property
        Private fldbdsqlrabattart_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' DiscountType is a Decimal, not an enumeration. Any number can be stored, and nothing
        ''' here restricts it to a fixed set of values.
        ''' </summary>
        Public Property DiscountType() As Decimal
            Get
                Return fldbdsqlrabattart_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrabattart_priv <> value Then
                    fldbdsqlrabattart_priv = value
                    OnPropertyChanged("DiscountType")
                End If
            End Set
        End Property
        Private fldbdsqlprotkette_priv As String = String.Empty
        ''' <summary>
        ''' ProtocolChain and StocktakeChain are independent text fields that start empty. Assigning
        ''' Nothing to either one while it is empty is not treated as a change.
        ''' </summary>
        Public Property ProtocolChain() As String
            Get
                Return fldbdsqlprotkette_priv
            End Get
            Set(value As String)
                If fldbdsqlprotkette_priv <> value Then
                    fldbdsqlprotkette_priv = value
                    OnPropertyChanged("ProtocolChain")
                End If
            End Set
        End Property
        Private fldbdsqlinventurkette_priv As String = String.Empty
        Public Property StocktakeChain() As String
            Get
                Return fldbdsqlinventurkette_priv
            End Get
            Set(value As String)
                If fldbdsqlinventurkette_priv <> value Then
                    fldbdsqlinventurkette_priv = value
                    OnPropertyChanged("StocktakeChain")
                End If
            End Set
        End Property
        Private fldbdsqlketteumsatz0_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' ChainSalesZero holds a numeric setting that no other setter here reads. It is
        ''' independent of the two chain strings above it.
        ''' </summary>
        Public Property ChainSalesZero() As Decimal
            Get
                Return fldbdsqlketteumsatz0_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlketteumsatz0_priv <> value Then
                    fldbdsqlketteumsatz0_priv = value
                    OnPropertyChanged("ChainSalesZero")
                End If
            End Set
        End Property
        Private fldbdsqltiverschieben_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' The ticket-related properties from here to TicketReservation each hold one Decimal.
        ''' Changing one raises only that property's notification.
        ''' </summary>
        Public Property TicketMove() As Decimal
            Get
                Return fldbdsqltiverschieben_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltiverschieben_priv <> value Then
                    fldbdsqltiverschieben_priv = value
                    OnPropertyChanged("TicketMove")
                End If
            End Set
        End Property
        Private fldbdsqltigestaltung_priv As Decimal = Convert.ToDecimal(0)
        Public Property TicketDesign() As Decimal
            Get
                Return fldbdsqltigestaltung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltigestaltung_priv <> value Then
                    fldbdsqltigestaltung_priv = value
                    OnPropertyChanged("TicketDesign")
                End If
            End Set
        End Property
        Private fldbdsqlraumgestaltung_priv As Decimal = Convert.ToDecimal(0)
        Public Property RoomDesign() As Decimal
            Get
                Return fldbdsqlraumgestaltung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlraumgestaltung_priv <> value Then
                    fldbdsqlraumgestaltung_priv = value
                    OnPropertyChanged("RoomDesign")
                End If
            End Set
        End Property
        Private fldbdsqlvorgaberaumnr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' RoomNumberDefault is independent of RoomNumber. Setting the default does not copy into
        ''' RoomNumber.
        ''' </summary>
        Public Property RoomNumberDefault() As Decimal
            Get
                Return fldbdsqlvorgaberaumnr_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlvorgaberaumnr_priv <> value Then
                    fldbdsqlvorgaberaumnr_priv = value
                    OnPropertyChanged("RoomNumberDefault")
                End If
            End Set
        End Property
        Private fldbdsqlmitzistarten_priv As Decimal = Convert.ToDecimal(0)
        Public Property IncludeTypesZi() As Decimal
            Get
                Return fldbdsqlmitzistarten_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlmitzistarten_priv <> value Then
                    fldbdsqlmitzistarten_priv = value
                    OnPropertyChanged("IncludeTypesZi")
                End If
            End Set
        End Property
        Private fldbdsqlstammgaanzeigen_priv As Decimal = Convert.ToDecimal(0)
        Public Property ShowMasterData() As Decimal
            Get
                Return fldbdsqlstammgaanzeigen_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlstammgaanzeigen_priv <> value Then
                    fldbdsqlstammgaanzeigen_priv = value
                    OnPropertyChanged("ShowMasterData")
                End If
            End Set
        End Property
        Private fldbdsqlautotizuordnung_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' AutoTicketAssignment is numeric, and no setter here reads it, so the effect of its value
        ''' depends on the code that reads it.
        ''' </summary>
        Public Property AutoTicketAssignment() As Decimal
            Get
                Return fldbdsqlautotizuordnung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlautotizuordnung_priv <> value Then
                    fldbdsqlautotizuordnung_priv = value
                    OnPropertyChanged("AutoTicketAssignment")
                End If
            End Set
        End Property
        Private fldbdsqlmitbeltistarten_priv As Decimal = Convert.ToDecimal(0)
        Public Property IncludeTypesBelt() As Decimal
            Get
                Return fldbdsqlmitbeltistarten_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlmitbeltistarten_priv <> value Then
                    fldbdsqlmitbeltistarten_priv = value
                    OnPropertyChanged("IncludeTypesBelt")
                End If
            End Set
        End Property
        Private fldbdsqlscreenshot_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Screenshot stores a Decimal, not image data. Like the other numeric settings, it starts
        ''' at 0.
        ''' </summary>
        Public Property Screenshot() As Decimal
            Get
                Return fldbdsqlscreenshot_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlscreenshot_priv <> value Then
                    fldbdsqlscreenshot_priv = value
                    OnPropertyChanged("Screenshot")
                End If
            End Set
        End Property
        Private fldbdsqltireservierung_priv As Decimal = Convert.ToDecimal(0)
        Public Property TicketReservation() As Decimal
            Get
                Return fldbdsqltireservierung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltireservierung_priv <> value Then
                    fldbdsqltireservierung_priv = value
                    OnPropertyChanged("TicketReservation")
                End If
            End Set
        End Property
        Private fldbdsqlrekorraendernza_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' RecordChangedYesterday starts a group of five record-related Decimals ending with
        ''' RecordReversal. Each is set and notified on its own, with nothing ordering or linking
        ''' them.
        ''' </summary>
        Public Property RecordChangedYesterday() As Decimal
            Get
                Return fldbdsqlrekorraendernza_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrekorraendernza_priv <> value Then
                    fldbdsqlrekorraendernza_priv = value
                    OnPropertyChanged("RecordChangedYesterday")
                End If
            End Set
        End Property
        Private fldbdsqlrekorraendheute_priv As Decimal = Convert.ToDecimal(0)
        Public Property RecordChangedToday() As Decimal
            Get
                Return fldbdsqlrekorraendheute_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrekorraendheute_priv <> value Then
                    fldbdsqlrekorraendheute_priv = value
                    OnPropertyChanged("RecordChangedToday")
                End If
            End Set
        End Property
        Private fldbdsqlrekorransfrueh_priv As Decimal = Convert.ToDecimal(0)
        Public Property RecordOnEarlyMorning() As Decimal
            Get
                Return fldbdsqlrekorransfrueh_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrekorransfrueh_priv <> value Then
                    fldbdsqlrekorransfrueh_priv = value
                    OnPropertyChanged("RecordOnEarlyMorning")
                End If
            End Set
        End Property
        Private fldbdsqlrekorransheute_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' RecordOnToday and RecordOnEarlyMorning are separate fields. Setting both to the same
        ''' value raises two events, one for each name.
        ''' </summary>
        Public Property RecordOnToday() As Decimal
            Get
                Return fldbdsqlrekorransheute_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrekorransheute_priv <> value Then
                    fldbdsqlrekorransheute_priv = value
                    OnPropertyChanged("RecordOnToday")
                End If
            End Set
        End Property
        Private fldbdsqlrekorrrgstorno_priv As Decimal = Convert.ToDecimal(0)
        Public Property RecordReversal() As Decimal
            Get
                Return fldbdsqlrekorrrgstorno_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrekorrrgstorno_priv <> value Then
                    fldbdsqlrekorrrgstorno_priv = value
                    OnPropertyChanged("RecordReversal")
                End If
            End Set
        End Property
        Private fldbdsqlsperrestoumbu_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' BlockedRest is a standalone Decimal that the transfer setters below neither read nor
        ''' change.
        ''' </summary>
        Public Property BlockedRest() As Decimal
            Get
                Return fldbdsqlsperrestoumbu_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlsperrestoumbu_priv <> value Then
                    fldbdsqlsperrestoumbu_priv = value
                    OnPropertyChanged("BlockedRest")
                End If
            End Set
        End Property
        Private fldbdsqlumbutimitbon_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' TransferTicketBon and TransferTicket are separate fields. Changing one leaves the
        ''' other's stored value and its listeners untouched.
        ''' </summary>
        Public Property TransferTicketBon() As Decimal
            Get
                Return fldbdsqlumbutimitbon_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbutimitbon_priv <> value Then
                    fldbdsqlumbutimitbon_priv = value
                    OnPropertyChanged("TransferTicketBon")
                End If
            End Set
        End Property
        Private fldbdsqlumbuti_priv As Decimal = Convert.ToDecimal(0)
        Public Property TransferTicket() As Decimal
            Get
                Return fldbdsqlumbuti_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbuti_priv <> value Then
                    fldbdsqlumbuti_priv = value
                    OnPropertyChanged("TransferTicket")
                End If
            End Set
        End Property
        Private fldbdsqlumbuzi_priv As Decimal = Convert.ToDecimal(0)
        Public Property TransferZi() As Decimal
            Get
                Return fldbdsqlumbuzi_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbuzi_priv <> value Then
                    fldbdsqlumbuzi_priv = value
                    OnPropertyChanged("TransferZi")
                End If
            End Set
        End Property
        Private fldbdsqlumbuaufsati_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' TransferSurcharge accepts any Decimal, including negatives or fractions such as 0.5,
        ''' because the setter imposes no range.
        ''' </summary>
        Public Property TransferSurcharge() As Decimal
            Get
                Return fldbdsqlumbuaufsati_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbuaufsati_priv <> value Then
                    fldbdsqlumbuaufsati_priv = value
                    OnPropertyChanged("TransferSurcharge")
                End If
            End Set
        End Property
        Private fldbdsqltiuebergabe_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' TicketHandover and TicketTakeover are independent. Setting one does not mirror the value
        ''' into the other.
        ''' </summary>
        Public Property TicketHandover() As Decimal
            Get
                Return fldbdsqltiuebergabe_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltiuebergabe_priv <> value Then
                    fldbdsqltiuebergabe_priv = value
                    OnPropertyChanged("TicketHandover")
                End If
            End Set
        End Property
        Private fldbdsqltiuebernahme_priv As Decimal = Convert.ToDecimal(0)
        Public Property TicketTakeover() As Decimal
            Get
                Return fldbdsqltiuebernahme_priv
            End Get
            Set(value As Decimal)
                If fldbdsqltiuebernahme_priv <> value Then
                    fldbdsqltiuebernahme_priv = value
                    OnPropertyChanged("TicketTakeover")
                End If
            End Set
        End Property
        Private fldbdsqlfassung_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Edition is backed by its own field, separate from fldbdsqlfassungaufla0. Both start at
        ''' 0.
        ''' </summary>
        Public Property Edition() As Decimal
            Get
                Return fldbdsqlfassung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlfassung_priv <> value Then
                    fldbdsqlfassung_priv = value
                    OnPropertyChanged("Edition")
                End If
            End Set
        End Property
        Private fldbdsqlwareneingang_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' GoodsReceipt and TransferWarehouse follow the same guarded pattern. Their values are
        ''' stored exactly as given, with no rounding.
        ''' </summary>
        Public Property GoodsReceipt() As Decimal
            Get
                Return fldbdsqlwareneingang_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlwareneingang_priv <> value Then
                    fldbdsqlwareneingang_priv = value
                    OnPropertyChanged("GoodsReceipt")
                End If
            End Set
        End Property
        Private fldbdsqlumbulager_priv As Decimal = Convert.ToDecimal(0)
        Public Property TransferWarehouse() As Decimal
            Get
                Return fldbdsqlumbulager_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlumbulager_priv <> value Then
                    fldbdsqlumbulager_priv = value
                    OnPropertyChanged("TransferWarehouse")
                End If
            End Set
        End Property
        Private fldbdsqlrechnung_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Invoice and InterimInvoice are unrelated fields. Setting Invoice does not reset or copy
        ''' into InterimInvoice.
        ''' </summary>
        Public Property Invoice() As Decimal
            Get
                Return fldbdsqlrechnung_priv
            End Get
            Set(value As Decimal)
                If fldbdsqlrechnung_priv <> value Then
                    fldbdsqlrechnung_priv = value
                    OnPropertyChanged("Invoice")
                End If
            End Set
        End Property
        Private fldbdsqlzwrechnung_priv As Decimal = Convert.ToDecimal(0)
        Public Property InterimInvoice() As Decimal
            Get
                Return fldbdsqlzwrechnung_priv
            End Get
            Set(value As Decimal)
                ' As in every setter above, an unchanged value returns here without raising, so
                ' repeatedly assigning the same InterimInvoice value causes no refresh.
                If fldbdsqlzwrechnung_priv <> value Then
                    fldbdsqlzwrechnung_priv = value
                    OnPropertyChanged("InterimInvoice")
                End If
            End Set
        End Property

    End Class

End Class
