Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class BtrieveTable16
    ''' <summary>
    ''' The record must total exactly 350 bytes. Pack:=1 leaves no gaps, CharSet Ansi makes each
    ''' Char one byte, and the SizeConst values plus the one-byte tags add up to 350. Changing one
    ''' SizeConst shifts every later offset and the total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, size:=350, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Fields from here through offset 59 carry no null-tag byte. From offset 60 on, every
        ''' value is preceded by a one-byte tag.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RecordKey As Byte()
        ''' <summary>
        ''' RecordFlag is the single byte at offset 4, right after RecordKey at 0 to 3. A
        ''' one-element ByValArray marshals as exactly one byte, the same width a plain Byte field
        ''' would take.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordFlag As Byte()
        ''' <summary>
        ''' RecordCode covers offsets 5 to 7. Every field in this leading block starts where the
        ''' previous one ends, because Pack:=1 inserts no alignment padding between the arrays.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RecordCode As Byte()
        ''' <summary>
        ''' RecordDate covers offsets 8 to 13. The 6-byte arrays in this block start at 8, 23, 38
        ''' and 54.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RecordDate As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecordSeries As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RecordMarker As Byte()
        ''' <summary>
        ''' RecordCounter covers offsets 19 to 22. A 4-byte array here is not aligned to a multiple
        ''' of 4, which Pack:=1 allows.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RecordCounter As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RecordStamp As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecordSlot As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RecordBatch As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RecordRevision As Byte()
        ''' <summary>
        ''' RecordTimestamp covers offsets 38 to 43, so RecordIndex begins at 44.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RecordTimestamp As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RecordIndex As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecordCategory As Byte()
        ''' <summary>
        ''' RecordTotal covers offsets 49 to 52, and RecordStatus takes the single byte 53.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RecordTotal As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordStatus As Byte()
        ''' <summary>
        ''' RecordReserve covers offsets 54 to 59. Its last byte is what places the first null-tag
        ''' at 60; any size change above this line moves every tag and value after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RecordReserve As Byte()
        ''' <summary>
        ''' The 17 leading arrays sum to 60 bytes (4+1+3+6+2+3+4+6+2+3+4+6+3+2+4+1+6), so this first
        ''' null-tag sits at byte offset 60, the number in its name. Each later tag likewise sits at
        ''' the offset its name carries, and a size change ahead of it moves it.
        ''' </summary>
        Friend z_060_lkwsnr_nullable As Byte 'null-tag 
        ''' <summary>
        ''' WsnrPart occupies 61 to 62, directly after its tag. Each tag and value pair takes 1 plus
        ''' SizeConst bytes, so the next tag is at 60 + 1 + 2 = 63, as its name says.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WsnrPart As Byte()
        ''' <summary>
        ''' This tag at 63 belongs to BedienerCode at 64 to 65. Each tag precedes the value it
        ''' describes and is never placed after it.
        ''' </summary>
        Friend z_063_lkbediener_nullable As Byte 'null-tag 
        ''' <summary>
        ''' With CharSet.Ansi each Char element marshals as one byte, so this 2-char code takes 2
        ''' bytes. A Unicode charset would double every Char array and move all later fields past
        ''' the 350-byte size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedienerCode() As Char
        ''' <summary>
        ''' 63 + 1 + 2 = 66. The tag is a plain Byte field, so it needs no MarshalAs attribute and
        ''' no sizing in initi.
        ''' </summary>
        Friend z_066_lkbdname_nullable As Byte 'null-tag 
        ''' <summary>
        ''' 30 Ansi chars occupy offsets 67 to 96, which puts the next tag at 97.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BdnameText() As Char
        ''' <summary>
        ''' 66 + 1 + 30 = 97. LagernrCode then fills 98 to 99, which puts the next tag at 100.
        ''' </summary>
        Friend z_097_lklagernrx_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LagernrCode() As Char
        Friend z_100_lkumvon_nullable As Byte 'null-tag 
        ''' <summary>
        ''' UmvonCode is a Byte array while its neighbours are Char arrays. CharSet.Ansi converts
        ''' only the Char arrays, so these two bytes are copied as they are, and initi has to size
        ''' this field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UmvonCode As Byte()
        Friend z_103_lkumbis_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UmbisCode As Byte()
        Friend z_106_lkgrund_nullable As Byte 'null-tag 
        ''' <summary>
        ''' GrundText fills 107 to 136, which gives 106 + 1 + 30 = 137 for the next tag. It has the
        ''' same width as BdnameText, so the two shift later offsets by the same amount if either is
        ''' resized.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend GrundText() As Char
        Friend z_137_lkinterneskonto_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend InternesKontoCode() As Char
        Friend z_140_lkuhrz_nullable As Byte 'null-tag 
        ''' <summary>
        ''' UhrzPart is 3 bytes, at 141 to 143. The next tag is therefore 144, not 143 as after the
        ''' 2-byte fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend UhrzPart As Byte()
        Friend z_144_lkpassw_nullable As Byte 'null-tag 
        ''' <summary>
        ''' PasswPart is the single byte 145, and 144 + 1 + 1 = 146 for the following tag.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PasswPart As Byte()
        Friend z_146_lkekarbez_nullable As Byte 'null-tag 
        ''' <summary>
        ''' EkarbezText fills 147 to 166 as 20 Ansi chars, so the next tag is 146 + 1 + 20 = 167.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EkarbezText() As Char
        Friend z_167_lkekbetragnetto_nullable As Byte 'null-tag 
        ''' <summary>
        ''' EkbetragPart covers 168 to 172, five raw bytes, and the next tag is 167 + 1 + 5 = 173.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend EkbetragPart As Byte()
        Friend z_173_lkvkarnr_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VkarnrPart As Byte()
        Friend z_177_lkvkarbez_nullable As Byte 'null-tag 
        ''' <summary>
        ''' VkarbezText fills 178 to 197, and 177 + 1 + 20 = 198 for the next tag.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend VkarbezText() As Char
        Friend z_198_lkvkmenge_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VkmengePart As Byte()
        Friend z_203_lkwebeleg_nullable As Byte 'null-tag 
        ''' <summary>
        ''' WebelegPart covers 204 to 209, which puts the next tag at 210.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend WebelegPart As Byte()
        Friend z_210_lkdatensatznichtverw_nullable As Byte 'null-tag 
        ''' <summary>
        ''' DatensatzNichtVerwPart is the single byte 211, so 210 + 1 + 1 = 212.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DatensatzNichtVerwPart As Byte()
        Friend z_212_lkekeinheit_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EkeinheitCode() As Char
        Friend z_215_lkekinhalt_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend EkinhaltPart As Byte()
        Friend z_221_lktextgebinde_nullable As Byte 'null-tag 
        ''' <summary>
        ''' TextgebindeText fills 222 to 231 as 10 Ansi chars, and 221 + 1 + 10 = 232.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend TextgebindeText() As Char
        Friend z_232_lkekeinhprogebinde_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EkeinhProGebindePart As Byte()
        Friend z_236_lkekme_nullable As Byte 'null-tag 
        ''' <summary>
        ''' EkmeText fills 237 to 246, and 236 + 1 + 10 = 247.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EkmeText() As Char
        Friend z_247_lkeinheitoffen_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EinheitOffenCode() As Char
        Friend z_250_lkbestandaltgebinde_nullable As Byte 'null-tag 
        ''' <summary>
        ''' This begins a group of four values sized 3, 4, 4 and 7, each with its tag. Together they
        ''' take 4 + 5 + 5 + 8 = 22 bytes, from 250 through 271.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BestAltGebindePart As Byte()
        Friend z_254_lkbestandaltganze_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestAltGanzePart As Byte()
        Friend z_259_lkbestandaltoffen_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestAltOffenPart As Byte()
        Friend z_264_lkbestandaltinkle_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestAltInklePart As Byte()
        ''' <summary>
        ''' The second group repeats the sizes 3, 4, 4 and 7, so it starts 22 bytes after the first
        ''' one, at 272, and ends at 293.
        ''' </summary>
        Friend z_272_lkbestveraendgeb_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BestVeraendGebPart As Byte()
        Friend z_276_lkbestveraendganze_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestVeraendGanzePart As Byte()
        Friend z_281_lkbestveraendoffen_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestVeraendOffenPart As Byte()
        Friend z_286_lkbestveraendinkle_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestVeraendInklePart As Byte()
        ''' <summary>
        ''' The third group starts at 272 + 22 = 294 and ends at 315. A size change in one group
        ''' moves the later groups as a unit.
        ''' </summary>
        Friend z_294_lkbestandneugebinde_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BestNeuGebindePart As Byte()
        Friend z_298_lkbestandneuganze_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestNeuGanzePart As Byte()
        Friend z_303_lkbestandneuoffen_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BestNeuOffenPart As Byte()
        Friend z_308_lkbestandneuinkle_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestNeuInklePart As Byte()
        ''' <summary>
        ''' These three 7-byte values each take 8 bytes with their tag, so their tags fall at 316,
        ''' 324 and 332, and the last value ends at 339.
        ''' </summary>
        Friend z_316_lkbestandaltinanteil_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestAltInanteilPart As Byte()
        Friend z_324_lkbestveraendinant_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestVeraendInantPart As Byte()
        Friend z_332_lkbestandneuinanteil_nullable As Byte 'null-tag 
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BestNeuInanteilPart As Byte()
        ''' <summary>
        ''' This tag sits at offset 340, and its 9 filler bytes end at 350, the declared size, so
        ''' the record has no slack for growing any field.
        ''' </summary>
        Friend z_340_filler_nullable As Byte 'null-tag 
        ''' <summary>
        ''' FillerText fills 341 to 349. As a Char array it follows the same Ansi rule as the text
        ''' fields, so its 9 chars take 9 bytes and end the record at the declared 350.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FillerText() As Char
        ''' <summary>
        ''' Array fields of a new Structure are Nothing. This sizes the Byte arrays to match their
        ''' SizeConst values before the structure is filled or marshaled.
        ''' </summary>
        Friend Sub initi()
            ' ReDim takes the upper bound, so each bound is SizeConst minus one. RecordKey(3)
            ' gives 4 bytes for SizeConst 4, and BestNeuInanteilPart(6) gives 7 for SizeConst 7.
            ' Keep both in step when resizing a field.
            ReDim RecordKey(3)
            ' An upper bound of 0 yields a one-element array, not an empty one. ReDim without
            ' Preserve allocates a fresh zero-filled array, so calling initi again clears every
            ' Byte value set earlier.
            ReDim RecordFlag(0)
            ReDim RecordCode(2)
            ReDim RecordDate(5)
            ReDim RecordSeries(1)
            ReDim RecordMarker(2)
            ReDim RecordCounter(3)
            ReDim RecordStamp(5)
            ReDim RecordSlot(1)
            ReDim RecordBatch(2)
            ReDim RecordRevision(3)
            ReDim RecordTimestamp(5)
            ReDim RecordIndex(2)
            ReDim RecordCategory(1)
            ReDim RecordTotal(3)
            ReDim RecordStatus(0)
            ReDim RecordReserve(5)
            ' The tag bytes between these fields are plain Byte values and need no ReDim. Only the
            ' Byte arrays after the first tag are sized here, in declaration order.
            ReDim WsnrPart(1)
            ReDim UmvonCode(1)
            ReDim UmbisCode(1)
            ' UhrzPart(2) yields 3 bytes for SizeConst 3. This is the only 3-byte value among the
            ' fields whose tag spacing jumps from 140 to 144.
            ReDim UhrzPart(2)
            ReDim PasswPart(0)
            ReDim EkbetragPart(4)
            ReDim VkarnrPart(2)
            ReDim VkmengePart(3)
            ReDim WebelegPart(5)
            ReDim DatensatzNichtVerwPart(0)
            ReDim EkinhaltPart(4)
            ReDim EkeinhProGebindePart(2)
            ReDim BestAltGebindePart(2)
            ReDim BestAltGanzePart(3)
            ReDim BestAltOffenPart(3)
            ' Each 7-byte Inkle and Inanteil field gets bound 6. The group of ReDims that follows
            ' mirrors the 3, 4, 4, 7 size pattern of the struct.
            ReDim BestAltInklePart(6)
            ReDim BestVeraendGebPart(2)
            ReDim BestVeraendGanzePart(3)
            ReDim BestVeraendOffenPart(3)
            ReDim BestVeraendInklePart(6)
            ReDim BestNeuGebindePart(2)
            ReDim BestNeuGanzePart(3)
            ReDim BestNeuOffenPart(3)
            ReDim BestNeuInklePart(6)
            ReDim BestAltInanteilPart(6)
            ReDim BestVeraendInantPart(6)
            ReDim BestNeuInanteilPart(6)
        End Sub 'initi
    End Structure
    Partial Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Several properties expose these under other names, such as fldlkekarnr_priv as Ekarnr,
        ''' fldlkwsnr_priv as Wsnr and fldlklagernrx_priv as LagernrText. Trace a value by its
        ''' backing field rather than by the property name.
        ''' </summary>
        Private fldlkdatum_priv As Decimal
        ''' <summary>
        ''' The numbered families with suffix 1, 2 and 3 each have their own backing fields. No
        ''' property copies one family into another, so setting Ekarnr1 leaves Ekarnr, Ekarnr2 and
        ''' Ekarnr3 untouched.
        ''' </summary>
        Private fldlksortierung_priv As Decimal
        Private fldlkekarnr_priv As Decimal
        Private fldlksort_priv As Decimal
        Private fldlkart1_priv As Decimal
        Private fldlkekarnr1_priv As Decimal
        Private fldlkdatum1_priv As Decimal
        Private fldlksort1_priv As Decimal
        Private fldlklagernrnum2_priv As Decimal
        Private fldlkekarnr2_priv As Decimal
        Private fldlkdatum2_priv As Decimal
        Private fldlksort2_priv As Decimal
        Private fldlkekarnr3_priv As Decimal
        Private fldlklagernrnum3_priv As Decimal
        Private fldlkdatum3_priv As Decimal
        Private fldlksortierung3_priv As Decimal
        Private fldlksort3_priv As Decimal
        Private fldlkwsnr_priv As Decimal
        ''' <summary>
        ''' The String fields hold whatever length is assigned. Nothing in this class trims or pads
        ''' them to a fixed width.
        ''' </summary>
        Private fldlkbediener_priv As String
        Private fldlkbdname_priv As String
        Private fldlklagernrx_priv As String
        Private fldlkumvon_priv As Decimal
        Private fldlkumbis_priv As Decimal
        Private fldlkgrund_priv As String
        Private fldlkinterneskonto_priv As String
        Private fldlkuhrz_priv As Decimal
        Private fldlkpassw_priv As Decimal
        ''' <summary>
        ''' fldlkekarbez_priv is a String, and the fields around it are Decimals. Each property
        ''' below keeps the type of its backing field.
        ''' </summary>
        Private fldlkekarbez_priv As String
        Private fldlkekbetragnetto_priv As Decimal
        Private fldlkvkarnr_priv As Decimal
        Private fldlkvkarbez_priv As String
        Private fldlkvkmenge_priv As Decimal
        Private fldlkwebeleg_priv As Decimal
        Private fldlkdatensatznichtverw_priv As Decimal
        Private fldlkekeinheit_priv As String
        Private fldlkekinhalt_priv As Decimal
        Private fldlktextgebinde_priv As String
        Private fldlkekeinhprogebinde_priv As Decimal
        Private fldlkekme_priv As String
        Private fldlkeinheitoffen_priv As String
        Private fldlkbestandaltgebinde_priv As Decimal
        Private fldlkbestandaltganze_priv As Decimal
        Private fldlkbestandaltoffen_priv As Decimal
        Private fldlkbestandaltinkle_priv As Decimal
        Private fldlkbestveraendgeb_priv As Decimal
        Private fldlkbestveraendganze_priv As Decimal
        Private fldlkbestveraendoffen_priv As Decimal
        Private fldlkbestveraendinkle_priv As Decimal
        Private fldlkbestandneugebinde_priv As Decimal
        Private fldlkbestandneuganze_priv As Decimal
        Private fldlkbestandneuoffen_priv As Decimal
        Private fldlkbestandneuinkle_priv As Decimal
        Private fldlkbestandaltinanteil_priv As Decimal
        Private fldlkbestveraendinant_priv As Decimal
        Private fldlkbestandneuinanteil_priv As Decimal
        ''' <summary>
        ''' fldfiller_priv is set to String.Empty in New like the other Strings.
        ''' </summary>
        Private fldfiller_priv As String

        ''' <summary>
        ''' The setters below raise this after storing a changed value. Assigning a value equal to
        ''' the stored one raises nothing.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Every Decimal starts at 0 and every String at String.Empty, so a freshly built object
        ''' hands bound controls no Nothing values.
        ''' </summary>
        Public Sub New()
            ' A Decimal field already starts at 0 in a new object, so these Decimal assignments
            ' restate the default value. Convert.ToDecimal(0) gives the same value as a literal
            ' 0D.
            fldlkdatum_priv = Convert.ToDecimal(0)
            fldlksortierung_priv = Convert.ToDecimal(0)
            fldlkekarnr_priv = Convert.ToDecimal(0)
            fldlksort_priv = Convert.ToDecimal(0)
            fldlkart1_priv = Convert.ToDecimal(0)
            fldlkekarnr1_priv = Convert.ToDecimal(0)
            fldlkdatum1_priv = Convert.ToDecimal(0)
            fldlksort1_priv = Convert.ToDecimal(0)
            fldlklagernrnum2_priv = Convert.ToDecimal(0)
            fldlkekarnr2_priv = Convert.ToDecimal(0)
            fldlkdatum2_priv = Convert.ToDecimal(0)
            fldlksort2_priv = Convert.ToDecimal(0)
            fldlkekarnr3_priv = Convert.ToDecimal(0)
            fldlklagernrnum3_priv = Convert.ToDecimal(0)
            fldlkdatum3_priv = Convert.ToDecimal(0)
            fldlksortierung3_priv = Convert.ToDecimal(0)
            fldlksort3_priv = Convert.ToDecimal(0)
            fldlkwsnr_priv = Convert.ToDecimal(0)
            ' Unlike Decimals, String fields would start as Nothing. These String.Empty lines are
            ' the ones that actually change the starting state.
            fldlkbediener_priv = String.Empty
            fldlkbdname_priv = String.Empty
            fldlklagernrx_priv = String.Empty
            fldlkumvon_priv = Convert.ToDecimal(0)
            fldlkumbis_priv = Convert.ToDecimal(0)
            fldlkgrund_priv = String.Empty
            fldlkinterneskonto_priv = String.Empty
            fldlkuhrz_priv = Convert.ToDecimal(0)
            fldlkpassw_priv = Convert.ToDecimal(0)
            fldlkekarbez_priv = String.Empty
            fldlkekbetragnetto_priv = Convert.ToDecimal(0)
            fldlkvkarnr_priv = Convert.ToDecimal(0)
            fldlkvkarbez_priv = String.Empty
            fldlkvkmenge_priv = Convert.ToDecimal(0)
            fldlkwebeleg_priv = Convert.ToDecimal(0)
            fldlkdatensatznichtverw_priv = Convert.ToDecimal(0)
            fldlkekeinheit_priv = String.Empty
            fldlkekinhalt_priv = Convert.ToDecimal(0)
            fldlktextgebinde_priv = String.Empty
            fldlkekeinhprogebinde_priv = Convert.ToDecimal(0)
            fldlkekme_priv = String.Empty
            fldlkeinheitoffen_priv = String.Empty
            fldlkbestandaltgebinde_priv = Convert.ToDecimal(0)
            fldlkbestandaltganze_priv = Convert.ToDecimal(0)
            fldlkbestandaltoffen_priv = Convert.ToDecimal(0)
            fldlkbestandaltinkle_priv = Convert.ToDecimal(0)
            fldlkbestveraendgeb_priv = Convert.ToDecimal(0)
            fldlkbestveraendganze_priv = Convert.ToDecimal(0)
            fldlkbestveraendoffen_priv = Convert.ToDecimal(0)
            fldlkbestveraendinkle_priv = Convert.ToDecimal(0)
            fldlkbestandneugebinde_priv = Convert.ToDecimal(0)
            fldlkbestandneuganze_priv = Convert.ToDecimal(0)
            fldlkbestandneuoffen_priv = Convert.ToDecimal(0)
            fldlkbestandneuinkle_priv = Convert.ToDecimal(0)
            fldlkbestandaltinanteil_priv = Convert.ToDecimal(0)
            fldlkbestveraendinant_priv = Convert.ToDecimal(0)
            fldlkbestandneuinanteil_priv = Convert.ToDecimal(0)
            fldfiller_priv = String.Empty
        End Sub

        ''' <summary>
        ''' Each property follows the same order: compare, store, then notify with its own name. A
        ''' listener that reads the property during the notification therefore already sees the new
        ''' value.
        ''' </summary>
        Public Property fldlkdatum() As Decimal
            Get
                ' The getter returns the backing field directly, with no conversion or defaulting.
                Return fldlkdatum_priv
            End Get
            Set(value As Decimal)
                ' Decimal equality ignores scale, so setting 1.00 over a stored 1.0 counts as
                ' unchanged. The old scale stays and no notification is raised.
                If fldlkdatum_priv <> value Then
                    fldlkdatum_priv = value
                    ' The name is passed as a literal string. A compile-time rename of the
                    ' property will not update it, so the text must be changed by hand to match.
                    OnPropertyChanged("fldlkdatum")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Here the public name equals the backing field name without the _priv suffix, unlike
        ''' Ekarnr. fldlksortierung and fldlksort below are two separate values.
        ''' </summary>
        Public Property fldlksortierung() As Decimal
            Get
                Return fldlksortierung_priv
            End Get
            Set(value As Decimal)
                ' The Decimal <> test treats any numeric difference as a change, so 0.0001 over 0
                ' stores the new value and notifies.
                If fldlksortierung_priv <> value Then
                    fldlksortierung_priv = value
                    OnPropertyChanged("fldlksortierung")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The public name differs from the backing field, and the string passed to
        ''' OnPropertyChanged is the property name, Ekarnr, not the field name. Keep the two equal
        ''' when renaming, since data binding matches notifications by property name.
        ''' </summary>
        Public Property Ekarnr() As Decimal
            Get
                Return fldlkekarnr_priv
            End Get
            Set(value As Decimal)
                If fldlkekarnr_priv <> value Then
                    fldlkekarnr_priv = value
                    OnPropertyChanged("Ekarnr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldlksort is backed by fldlksort_priv, which is independent of fldlksortierung_priv.
        ''' </summary>
        Public Property fldlksort() As Decimal
            Get
                Return fldlksort_priv
            End Get
            Set(value As Decimal)
                If fldlksort_priv <> value Then
                    fldlksort_priv = value
                    OnPropertyChanged("fldlksort")
                End If
            End Set
        End Property

        Public Property fldlkart1() As Decimal
            Get
                Return fldlkart1_priv
            End Get
            Set(value As Decimal)
                If fldlkart1_priv <> value Then
                    fldlkart1_priv = value
                    OnPropertyChanged("fldlkart1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ekarnr1 notifies under its own name, Ekarnr1, so listeners bound to Ekarnr see no event
        ''' when only this value changes.
        ''' </summary>
        Public Property Ekarnr1() As Decimal
            Get
                Return fldlkekarnr1_priv
            End Get
            Set(value As Decimal)
                If fldlkekarnr1_priv <> value Then
                    fldlkekarnr1_priv = value
                    OnPropertyChanged("Ekarnr1")
                End If
            End Set
        End Property

        Public Property fldlkdatum1() As Decimal
            Get
                Return fldlkdatum1_priv
            End Get
            Set(value As Decimal)
                If fldlkdatum1_priv <> value Then
                    fldlkdatum1_priv = value
                    OnPropertyChanged("fldlkdatum1")
                End If
            End Set
        End Property

        Public Property fldlksort1() As Decimal
            Get
                Return fldlksort1_priv
            End Get
            Set(value As Decimal)
                If fldlksort1_priv <> value Then
                    fldlksort1_priv = value
                    OnPropertyChanged("fldlksort1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' LagernrNum2 is a Decimal, kept apart from the String LagernrText and from LagernrNum3.
        ''' </summary>
        Public Property LagernrNum2() As Decimal
            Get
                Return fldlklagernrnum2_priv
            End Get
            Set(value As Decimal)
                If fldlklagernrnum2_priv <> value Then
                    fldlklagernrnum2_priv = value
                    OnPropertyChanged("LagernrNum2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ekarnr2 is backed by fldlkekarnr2_priv and follows the same compare, store and notify
        ''' order as the other setters.
        ''' </summary>
        Public Property Ekarnr2() As Decimal
            Get
                Return fldlkekarnr2_priv
            End Get
            Set(value As Decimal)
                If fldlkekarnr2_priv <> value Then
                    fldlkekarnr2_priv = value
                    OnPropertyChanged("Ekarnr2")
                End If
            End Set
        End Property

        Public Property fldlkdatum2() As Decimal
            Get
                Return fldlkdatum2_priv
            End Get
            Set(value As Decimal)
                If fldlkdatum2_priv <> value Then
                    fldlkdatum2_priv = value
                    OnPropertyChanged("fldlkdatum2")
                End If
            End Set
        End Property

        Public Property fldlksort2() As Decimal
            Get
                Return fldlksort2_priv
            End Get
            Set(value As Decimal)
                If fldlksort2_priv <> value Then
                    fldlksort2_priv = value
                    OnPropertyChanged("fldlksort2")
                End If
            End Set
        End Property

        Public Property Ekarnr3() As Decimal
            Get
                Return fldlkekarnr3_priv
            End Get
            Set(value As Decimal)
                If fldlkekarnr3_priv <> value Then
                    fldlkekarnr3_priv = value
                    OnPropertyChanged("Ekarnr3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' LagernrNum3 is backed by fldlklagernrnum3_priv. Setting it does not touch LagernrNum2.
        ''' </summary>
        Public Property LagernrNum3() As Decimal
            Get
                Return fldlklagernrnum3_priv
            End Get
            Set(value As Decimal)
                If fldlklagernrnum3_priv <> value Then
                    fldlklagernrnum3_priv = value
                    OnPropertyChanged("LagernrNum3")
                End If
            End Set
        End Property

        Public Property fldlkdatum3() As Decimal
            Get
                Return fldlkdatum3_priv
            End Get
            Set(value As Decimal)
                If fldlkdatum3_priv <> value Then
                    fldlkdatum3_priv = value
                    OnPropertyChanged("fldlkdatum3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldlksortierung3 is independent of fldlksortierung. Only the number suffix tells the two
        ''' apart.
        ''' </summary>
        Public Property fldlksortierung3() As Decimal
            Get
                Return fldlksortierung3_priv
            End Get
            Set(value As Decimal)
                If fldlksortierung3_priv <> value Then
                    fldlksortierung3_priv = value
                    OnPropertyChanged("fldlksortierung3")
                End If
            End Set
        End Property

        Public Property fldlksort3() As Decimal
            Get
                Return fldlksort3_priv
            End Get
            Set(value As Decimal)
                If fldlksort3_priv <> value Then
                    fldlksort3_priv = value
                    OnPropertyChanged("fldlksort3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Wsnr is backed by fldlkwsnr_priv and raises the notification under the name Wsnr, not
        ''' fldlkwsnr.
        ''' </summary>
        Public Property Wsnr() As Decimal
            Get
                Return fldlkwsnr_priv
            End Get
            Set(value As Decimal)
                If fldlkwsnr_priv <> value Then
                    fldlkwsnr_priv = value
                    OnPropertyChanged("Wsnr")
                End If
            End Set
        End Property

        Public Property fldlkbediener() As String
            Get
                Return fldlkbediener_priv
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and String.Empty as equal. Assigning Nothing
                ' to an empty field therefore stores nothing and raises no notification, but
                ' assigning Nothing over a non-empty value does store Nothing.
                If fldlkbediener_priv <> value Then
                    fldlkbediener_priv = value
                    OnPropertyChanged("fldlkbediener")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bdname follows the same String comparison rule as fldlkbediener. Setting "" or Nothing
        ''' right after construction is a no-op and raises nothing.
        ''' </summary>
        Public Property Bdname() As String
            Get
                Return fldlkbdname_priv
            End Get
            Set(value As String)
                If fldlkbdname_priv <> value Then
                    fldlkbdname_priv = value
                    OnPropertyChanged("Bdname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This property is backed by the String fldlklagernrx_priv. It is separate from the
        ''' Decimal properties LagernrNum2 and LagernrNum3, and setting one does not change the
        ''' others.
        ''' </summary>
        Public Property LagernrText() As String
            Get
                Return fldlklagernrx_priv
            End Get
            Set(value As String)
                If fldlklagernrx_priv <> value Then
                    fldlklagernrx_priv = value
                    OnPropertyChanged("LagernrText")
                End If
            End Set
        End Property

        Public Property fldlkumvon() As Decimal
            Get
                Return fldlkumvon_priv
            End Get
            Set(value As Decimal)
                If fldlkumvon_priv <> value Then
                    fldlkumvon_priv = value
                    OnPropertyChanged("fldlkumvon")
                End If
            End Set
        End Property

        Public Property fldlkumbis() As Decimal
            Get
                Return fldlkumbis_priv
            End Get
            Set(value As Decimal)
                If fldlkumbis_priv <> value Then
                    fldlkumbis_priv = value
                    OnPropertyChanged("fldlkumbis")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Grund is backed by fldlkgrund_priv. A value that differs only in letter case, such as
        ''' "a" over "A", counts as a change under the default binary comparison and notifies.
        ''' </summary>
        Public Property Grund() As String
            Get
                Return fldlkgrund_priv
            End Get
            Set(value As String)
                If fldlkgrund_priv <> value Then
                    fldlkgrund_priv = value
                    OnPropertyChanged("Grund")
                End If
            End Set
        End Property

        Public Property fldlkinterneskonto() As String
            Get
                Return fldlkinterneskonto_priv
            End Get
            Set(value As String)
                If fldlkinterneskonto_priv <> value Then
                    fldlkinterneskonto_priv = value
                    OnPropertyChanged("fldlkinterneskonto")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uhrz is held as a Decimal, so any text or time form a caller uses has to be converted
        ''' before it is assigned here.
        ''' </summary>
        Public Property Uhrz() As Decimal
            Get
                Return fldlkuhrz_priv
            End Get
            Set(value As Decimal)
                If fldlkuhrz_priv <> value Then
                    fldlkuhrz_priv = value
                    OnPropertyChanged("Uhrz")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Passw is backed by the Decimal fldlkpassw_priv and is stored and returned as a number.
        ''' </summary>
        Public Property Passw() As Decimal
            Get
                Return fldlkpassw_priv
            End Get
            Set(value As Decimal)
                If fldlkpassw_priv <> value Then
                    fldlkpassw_priv = value
                    OnPropertyChanged("Passw")
                End If
            End Set
        End Property

        Public Property Ekarbez() As String
            Get
                Return fldlkekarbez_priv
            End Get
            Set(value As String)
                If fldlkekarbez_priv <> value Then
                    fldlkekarbez_priv = value
                    OnPropertyChanged("Ekarbez")
                End If
            End Set
        End Property

        ''' <summary>
        ''' New already stores 0, so setting fldlkekbetragnetto to 0 on a fresh object raises no
        ''' notification. A listener that needs a first event has to read the value itself.
        ''' </summary>
        Public Property fldlkekbetragnetto() As Decimal
            Get
                Return fldlkekbetragnetto_priv
            End Get
            Set(value As Decimal)
                If fldlkekbetragnetto_priv <> value Then
                    fldlkekbetragnetto_priv = value
                    OnPropertyChanged("fldlkekbetragnetto")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Vkarnr is backed by fldlkvkarnr_priv. Its name differs from the field's, so bind to
        ''' Vkarnr.
        ''' </summary>
        Public Property Vkarnr() As Decimal
            Get
                Return fldlkvkarnr_priv
            End Get
            Set(value As Decimal)
                If fldlkvkarnr_priv <> value Then
                    fldlkvkarnr_priv = value
                    OnPropertyChanged("Vkarnr")
                End If
            End Set
        End Property

        Public Property Vkarbez() As String
            Get
                Return fldlkvkarbez_priv
            End Get
            Set(value As String)
                If fldlkvkarbez_priv <> value Then
                    fldlkvkarbez_priv = value
                    OnPropertyChanged("Vkarbez")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Vkmenge notifies under the name Vkmenge. Assigning 3 over a stored 3 raises nothing.
        ''' </summary>
        Public Property Vkmenge() As Decimal
            Get
                Return fldlkvkmenge_priv
            End Get
            Set(value As Decimal)
                If fldlkvkmenge_priv <> value Then
                    fldlkvkmenge_priv = value
                    OnPropertyChanged("Vkmenge")
                End If
            End Set
        End Property

        Public Property fldlkwebeleg() As Decimal
            Get
                Return fldlkwebeleg_priv
            End Get
            Set(value As Decimal)
                If fldlkwebeleg_priv <> value Then
                    fldlkwebeleg_priv = value
                    OnPropertyChanged("fldlkwebeleg")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldlkdatensatznichtverw is a Decimal, so any nonzero value is stored as a number, not as
        ''' a Boolean.
        ''' </summary>
        Public Property fldlkdatensatznichtverw() As Decimal
            Get
                Return fldlkdatensatznichtverw_priv
            End Get
            Set(value As Decimal)
                If fldlkdatensatznichtverw_priv <> value Then
                    fldlkdatensatznichtverw_priv = value
                    OnPropertyChanged("fldlkdatensatznichtverw")
                End If
            End Set
        End Property

        Public Property fldlkekeinheit() As String
            Get
                Return fldlkekeinheit_priv
            End Get
            Set(value As String)
                If fldlkekeinheit_priv <> value Then
                    fldlkekeinheit_priv = value
                    OnPropertyChanged("fldlkekeinheit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldlkekinhalt uses the same pattern as the rest: only a value that differs from the
        ''' stored one is stored and reported.
        ''' </summary>
        Public Property fldlkekinhalt() As Decimal
            Get
                Return fldlkekinhalt_priv
            End Get
            Set(value As Decimal)
                If fldlkekinhalt_priv <> value Then
                    fldlkekinhalt_priv = value
                    OnPropertyChanged("fldlkekinhalt")
                End If
            End Set
        End Property
    End Class

End Class
