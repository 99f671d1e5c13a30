' Maps one fixed-width filter record of 1556 bytes to .NET properties and runs record operations
' on its file through BTRCALL and BTRCALLID. Callers set values on Fields, or on the forwarding
' properties of this class, and insert or update calls pack them with StructtoDB into unmanaged
' memory laid out by FieldsClass_priv. Each read that returns a record unpacks the buffer through
' DBtoStruct back into Fields, which raises PropertyChanged for every value that changed. The
' single key, a 4-byte filter id, moves from Keys into the key buffer through VartoKB before keyed
' reads and back through KBtoVar after them. The 128-byte array pvPB goes to btrOpen and to every
' later call on the file, so opening has to succeed first. Each operation returns the engine's
' status code unchanged, and Fields or Keys are filled only when that code is 0.
Imports <xmlns:ns="lyBtrFileDefinitions.xsd">

Imports System.IO
Imports System.Runtime.InteropServices
Imports lybtrcom
Imports lybtrcom.Func
Imports lybtrcom.Globals
Imports lybtrcom.Translate


Partial Public Class tblzenlaviofilter
    ''' <summary>
    ''' The forwarding properties from here down read and write pvFields at the moment of the call,
    ''' so after Fields is replaced they act on the new FieldsClass instance. Each set passes
    ''' through the FieldsClass setter, which raises PropertyChanged only when the value really
    ''' differs. fldfilterid is also the value the single key covers, but setting it here does not
    ''' touch Keys: a lookup by filter id needs Keys.idx00_key0.sgm00_filterid set as well, because
    ''' VartoKB reads the search value from there and not from Fields.
    ''' </summary>
    Property fldfilterid As Integer
        Get
            Return pvFields.fldfilterid
        End Get
        Set(value As Integer)
            pvFields.fldfilterid = value
        End Set
    End Property
    ''' <summary>
    ''' The string properties map to fixed-width ANSI slots in FieldsClass_priv, with byte widths
    ''' that include room for a terminator. Most are 31 bytes, but this filter name has 26, fldean
    ''' has 101, fldkarte and fldik have 257, Selection2BmfPath has 129, fldauswahl2lager has 8, and
    ''' the two store fields and the hour interval have only 3. These widths come from the MarshalAs
    ''' attributes. Any change to them moves every later byte of the record.
    ''' </summary>
    Property fldfiltername As String
        Get
            Return pvFields.fldfiltername
        End Get
        Set(value As String)
            pvFields.fldfiltername = value
        End Set
    End Property
    ''' <summary>
    ''' Stored on disk as two 32-bit integers: milliseconds into the day and whole days counted from
    ''' GL_1900. A write rounds the time to whole milliseconds with CInt. A read rebuilds the value
    ''' from GL_1900, so the Kind of the DateTime set here is not kept in the file.
    ''' </summary>
    Property fldzeitvon As DateTime
        Get
            Return pvFields.fldzeitvon
        End Get
        Set(value As DateTime)
            pvFields.fldzeitvon = value
        End Set
    End Property
    Property fldzeitbis As DateTime
        Get
            Return pvFields.fldzeitbis
        End Get
        Set(value As DateTime)
            pvFields.fldzeitbis = value
        End Set
    End Property
    ''' <summary>
    ''' Kept in the lowest bit of its own byte. DBtoStruct reads only that bit, and StructtoDB
    ''' clears the byte before setting it, so any other bits present in that byte in the file are
    ''' ignored on read and dropped on the next write.
    ''' </summary>
    Property fldzeitanfangendedatum As Boolean
        Get
            Return pvFields.fldzeitanfangendedatum
        End Get
        Set(value As Boolean)
            pvFields.fldzeitanfangendedatum = value
        End Set
    End Property
    ''' <summary>
    ''' Copied as a raw Int32 in both directions. Neither direction checks its range, so whatever
    ''' number is set here is written to the file unchanged.
    ''' </summary>
    Property fldwochentag As Integer
        Get
            Return pvFields.fldwochentag
        End Get
        Set(value As Integer)
            pvFields.fldwochentag = value
        End Set
    End Property
    Property fldbediener As String
        Get
            Return pvFields.fldbediener
        End Get
        Set(value As String)
            pvFields.fldbediener = value
        End Set
    End Property
    Property fldcommis As String
        Get
            Return pvFields.fldcommis
        End Get
        Set(value As String)
            pvFields.fldcommis = value
        End Set
    End Property
    ''' <summary>
    ''' Has a byte of its own, _operatorInclusion, placed right after the operator and commission
    ''' texts in the layout. Only its lowest bit is read, and the whole byte is rebuilt from this
    ''' one Boolean on every write.
    ''' </summary>
    Property fldbedinkluebung As Boolean
        Get
            Return pvFields.fldbedinkluebung
        End Get
        Set(value As Boolean)
            pvFields.fldbedinkluebung = value
        End Set
    End Property
    Property fldartikel As String
        Get
            Return pvFields.fldartikel
        End Get
        Set(value As String)
            pvFields.fldartikel = value
        End Set
    End Property
    Property fldartikelkz As String
        Get
            Return pvFields.fldartikelkz
        End Get
        Set(value As String)
            pvFields.fldartikelkz = value
        End Set
    End Property
    Property fldartikelkzgrupp As Boolean
        Get
            Return pvFields.fldartikelkzgrupp
        End Get
        Set(value As Boolean)
            pvFields.fldartikelkzgrupp = value
        End Set
    End Property
    ''' <summary>
    ''' The public name here differs from the name of the backing field in FieldsClass, as it also
    ''' does for ReceiptNumber, GuestNumber and the Selection properties. PropertyChanged always
    ''' carries the public property name, so bindings and handlers must use that name.
    ''' </summary>
    Property MerchandiseGroup As String
        Get
            Return pvFields.MerchandiseGroup
        End Get
        Set(value As String)
            pvFields.MerchandiseGroup = value
        End Set
    End Property
    ''' <summary>
    ''' Has the widest text slot in the record apart from the card and fldik slots: 101 bytes,
    ''' including room for the terminator.
    ''' </summary>
    Property fldean As String
        Get
            Return pvFields.fldean
        End Get
        Set(value As String)
            pvFields.fldean = value
        End Set
    End Property
    Property fldtisch As String
        Get
            Return pvFields.fldtisch
        End Get
        Set(value As String)
            pvFields.fldtisch = value
        End Set
    End Property
    Property fldtischgruppe As String
        Get
            Return pvFields.fldtischgruppe
        End Get
        Set(value As String)
            pvFields.fldtischgruppe = value
        End Set
    End Property
    Property fldtischgruppegrupp As Boolean
        Get
            Return pvFields.fldtischgruppegrupp
        End Get
        Set(value As Boolean)
            pvFields.fldtischgruppegrupp = value
        End Set
    End Property
    Property ReceiptNumber As String
        Get
            Return pvFields.ReceiptNumber
        End Get
        Set(value As String)
            pvFields.ReceiptNumber = value
        End Set
    End Property
    Property fldkarte As String
        Get
            Return pvFields.fldkarte
        End Get
        Set(value As String)
            pvFields.fldkarte = value
        End Set
    End Property
    Property fldarbeitsstation As String
        Get
            Return pvFields.fldarbeitsstation
        End Get
        Set(value As String)
            pvFields.fldarbeitsstation = value
        End Set
    End Property
    Property fldbetrieb As String
        Get
            Return pvFields.fldbetrieb
        End Get
        Set(value As String)
            pvFields.fldbetrieb = value
        End Set
    End Property
    ''' <summary>
    ''' The two store texts each have 3-byte slots, the narrowest strings in the record together
    ''' with fldstundenintervall. They leave room only for very short codes.
    ''' </summary>
    Property fldlagervon As String
        Get
            Return pvFields.fldlagervon
        End Get
        Set(value As String)
            pvFields.fldlagervon = value
        End Set
    End Property
    Property fldlagerauf As String
        Get
            Return pvFields.fldlagerauf
        End Get
        Set(value As String)
            pvFields.fldlagerauf = value
        End Set
    End Property
    Property fldik As String
        Get
            Return pvFields.fldik
        End Get
        Set(value As String)
            pvFields.fldik = value
        End Set
    End Property
    Property fldikgrupp As Boolean
        Get
            Return pvFields.fldikgrupp
        End Get
        Set(value As Boolean)
            pvFields.fldikgrupp = value
        End Set
    End Property
    Property fldpreis As String
        Get
            Return pvFields.fldpreis
        End Get
        Set(value As String)
            pvFields.fldpreis = value
        End Set
    End Property
    Property fldpreisebene As String
        Get
            Return pvFields.fldpreisebene
        End Get
        Set(value As String)
            pvFields.fldpreisebene = value
        End Set
    End Property
    Property fldkartei As String
        Get
            Return pvFields.fldkartei
        End Get
        Set(value As String)
            pvFields.fldkartei = value
        End Set
    End Property
    Property fldzimmer As String
        Get
            Return pvFields.fldzimmer
        End Get
        Set(value As String)
            pvFields.fldzimmer = value
        End Set
    End Property
    Property GuestNumber As String
        Get
            Return pvFields.GuestNumber
        End Get
        Set(value As String)
            pvFields.GuestNumber = value
        End Set
    End Property
    Property fldstundenintervall As String
        Get
            Return pvFields.fldstundenintervall
        End Get
        Set(value As String)
            pvFields.fldstundenintervall = value
        End Set
    End Property
    ''' <summary>
    ''' A plain Int32 copied to and from _selection2Kind without checks. Its meaning is not
    ''' interpreted anywhere in this class.
    ''' </summary>
    Property Selection2Kind As Integer
        Get
            Return pvFields.Selection2Kind
        End Get
        Set(value As Integer)
            pvFields.Selection2Kind = value
        End Set
    End Property
    Property fldauswahl2zimmergrupp As Boolean
        Get
            Return pvFields.fldauswahl2zimmergrupp
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl2zimmergrupp = value
        End Set
    End Property
    Property fldauswahl2sammeltgrupp As Boolean
        Get
            Return pvFields.fldauswahl2sammeltgrupp
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl2sammeltgrupp = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in an 8-byte slot, which is narrower than most other texts in the record.
    ''' </summary>
    Property fldauswahl2lager As String
        Get
            Return pvFields.fldauswahl2lager
        End Get
        Set(value As String)
            pvFields.fldauswahl2lager = value
        End Set
    End Property
    ''' <summary>
    ''' The five Booleans from here through Selection2ItemSr share the single byte
    ''' _selection2ItemFlags. In declaration order they use the masks 1, 2, 4, 8 and 16, and the
    ''' upper three bits of that byte belong to no property.
    ''' </summary>
    Property fldauswahl2rglsmitrgpos As Boolean
        Get
            Return pvFields.fldauswahl2rglsmitrgpos
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl2rglsmitrgpos = value
        End Set
    End Property
    Property fldauswahl2rglsmitnamen As Boolean
        Get
            Return pvFields.fldauswahl2rglsmitnamen
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl2rglsmitnamen = value
        End Set
    End Property
    Property fldauswahl2rgposnormal As Boolean
        Get
            Return pvFields.fldauswahl2rgposnormal
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl2rgposnormal = value
        End Set
    End Property
    Property Selection2ItemLi As Boolean
        Get
            Return pvFields.Selection2ItemLi
        End Get
        Set(value As Boolean)
            pvFields.Selection2ItemLi = value
        End Set
    End Property
    Property Selection2ItemSr As Boolean
        Get
            Return pvFields.Selection2ItemSr
        End Get
        Set(value As Boolean)
            pvFields.Selection2ItemSr = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in a 129-byte slot, one of the larger texts in the record.
    ''' </summary>
    Property Selection2BmfPath As String
        Get
            Return pvFields.Selection2BmfPath
        End Get
        Set(value As String)
            pvFields.Selection2BmfPath = value
        End Set
    End Property
    Property fldzahlungsarten As String
        Get
            Return pvFields.fldzahlungsarten
        End Get
        Set(value As String)
            pvFields.fldzahlungsarten = value
        End Set
    End Property
    Property fldchipgruppe As String
        Get
            Return pvFields.fldchipgruppe
        End Get
        Set(value As String)
            pvFields.fldchipgruppe = value
        End Set
    End Property
    Property fldchipbenutzer As String
        Get
            Return pvFields.fldchipbenutzer
        End Get
        Set(value As String)
            pvFields.fldchipbenutzer = value
        End Set
    End Property
    Property fldchippersonalnr As String
        Get
            Return pvFields.fldchippersonalnr
        End Get
        Set(value As String)
            pvFields.fldchippersonalnr = value
        End Set
    End Property
    Property fldchipseriennr As String
        Get
            Return pvFields.fldchipseriennr
        End Get
        Set(value As String)
            pvFields.fldchipseriennr = value
        End Set
    End Property
    Property fldchippreiskat As String
        Get
            Return pvFields.fldchippreiskat
        End Get
        Set(value As String)
            pvFields.fldchippreiskat = value
        End Set
    End Property
    Property fldchipbenutzerkat As String
        Get
            Return pvFields.fldchipbenutzerkat
        End Get
        Set(value As String)
            pvFields.fldchipbenutzerkat = value
        End Set
    End Property
    Property fldchipkostenstelle As String
        Get
            Return pvFields.fldchipkostenstelle
        End Get
        Set(value As String)
            pvFields.fldchipkostenstelle = value
        End Set
    End Property
    ''' <summary>
    ''' The seven chip Booleans from here through fldchipausgabeartikel use masks 1 to 64 of
    ''' _chipFlags. The eighth bit of that byte, mask 128, is taken by fldauswahl3kassenbon.
    ''' </summary>
    Property fldchipnuraufwertungen As Boolean
        Get
            Return pvFields.fldchipnuraufwertungen
        End Get
        Set(value As Boolean)
            pvFields.fldchipnuraufwertungen = value
        End Set
    End Property
    Property fldchipnurabbuchungen As Boolean
        Get
            Return pvFields.fldchipnurabbuchungen
        End Get
        Set(value As Boolean)
            pvFields.fldchipnurabbuchungen = value
        End Set
    End Property
    Property fldchipnurgeloeschte As Boolean
        Get
            Return pvFields.fldchipnurgeloeschte
        End Get
        Set(value As Boolean)
            pvFields.fldchipnurgeloeschte = value
        End Set
    End Property
    Property fldchipnurabbuchen As Boolean
        Get
            Return pvFields.fldchipnurabbuchen
        End Get
        Set(value As Boolean)
            pvFields.fldchipnurabbuchen = value
        End Set
    End Property
    Property fldchipnurnichtabbuchen As Boolean
        Get
            Return pvFields.fldchipnurnichtabbuchen
        End Get
        Set(value As Boolean)
            pvFields.fldchipnurnichtabbuchen = value
        End Set
    End Property
    Property fldchipausgabechip As Boolean
        Get
            Return pvFields.fldchipausgabechip
        End Get
        Set(value As Boolean)
            pvFields.fldchipausgabechip = value
        End Set
    End Property
    Property fldchipausgabeartikel As Boolean
        Get
            Return pvFields.fldchipausgabeartikel
        End Get
        Set(value As Boolean)
            pvFields.fldchipausgabeartikel = value
        End Set
    End Property
    ''' <summary>
    ''' Even though its name places it with the selection-3 flags, this value is stored in bit mask
    ''' 128 of _chipFlags, not in _selection3Flags. The other three fldauswahl3 flags fill masks 1,
    ''' 2 and 4 of _selection3Flags.
    ''' </summary>
    Property fldauswahl3kassenbon As Boolean
        Get
            Return pvFields.fldauswahl3kassenbon
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl3kassenbon = value
        End Set
    End Property
    Property fldauswahl3nurkredit As Boolean
        Get
            Return pvFields.fldauswahl3nurkredit
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl3nurkredit = value
        End Set
    End Property
    Property fldauswahl3debit As Boolean
        Get
            Return pvFields.fldauswahl3debit
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl3debit = value
        End Set
    End Property
    Property fldauswahl3nurschankbed As Boolean
        Get
            Return pvFields.fldauswahl3nurschankbed
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl3nurschankbed = value
        End Set
    End Property
    ''' <summary>
    ''' Selection4Bs through Selection4Ai are stored in masks 8 to 128 of _selection3Flags, sharing
    ''' that byte with the three fldauswahl3 flags. The byte names in FieldsClass_priv therefore do
    ''' not match the property groups.
    ''' </summary>
    Property Selection4Bs As Boolean
        Get
            Return pvFields.Selection4Bs
        End Get
        Set(value As Boolean)
            pvFields.Selection4Bs = value
        End Set
    End Property
    Property Selection4Pe As Boolean
        Get
            Return pvFields.Selection4Pe
        End Get
        Set(value As Boolean)
            pvFields.Selection4Pe = value
        End Set
    End Property
    Property Selection4Ev As Boolean
        Get
            Return pvFields.Selection4Ev
        End Get
        Set(value As Boolean)
            pvFields.Selection4Ev = value
        End Set
    End Property
    Property Selection4Ku As Boolean
        Get
            Return pvFields.Selection4Ku
        End Get
        Set(value As Boolean)
            pvFields.Selection4Ku = value
        End Set
    End Property
    Property Selection4Ai As Boolean
        Get
            Return pvFields.Selection4Ai
        End Get
        Set(value As Boolean)
            pvFields.Selection4Ai = value
        End Set
    End Property
    ''' <summary>
    ''' Selection4Vw, Br, Sc and Fa use masks 1, 2, 4 and 8 of _selection4Flags.
    ''' fldauswahl4umsneutr, nurumsneutr and nurpauschal follow at 16, 32 and 64, and no property
    ''' maps to mask 128.
    ''' </summary>
    Property Selection4Vw As Boolean
        Get
            Return pvFields.Selection4Vw
        End Get
        Set(value As Boolean)
            pvFields.Selection4Vw = value
        End Set
    End Property
    Property Selection4Br As Boolean
        Get
            Return pvFields.Selection4Br
        End Get
        Set(value As Boolean)
            pvFields.Selection4Br = value
        End Set
    End Property
    Property Selection4Sc As Boolean
        Get
            Return pvFields.Selection4Sc
        End Get
        Set(value As Boolean)
            pvFields.Selection4Sc = value
        End Set
    End Property
    Property Selection4Fa As Boolean
        Get
            Return pvFields.Selection4Fa
        End Get
        Set(value As Boolean)
            pvFields.Selection4Fa = value
        End Set
    End Property
    Property fldauswahl4umsneutr As Boolean
        Get
            Return pvFields.fldauswahl4umsneutr
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl4umsneutr = value
        End Set
    End Property
    Property fldauswahl4nurumsneutr As Boolean
        Get
            Return pvFields.fldauswahl4nurumsneutr
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl4nurumsneutr = value
        End Set
    End Property
    Property fldauswahl4nurpauschal As Boolean
        Get
            Return pvFields.fldauswahl4nurpauschal
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl4nurpauschal = value
        End Set
    End Property
    ''' <summary>
    ''' A raw Int32, stored like Selection2Kind and fldauswahl5kompartsort, with no range check in
    ''' either direction.
    ''' </summary>
    Property Selection5Kind As Integer
        Get
            Return pvFields.Selection5Kind
        End Get
        Set(value As Integer)
            pvFields.Selection5Kind = value
        End Set
    End Property
    Property fldauswahl5kompartsort As Integer
        Get
            Return pvFields.fldauswahl5kompartsort
        End Get
        Set(value As Integer)
            pvFields.fldauswahl5kompartsort = value
        End Set
    End Property
    ''' <summary>
    ''' The five compartment Booleans from here through fldauswahl5kompartmgtab use masks 1 to 16 of
    ''' _selection5CompartmentFlags, in declaration order.
    ''' </summary>
    Property fldauswahl5kompartwe As Boolean
        Get
            Return pvFields.fldauswahl5kompartwe
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5kompartwe = value
        End Set
    End Property
    Property fldauswahl5kompartek As Boolean
        Get
            Return pvFields.fldauswahl5kompartek
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5kompartek = value
        End Set
    End Property
    Property fldauswahl5kompartkasse As Boolean
        Get
            Return pvFields.fldauswahl5kompartkasse
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5kompartkasse = value
        End Set
    End Property
    Property fldauswahl5kompartdatum As Boolean
        Get
            Return pvFields.fldauswahl5kompartdatum
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5kompartdatum = value
        End Set
    End Property
    Property fldauswahl5kompartmgtab As Boolean
        Get
            Return pvFields.fldauswahl5kompartmgtab
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5kompartmgtab = value
        End Set
    End Property
    ''' <summary>
    ''' The only floating-point value in the record. It is marshaled as an 8-byte double at byte
    ''' offset 1547 and copied with no conversion.
    ''' </summary>
    Property fldauswahl5kompartsaldo As Double
        Get
            Return pvFields.fldauswahl5kompartsaldo
        End Get
        Set(value As Double)
            pvFields.fldauswahl5kompartsaldo = value
        End Set
    End Property
    ''' <summary>
    ''' Selection5GroupIn, Purchase and Cash take masks 1, 2 and 4 of _selection5Flags.
    ''' fldauswahl5grafbeil, fldauswahl5diagramm and fldausgabebildschirm follow at 8, 16 and 32.
    ''' </summary>
    Property Selection5GroupIn As Boolean
        Get
            Return pvFields.Selection5GroupIn
        End Get
        Set(value As Boolean)
            pvFields.Selection5GroupIn = value
        End Set
    End Property
    Property Selection5GroupPurchase As Boolean
        Get
            Return pvFields.Selection5GroupPurchase
        End Get
        Set(value As Boolean)
            pvFields.Selection5GroupPurchase = value
        End Set
    End Property
    Property Selection5GroupCash As Boolean
        Get
            Return pvFields.Selection5GroupCash
        End Get
        Set(value As Boolean)
            pvFields.Selection5GroupCash = value
        End Set
    End Property
    Property fldauswahl5grafbeil As Boolean
        Get
            Return pvFields.fldauswahl5grafbeil
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5grafbeil = value
        End Set
    End Property
    Property fldauswahl5diagramm As Boolean
        Get
            Return pvFields.fldauswahl5diagramm
        End Get
        Set(value As Boolean)
            pvFields.fldauswahl5diagramm = value
        End Set
    End Property
    ''' <summary>
    ''' Its byte, _selection5Flags, is the last one of the record, at offset 1555.
    ''' </summary>
    Property fldausgabebildschirm As Boolean
        Get
            Return pvFields.fldausgabebildschirm
        End Get
        Set(value As Boolean)
            pvFields.fldausgabebildschirm = value
        End Set
    End Property
    ''' <summary>
    ''' Every constructor calls initi, because StructtoDB writes elements 0 and 1 of the two time
    ''' arrays in pvFieldsIntern. A structure field starts with both arrays set to Nothing, so
    ''' without initi an insert or update made before any successful read would throw
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Sets trimming before any read, so every string DBtoStruct copies out is trimmed. Changing
    ''' TrimStrings later affects only reads that come after the change.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(DataPath As String)
        ' Field initialisers run before this body, so pvDataPath still holds the default path.
        ' Only its file name is kept and joined to the new folder. For example, DataPath "d:\data"
        ' yields "d:\data\zenlaviofilter.mkd".
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Uses the same path rule as the constructor that takes only DataPath, then stores the trim
    ''' choice. Neither assignment reads the other, so their order does not matter.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' A byte-exact image of one record. Pack 1 removes all padding, and with one byte per ANSI
    ''' character the member widths add up to exactly the declared 1556 bytes, which is the length
    ''' every single-record method allocates and sends. Members are laid out in declaration order,
    ''' so adding, removing or resizing one shifts every later offset. Such a change requires Size
    ''' and every 1556 in the methods below to change together, and btrInsertExtended's per-entry
    ''' 1558 as well.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=1556)>
    Friend Structure FieldsClass_priv
        Friend _filterId As Integer
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=26)>
        Friend _filterName As String
        ''' <summary>
        ''' Two Int32 values: element 0 holds the milliseconds into the day and element 1 the day
        ''' count from GL_1900, as DBtoStruct and StructtoDB use them. SizeConst 2 expects
        ''' two-element arrays, and initi creates them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2, ArraySubType:=UnmanagedType.I4)>
        Friend _timeFromArray() As Integer
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2, ArraySubType:=UnmanagedType.I4)>
        Friend _timeToArray() As Integer
        ''' <summary>
        ''' The first of several single-byte flag holders. Whole bytes are read and written, but
        ''' only the masked bits carry property values.
        ''' </summary>
        Friend _useStartEndDate As Byte
        Friend _weekday As Integer
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _operator As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _commission As String
        Friend _operatorInclusion As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _article As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _articleKind As String
        Friend _articleKindGroup As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _merchandiseGroup As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=100 + 1)>
        Friend _ean As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _table As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _tableGroup As String
        Friend _tableGroupIsGroup As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _receiptNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=256 + 1)>
        Friend _card As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _workstation As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _company As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=2 + 1)>
        Friend _storeFrom As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=2 + 1)>
        Friend _storeTo As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=256 + 1)>
        Friend _ik As String
        Friend _ikGroup As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _price As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _priceLevel As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _cardFile As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _room As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _guestNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=2 + 1)>
        Friend _hourInterval As String
        Friend _selection2Kind As Integer
        ''' <summary>
        ''' Holds two flags: mask 1 for fldauswahl2zimmergrupp and mask 2 for
        ''' fldauswahl2sammeltgrupp.
        ''' </summary>
        Friend _selection2Flags As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=7 + 1)>
        Friend _selection2Warehouse As String
        Friend _selection2ItemFlags As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=128 + 1)>
        Friend _selection2BmfPath As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _paymentTypes As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipGroup As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipUser As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipStaffNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipSerialNumber As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipPriceCategory As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipUserCategory As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30 + 1)>
        Friend _chipCostCenter As String
        ''' <summary>
        ''' These three consecutive bytes carry twenty-three Booleans whose groups do not line up
        ''' with the byte names: the chip byte also holds one selection-3 flag, and the selection-3
        ''' byte also holds five selection-4 flags.
        ''' </summary>
        Friend _chipFlags As Byte
        Friend _selection3Flags As Byte
        Friend _selection4Flags As Byte
        Friend _selection5Kind As Integer
        Friend _selection5CompartmentSort As Integer
        Friend _selection5CompartmentFlags As Byte
        ''' <summary>
        ''' Marshaled as a plain 8-byte IEEE double. Because of Pack 1 it starts at offset 1547,
        ''' with no alignment.
        ''' </summary>
        <MarshalAs(UnmanagedType.R8)>
        Friend _selection5CompartmentBalance As Double
        Friend _selection5Flags As Byte
        ''' <summary>
        ''' ReDim with upper bound 1 gives each array two elements, matching SizeConst 2. Without
        ''' Preserve it replaces any earlier arrays, so the time values they held become 0.
        ''' </summary>
        Friend Sub initi()
            ReDim _timeFromArray(1)
            ReDim _timeToArray(1)
        End Sub
    End Structure
    ''' <summary>
    ''' A managed mirror of one record that binding code can observe. Each setter compares the new
    ''' value with the stored one and raises PropertyChanged, named after the public property, only
    ''' on a real change. DBtoStruct writes through these setters and StructtoDB reads the getters.
    ''' A new instance holds Nothing in every string, zero in the numbers, False in the flags and
    ''' DateTime.MinValue in both dates.
    ''' </summary>
    Public Class FieldsClass
        Implements ComponentModel.INotifyPropertyChanged

        Dim fldfilterid_priv As Integer
        Property fldfilterid As Integer
            Get
                Return fldfilterid_priv
            End Get
            Set(value As Integer)
                If Not fldfilterid_priv = value Then
                    fldfilterid_priv = value
                    OnPropertyChanged("fldfilterid")
                End If
            End Set
        End Property
        Dim fldfiltername_priv As String
        Property fldfiltername As String
            Get
                Return fldfiltername_priv
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and the empty string as equal. Assigning ""
                ' while Nothing is held, or the reverse, therefore keeps the old value and raises
                ' no event. The same holds for every string property in this class.
                If fldfiltername_priv <> value Then
                    fldfiltername_priv = value
                    OnPropertyChanged("fldfiltername")
                End If
            End Set
        End Property
        Dim fldzeitvon_priv As DateTime
        Property fldzeitvon As DateTime
            Get
                Return fldzeitvon_priv
            End Get
            Set(value As DateTime)
                ' DateTime equality compares only ticks. A value with the same ticks but a
                ' different Kind is therefore neither stored nor announced.
                If Not fldzeitvon_priv = value Then
                    fldzeitvon_priv = value
                    OnPropertyChanged("fldzeitvon")
                End If
            End Set
        End Property
        Dim fldzeitbis_priv As DateTime
        Property fldzeitbis As DateTime
            Get
                Return fldzeitbis_priv
            End Get
            Set(value As DateTime)
                If Not fldzeitbis_priv = value Then
                    fldzeitbis_priv = value
                    OnPropertyChanged("fldzeitbis")
                End If
            End Set
        End Property
        Dim fldzeitanfangendedatum_priv As Boolean
        Property fldzeitanfangendedatum As Boolean
            Get
                Return fldzeitanfangendedatum_priv
            End Get
            Set(value As Boolean)
                If Not fldzeitanfangendedatum_priv = value Then
                    fldzeitanfangendedatum_priv = value
                    OnPropertyChanged("fldzeitanfangendedatum")
                End If
            End Set
        End Property
        Dim fldwochentag_priv As Integer
        Property fldwochentag As Integer
            Get
                Return fldwochentag_priv
            End Get
            Set(value As Integer)
                If Not fldwochentag_priv = value Then
                    fldwochentag_priv = value
                    OnPropertyChanged("fldwochentag")
                End If
            End Set
        End Property
        Dim fldbediener_priv As String
        Property fldbediener As String
            Get
                Return fldbediener_priv
            End Get
            Set(value As String)
                If fldbediener_priv <> value Then
                    fldbediener_priv = value
                    OnPropertyChanged("fldbediener")
                End If
            End Set
        End Property
        Dim fldcommis_priv As String
        Property fldcommis As String
            Get
                Return fldcommis_priv
            End Get
            Set(value As String)
                If fldcommis_priv <> value Then
                    fldcommis_priv = value
                    OnPropertyChanged("fldcommis")
                End If
            End Set
        End Property
        Dim fldbedinkluebung_priv As Boolean
        Property fldbedinkluebung As Boolean
            Get
                Return fldbedinkluebung_priv
            End Get
            Set(value As Boolean)
                If Not fldbedinkluebung_priv = value Then
                    fldbedinkluebung_priv = value
                    OnPropertyChanged("fldbedinkluebung")
                End If
            End Set
        End Property
        Dim fldartikel_priv As String
        Property fldartikel As String
            Get
                Return fldartikel_priv
            End Get
            Set(value As String)
                If fldartikel_priv <> value Then
                    fldartikel_priv = value
                    OnPropertyChanged("fldartikel")
                End If
            End Set
        End Property
        Dim fldartikelkz_priv As String
        Property fldartikelkz As String
            Get
                Return fldartikelkz_priv
            End Get
            Set(value As String)
                If fldartikelkz_priv <> value Then
                    fldartikelkz_priv = value
                    OnPropertyChanged("fldartikelkz")
                End If
            End Set
        End Property
        Dim fldartikelkzgrupp_priv As Boolean
        Property fldartikelkzgrupp As Boolean
            Get
                Return fldartikelkzgrupp_priv
            End Get
            Set(value As Boolean)
                If Not fldartikelkzgrupp_priv = value Then
                    fldartikelkzgrupp_priv = value
                    OnPropertyChanged("fldartikelkzgrupp")
                End If
            End Set
        End Property
        Dim fldwg_priv As String
        Property MerchandiseGroup As String
            Get
                Return fldwg_priv
            End Get
            Set(value As String)
                ' The backing field has a different name, but the event carries
                ' "MerchandiseGroup", the name that the forwarding property in the outer class
                ' also uses.
                If fldwg_priv <> value Then
                    fldwg_priv = value
                    OnPropertyChanged("MerchandiseGroup")
                End If
            End Set
        End Property
        Dim fldean_priv As String
        Property fldean As String
            Get
                Return fldean_priv
            End Get
            Set(value As String)
                If fldean_priv <> value Then
                    fldean_priv = value
                    OnPropertyChanged("fldean")
                End If
            End Set
        End Property
        Dim fldtisch_priv As String
        Property fldtisch As String
            Get
                Return fldtisch_priv
            End Get
            Set(value As String)
                If fldtisch_priv <> value Then
                    fldtisch_priv = value
                    OnPropertyChanged("fldtisch")
                End If
            End Set
        End Property
        Dim fldtischgruppe_priv As String
        Property fldtischgruppe As String
            Get
                Return fldtischgruppe_priv
            End Get
            Set(value As String)
                If fldtischgruppe_priv <> value Then
                    fldtischgruppe_priv = value
                    OnPropertyChanged("fldtischgruppe")
                End If
            End Set
        End Property
        Dim fldtischgruppegrupp_priv As Boolean
        Property fldtischgruppegrupp As Boolean
            Get
                Return fldtischgruppegrupp_priv
            End Get
            Set(value As Boolean)
                If Not fldtischgruppegrupp_priv = value Then
                    fldtischgruppegrupp_priv = value
                    OnPropertyChanged("fldtischgruppegrupp")
                End If
            End Set
        End Property
        Dim fldbonrgnr_priv As String
        Property ReceiptNumber As String
            Get
                Return fldbonrgnr_priv
            End Get
            Set(value As String)
                ' The same pattern as MerchandiseGroup: a differently named backing field, with
                ' the public name in the event.
                If fldbonrgnr_priv <> value Then
                    fldbonrgnr_priv = value
                    OnPropertyChanged("ReceiptNumber")
                End If
            End Set
        End Property
        Dim fldkarte_priv As String
        Property fldkarte As String
            Get
                Return fldkarte_priv
            End Get
            Set(value As String)
                If fldkarte_priv <> value Then
                    fldkarte_priv = value
                    OnPropertyChanged("fldkarte")
                End If
            End Set
        End Property
        Dim fldarbeitsstation_priv As String
        Property fldarbeitsstation As String
            Get
                Return fldarbeitsstation_priv
            End Get
            Set(value As String)
                If fldarbeitsstation_priv <> value Then
                    fldarbeitsstation_priv = value
                    OnPropertyChanged("fldarbeitsstation")
                End If
            End Set
        End Property
        Dim fldbetrieb_priv As String
        Property fldbetrieb As String
            Get
                Return fldbetrieb_priv
            End Get
            Set(value As String)
                If fldbetrieb_priv <> value Then
                    fldbetrieb_priv = value
                    OnPropertyChanged("fldbetrieb")
                End If
            End Set
        End Property
        Dim fldlagervon_priv As String
        Property fldlagervon As String
            Get
                Return fldlagervon_priv
            End Get
            Set(value As String)
                If fldlagervon_priv <> value Then
                    fldlagervon_priv = value
                    OnPropertyChanged("fldlagervon")
                End If
            End Set
        End Property
        Dim fldlagerauf_priv As String
        Property fldlagerauf As String
            Get
                Return fldlagerauf_priv
            End Get
            Set(value As String)
                If fldlagerauf_priv <> value Then
                    fldlagerauf_priv = value
                    OnPropertyChanged("fldlagerauf")
                End If
            End Set
        End Property
        Dim fldik_priv As String
        Property fldik As String
            Get
                Return fldik_priv
            End Get
            Set(value As String)
                If fldik_priv <> value Then
                    fldik_priv = value
                    OnPropertyChanged("fldik")
                End If
            End Set
        End Property
        Dim fldikgrupp_priv As Boolean
        Property fldikgrupp As Boolean
            Get
                Return fldikgrupp_priv
            End Get
            Set(value As Boolean)
                If Not fldikgrupp_priv = value Then
                    fldikgrupp_priv = value
                    OnPropertyChanged("fldikgrupp")
                End If
            End Set
        End Property
        Dim fldpreis_priv As String
        Property fldpreis As String
            Get
                Return fldpreis_priv
            End Get
            Set(value As String)
                If fldpreis_priv <> value Then
                    fldpreis_priv = value
                    OnPropertyChanged("fldpreis")
                End If
            End Set
        End Property
        Dim fldpreisebene_priv As String
        Property fldpreisebene As String
            Get
                Return fldpreisebene_priv
            End Get
            Set(value As String)
                If fldpreisebene_priv <> value Then
                    fldpreisebene_priv = value
                    OnPropertyChanged("fldpreisebene")
                End If
            End Set
        End Property
        Dim fldkartei_priv As String
        Property fldkartei As String
            Get
                Return fldkartei_priv
            End Get
            Set(value As String)
                If fldkartei_priv <> value Then
                    fldkartei_priv = value
                    OnPropertyChanged("fldkartei")
                End If
            End Set
        End Property
        Dim fldzimmer_priv As String
        Property fldzimmer As String
            Get
                Return fldzimmer_priv
            End Get
            Set(value As String)
                If fldzimmer_priv <> value Then
                    fldzimmer_priv = value
                    OnPropertyChanged("fldzimmer")
                End If
            End Set
        End Property
        Dim fldgastnr_priv As String
        Property GuestNumber As String
            Get
                Return fldgastnr_priv
            End Get
            Set(value As String)
                If fldgastnr_priv <> value Then
                    fldgastnr_priv = value
                    OnPropertyChanged("GuestNumber")
                End If
            End Set
        End Property
        Dim fldstundenintervall_priv As String
        Property fldstundenintervall As String
            Get
                Return fldstundenintervall_priv
            End Get
            Set(value As String)
                If fldstundenintervall_priv <> value Then
                    fldstundenintervall_priv = value
                    OnPropertyChanged("fldstundenintervall")
                End If
            End Set
        End Property
        Dim fldauswahl2art_priv As Integer
        Property Selection2Kind As Integer
            Get
                Return fldauswahl2art_priv
            End Get
            Set(value As Integer)
                If Not fldauswahl2art_priv = value Then
                    fldauswahl2art_priv = value
                    OnPropertyChanged("Selection2Kind")
                End If
            End Set
        End Property
        Dim fldauswahl2zimmergrupp_priv As Boolean
        Property fldauswahl2zimmergrupp As Boolean
            Get
                Return fldauswahl2zimmergrupp_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2zimmergrupp_priv = value Then
                    fldauswahl2zimmergrupp_priv = value
                    OnPropertyChanged("fldauswahl2zimmergrupp")
                End If
            End Set
        End Property
        Dim fldauswahl2sammeltgrupp_priv As Boolean
        Property fldauswahl2sammeltgrupp As Boolean
            Get
                Return fldauswahl2sammeltgrupp_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2sammeltgrupp_priv = value Then
                    fldauswahl2sammeltgrupp_priv = value
                    OnPropertyChanged("fldauswahl2sammeltgrupp")
                End If
            End Set
        End Property
        Dim fldauswahl2lager_priv As String
        Property fldauswahl2lager As String
            Get
                Return fldauswahl2lager_priv
            End Get
            Set(value As String)
                If fldauswahl2lager_priv <> value Then
                    fldauswahl2lager_priv = value
                    OnPropertyChanged("fldauswahl2lager")
                End If
            End Set
        End Property
        Dim fldauswahl2rglsmitrgpos_priv As Boolean
        Property fldauswahl2rglsmitrgpos As Boolean
            Get
                Return fldauswahl2rglsmitrgpos_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2rglsmitrgpos_priv = value Then
                    fldauswahl2rglsmitrgpos_priv = value
                    OnPropertyChanged("fldauswahl2rglsmitrgpos")
                End If
            End Set
        End Property
        Dim fldauswahl2rglsmitnamen_priv As Boolean
        Property fldauswahl2rglsmitnamen As Boolean
            Get
                Return fldauswahl2rglsmitnamen_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2rglsmitnamen_priv = value Then
                    fldauswahl2rglsmitnamen_priv = value
                    OnPropertyChanged("fldauswahl2rglsmitnamen")
                End If
            End Set
        End Property
        Dim fldauswahl2rgposnormal_priv As Boolean
        Property fldauswahl2rgposnormal As Boolean
            Get
                Return fldauswahl2rgposnormal_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2rgposnormal_priv = value Then
                    fldauswahl2rgposnormal_priv = value
                    OnPropertyChanged("fldauswahl2rgposnormal")
                End If
            End Set
        End Property
        Dim fldauswahl2rgposli_priv As Boolean
        Property Selection2ItemLi As Boolean
            Get
                Return fldauswahl2rgposli_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2rgposli_priv = value Then
                    fldauswahl2rgposli_priv = value
                    OnPropertyChanged("Selection2ItemLi")
                End If
            End Set
        End Property
        Dim fldauswahl2rgpossr_priv As Boolean
        Property Selection2ItemSr As Boolean
            Get
                Return fldauswahl2rgpossr_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl2rgpossr_priv = value Then
                    fldauswahl2rgpossr_priv = value
                    OnPropertyChanged("Selection2ItemSr")
                End If
            End Set
        End Property
        Dim fldauswahl2bmfpfad_priv As String
        Property Selection2BmfPath As String
            Get
                Return fldauswahl2bmfpfad_priv
            End Get
            Set(value As String)
                If fldauswahl2bmfpfad_priv <> value Then
                    fldauswahl2bmfpfad_priv = value
                    OnPropertyChanged("Selection2BmfPath")
                End If
            End Set
        End Property
        Dim fldzahlungsarten_priv As String
        Property fldzahlungsarten As String
            Get
                Return fldzahlungsarten_priv
            End Get
            Set(value As String)
                If fldzahlungsarten_priv <> value Then
                    fldzahlungsarten_priv = value
                    OnPropertyChanged("fldzahlungsarten")
                End If
            End Set
        End Property
        Dim fldchipgruppe_priv As String
        Property fldchipgruppe As String
            Get
                Return fldchipgruppe_priv
            End Get
            Set(value As String)
                If fldchipgruppe_priv <> value Then
                    fldchipgruppe_priv = value
                    OnPropertyChanged("fldchipgruppe")
                End If
            End Set
        End Property
        Dim fldchipbenutzer_priv As String
        Property fldchipbenutzer As String
            Get
                Return fldchipbenutzer_priv
            End Get
            Set(value As String)
                If fldchipbenutzer_priv <> value Then
                    fldchipbenutzer_priv = value
                    OnPropertyChanged("fldchipbenutzer")
                End If
            End Set
        End Property
        Dim fldchippersonalnr_priv As String
        Property fldchippersonalnr As String
            Get
                Return fldchippersonalnr_priv
            End Get
            Set(value As String)
                If fldchippersonalnr_priv <> value Then
                    fldchippersonalnr_priv = value
                    OnPropertyChanged("fldchippersonalnr")
                End If
            End Set
        End Property
        Dim fldchipseriennr_priv As String
        Property fldchipseriennr As String
            Get
                Return fldchipseriennr_priv
            End Get
            Set(value As String)
                If fldchipseriennr_priv <> value Then
                    fldchipseriennr_priv = value
                    OnPropertyChanged("fldchipseriennr")
                End If
            End Set
        End Property
        Dim fldchippreiskat_priv As String
        Property fldchippreiskat As String
            Get
                Return fldchippreiskat_priv
            End Get
            Set(value As String)
                If fldchippreiskat_priv <> value Then
                    fldchippreiskat_priv = value
                    OnPropertyChanged("fldchippreiskat")
                End If
            End Set
        End Property
        Dim fldchipbenutzerkat_priv As String
        Property fldchipbenutzerkat As String
            Get
                Return fldchipbenutzerkat_priv
            End Get
            Set(value As String)
                If fldchipbenutzerkat_priv <> value Then
                    fldchipbenutzerkat_priv = value
                    OnPropertyChanged("fldchipbenutzerkat")
                End If
            End Set
        End Property
        Dim fldchipkostenstelle_priv As String
        Property fldchipkostenstelle As String
            Get
                Return fldchipkostenstelle_priv
            End Get
            Set(value As String)
                If fldchipkostenstelle_priv <> value Then
                    fldchipkostenstelle_priv = value
                    OnPropertyChanged("fldchipkostenstelle")
                End If
            End Set
        End Property
        Dim fldchipnuraufwertungen_priv As Boolean
        Property fldchipnuraufwertungen As Boolean
            Get
                Return fldchipnuraufwertungen_priv
            End Get
            Set(value As Boolean)
                If Not fldchipnuraufwertungen_priv = value Then
                    fldchipnuraufwertungen_priv = value
                    OnPropertyChanged("fldchipnuraufwertungen")
                End If
            End Set
        End Property
        Dim fldchipnurabbuchungen_priv As Boolean
        Property fldchipnurabbuchungen As Boolean
            Get
                Return fldchipnurabbuchungen_priv
            End Get
            Set(value As Boolean)
                If Not fldchipnurabbuchungen_priv = value Then
                    fldchipnurabbuchungen_priv = value
                    OnPropertyChanged("fldchipnurabbuchungen")
                End If
            End Set
        End Property
        Dim fldchipnurgeloeschte_priv As Boolean
        Property fldchipnurgeloeschte As Boolean
            Get
                Return fldchipnurgeloeschte_priv
            End Get
            Set(value As Boolean)
                If Not fldchipnurgeloeschte_priv = value Then
                    fldchipnurgeloeschte_priv = value
                    OnPropertyChanged("fldchipnurgeloeschte")
                End If
            End Set
        End Property
        Dim fldchipnurabbuchen_priv As Boolean
        Property fldchipnurabbuchen As Boolean
            Get
                Return fldchipnurabbuchen_priv
            End Get
            Set(value As Boolean)
                If Not fldchipnurabbuchen_priv = value Then
                    fldchipnurabbuchen_priv = value
                    OnPropertyChanged("fldchipnurabbuchen")
                End If
            End Set
        End Property
        Dim fldchipnurnichtabbuchen_priv As Boolean
        Property fldchipnurnichtabbuchen As Boolean
            Get
                Return fldchipnurnichtabbuchen_priv
            End Get
            Set(value As Boolean)
                If Not fldchipnurnichtabbuchen_priv = value Then
                    fldchipnurnichtabbuchen_priv = value
                    OnPropertyChanged("fldchipnurnichtabbuchen")
                End If
            End Set
        End Property
        Dim fldchipausgabechip_priv As Boolean
        Property fldchipausgabechip As Boolean
            Get
                Return fldchipausgabechip_priv
            End Get
            Set(value As Boolean)
                If Not fldchipausgabechip_priv = value Then
                    fldchipausgabechip_priv = value
                    OnPropertyChanged("fldchipausgabechip")
                End If
            End Set
        End Property
        Dim fldchipausgabeartikel_priv As Boolean
        Property fldchipausgabeartikel As Boolean
            Get
                Return fldchipausgabeartikel_priv
            End Get
            Set(value As Boolean)
                If Not fldchipausgabeartikel_priv = value Then
                    fldchipausgabeartikel_priv = value
                    OnPropertyChanged("fldchipausgabeartikel")
                End If
            End Set
        End Property
        Dim fldauswahl3kassenbon_priv As Boolean
        Property fldauswahl3kassenbon As Boolean
            Get
                Return fldauswahl3kassenbon_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl3kassenbon_priv = value Then
                    fldauswahl3kassenbon_priv = value
                    OnPropertyChanged("fldauswahl3kassenbon")
                End If
            End Set
        End Property
        Dim fldauswahl3nurkredit_priv As Boolean
        Property fldauswahl3nurkredit As Boolean
            Get
                Return fldauswahl3nurkredit_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl3nurkredit_priv = value Then
                    fldauswahl3nurkredit_priv = value
                    OnPropertyChanged("fldauswahl3nurkredit")
                End If
            End Set
        End Property
        Dim fldauswahl3debit_priv As Boolean
        Property fldauswahl3debit As Boolean
            Get
                Return fldauswahl3debit_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl3debit_priv = value Then
                    fldauswahl3debit_priv = value
                    OnPropertyChanged("fldauswahl3debit")
                End If
            End Set
        End Property
        Dim fldauswahl3nurschankbed_priv As Boolean
        Property fldauswahl3nurschankbed As Boolean
            Get
                Return fldauswahl3nurschankbed_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl3nurschankbed_priv = value Then
                    fldauswahl3nurschankbed_priv = value
                    OnPropertyChanged("fldauswahl3nurschankbed")
                End If
            End Set
        End Property
        Dim fldauswahl4bs_priv As Boolean
        Property Selection4Bs As Boolean
            Get
                Return fldauswahl4bs_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4bs_priv = value Then
                    fldauswahl4bs_priv = value
                    OnPropertyChanged("Selection4Bs")
                End If
            End Set
        End Property
        Dim fldauswahl4pe_priv As Boolean
        Property Selection4Pe As Boolean
            Get
                Return fldauswahl4pe_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4pe_priv = value Then
                    fldauswahl4pe_priv = value
                    OnPropertyChanged("Selection4Pe")
                End If
            End Set
        End Property
        Dim fldauswahl4ev_priv As Boolean
        Property Selection4Ev As Boolean
            Get
                Return fldauswahl4ev_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4ev_priv = value Then
                    fldauswahl4ev_priv = value
                    OnPropertyChanged("Selection4Ev")
                End If
            End Set
        End Property
        Dim fldauswahl4ku_priv As Boolean
        Property Selection4Ku As Boolean
            Get
                Return fldauswahl4ku_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4ku_priv = value Then
                    fldauswahl4ku_priv = value
                    OnPropertyChanged("Selection4Ku")
                End If
            End Set
        End Property
        Dim fldauswahl4ai_priv As Boolean
        Property Selection4Ai As Boolean
            Get
                Return fldauswahl4ai_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4ai_priv = value Then
                    fldauswahl4ai_priv = value
                    OnPropertyChanged("Selection4Ai")
                End If
            End Set
        End Property
        Dim fldauswahl4vw_priv As Boolean
        Property Selection4Vw As Boolean
            Get
                Return fldauswahl4vw_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4vw_priv = value Then
                    fldauswahl4vw_priv = value
                    OnPropertyChanged("Selection4Vw")
                End If
            End Set
        End Property
        Dim fldauswahl4br_priv As Boolean
        Property Selection4Br As Boolean
            Get
                Return fldauswahl4br_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4br_priv = value Then
                    fldauswahl4br_priv = value
                    OnPropertyChanged("Selection4Br")
                End If
            End Set
        End Property
        Dim fldauswahl4sc_priv As Boolean
        Property Selection4Sc As Boolean
            Get
                Return fldauswahl4sc_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4sc_priv = value Then
                    fldauswahl4sc_priv = value
                    OnPropertyChanged("Selection4Sc")
                End If
            End Set
        End Property
        Dim fldauswahl4fa_priv As Boolean
        Property Selection4Fa As Boolean
            Get
                Return fldauswahl4fa_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4fa_priv = value Then
                    fldauswahl4fa_priv = value
                    OnPropertyChanged("Selection4Fa")
                End If
            End Set
        End Property
        Dim fldauswahl4umsneutr_priv As Boolean
        Property fldauswahl4umsneutr As Boolean
            Get
                Return fldauswahl4umsneutr_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4umsneutr_priv = value Then
                    fldauswahl4umsneutr_priv = value
                    OnPropertyChanged("fldauswahl4umsneutr")
                End If
            End Set
        End Property
        Dim fldauswahl4nurumsneutr_priv As Boolean
        Property fldauswahl4nurumsneutr As Boolean
            Get
                Return fldauswahl4nurumsneutr_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4nurumsneutr_priv = value Then
                    fldauswahl4nurumsneutr_priv = value
                    OnPropertyChanged("fldauswahl4nurumsneutr")
                End If
            End Set
        End Property
        Dim fldauswahl4nurpauschal_priv As Boolean
        Property fldauswahl4nurpauschal As Boolean
            Get
                Return fldauswahl4nurpauschal_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl4nurpauschal_priv = value Then
                    fldauswahl4nurpauschal_priv = value
                    OnPropertyChanged("fldauswahl4nurpauschal")
                End If
            End Set
        End Property
        Dim fldauswahl5art_priv As Integer
        Property Selection5Kind As Integer
            Get
                Return fldauswahl5art_priv
            End Get
            Set(value As Integer)
                If Not fldauswahl5art_priv = value Then
                    fldauswahl5art_priv = value
                    OnPropertyChanged("Selection5Kind")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartsort_priv As Integer
        Property fldauswahl5kompartsort As Integer
            Get
                Return fldauswahl5kompartsort_priv
            End Get
            Set(value As Integer)
                If Not fldauswahl5kompartsort_priv = value Then
                    fldauswahl5kompartsort_priv = value
                    OnPropertyChanged("fldauswahl5kompartsort")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartwe_priv As Boolean
        Property fldauswahl5kompartwe As Boolean
            Get
                Return fldauswahl5kompartwe_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompartwe_priv = value Then
                    fldauswahl5kompartwe_priv = value
                    OnPropertyChanged("fldauswahl5kompartwe")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartek_priv As Boolean
        Property fldauswahl5kompartek As Boolean
            Get
                Return fldauswahl5kompartek_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompartek_priv = value Then
                    fldauswahl5kompartek_priv = value
                    OnPropertyChanged("fldauswahl5kompartek")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartkasse_priv As Boolean
        Property fldauswahl5kompartkasse As Boolean
            Get
                Return fldauswahl5kompartkasse_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompartkasse_priv = value Then
                    fldauswahl5kompartkasse_priv = value
                    OnPropertyChanged("fldauswahl5kompartkasse")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartdatum_priv As Boolean
        Property fldauswahl5kompartdatum As Boolean
            Get
                Return fldauswahl5kompartdatum_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompartdatum_priv = value Then
                    fldauswahl5kompartdatum_priv = value
                    OnPropertyChanged("fldauswahl5kompartdatum")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartmgtab_priv As Boolean
        Property fldauswahl5kompartmgtab As Boolean
            Get
                Return fldauswahl5kompartmgtab_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompartmgtab_priv = value Then
                    fldauswahl5kompartmgtab_priv = value
                    OnPropertyChanged("fldauswahl5kompartmgtab")
                End If
            End Set
        End Property
        Dim fldauswahl5kompartsaldo_priv As Double
        Property fldauswahl5kompartsaldo As Double
            Get
                Return fldauswahl5kompartsaldo_priv
            End Get
            Set(value As Double)
                ' Not (x = value) is True whenever either side is NaN. Assigning NaN therefore
                ' stores it and raises PropertyChanged every time, even when NaN is already held.
                If Not fldauswahl5kompartsaldo_priv = value Then
                    fldauswahl5kompartsaldo_priv = value
                    OnPropertyChanged("fldauswahl5kompartsaldo")
                End If
            End Set
        End Property
        Dim fldauswahl5kompwgwe_priv As Boolean
        Property Selection5GroupIn As Boolean
            Get
                Return fldauswahl5kompwgwe_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompwgwe_priv = value Then
                    fldauswahl5kompwgwe_priv = value
                    OnPropertyChanged("Selection5GroupIn")
                End If
            End Set
        End Property
        Dim fldauswahl5kompwgek_priv As Boolean
        Property Selection5GroupPurchase As Boolean
            Get
                Return fldauswahl5kompwgek_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompwgek_priv = value Then
                    fldauswahl5kompwgek_priv = value
                    OnPropertyChanged("Selection5GroupPurchase")
                End If
            End Set
        End Property
        Dim fldauswahl5kompwgkasse_priv As Boolean
        Property Selection5GroupCash As Boolean
            Get
                Return fldauswahl5kompwgkasse_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5kompwgkasse_priv = value Then
                    fldauswahl5kompwgkasse_priv = value
                    OnPropertyChanged("Selection5GroupCash")
                End If
            End Set
        End Property
        Dim fldauswahl5grafbeil_priv As Boolean
        Property fldauswahl5grafbeil As Boolean
            Get
                Return fldauswahl5grafbeil_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5grafbeil_priv = value Then
                    fldauswahl5grafbeil_priv = value
                    OnPropertyChanged("fldauswahl5grafbeil")
                End If
            End Set
        End Property
        Dim fldauswahl5diagramm_priv As Boolean
        Property fldauswahl5diagramm As Boolean
            Get
                Return fldauswahl5diagramm_priv
            End Get
            Set(value As Boolean)
                If Not fldauswahl5diagramm_priv = value Then
                    fldauswahl5diagramm_priv = value
                    OnPropertyChanged("fldauswahl5diagramm")
                End If
            End Set
        End Property
        Dim fldausgabebildschirm_priv As Boolean
        Property fldausgabebildschirm As Boolean
            Get
                Return fldausgabebildschirm_priv
            End Get
            Set(value As Boolean)
                If Not fldausgabebildschirm_priv = value Then
                    fldausgabebildschirm_priv = value
                    OnPropertyChanged("fldausgabebildschirm")
                End If
            End Set
        End Property
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so other code in the assembly can raise notifications too. RaiseEvent
        ''' does nothing when no handler is attached, and handlers run on the setter's thread before
        ''' the setter returns.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' Fills the key buffer before a keyed read. For key 0 the filter id from Keys goes into the
    ''' first 4 bytes. For any other key number, including NoCurrencyChange (-1), nothing is
    ''' written. Insert, update, GetFirst, GetLast and the step reads never call it.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, pKey As Short)
        If pKey = 0 Then
            Cmmn_WriteInt32(pPtr, 0, pvKeys.idx00_key0.sgm00_filterid)
        End If
    End Sub
    ''' <summary>
    ''' Copies the key from the buffer back into Keys, only for key 0. The calls here run it only
    ''' after status 0, so Keys then matches the record just read or written. For other key numbers
    ''' Keys stays as it was.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, pKey As Short)
        If pKey = 0 Then
            pvKeys.idx00_key0.sgm00_filterid = Cmmn_ReadInt32(pPtr4, 0)
        End If
    End Sub
    ''' <summary>
    ''' Unmarshals the 1556-byte buffer into pvFieldsIntern, then copies every member into pvFields.
    ''' Strings are trimmed when pvTrimStrings is set, the time arrays become DateTimes, each flag
    ''' byte is split into Booleans by mask, and numbers are copied as they are. Because the setters
    ''' raise events one by one, a handler that fires partway through may see other properties still
    ''' holding the previous record's values.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, pDBL As Short)
        pvFieldsIntern = DirectCast(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim vTim As Integer

        pvFields.fldfilterid = pvFieldsIntern._filterId 'filterid
        ' String.Trim strips white space at both ends. With pvTrimStrings False, any padding
        ' stored in the slot comes back unchanged.
        pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern._filterName.Trim, pvFieldsIntern._filterName) 'ltext
        ' Element 0 holds the milliseconds into the day. VB's Mod keeps the sign of the dividend,
        ' so a negative value is brought into 0 to 86399999 by adding one day. Example: -3600000
        ' Mod 86400000 is -3600000, and adding 86400000 gives 82800000, which is 23:00:00.
        ' Likewise 90000000 becomes 3600000, which is 01:00:00. Only the time part is wrapped, and
        ' the day count in element 1 is used as read.
        vTim = pvFieldsIntern._timeFromArray(0) Mod 86400000
        If vTim < 0 Then vTim += 86400000
        ' Element 1 counts whole days from GL_1900. Example: a day count of 3 with 45000000
        ' milliseconds gives GL_1900 plus three days at 12:30:00.
        pvFields.fldzeitvon = GL_1900.Add(New TimeSpan(pvFieldsIntern._timeFromArray(1), 0, 0, 0)) 'i32
        pvFields.fldzeitvon = pvFields.fldzeitvon.Add(TimeSpan.FromMilliseconds(vTim))
        vTim = pvFieldsIntern._timeToArray(0) Mod 86400000
        If vTim < 0 Then vTim += 86400000
        pvFields.fldzeitbis = GL_1900.Add(New TimeSpan(pvFieldsIntern._timeToArray(1), 0, 0, 0)) 'i32
        pvFields.fldzeitbis = pvFields.fldzeitbis.Add(TimeSpan.FromMilliseconds(vTim))
        ' Each single-flag byte is tested with mask 1 only, so a stored 1 or 3 both read as True
        ' and a 2 reads as False.
        pvFields.fldzeitanfangendedatum = (pvFieldsIntern._useStartEndDate And 1) <> 0 'i8
        pvFields.fldwochentag = pvFieldsIntern._weekday 'i32
        pvFields.fldbediener = If(pvTrimStrings, pvFieldsIntern._operator.Trim, pvFieldsIntern._operator) 'ltext
        pvFields.fldcommis = If(pvTrimStrings, pvFieldsIntern._commission.Trim, pvFieldsIntern._commission) 'ltext
        pvFields.fldbedinkluebung = (pvFieldsIntern._operatorInclusion And 1) <> 0 'i8
        pvFields.fldartikel = If(pvTrimStrings, pvFieldsIntern._article.Trim, pvFieldsIntern._article) 'ltext
        pvFields.fldartikelkz = If(pvTrimStrings, pvFieldsIntern._articleKind.Trim, pvFieldsIntern._articleKind) 'ltext
        pvFields.fldartikelkzgrupp = (pvFieldsIntern._articleKindGroup And 1) <> 0 'i8
        pvFields.MerchandiseGroup = If(pvTrimStrings, pvFieldsIntern._merchandiseGroup.Trim, pvFieldsIntern._merchandiseGroup) 'ltext
        pvFields.fldean = If(pvTrimStrings, pvFieldsIntern._ean.Trim, pvFieldsIntern._ean) 'ltext
        pvFields.fldtisch = If(pvTrimStrings, pvFieldsIntern._table.Trim, pvFieldsIntern._table) 'ltext
        pvFields.fldtischgruppe = If(pvTrimStrings, pvFieldsIntern._tableGroup.Trim, pvFieldsIntern._tableGroup) 'ltext
        pvFields.fldtischgruppegrupp = (pvFieldsIntern._tableGroupIsGroup And 1) <> 0 'i8
        pvFields.ReceiptNumber = If(pvTrimStrings, pvFieldsIntern._receiptNumber.Trim, pvFieldsIntern._receiptNumber) 'ltext
        pvFields.fldkarte = If(pvTrimStrings, pvFieldsIntern._card.Trim, pvFieldsIntern._card) 'ltext
        pvFields.fldarbeitsstation = If(pvTrimStrings, pvFieldsIntern._workstation.Trim, pvFieldsIntern._workstation) 'ltext
        pvFields.fldbetrieb = If(pvTrimStrings, pvFieldsIntern._company.Trim, pvFieldsIntern._company) 'ltext
        pvFields.fldlagervon = If(pvTrimStrings, pvFieldsIntern._storeFrom.Trim, pvFieldsIntern._storeFrom) 'ltext
        pvFields.fldlagerauf = If(pvTrimStrings, pvFieldsIntern._storeTo.Trim, pvFieldsIntern._storeTo) 'ltext
        pvFields.fldik = If(pvTrimStrings, pvFieldsIntern._ik.Trim, pvFieldsIntern._ik) 'ltext
        pvFields.fldikgrupp = (pvFieldsIntern._ikGroup And 1) <> 0 'i8
        pvFields.fldpreis = If(pvTrimStrings, pvFieldsIntern._price.Trim, pvFieldsIntern._price) 'ltext
        pvFields.fldpreisebene = If(pvTrimStrings, pvFieldsIntern._priceLevel.Trim, pvFieldsIntern._priceLevel) 'ltext
        pvFields.fldkartei = If(pvTrimStrings, pvFieldsIntern._cardFile.Trim, pvFieldsIntern._cardFile) 'ltext
        pvFields.fldzimmer = If(pvTrimStrings, pvFieldsIntern._room.Trim, pvFieldsIntern._room) 'ltext
        pvFields.GuestNumber = If(pvTrimStrings, pvFieldsIntern._guestNumber.Trim, pvFieldsIntern._guestNumber) 'ltext
        pvFields.fldstundenintervall = If(pvTrimStrings, pvFieldsIntern._hourInterval.Trim, pvFieldsIntern._hourInterval) 'ltext
        pvFields.Selection2Kind = pvFieldsIntern._selection2Kind 'i32
        ' Both Booleans come from the same byte: mask 1 for the room group flag and mask 2 for the
        ' one after it.
        pvFields.fldauswahl2zimmergrupp = (pvFieldsIntern._selection2Flags And 1) <> 0 'i8
        pvFields.fldauswahl2sammeltgrupp = (pvFieldsIntern._selection2Flags And 2) <> 0 'i8
        pvFields.fldauswahl2lager = If(pvTrimStrings, pvFieldsIntern._selection2Warehouse.Trim, pvFieldsIntern._selection2Warehouse) 'ltext
        ' Five Booleans are unpacked from one byte, masks 1 to 16, in the order the properties are
        ' declared.
        pvFields.fldauswahl2rglsmitrgpos = (pvFieldsIntern._selection2ItemFlags And 1) <> 0 'i8
        pvFields.fldauswahl2rglsmitnamen = (pvFieldsIntern._selection2ItemFlags And 2) <> 0 'i8
        pvFields.fldauswahl2rgposnormal = (pvFieldsIntern._selection2ItemFlags And 4) <> 0 'i8
        pvFields.Selection2ItemLi = (pvFieldsIntern._selection2ItemFlags And 8) <> 0 'i8
        pvFields.Selection2ItemSr = (pvFieldsIntern._selection2ItemFlags And 16) <> 0 'i8
        pvFields.Selection2BmfPath = If(pvTrimStrings, pvFieldsIntern._selection2BmfPath.Trim, pvFieldsIntern._selection2BmfPath) 'ltext
        pvFields.fldzahlungsarten = If(pvTrimStrings, pvFieldsIntern._paymentTypes.Trim, pvFieldsIntern._paymentTypes) 'ltext
        pvFields.fldchipgruppe = If(pvTrimStrings, pvFieldsIntern._chipGroup.Trim, pvFieldsIntern._chipGroup) 'ltext
        pvFields.fldchipbenutzer = If(pvTrimStrings, pvFieldsIntern._chipUser.Trim, pvFieldsIntern._chipUser) 'ltext
        pvFields.fldchippersonalnr = If(pvTrimStrings, pvFieldsIntern._chipStaffNumber.Trim, pvFieldsIntern._chipStaffNumber) 'ltext
        pvFields.fldchipseriennr = If(pvTrimStrings, pvFieldsIntern._chipSerialNumber.Trim, pvFieldsIntern._chipSerialNumber) 'ltext
        pvFields.fldchippreiskat = If(pvTrimStrings, pvFieldsIntern._chipPriceCategory.Trim, pvFieldsIntern._chipPriceCategory) 'ltext
        pvFields.fldchipbenutzerkat = If(pvTrimStrings, pvFieldsIntern._chipUserCategory.Trim, pvFieldsIntern._chipUserCategory) 'ltext
        pvFields.fldchipkostenstelle = If(pvTrimStrings, pvFieldsIntern._chipCostCenter.Trim, pvFieldsIntern._chipCostCenter) 'ltext
        ' The chip byte yields eight Booleans at masks 1 to 128. The last one, mask 128, is
        ' fldauswahl3kassenbon, not a chip flag.
        pvFields.fldchipnuraufwertungen = (pvFieldsIntern._chipFlags And 1) <> 0 'i8
        pvFields.fldchipnurabbuchungen = (pvFieldsIntern._chipFlags And 2) <> 0 'i8
        pvFields.fldchipnurgeloeschte = (pvFieldsIntern._chipFlags And 4) <> 0 'i8
        pvFields.fldchipnurabbuchen = (pvFieldsIntern._chipFlags And 8) <> 0 'i8
        pvFields.fldchipnurnichtabbuchen = (pvFieldsIntern._chipFlags And 16) <> 0 'i8
        pvFields.fldchipausgabechip = (pvFieldsIntern._chipFlags And 32) <> 0 'i8
        pvFields.fldchipausgabeartikel = (pvFieldsIntern._chipFlags And 64) <> 0 'i8
        pvFields.fldauswahl3kassenbon = (pvFieldsIntern._chipFlags And 128) <> 0 'i8
        ' _selection3Flags serves two groups: masks 1, 2 and 4 go to the remaining selection-3
        ' flags, and masks 8 to 128 go to Selection4Bs through Selection4Ai.
        pvFields.fldauswahl3nurkredit = (pvFieldsIntern._selection3Flags And 1) <> 0 'i8
        pvFields.fldauswahl3debit = (pvFieldsIntern._selection3Flags And 2) <> 0 'i8
        pvFields.fldauswahl3nurschankbed = (pvFieldsIntern._selection3Flags And 4) <> 0 'i8
        pvFields.Selection4Bs = (pvFieldsIntern._selection3Flags And 8) <> 0 'i8
        pvFields.Selection4Pe = (pvFieldsIntern._selection3Flags And 16) <> 0 'i8
        pvFields.Selection4Ev = (pvFieldsIntern._selection3Flags And 32) <> 0 'i8
        pvFields.Selection4Ku = (pvFieldsIntern._selection3Flags And 64) <> 0 'i8
        pvFields.Selection4Ai = (pvFieldsIntern._selection3Flags And 128) <> 0 'i8
        ' The remaining selection-4 Booleans use masks 1 to 64 of this byte. Mask 128 is not read.
        pvFields.Selection4Vw = (pvFieldsIntern._selection4Flags And 1) <> 0 'i8
        pvFields.Selection4Br = (pvFieldsIntern._selection4Flags And 2) <> 0 'i8
        pvFields.Selection4Sc = (pvFieldsIntern._selection4Flags And 4) <> 0 'i8
        pvFields.Selection4Fa = (pvFieldsIntern._selection4Flags And 8) <> 0 'i8
        pvFields.fldauswahl4umsneutr = (pvFieldsIntern._selection4Flags And 16) <> 0 'i8
        pvFields.fldauswahl4nurumsneutr = (pvFieldsIntern._selection4Flags And 32) <> 0 'i8
        pvFields.fldauswahl4nurpauschal = (pvFieldsIntern._selection4Flags And 64) <> 0 'i8
        ' The two integers are taken over directly. The sort value is not checked against any
        ' range.
        pvFields.Selection5Kind = pvFieldsIntern._selection5Kind 'i32
        pvFields.fldauswahl5kompartsort = pvFieldsIntern._selection5CompartmentSort 'i32
        pvFields.fldauswahl5kompartwe = (pvFieldsIntern._selection5CompartmentFlags And 1) <> 0 'i8
        pvFields.fldauswahl5kompartek = (pvFieldsIntern._selection5CompartmentFlags And 2) <> 0 'i8
        pvFields.fldauswahl5kompartkasse = (pvFieldsIntern._selection5CompartmentFlags And 4) <> 0 'i8
        pvFields.fldauswahl5kompartdatum = (pvFieldsIntern._selection5CompartmentFlags And 8) <> 0 'i8
        pvFields.fldauswahl5kompartmgtab = (pvFieldsIntern._selection5CompartmentFlags And 16) <> 0 'i8
        pvFields.fldauswahl5kompartsaldo = pvFieldsIntern._selection5CompartmentBalance 'float
        ' The last byte of the record gives six Booleans at masks 1 to 32.
        pvFields.Selection5GroupIn = (pvFieldsIntern._selection5Flags And 1) <> 0 'i8
        pvFields.Selection5GroupPurchase = (pvFieldsIntern._selection5Flags And 2) <> 0 'i8
        pvFields.Selection5GroupCash = (pvFieldsIntern._selection5Flags And 4) <> 0 'i8
        pvFields.fldauswahl5grafbeil = (pvFieldsIntern._selection5Flags And 8) <> 0 'i8
        pvFields.fldauswahl5diagramm = (pvFieldsIntern._selection5Flags And 16) <> 0 'i8
        pvFields.fldausgabebildschirm = (pvFieldsIntern._selection5Flags And 32) <> 0 'i8
    End Sub
    ''' <summary>
    ''' The reverse of DBtoStruct. It copies pvFields into the long-lived pvFieldsIntern and
    ''' marshals that into the caller's buffer. Strings are written untrimmed whatever pvTrimStrings
    ''' says, and each flag byte is first set to 0 and then rebuilt from its Booleans. After the
    ''' call, pvFieldsIntern keeps the written values until the next read replaces it.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        pvFieldsIntern._filterId = pvFields.fldfilterid 'filterid
        ' pvTrimStrings plays no part when writing: the text goes into its fixed-width slot
        ' exactly as it stands in pvFields.
        pvFieldsIntern._filterName = pvFields.fldfiltername 'ltext
        ' TimeOfDay is always less than one day. CInt rounds its fractional milliseconds to a
        ' whole number before storing.
        pvFieldsIntern._timeFromArray(0) = CInt(pvFields.fldzeitvon.TimeOfDay.TotalMilliseconds) 'i32
        ' Date drops the time part, so Subtract gives whole days, and a date earlier than GL_1900
        ' gives a negative count. Example: GL_1900 plus three days at 12:30 writes 45000000 and 3,
        ' which DBtoStruct turns back into the same moment.
        pvFieldsIntern._timeFromArray(1) = pvFields.fldzeitvon.Date.Subtract(GL_1900).Days
        pvFieldsIntern._timeToArray(0) = CInt(pvFields.fldzeitbis.TimeOfDay.TotalMilliseconds) 'i32
        pvFieldsIntern._timeToArray(1) = pvFields.fldzeitbis.Date.Subtract(GL_1900).Days
        ' The byte is cleared before the OR, so it holds only what the current property
        ' contributes and no bits left from an earlier record.
        pvFieldsIntern._useStartEndDate = 0
        ' The expression parses as byte Or ((-flag) And 1), because negation binds tighter than
        ' And, and And binds tighter than Or. True negates to 1 in VB, so True stores 1 and False
        ' leaves the byte 0.
        pvFieldsIntern._useStartEndDate = CByte(pvFieldsIntern._useStartEndDate Or -pvFields.fldzeitanfangendedatum And 1)
        pvFieldsIntern._weekday = pvFields.fldwochentag 'i32
        pvFieldsIntern._operator = pvFields.fldbediener 'ltext
        pvFieldsIntern._commission = pvFields.fldcommis 'ltext
        pvFieldsIntern._operatorInclusion = 0
        pvFieldsIntern._operatorInclusion = CByte(pvFieldsIntern._operatorInclusion Or -pvFields.fldbedinkluebung And 1)
        pvFieldsIntern._article = pvFields.fldartikel 'ltext
        pvFieldsIntern._articleKind = pvFields.fldartikelkz 'ltext
        pvFieldsIntern._articleKindGroup = 0
        pvFieldsIntern._articleKindGroup = CByte(pvFieldsIntern._articleKindGroup Or -pvFields.fldartikelkzgrupp And 1)
        pvFieldsIntern._merchandiseGroup = pvFields.MerchandiseGroup 'ltext
        pvFieldsIntern._ean = pvFields.fldean 'ltext
        pvFieldsIntern._table = pvFields.fldtisch 'ltext
        pvFieldsIntern._tableGroup = pvFields.fldtischgruppe 'ltext
        pvFieldsIntern._tableGroupIsGroup = 0
        pvFieldsIntern._tableGroupIsGroup = CByte(pvFieldsIntern._tableGroupIsGroup Or -pvFields.fldtischgruppegrupp And 1)
        pvFieldsIntern._receiptNumber = pvFields.ReceiptNumber 'ltext
        pvFieldsIntern._card = pvFields.fldkarte 'ltext
        pvFieldsIntern._workstation = pvFields.fldarbeitsstation 'ltext
        pvFieldsIntern._company = pvFields.fldbetrieb 'ltext
        pvFieldsIntern._storeFrom = pvFields.fldlagervon 'ltext
        pvFieldsIntern._storeTo = pvFields.fldlagerauf 'ltext
        pvFieldsIntern._ik = pvFields.fldik 'ltext
        pvFieldsIntern._ikGroup = 0
        pvFieldsIntern._ikGroup = CByte(pvFieldsIntern._ikGroup Or -pvFields.fldikgrupp And 1)
        pvFieldsIntern._price = pvFields.fldpreis 'ltext
        pvFieldsIntern._priceLevel = pvFields.fldpreisebene 'ltext
        pvFieldsIntern._cardFile = pvFields.fldkartei 'ltext
        pvFieldsIntern._room = pvFields.fldzimmer 'ltext
        pvFieldsIntern._guestNumber = pvFields.GuestNumber 'ltext
        pvFieldsIntern._hourInterval = pvFields.fldstundenintervall 'ltext
        pvFieldsIntern._selection2Kind = pvFields.Selection2Kind 'i32
        ' Cleared, then rebuilt from the two room and group Booleans. This mirrors the read of the
        ' same byte in DBtoStruct.
        pvFieldsIntern._selection2Flags = 0
        pvFieldsIntern._selection2Flags = CByte(pvFieldsIntern._selection2Flags Or -pvFields.fldauswahl2zimmergrupp And 1)
        pvFieldsIntern._selection2Flags = CByte(pvFieldsIntern._selection2Flags Or -pvFields.fldauswahl2sammeltgrupp And 2)
        pvFieldsIntern._selection2Warehouse = pvFields.fldauswahl2lager 'ltext
        pvFieldsIntern._selection2ItemFlags = 0
        pvFieldsIntern._selection2ItemFlags = CByte(pvFieldsIntern._selection2ItemFlags Or -pvFields.fldauswahl2rglsmitrgpos And 1)
        pvFieldsIntern._selection2ItemFlags = CByte(pvFieldsIntern._selection2ItemFlags Or -pvFields.fldauswahl2rglsmitnamen And 2)
        pvFieldsIntern._selection2ItemFlags = CByte(pvFieldsIntern._selection2ItemFlags Or -pvFields.fldauswahl2rgposnormal And 4)
        pvFieldsIntern._selection2ItemFlags = CByte(pvFieldsIntern._selection2ItemFlags Or -pvFields.Selection2ItemLi And 8)
        pvFieldsIntern._selection2ItemFlags = CByte(pvFieldsIntern._selection2ItemFlags Or -pvFields.Selection2ItemSr And 16)
        pvFieldsIntern._selection2BmfPath = pvFields.Selection2BmfPath 'ltext
        pvFieldsIntern._paymentTypes = pvFields.fldzahlungsarten 'ltext
        pvFieldsIntern._chipGroup = pvFields.fldchipgruppe 'ltext
        pvFieldsIntern._chipUser = pvFields.fldchipbenutzer 'ltext
        pvFieldsIntern._chipStaffNumber = pvFields.fldchippersonalnr 'ltext
        pvFieldsIntern._chipSerialNumber = pvFields.fldchipseriennr 'ltext
        pvFieldsIntern._chipPriceCategory = pvFields.fldchippreiskat 'ltext
        pvFieldsIntern._chipUserCategory = pvFields.fldchipbenutzerkat 'ltext
        pvFieldsIntern._chipCostCenter = pvFields.fldchipkostenstelle 'ltext
        ' The chip byte is rebuilt from eight Booleans, ending with fldauswahl3kassenbon, which
        ' shares this byte.
        pvFieldsIntern._chipFlags = 0
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipnuraufwertungen And 1)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipnurabbuchungen And 2)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipnurgeloeschte And 4)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipnurabbuchen And 8)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipnurnichtabbuchen And 16)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipausgabechip And 32)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldchipausgabeartikel And 64)
        pvFieldsIntern._chipFlags = CByte(pvFieldsIntern._chipFlags Or -pvFields.fldauswahl3kassenbon And 128)
        ' Rebuilt from three selection-3 Booleans followed by five selection-4 Booleans, the same
        ' pairing DBtoStruct reads back.
        pvFieldsIntern._selection3Flags = 0
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.fldauswahl3nurkredit And 1)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.fldauswahl3debit And 2)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.fldauswahl3nurschankbed And 4)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.Selection4Bs And 8)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.Selection4Pe And 16)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.Selection4Ev And 32)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.Selection4Ku And 64)
        pvFieldsIntern._selection3Flags = CByte(pvFieldsIntern._selection3Flags Or -pvFields.Selection4Ai And 128)
        pvFieldsIntern._selection4Flags = 0
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.Selection4Vw And 1)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.Selection4Br And 2)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.Selection4Sc And 4)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.Selection4Fa And 8)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.fldauswahl4umsneutr And 16)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.fldauswahl4nurumsneutr And 32)
        pvFieldsIntern._selection4Flags = CByte(pvFieldsIntern._selection4Flags Or -pvFields.fldauswahl4nurpauschal And 64)
        pvFieldsIntern._selection5Kind = pvFields.Selection5Kind 'i32
        pvFieldsIntern._selection5CompartmentSort = pvFields.fldauswahl5kompartsort 'i32
        pvFieldsIntern._selection5CompartmentFlags = 0
        pvFieldsIntern._selection5CompartmentFlags = CByte(pvFieldsIntern._selection5CompartmentFlags Or -pvFields.fldauswahl5kompartwe And 1)
        pvFieldsIntern._selection5CompartmentFlags = CByte(pvFieldsIntern._selection5CompartmentFlags Or -pvFields.fldauswahl5kompartek And 2)
        pvFieldsIntern._selection5CompartmentFlags = CByte(pvFieldsIntern._selection5CompartmentFlags Or -pvFields.fldauswahl5kompartkasse And 4)
        pvFieldsIntern._selection5CompartmentFlags = CByte(pvFieldsIntern._selection5CompartmentFlags Or -pvFields.fldauswahl5kompartdatum And 8)
        pvFieldsIntern._selection5CompartmentFlags = CByte(pvFieldsIntern._selection5CompartmentFlags Or -pvFields.fldauswahl5kompartmgtab And 16)
        pvFieldsIntern._selection5CompartmentBalance = pvFields.fldauswahl5kompartsaldo 'float
        pvFieldsIntern._selection5Flags = 0
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.Selection5GroupIn And 1)
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.Selection5GroupPurchase And 2)
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.Selection5GroupCash And 4)
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.fldauswahl5grafbeil And 8)
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.fldauswahl5diagramm And 16)
        pvFieldsIntern._selection5Flags = CByte(pvFieldsIntern._selection5Flags Or -pvFields.fldausgabebildschirm And 32)
        ' Writes the whole 1556-byte image to pPtr2. The single-record callers each allocate
        ' exactly 1556 bytes for it.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Holds the single key known to this code: key 0, with one Int32 segment for the filter id.
    ''' Keyed reads take their search value from here through VartoKB and, after status 0, receive
    ''' the found key back through KBtoVar, so it works as both input and output. The instance can
    ''' be swapped through Keys.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New FilterIdKey
        Property idx00_key0 As FilterIdKey
            Get
                Return idx00_key0_priv
            End Get
            Set(value As FilterIdKey)
                idx00_key0_priv = value
            End Set
        End Property
        Public Class FilterIdKey
            ''' <summary>
            ''' Starts at 0, so a GetEqual made before any assignment searches for filter id 0.
            ''' </summary>
            Dim sgm00_filterid_priv As Integer = 0
            Property sgm00_filterid As Integer
                Get
                    Return sgm00_filterid_priv
                End Get
                Set(value As Integer)
                    sgm00_filterid_priv = value
                End Set
            End Property
        End Class
    End Class
    ''' <summary>
    ''' The same 128 bytes go to btrOpen and to every later call on the file, so each instance
    ''' addresses its own opened file through this array. The directory calls pass Nothing instead.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' The length in bytes of every key buffer allocated here and the length sent with it. The
    ''' directory read also uses it as its buffer size. VartoKB and KBtoVar touch only the first 4
    ''' bytes.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvStBld As New Text.StringBuilder
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle
    Private pvaBt(256) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Each value goes unchanged into the key-number argument of the open call in btrOpen.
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
    ''' Added to the operation code of each read rather than sent separately. Example: btrGetEqual
    ''' with Single_Wait_Record_Lock sends 5 + 100 = 105, and btrGetNext with
    ''' Multiple_No_Wait_Record_Lock sends 6 + 400 = 406. NoRecordLock leaves the base code
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = &HC8
        Multiple_Wait_Record_Lock = &H12C
        Multiple_No_Wait_Record_Lock = &H190
    End Enum
    ''' <summary>
    ''' Sent as the key number of the unlock call in btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' PrimaryKey (0) is the only key number that VartoKB and KBtoVar act on. With NoCurrencyChange
    ''' (-1), insert and update skip KBtoVar, and reads leave Keys untouched because KBtoVar ignores
    ''' that number.
    ''' </summary>
    Public Enum KeyName
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' The starting path, used unless a constructor or DataPath replaces it. The constructors that
    ''' take a folder keep only the file name part of this value.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\zenlaviofilter.mkd"
    ''' <summary>
    ''' Read only by btrOpen, so a change takes effect at the next open and does not affect a file
    ''' that is already open.
    ''' </summary>
    Public Property DataPath As String
        Get
            Return pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Read only by btrOpen. An empty or all-space value opens without an owner buffer (a null
    ''' pointer with length 0). Anything else is sent as bytes in the default encoding, followed by
    ''' a 0 byte.
    ''' </summary>
    Public Property Owner As String
        Get
            Return pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' The input to btrSetDirectory and the output of btrGetDirectory, which overwrites it only on
    ''' status 0.
    ''' </summary>
    Public Property Directory As String
        Get
            Return pvDirectory
        End Get
        Set(value As String)
            pvDirectory = value
        End Set
    End Property
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Swapping the instance changes which key values the next keyed read sends and where KBtoVar
    ''' writes.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Applies only when DBtoStruct runs. Strings already held in Fields are not trimmed again when
    ''' this changes.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Replacing the instance moves the forwarding properties and later reads to the new object.
    ''' Handlers attached to the old instance no longer receive notifications from reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' The source for btrInsertExtended, which sizes its buffer from the length of this array. It
    ''' is Nothing until set.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' A staging copy used by both DBtoStruct and StructtoDB. Each read replaces it as a whole with
    ''' the unmarshaled record, and each write overwrites its members from pvFields.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled only by btrInsertExtended, from the Int16 left at the start of its buffer.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    Private pvStatInfo As Globals.StatInfo
    ''' <summary>
    ''' Filled by btrGetStat on status 0. A failed call leaves the values from the last successful
    ''' one.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
#Disable Warning BC42105
    ''' <summary>
    ''' Opens the file named by DataPath with operation 0. The owner name goes in the data-buffer
    ''' slot and the path in the key-buffer slot, with 255 as the key length and Mode as the key
    ''' number. Both unmanaged copies are freed right after the call, and the status is returned as
    ''' it is. The ClientId is passed on through BTRCALLID. Otherwise this matches the overload
    ''' without it.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes, ClientId As Byte()) As Short
#Enable Warning BC42105

        ' The byte count includes the appended character. For a one-byte character, the 0 written
        ' at vDataLgt - 2 lands on it. Example: a 20-byte path gives 21 bytes of vData and a
        ' vDataLgt of 22; 21 bytes are copied to offsets 0 to 20, and the terminator at offset 20
        ' follows the path directly.
        Dim vData As String = pvDataPath & Cmmn_GetChar(32)
        Dim vDataPtr As IntPtr
        Dim vDataLgt As Short
        Dim vOwner As IntPtr
        Dim vOwnerLgt As Short
        Dim vRet As Short

        vDataLgt = CShort(Text.Encoding.Default.GetByteCount(vData) + 1)
        vDataPtr = Marshal.AllocHGlobal(vDataLgt)
        ' Trim is used only for this test. A non-blank owner is sent with its spaces kept.
        If Me.pvOwnerName.Trim.Length = 0 Then
            vOwnerLgt = 0
            vOwner = IntPtr.Zero
        Else
            vOwnerLgt = CShort(Me.pvOwnerName.Length + 1)
            vOwner = Marshal.AllocHGlobal(vOwnerLgt)

            Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, vOwner, vOwnerLgt - 1)
            Cmmn_WriteByte(vOwner, vOwnerLgt - 1, 0)
        End If
        Marshal.Copy(Text.Encoding.Default.GetBytes(vData), 0, vDataPtr, vDataLgt - 1)
        Cmmn_WriteByte(vDataPtr, vDataLgt - 2, 0)
        vRet = BTRCALLID(0, pvPB, vOwner, vOwnerLgt, vDataPtr, 255, Mode, ClientId)
        ' Only a non-zero owner length means memory was allocated, so only then is it freed.
        If vOwnerLgt > 0 Then
            Marshal.FreeHGlobal(vOwner)
        End If
        Marshal.FreeHGlobal(vDataPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The same steps as the ClientId overload, sent through BTRCALL, with pvPB receiving the open
    ''' file's state on success.
    ''' </summary>
    Public Overridable Function btrOpen(Mode As OpenModes) As Short
#Enable Warning BC42105

        Dim vData As String = pvDataPath & Cmmn_GetChar(32)
        Dim vDataPtr As IntPtr
        Dim vDataLgt As Short
        Dim vOwner As IntPtr
        Dim vOwnerLgt As Short
        Dim vRet As Short

        vDataLgt = CShort(Text.Encoding.Default.GetByteCount(vData) + 1)
        vDataPtr = Marshal.AllocHGlobal(vDataLgt)
        If Me.pvOwnerName.Trim.Length = 0 Then
            vOwnerLgt = 0
            vOwner = IntPtr.Zero
        Else
            vOwnerLgt = CShort(Me.pvOwnerName.Length + 1)
            vOwner = Marshal.AllocHGlobal(vOwnerLgt)

            Marshal.Copy(Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, vOwner, vOwnerLgt - 1)
            Cmmn_WriteByte(vOwner, vOwnerLgt - 1, 0)
        End If
        Marshal.Copy(Text.Encoding.Default.GetBytes(vData), 0, vDataPtr, vDataLgt - 1)
        Cmmn_WriteByte(vDataPtr, vDataLgt - 2, 0)
        vRet = BTRCALL(0, pvPB, vOwner, vOwnerLgt, vDataPtr, 255, Mode)
        If vOwnerLgt > 0 Then
            Marshal.FreeHGlobal(vOwner)
        End If
        Marshal.FreeHGlobal(vDataPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 1, with no data or key buffer. After a successful close, pvPB no longer refers to
    ''' an open file, so further record calls need a new btrOpen.
    ''' </summary>
    Public Overridable Function btrClose(ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vRet As Short = BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The same close without a client id. Fields and Keys keep the last record's values after
    ''' closing.
    ''' </summary>
    Public Overridable Function btrClose() As Short
#Enable Warning BC42105

        Dim vRet As Short = BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Packs pvFields into a new 1556-byte buffer and sends operation 2. No key is written into the
    ''' key buffer first; on status 0 with a key number of 0 or more, KBtoVar copies the returned
    ''' key into Keys. Try/Finally frees both buffers even when StructtoDB throws, for example if
    ''' the time arrays were never created.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short

        Try
            StructtoDB(vDtaPtr)
            vRet = BTRCALLID(2, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)
            ' NoCurrencyChange (-1) and any failed status skip KBtoVar, so Keys keeps its earlier
            ' value.
            If Key_nr >= 0 AndAlso vRet = 0 Then
                KBtoVar(vKeyBuff, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(vKeyBuff)
            Marshal.FreeHGlobal(vDtaPtr)
        End Try

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The same insert through BTRCALL without a client id, with the same Keys refresh rule and the
    ''' same release of both buffers in Finally.
    ''' </summary>
    Public Overridable Function btrInsert(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short

        Try
            StructtoDB(vDtaPtr)
            vRet = BTRCALL(2, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso vRet = 0 Then
                KBtoVar(vKeyBuff, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(vKeyBuff)
            Marshal.FreeHGlobal(vDtaPtr)
        End Try

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The same flow as btrInsert, with operation 3. No key is written into the buffer beforehand,
    ''' so which record gets rewritten depends on the state held in pvPB from earlier calls.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short

        Try
            StructtoDB(vDtaPtr)
            vRet = BTRCALLID(3, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso vRet = 0 Then
                KBtoVar(vKeyBuff, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(vKeyBuff)
            Marshal.FreeHGlobal(vDtaPtr)
        End Try

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The update through BTRCALL. The data again comes only from pvFields through StructtoDB, and
    ''' Keys is refreshed only on status 0 with a key number of 0 or more.
    ''' </summary>
    Public Overridable Function btrUpdate(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short

        Try
            StructtoDB(vDtaPtr)
            vRet = BTRCALL(3, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso vRet = 0 Then
                KBtoVar(vKeyBuff, Key_nr)
            End If

        Finally
            Marshal.FreeHGlobal(vKeyBuff)
            Marshal.FreeHGlobal(vDtaPtr)
        End Try

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 4 with no buffers, so the record affected depends on the state held in pvPB.
    ''' Fields and Keys are not touched and still hold the deleted record's values afterwards.
    ''' </summary>
    Public Overridable Function btrDelete(ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vRet As Short = BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The same delete through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
#Enable Warning BC42105

        Dim vRet As Short = BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        ' NoRecordLock adds 0, so this sends plain operation 5.
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetEqual(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Seeds the key buffer from Keys through VartoKB, then sends 5 plus the lock bias. On status 0
    ''' the record lands in Fields through DBtoStruct and the returned key in Keys through KBtoVar.
    ''' On any other status both keep their old values, so callers must check the return before
    ''' using them. Example: with Keys holding filter id 17, status 0 means Fields now describes
    ''' filter 17.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        ' The largest lock value, 400, gives 405, well within Short.
        Dim vRet As Short = BTRCALLID(CShort(5 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the keyed equal read. The search value again comes only from Keys, not
    ''' from Fields.
    ''' </summary>
    Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(5 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Sends 6 plus the lock bias, with the key seeded from Keys. On success Keys receives the new
    ''' record's key, so repeated calls pass each found key back in, as long as nothing else changes
    ''' Keys in between.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. Both buffers are freed after the call whatever the status.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        ' Forwards with NoRecordLock, so operation 6 goes out unchanged.
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetNext(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Lets the caller keep one key buffer across a run of reads. On IntPtr.Zero it allocates pbKBL
    ''' bytes, seeds them from Keys and returns the pointer through KeyBuffer; later calls with that
    ''' pointer reuse whatever key the previous call left in it. The buffer is never freed here, so
    ''' the caller owns it and releases it with Marshal.FreeHGlobal. Keys is not updated in this
    ''' form.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vRet = BTRCALLID(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr, ClientId)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        Else
            ' A non-zero pointer is used as it is. VartoKB is skipped so that the key the engine
            ' wrote on the previous call is kept.
            vRet = BTRCALLID(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr, ClientId)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        End If

        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL form with the same ownership rule: a buffer allocated here outlives the call and
    ''' belongs to the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vRet = BTRCALL(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        Else
            vRet = BTRCALL(CShort(6 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        End If

        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
#Enable Warning BC42105

        ' Passes KeyBuffer ByRef through, so an allocation made by the full overload still reaches
        ' this caller.
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 7 plus the lock bias, with the same key seeding and Keys refresh as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the keyed previous read. Fields and Keys change only on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The mirror of the KeyBuffer form of btrGetNext, with code 7. A buffer allocated on
    ''' IntPtr.Zero is returned to the caller and must be freed there, and Keys stays unchanged.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vRet = BTRCALLID(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr, ClientId)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        Else
            vRet = BTRCALLID(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr, ClientId)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        End If

        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL version of the same caller-held buffer form. The caller frees the buffer, and
    ''' Keys stays as it was.
    ''' </summary>
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            vRet = BTRCALL(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        Else
            vRet = BTRCALL(CShort(7 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, KeyBuffer, pbKBL, Key_nr)

            If vRet = 0 Then
                DBtoStruct(vDtaPtr, vStructLgt)
            End If
        End If

        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
#Enable Warning BC42105

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Forwards with NoRecordLock, so 8 is sent as the operation code.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetGreater(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Sends 8 plus the lock bias, searching from the filter id in Keys. Example: with
    ''' Single_No_Wait_Record_Lock the code becomes 208. On success Fields and Keys describe the
    ''' record found.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(8 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the greater-than read, with the same copy-on-success rule.
    ''' </summary>
    Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(8 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Code 9 plus the lock bias, with the key seeded from Keys. Example: Multiple_Wait_Record_Lock
    ''' gives 309.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(9 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. Keys is overwritten with the found key only on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(9 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Code 10 plus the lock bias, seeded from Keys. On a non-zero status, for example when no
    ''' smaller key exists, Fields and Keys keep their previous values.
    ''' </summary>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(10 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the less-than read.
    ''' </summary>
    Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(10 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Code 11 plus the lock bias, with the same seeding and copy rules as the other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALLID(CShort(11 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the less-than-or-equal read.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vKeyBuff, Key_nr)
        Dim vRet As Short = BTRCALL(CShort(11 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetFirst(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Code 12 plus the lock bias. VartoKB is not called, so no search value is sent. On success
    ''' KBtoVar reads the key of the record returned, which sets Keys to that record's filter id.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALLID(CShort(12 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. It also leaves the key buffer unseeded and reads the key back only on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALL(CShort(12 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
#Enable Warning BC42105

        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Code 13 plus the lock bias, with no search key. On success Keys receives the key of the
    ''' record returned.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALLID(CShort(13 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the last-record read.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALL(CShort(13 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
            KBtoVar(vKeyBuff, Key_nr)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 15 with key number -1, using the 1556-byte data buffer as receiver. On success it
    ''' reads the record length (Int16 at 0), page size (Int16 at 2), index count (byte at 4), file
    ''' version (byte at 5) and record count (Int32 at 6) into StatInformation. Fields and Keys stay
    ''' unchanged.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALL(15, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, -1)
        If vRet = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(vDtaPtr, 0)
        End If
        If vRet = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(vDtaPtr, 2)
        End If
        If vRet = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(vDtaPtr, 4)
        End If
        If vRet = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(vDtaPtr, 5)
        End If
        If vRet = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(vDtaPtr, 6)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 17 passes Nothing for pvPB and sends the directory in the key-buffer slot as bytes
    ''' in the default encoding, with a 0 byte after them. The buffer is one byte longer than the
    ''' text, so the terminator fills the last byte, and an empty Directory sends only the
    ''' terminator.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vDirPtr As IntPtr = Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim vRet As Short
        Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, vDirPtr, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(vDirPtr, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        vRet = BTRCALLID(17, Nothing, IntPtr.Zero, 0, vDirPtr, 0, 0, ClientId)

        Marshal.FreeHGlobal(vDirPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. It too frees the unmanaged copy right after the call.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
#Enable Warning BC42105

        Dim vDirPtr As IntPtr = Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Dim vRet As Short
        Marshal.Copy(Text.Encoding.Default.GetBytes(pvDirectory), 0, vDirPtr, Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(vDirPtr, Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        vRet = BTRCALL(17, Nothing, IntPtr.Zero, 0, vDirPtr, 0, 0)

        Marshal.FreeHGlobal(vDirPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 18, with the drive number as the key number, fills a 255-byte buffer.
    ''' PtrToStringAnsi reads up to the first 0 byte, and Directory changes only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vBufptr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALLID(18, Nothing, IntPtr.Zero, 0, vBufptr, pbKBL, Disk_Drive_nr, ClientId)

        If vRet = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(vBufptr)
        End If
        Marshal.FreeHGlobal(vBufptr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. A failed call leaves Directory as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
#Enable Warning BC42105

        Dim vBufptr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short = BTRCALL(18, Nothing, IntPtr.Zero, 0, vBufptr, pbKBL, Disk_Drive_nr)

        If vRet = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(vBufptr)
        End If
        Marshal.FreeHGlobal(vBufptr)

        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 22 is given Position as its data buffer with length 4. Position must therefore
    ''' point to at least 4 bytes that the caller allocates and frees.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function

#Disable Warning BC42105
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
#Enable Warning BC42105

        ' The BTRCALL twin. The 4 bytes at Position are later read by btrGetDirectRecord.
        Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
#Enable Warning BC42105

        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Copies the 4-byte position from the memory at Position into the start of the data buffer,
    ''' which the call then fills with the record. Sends 23 plus the lock bias. The key buffer is
    ''' never read back, so Keys keeps its old value while Fields changes on status 0. Pairs with
    ''' btrGetPosition: save a position, read elsewhere, then come back to that record.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        Cmmn_WriteInt32(vDtaPtr, 0, Cmmn_ReadInt32(Position, 0))
        vRet = BTRCALLID(CShort(23 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin. Position must again point to 4 readable bytes, because Cmmn_ReadInt32
    ''' reads from it before the call.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        Cmmn_WriteInt32(vDtaPtr, 0, Cmmn_ReadInt32(Position, 0))
        vRet = BTRCALL(CShort(23 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepNext(ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepNext() As Short
#Enable Warning BC42105

        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 24 plus the lock bias, with no key buffer (IntPtr.Zero, length 0), so Keys is
    ''' never updated. Only Fields changes, and only on status 0.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALLID(CShort(24 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the next step read.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALL(CShort(24 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 27, with the Unlock value as the key number and Position as the data buffer. The
    ''' length is 4 when Position is non-zero and 0 otherwise. In VB, Nothing for an IntPtr equals
    ''' IntPtr.Zero, so the two tests agree. Example: OneRecordFromMultipleRecordLock with a pointer
    ''' to a saved position sends length 4.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vLgt As Short
        If Position = Nothing OrElse Position.Equals(IntPtr.Zero) Then vLgt = 0 Else vLgt = 4
        Return BTRCALLID(27, pvPB, Position, vLgt, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short
#Enable Warning BC42105

        Dim vLgt As Short
        If Position = Nothing OrElse Position.Equals(IntPtr.Zero) Then vLgt = 0 Else vLgt = 4
        Return BTRCALL(27, pvPB, Position, vLgt, IntPtr.Zero, 0, UnlockKey)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 30 with no buffers. Owner is not changed by this call.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId As Byte()) As Short
#Enable Warning BC42105

        Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrClearOwner() As Short
#Enable Warning BC42105

        Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepFirst(ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepFirst() As Short
#Enable Warning BC42105

        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 33 plus the lock bias, with no key buffer. Keys stays unchanged while Fields gets
    ''' the record on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALLID(CShort(33 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALL(CShort(33 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepLast(ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepLast() As Short
#Enable Warning BC42105

        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 34 plus the lock bias, with no key buffer.
    ''' </summary>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALLID(CShort(34 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALL(CShort(34 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepPrevious(ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepPrevious() As Short
#Enable Warning BC42105

        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Operation 35 plus the lock bias, the backward counterpart of btrStepNext. Keys stays
    ''' unchanged here too.
    ''' </summary>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALLID(CShort(35 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105

        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vRet As Short = BTRCALL(CShort(35 + Lock_Bias), pvPB, vDtaPtr, vStructLgt, IntPtr.Zero, 0, 0)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Sends every entry of Fields_ext in one operation 40, after VartoDB_ext has filled the
    ''' buffer. On status 0 with a key number of 0 or more, KBtoVar refreshes Keys.
    ''' ExtendedStatInfo.AmountInserted is read from offset 0 whatever the status.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId As Byte()) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short
        Dim vDtaPtr As IntPtr
        Dim vKeyBuff As IntPtr
        Dim vRet As Short

        ' Two bytes plus 1558 per entry, which is the 1556-byte record and 2 more bytes each.
        ' Example: 3 entries need 1558 * 3 + 2 = 4676 bytes. 21 entries give 32720, but 22 give
        ' 34278, and CShort then throws OverflowException before anything is allocated. A
        ' Fields_ext of Nothing throws NullReferenceException.
        vStructLgt = CShort(1558 * Me.pvFieldsExtr.Length + 2 * 1)
        vDtaPtr = Marshal.AllocHGlobal(vStructLgt)
        vKeyBuff = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(vDtaPtr)
        vRet = BTRCALLID(CShort(40), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 AndAlso vRet = 0 Then
            KBtoVar(vKeyBuff, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(vDtaPtr, 0)

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin, with the same buffer sizing and the same reading of AmountInserted after
    ''' the call.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short
        Dim vDtaPtr As IntPtr
        Dim vKeyBuff As IntPtr
        Dim vRet As Short

        vStructLgt = CShort(1558 * Me.pvFieldsExtr.Length + 2 * 1)
        vDtaPtr = Marshal.AllocHGlobal(vStructLgt)
        vKeyBuff = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(vDtaPtr)
        vRet = BTRCALL(CShort(40), pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso vRet = 0 Then
            KBtoVar(vKeyBuff, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(vDtaPtr, 0)

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId As Byte()) As Short
#Enable Warning BC42105

        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
#Disable Warning BC42105
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
#Enable Warning BC42105

        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Writes Percentage as an Int16 at offset 0 of the data buffer, then sends 44 plus the lock
    ''' bias. On success that same buffer holds the record found, which is copied to Fields. Keys is
    ''' not updated, and Percentage is sent as given with no range check.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        Cmmn_WriteInt16(vDtaPtr, 0, Percentage)
        vRet = BTRCALLID(Lock_Bias + 44, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin of the read by percentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 1556
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        Cmmn_WriteInt16(vDtaPtr, 0, Percentage)
        vRet = BTRCALL(Lock_Bias + 44, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)

        If vRet = 0 Then
            DBtoStruct(vDtaPtr, vStructLgt)
        End If

        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' Seeds the key from Keys and sends operation 45 with a 4-byte data buffer. On success the
    ''' Int16 at offset 0 becomes Percentage; otherwise Percentage keeps its incoming value. Fields
    ''' and Keys are not changed.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId As Byte()) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 4
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        VartoKB(vKeyBuff, Key_nr)
        vRet = BTRCALLID(45, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr, ClientId)
        If vRet = 0 Then
            Percentage = Cmmn_ReadInt16(vDtaPtr, 0)
        End If
        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
#Disable Warning BC42105
    ''' <summary>
    ''' The BTRCALL twin, with the same 4-byte buffer and the same rule that Percentage is set only
    ''' on status 0.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short
#Enable Warning BC42105
        Dim vStructLgt As Short = 4
        Dim vDtaPtr As IntPtr = Marshal.AllocHGlobal(vStructLgt)
        Dim vKeyBuff As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim vRet As Short
        VartoKB(vKeyBuff, Key_nr)
        vRet = BTRCALL(45, pvPB, vDtaPtr, vStructLgt, vKeyBuff, pbKBL, Key_nr)
        If vRet = 0 Then
            Percentage = Cmmn_ReadInt16(vDtaPtr, 0)
        End If
        Marshal.FreeHGlobal(vKeyBuff)
        Marshal.FreeHGlobal(vDtaPtr)
        Return vRet
    End Function
End Class
