Imports Ly000008.b_btrieve
Imports Ly000008.FileNameFunctions
Imports Ly000008.BtrConstants
Imports lybtrcom.Globals
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text

Partial Public Class BtrieveTable6
    ''' <summary>
    ''' This partial class keeps one settings record in pvFields and exposes it through properties,
    ''' along with the buffers used for Btrieve calls. VB array bounds are inclusive, so this
    ''' allocates 128 bytes, the size of a Btrieve position block. Btrieve keeps the open file's
    ''' position in that block, so one block belongs to one open file.
    ''' </summary>
    Private PositionBlock As Byte() = New Byte(127) {}
    ''' <summary>
    ''' Starts at 255 and is held as a Short, the 16-bit signed type, so it cannot hold a value
    ''' above 32767. No member in this file changes it.
    ''' </summary>
    Private KeyBufferLength As Short = 255
    ''' <summary>
    ''' With no initializer this starts as IntPtr.Zero, and no member in this file assigns it.
    ''' </summary>
    Private pvPtr As IntPtr
    ''' <summary>
    ''' StringBuilder is not thread-safe, and this single instance is shared by the whole object.
    ''' </summary>
    Private _stringBuilder As StringBuilder = New StringBuilder()

    ''' <summary>
    ''' Like pvPtr, this starts as IntPtr.Zero and nothing in this file assigns it. It is a separate
    ''' field from _pinHandle, so setting one never updates the other.
    ''' </summary>
    Private pvPtr2 As IntPtr
    ''' <summary>
    ''' A GCHandle allocated as pinned keeps its object fixed in memory until Free is called, so
    ''' each such allocation needs a matching Free.
    ''' </summary>
    Private _pinHandle As GCHandle
    ''' <summary>
    ''' An upper bound of 1575 gives a 1576-byte buffer.
    ''' </summary>
    Private _byteBuffer As Byte() = New Byte(1575) {}
    ''' <summary>
    ''' Each of these typed buffers holds exactly one element, because 0 is the upper bound.
    ''' </summary>
    Private _ushortBuffer As UInt16() = New UInt16(0) {}
    ''' <summary>
    ''' One UInt32 occupies 4 bytes, twice the size of the single UInt16 element above.
    ''' </summary>
    Private _uintBuffer As UInt32() = New UInt32(0) {}
    ''' <summary>
    ''' One UInt64 occupies 8 bytes.
    ''' </summary>
    Private _ulongBuffer As UInt64() = New UInt64(0) {}
    ''' <summary>
    ''' One Single is a 4-byte IEEE 754 floating-point value, the same size as the UInt32 element.
    ''' </summary>
    Private _floatBuffer As Single() = New Single(0) {}
    ''' <summary>
    ''' One Double is an 8-byte IEEE 754 floating-point value, the same size as the UInt64 element.
    ''' </summary>
    Private _doubleBuffer As Double() = New Double(0) {}

    ''' <summary>
    ''' Default file location. The parameterless and trim-only constructors use it unchanged, while
    ''' the path constructors keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kabdsql.mkd"
    ''' <summary>
    ''' Kept apart from pvDataPath, and no constructor writes it. After New("d:\data"), Directory
    ''' still returns an empty string while DataPath holds the combined path.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Stays an empty string until the Owner setter assigns it, because no constructor touches it.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Created at declaration, so Keys returns this instance until a caller assigns another one
    ''' through the setter.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct()
    ''' <summary>
    ''' Stays False unless a constructor taking Trim_Strings or the TrimStrings setter changes it.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Created at declaration, so every field property below works straight after any constructor.
    ''' All of them read and write this one shared instance.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass()
    ''' <summary>
    ''' No array is created at declaration, so Fields_ext returns Nothing until something assigns
    ''' it.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Has no initializer here. Every constructor calls initi on it as its last step, and no
    ''' property in this file exposes it to callers.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' No member in this file assigns it, so ExtendedStatInfo returns the default value of
    ''' StatExtended until something sets it.
    ''' </summary>
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Likewise unassigned in this file, so StatInformation returns the default value of StatInfo
    ''' until it is set.
    ''' </summary>
    Private pvStatInfo As StatInfo

    ''' <summary>
    ''' Leaves pvDataPath at the full default path and pvTrimStrings at False. A caller who wants a
    ''' different file must set DataPath afterwards.
    ''' </summary>
    Public Sub New()
        ' Every constructor ends with this call. Any added constructor must make it as well.
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the full default path untouched. Only the trim flag differs from the parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        ' Passing False gives the same state as New(). The TrimStrings setter can still change the
        ' flag later.
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Path.Combine adds a separator only when DataPath lacks one, so both "e:\kasse" and
    ''' "e:\kasse\" yield "e:\kasse\kabdsql.mkd".
    ''' </summary>
    Public Sub New(DataPath As String)
        ' Field initializers run before this body, so pvDataPath still holds the default path
        ' here. Only its file name is kept, and DataPath replaces the directory part: "d:\data"
        ' gives "d:\data\" followed by that file name. Path.Combine throws ArgumentNullException
        ' when DataPath is Nothing. An empty DataPath leaves only the bare file name, which then
        ' resolves against the current directory.
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        ' Runs after the path is set. In this constructor pvTrimStrings keeps its False default.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' The path comes first and the trim flag second. New("e:\kasse", True) leaves DataPath as
    ''' "e:\kasse\kabdsql.mkd" and TrimStrings as True.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        ' Same directory replacement as the single-argument path constructor. It reads the default
        ' file name from pvDataPath, so nothing may assign pvDataPath earlier in this constructor.
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        ' Setting the flag after the path is harmless, because the path step never reads
        ' pvTrimStrings.
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Each property from here down to fldfiller reads or writes exactly one member of pvFields.
    ''' None of them converts, validates or trims the value, and none consults pvTrimStrings, so
    ''' TrimStrings has no effect on what these properties return.
    ''' </summary>
    Public Property ShortName() As String
        Get
            Return pvFields.ShortName
        End Get
        Set(ByVal value As String)
            ' A Nothing value is stored as given. No default or empty string is substituted here,
            ' and the same holds for every String setter below.
            pvFields.ShortName = value
        End Set
    End Property

    ''' <summary>
    ''' Within this class, an unqualified Name resolves to this property before any imported member
    ''' of the same name.
    ''' </summary>
    Public Property Name() As String
        Get
            Return pvFields.Name
        End Get
        Set(ByVal value As String)
            pvFields.Name = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return pvFields.Code
        End Get
        Set(ByVal value As String)
            pvFields.Code = value
        End Set
    End Property

    ''' <summary>
    ''' SecondaryCode maps to Code2, which is a member separate from Code, so setting one leaves the
    ''' other unchanged.
    ''' </summary>
    Public Property SecondaryCode() As String
        Get
            Return pvFields.Code2
        End Get
        Set(ByVal value As String)
            pvFields.Code2 = value
        End Set
    End Property

    ''' <summary>
    ''' Commission is typed String while most neighbouring values are Decimal. Text passes through
    ''' as given, with no numeric parsing here.
    ''' </summary>
    Public Property Commission() As String
        Get
            Return pvFields.Commission
        End Get
        Set(ByVal value As String)
            pvFields.Commission = value
        End Set
    End Property

    ''' <summary>
    ''' RoomNumber is a Decimal, whereas AllowedWaiterNumber and PocketPcWorkstationNumber are
    ''' Strings. Check the type before copying values between these "number" properties.
    ''' </summary>
    Public Property RoomNumber() As Decimal
        Get
            Return pvFields.RoomNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.RoomNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Public property names do not always match the field names they wrap; here BilledAmount reads
    ''' and writes Settled. When tracing where a value is stored, go by the field name on the
    ''' right-hand side.
    ''' </summary>
    Public Property BilledAmount() As Decimal
        Get
            Return pvFields.Settled
        End Get
        Set(ByVal value As Decimal)
            pvFields.Settled = value
        End Set
    End Property

    ''' <summary>
    ''' The property name and the wrapped field name differ here as well. Callers use
    ''' AllowedWaiterNumber, but the value lives in AllowedWorkstationNumber.
    ''' </summary>
    Public Property AllowedWaiterNumber() As String
        Get
            Return pvFields.AllowedWorkstationNumber
        End Get
        Set(ByVal value As String)
            pvFields.AllowedWorkstationNumber = value
        End Set
    End Property

    Public Property BonusControlNumber() As Decimal
        Get
            Return pvFields.BonControlNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.BonControlNumber = value
        End Set
    End Property

    Public Property VatRate() As Decimal
        Get
            Return pvFields.VatRate
        End Get
        Set(ByVal value As Decimal)
            pvFields.VatRate = value
        End Set
    End Property

    ''' <summary>
    ''' Within this class an unqualified Time resolves to this Decimal property before any imported
    ''' member of that name. Code here that wants the current clock time must therefore qualify the
    ''' name.
    ''' </summary>
    Public Property Time() As Decimal
        Get
            Return pvFields.Time
        End Get
        Set(ByVal value As Decimal)
            pvFields.Time = value
        End Set
    End Property

    Public Property PocketPcWorkstationNumber() As String
        Get
            Return pvFields.PocketPcWorkstationNumber
        End Get
        Set(ByVal value As String)
            pvFields.PocketPcWorkstationNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike most properties here, the public name repeats the field name unchanged.
    ''' </summary>
    Public Property fldbdsqlfunkt2standard() As Decimal
        Get
            Return pvFields.fldbdsqlfunkt2standard
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdsqlfunkt2standard = value
        End Set
    End Property

    Public Property Stock() As Decimal
        Get
            Return pvFields.Stock
        End Get
        Set(ByVal value As Decimal)
            pvFields.Stock = value
        End Set
    End Property

    Public Property fldbdsqlfassungaufla0() As Decimal
        Get
            Return pvFields.fldbdsqlfassungaufla0
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdsqlfassungaufla0 = value
        End Set
    End Property

    Public Property LabelStockUnchanged() As Decimal
        Get
            Return pvFields.LabelStockUnchanged
        End Get
        Set(ByVal value As Decimal)
            pvFields.LabelStockUnchanged = value
        End Set
    End Property

    Public Property TransferDefault() As Decimal
        Get
            Return pvFields.TransferDefault
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferDefault = value
        End Set
    End Property

    ''' <summary>
    ''' TransferDefaultFrom stores in TransferDefaultV, and TransferDefaultTo just below stores in
    ''' TransferDefaultN. When tracing storage, search by these field names rather than the property
    ''' names.
    ''' </summary>
    Public Property TransferDefaultFrom() As Decimal
        Get
            Return pvFields.TransferDefaultV
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferDefaultV = value
        End Set
    End Property

    Public Property TransferDefaultTo() As Decimal
        Get
            Return pvFields.TransferDefaultN
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferDefaultN = value
        End Set
    End Property

    Public Property Special() As String
        Get
            Return pvFields.Special
        End Get
        Set(ByVal value As String)
            pvFields.Special = value
        End Set
    End Property

    ''' <summary>
    ''' Bs through Valuation wrap ValueBs, ValuePe, ValueEv, ValueKu, ValueAi, ValueBr, ValueSc and
    ''' ValueVw in that order, one field per property.
    ''' </summary>
    Public Property Bs() As Decimal
        Get
            Return pvFields.ValueBs
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueBs = value
        End Set
    End Property

    Public Property PersonnelExpense() As Decimal
        Get
            Return pvFields.ValuePe
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValuePe = value
        End Set
    End Property

    Public Property EventValue() As Decimal
        Get
            Return pvFields.ValueEv
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueEv = value
        End Set
    End Property

    Public Property CustomerUnits() As Decimal
        Get
            Return pvFields.ValueKu
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueKu = value
        End Set
    End Property

    Public Property AmountInput() As Decimal
        Get
            Return pvFields.ValueAi
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueAi = value
        End Set
    End Property

    Public Property BeverageRevenue() As Decimal
        Get
            Return pvFields.ValueBr
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueBr = value
        End Set
    End Property

    Public Property ServiceCharge() As Decimal
        Get
            Return pvFields.ValueSc
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueSc = value
        End Set
    End Property

    Public Property Valuation() As Decimal
        Get
            Return pvFields.ValueVw
        End Get
        Set(ByVal value As Decimal)
            pvFields.ValueVw = value
        End Set
    End Property

    ''' <summary>
    ''' ServiceFee reads and writes StaffPayment, a field whose name differs from the property.
    ''' </summary>
    Public Property ServiceFee() As Decimal
        Get
            Return pvFields.StaffPayment
        End Get
        Set(ByVal value As Decimal)
            pvFields.StaffPayment = value
        End Set
    End Property

    ''' <summary>
    ''' TinrSa and TinrDefault map to TicketRoomSa and TicketRoomDefault respectively.
    ''' </summary>
    Public Property TinrSa() As Decimal
        Get
            Return pvFields.TicketRoomSa
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketRoomSa = value
        End Set
    End Property

    Public Property TinrDefault() As Decimal
        Get
            Return pvFields.TicketRoomDefault
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketRoomDefault = value
        End Set
    End Property

    ''' <summary>
    ''' StaffNumber reads PersonnelNumber. That field is distinct from ValuePe, which the
    ''' PersonnelExpense property wraps.
    ''' </summary>
    Public Property StaffNumber() As Decimal
        Get
            Return pvFields.PersonnelNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.PersonnelNumber = value
        End Set
    End Property

    Public Property StoreNumber() As Decimal
        Get
            Return pvFields.StoreNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.StoreNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Deficit stores its value in the field Minus.
    ''' </summary>
    Public Property Deficit() As Decimal
        Get
            Return pvFields.Minus
        End Get
        Set(ByVal value As Decimal)
            pvFields.Minus = value
        End Set
    End Property

    Public Property DiscountType() As Decimal
        Get
            Return pvFields.DiscountType
        End Get
        Set(ByVal value As Decimal)
            pvFields.DiscountType = value
        End Set
    End Property

    ''' <summary>
    ''' LogChain stores in ProtocolChain. It and StocktakeChain are Strings, while ChainTurnoverZero
    ''' just below is a Decimal.
    ''' </summary>
    Public Property LogChain() As String
        Get
            Return pvFields.ProtocolChain
        End Get
        Set(ByVal value As String)
            pvFields.ProtocolChain = value
        End Set
    End Property

    Public Property StocktakeChain() As String
        Get
            Return pvFields.StocktakeChain
        End Get
        Set(ByVal value As String)
            pvFields.StocktakeChain = value
        End Set
    End Property

    ''' <summary>
    ''' ChainTurnoverZero maps to ChainSalesZero.
    ''' </summary>
    Public Property ChainTurnoverZero() As Decimal
        Get
            Return pvFields.ChainSalesZero
        End Get
        Set(ByVal value As Decimal)
            pvFields.ChainSalesZero = value
        End Set
    End Property

    ''' <summary>
    ''' TiMove and TiLayout wrap TicketMove and TicketDesign, and RoomLayout further down wraps
    ''' RoomDesign.
    ''' </summary>
    Public Property TiMove() As Decimal
        Get
            Return pvFields.TicketMove
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketMove = value
        End Set
    End Property

    Public Property TiLayout() As Decimal
        Get
            Return pvFields.TicketDesign
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketDesign = value
        End Set
    End Property

    Public Property RoomLayout() As Decimal
        Get
            Return pvFields.RoomDesign
        End Get
        Set(ByVal value As Decimal)
            pvFields.RoomDesign = value
        End Set
    End Property

    Public Property RoomNumberDefault() As Decimal
        Get
            Return pvFields.RoomNumberDefault
        End Get
        Set(ByVal value As Decimal)
            pvFields.RoomNumberDefault = value
        End Set
    End Property

    ''' <summary>
    ''' MitzStart wraps IncludeTypesZi, and MitbelStart further down wraps IncludeTypesBelt. The two
    ''' share no field.
    ''' </summary>
    Public Property MitzStart() As Decimal
        Get
            Return pvFields.IncludeTypesZi
        End Get
        Set(ByVal value As Decimal)
            pvFields.IncludeTypesZi = value
        End Set
    End Property

    Public Property MasterDataDisplay() As Decimal
        Get
            Return pvFields.ShowMasterData
        End Get
        Set(ByVal value As Decimal)
            pvFields.ShowMasterData = value
        End Set
    End Property

    Public Property AutoTiAssignment() As Decimal
        Get
            Return pvFields.AutoTicketAssignment
        End Get
        Set(ByVal value As Decimal)
            pvFields.AutoTicketAssignment = value
        End Set
    End Property

    Public Property MitbelStart() As Decimal
        Get
            Return pvFields.IncludeTypesBelt
        End Get
        Set(ByVal value As Decimal)
            pvFields.IncludeTypesBelt = value
        End Set
    End Property

    Public Property Screenshot() As Decimal
        Get
            Return pvFields.Screenshot
        End Get
        Set(ByVal value As Decimal)
            pvFields.Screenshot = value
        End Set
    End Property

    Public Property TiReservation() As Decimal
        Get
            Return pvFields.TicketReservation
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketReservation = value
        End Set
    End Property

    ''' <summary>
    ''' RecordChangedYesterday and RecordChangedToday keep their field names. RecordsOnEarly stores
    ''' in RecordOnEarlyMorning and RecordsOnToday in RecordOnToday, and both of those field names
    ''' drop the plural.
    ''' </summary>
    Public Property RecordChangedYesterday() As Decimal
        Get
            Return pvFields.RecordChangedYesterday
        End Get
        Set(ByVal value As Decimal)
            pvFields.RecordChangedYesterday = value
        End Set
    End Property

    Public Property RecordChangedToday() As Decimal
        Get
            Return pvFields.RecordChangedToday
        End Get
        Set(ByVal value As Decimal)
            pvFields.RecordChangedToday = value
        End Set
    End Property

    Public Property RecordsOnEarly() As Decimal
        Get
            Return pvFields.RecordOnEarlyMorning
        End Get
        Set(ByVal value As Decimal)
            pvFields.RecordOnEarlyMorning = value
        End Set
    End Property

    Public Property RecordsOnToday() As Decimal
        Get
            Return pvFields.RecordOnToday
        End Get
        Set(ByVal value As Decimal)
            pvFields.RecordOnToday = value
        End Set
    End Property

    ''' <summary>
    ''' RecordCancellation maps to RecordReversal.
    ''' </summary>
    Public Property RecordCancellation() As Decimal
        Get
            Return pvFields.RecordReversal
        End Get
        Set(ByVal value As Decimal)
            pvFields.RecordReversal = value
        End Set
    End Property

    ''' <summary>
    ''' TransferBlockedReserve maps to BlockedRest, and TransferTiBonus below maps to
    ''' TransferTicketBon. TransferStock, further down, maps to TransferWarehouse.
    ''' </summary>
    Public Property TransferBlockedReserve() As Decimal
        Get
            Return pvFields.BlockedRest
        End Get
        Set(ByVal value As Decimal)
            pvFields.BlockedRest = value
        End Set
    End Property

    Public Property TransferTiBonus() As Decimal
        Get
            Return pvFields.TransferTicketBon
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferTicketBon = value
        End Set
    End Property

    Public Property TransferTi() As Decimal
        Get
            Return pvFields.TransferTicket
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferTicket = value
        End Set
    End Property

    Public Property TransferZi() As Decimal
        Get
            Return pvFields.TransferZi
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferZi = value
        End Set
    End Property

    Public Property TransferSurcharge() As Decimal
        Get
            Return pvFields.TransferSurcharge
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferSurcharge = value
        End Set
    End Property

    ''' <summary>
    ''' TiHandover and TiTakeover wrap TicketHandover and TicketTakeover. These are separate from
    ''' MenuTakeover, which uses MenuTransfer.
    ''' </summary>
    Public Property TiHandover() As Decimal
        Get
            Return pvFields.TicketHandover
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketHandover = value
        End Set
    End Property

    Public Property TiTakeover() As Decimal
        Get
            Return pvFields.TicketTakeover
        End Get
        Set(ByVal value As Decimal)
            pvFields.TicketTakeover = value
        End Set
    End Property

    Public Property Edition() As Decimal
        Get
            Return pvFields.Edition
        End Get
        Set(ByVal value As Decimal)
            pvFields.Edition = value
        End Set
    End Property

    Public Property GoodsReceipt() As Decimal
        Get
            Return pvFields.GoodsReceipt
        End Get
        Set(ByVal value As Decimal)
            pvFields.GoodsReceipt = value
        End Set
    End Property

    Public Property TransferStock() As Decimal
        Get
            Return pvFields.TransferWarehouse
        End Get
        Set(ByVal value As Decimal)
            pvFields.TransferWarehouse = value
        End Set
    End Property

    Public Property Invoice() As Decimal
        Get
            Return pvFields.Invoice
        End Get
        Set(ByVal value As Decimal)
            pvFields.Invoice = value
        End Set
    End Property

    Public Property InterimInvoice() As Decimal
        Get
            Return pvFields.InterimInvoice
        End Get
        Set(ByVal value As Decimal)
            pvFields.InterimInvoice = value
        End Set
    End Property

    ''' <summary>
    ''' SettlementSales maps to SettlementAmount, InterimBonusSb to VoucherBonus and Maison to
    ''' HouseAccount.
    ''' </summary>
    Public Property SettlementSales() As Decimal
        Get
            Return pvFields.SettlementAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.SettlementAmount = value
        End Set
    End Property

    Public Property InterimBonusSb() As Decimal
        Get
            Return pvFields.VoucherBonus
        End Get
        Set(ByVal value As Decimal)
            pvFields.VoucherBonus = value
        End Set
    End Property

    Public Property Maison() As Decimal
        Get
            Return pvFields.HouseAccount
        End Get
        Set(ByVal value As Decimal)
            pvFields.HouseAccount = value
        End Set
    End Property

    ''' <summary>
    ''' OwnTiOnly maps to OnlyOwnEntries, and SettleAllTi below maps to SettleAllTips.
    ''' </summary>
    Public Property OwnTiOnly() As Decimal
        Get
            Return pvFields.OnlyOwnEntries
        End Get
        Set(ByVal value As Decimal)
            pvFields.OnlyOwnEntries = value
        End Set
    End Property

    Public Property SettleAllTi() As Decimal
        Get
            Return pvFields.SettleAllTips
        End Get
        Set(ByVal value As Decimal)
            pvFields.SettleAllTips = value
        End Set
    End Property

    Public Property CardChange() As Decimal
        Get
            Return pvFields.CardChange
        End Get
        Set(ByVal value As Decimal)
            pvFields.CardChange = value
        End Set
    End Property

    Public Property ImmediateCorrection() As Decimal
        Get
            Return pvFields.ImmediateCorrection
        End Get
        Set(ByVal value As Decimal)
            pvFields.ImmediateCorrection = value
        End Set
    End Property

    ''' <summary>
    ''' OccupiedTiPrint reads and writes ReceiptPrintedTime.
    ''' </summary>
    Public Property OccupiedTiPrint() As Decimal
        Get
            Return pvFields.ReceiptPrintedTime
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReceiptPrintedTime = value
        End Set
    End Property

    Public Property CardFile() As Decimal
        Get
            Return pvFields.CardFile
        End Get
        Set(ByVal value As Decimal)
            pvFields.CardFile = value
        End Set
    End Property

    ''' <summary>
    ''' AddressOverview maps to AdOverview, and TurnoverQuery below maps to SalesQuery.
    ''' </summary>
    Public Property AddressOverview() As Decimal
        Get
            Return pvFields.AdOverview
        End Get
        Set(ByVal value As Decimal)
            pvFields.AdOverview = value
        End Set
    End Property

    Public Property TurnoverQuery() As Decimal
        Get
            Return pvFields.SalesQuery
        End Get
        Set(ByVal value As Decimal)
            pvFields.SalesQuery = value
        End Set
    End Property

    Public Property Prepayment() As Decimal
        Get
            Return pvFields.Prepayment
        End Get
        Set(ByVal value As Decimal)
            pvFields.Prepayment = value
        End Set
    End Property

    Public Property MenuTakeover() As Decimal
        Get
            Return pvFields.MenuTransfer
        End Get
        Set(ByVal value As Decimal)
            pvFields.MenuTransfer = value
        End Set
    End Property

    ''' <summary>
    ''' CcJournal maps to CreditCardJournal.
    ''' </summary>
    Public Property CcJournal() As Decimal
        Get
            Return pvFields.CreditCardJournal
        End Get
        Set(ByVal value As Decimal)
            pvFields.CreditCardJournal = value
        End Set
    End Property

    ''' <summary>
    ''' The value lives in ProgramCode. Within this class, an unqualified Program resolves to this
    ''' property.
    ''' </summary>
    Public Property Program() As Decimal
        Get
            Return pvFields.ProgramCode
        End Get
        Set(ByVal value As Decimal)
            pvFields.ProgramCode = value
        End Set
    End Property

    Public Property PriceChange() As Decimal
        Get
            Return pvFields.PriceChange
        End Get
        Set(ByVal value As Decimal)
            pvFields.PriceChange = value
        End Set
    End Property

    ''' <summary>
    ''' BarTillLogout and BarTimeMode wrap TapLogoff and TapTimeMode.
    ''' </summary>
    Public Property BarTillLogout() As Decimal
        Get
            Return pvFields.TapLogoff
        End Get
        Set(ByVal value As Decimal)
            pvFields.TapLogoff = value
        End Set
    End Property

    Public Property BarTimeMode() As Decimal
        Get
            Return pvFields.TapTimeMode
        End Get
        Set(ByVal value As Decimal)
            pvFields.TapTimeMode = value
        End Set
    End Property

    Public Property ChipOpen() As Decimal
        Get
            Return pvFields.ChipOpen
        End Get
        Set(ByVal value As Decimal)
            pvFields.ChipOpen = value
        End Set
    End Property

    ''' <summary>
    ''' ChipDelete maps to ChipErase. The next property, ChipDate, reads ChipData, so search for
    ''' "Data" rather than "Date" when tracing it.
    ''' </summary>
    Public Property ChipDelete() As Decimal
        Get
            Return pvFields.ChipErase
        End Get
        Set(ByVal value As Decimal)
            pvFields.ChipErase = value
        End Set
    End Property

    Public Property ChipDate() As Decimal
        Get
            Return pvFields.ChipData
        End Get
        Set(ByVal value As Decimal)
            pvFields.ChipData = value
        End Set
    End Property

    ''' <summary>
    ''' ActualStock maps to StockOnHand, a member separate from both Stock and LabelStockUnchanged.
    ''' </summary>
    Public Property ActualStock() As Decimal
        Get
            Return pvFields.StockOnHand
        End Get
        Set(ByVal value As Decimal)
            pvFields.StockOnHand = value
        End Set
    End Property

    ''' <summary>
    ''' BarShortName maps to ShortTapName, which is independent of the ShortName property at the
    ''' top.
    ''' </summary>
    Public Property BarShortName() As String
        Get
            Return pvFields.ShortTapName
        End Get
        Set(ByVal value As String)
            pvFields.ShortTapName = value
        End Set
    End Property

    ''' <summary>
    ''' Card stores a String in CardNumber, while CardFile and CardChange are Decimal values in
    ''' fields of their own.
    ''' </summary>
    Public Property Card() As String
        Get
            Return pvFields.CardNumber
        End Get
        Set(ByVal value As String)
            pvFields.CardNumber = value
        End Set
    End Property

    Public Property fldbdheutebarkassiert() As Decimal
        Get
            Return pvFields.fldbdheutebarkassiert
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdheutebarkassiert = value
        End Set
    End Property

    ''' <summary>
    ''' The String passes through with no length check in this class.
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
    ''' Returns whichever value was assigned last, either by a constructor or by the setter, with no
    ''' normalisation applied.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            ' Unlike the path constructors, this takes the value as the complete file path.
            ' Passing only a directory here does not append the default file name.
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Held in pvOwnerName. No member in this file passes it anywhere else.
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
    ''' Within this class an unqualified Directory means this String property, not
    ''' System.IO.Directory. File-system calls here need the qualified name IO.Directory.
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
    ''' The getter hands back pvKeys and the setter replaces it whole. No other member in this file
    ''' reads it.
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
    ''' Changes the same flag that the Trim_Strings constructor argument sets. No field property in
    ''' this file reads it, so their values come back untrimmed either way.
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
    ''' Returns the live object rather than a snapshot. Changes made through it show up in every
    ''' property of this wrapper.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            ' Every field property of this class reads and writes through pvFields. Replacing the
            ' object here changes what all of them return, and values held in the previous object
            ' are no longer reached through this wrapper.
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the caller's array reference rather than a copy, so later changes the
    ''' caller makes to that array's elements appear through Fields_ext too.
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
    ''' There is no setter, so callers can read the extended status but not replace it.
    ''' </summary>
    ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            ' Returns the field's current value with no computation. The value changes only when
            ' class code assigns pvStatExt.
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Also read-only to callers, like ExtendedStatInfo.
    ''' </summary>
    ReadOnly Property StatInformation() As StatInfo
        Get
            ' Returns pvStatInfo as it stands, with no computation or copy made here.
            Return pvStatInfo
        End Get
    End Property
End Class
