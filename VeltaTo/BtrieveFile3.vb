' Exposes each column of one record buffer, pvFields, as a read/write property, and sets up where
' the data file lives and whether strings are trimmed. Each getter and setter goes straight to the
' pvFields member named in its body, with no conversion, validation or trimming, so callers and
' the other members of this partial class see the same values. Every constructor ends by calling
' pvFieldsIntern.initi. The constructors that take a path first rebuild pvDataPath from the
' caller's directory plus the default file name. The other fields (position block, key length,
' scratch arrays, pointers, handle and status structures) are per-instance state kept for the
' class's other members.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports lyCltDBS.RecordBinary
Imports lyCltDBS.BtrieveBase
Imports lyCltDBS.BtrieveProperty
Imports lyCltDBS.BtrieveOperation
Imports lyCltDBS.BtrieveResult
Imports VeltaTo.Utilities

Partial Public Class BtrieveFile3

    ''' <summary>
    ''' A VB array bound is the upper index, so this holds 128 bytes, the size of a Btrieve position
    ''' block. Because it is an instance field, each BtrieveFile3 object owns its own block.
    ''' </summary>
    Private _positionBlock(127) As Byte
    ''' <summary>
    ''' Starts at 255. It is declared Int16, so any value assigned later must stay within
    ''' -32768..32767 or the assignment overflows.
    ''' </summary>
    Private _keyBufferLength As System.Int16 = 255

''' <summary>
''' Created together with the instance rather than inside any method call.
''' </summary>
Private _stringBuilder As New StringBuilder
''' <summary>
''' IntPtr fields start as IntPtr.Zero until something assigns them.
''' </summary>
Private pvPtr As IntPtr
Private pvPtr2 As IntPtr
''' <summary>
''' GCHandle is a structure, and its default value is not allocated (IsAllocated is False) until
''' GCHandle.Alloc is assigned to it.
''' </summary>
Private _gcHandle As GCHandle
''' <summary>
''' Upper bound 168 gives a buffer of 169 bytes, indexes 0..168.
''' </summary>
Private _byteBuffer(168) As Byte
''' <summary>
''' This array and the four below each have upper bound 0, so each holds exactly one element of its
''' type: 2, 4, 8, 4 and 8 bytes respectively.
''' </summary>
Private _ushortBuffer(0) As UShort
Private _uintBuffer(0) As UInt32
Private _ulongBuffer(0) As UInt64
Private _floatBuffer(0) As Single
Private _doubleBuffer(0) As Double
''' <summary>
''' Only the file-name part of this default survives the constructors that take a path. They put it
''' under the caller's directory and drop the directory given here.
''' </summary>
Private pvDataPath As String = "k:\testkassedemo\psql\kafasql.mkd"
''' <summary>
''' Starts as String.Empty, not Nothing, like pvOwnerName below.
''' </summary>
Private pvDirectory As String = String.Empty
Private pvOwnerName As String = String.Empty
''' <summary>
''' Created by its initialiser, so the key structure exists before any constructor body runs.
''' </summary>
Private pvKeys As KeysStruct = New KeysStruct
''' <summary>
''' Stays False unless a constructor that takes Trim_Strings sets it. None of the property accessors
''' in this file read it.
''' </summary>
Private pvTrimStrings As Boolean = False
''' <summary>
''' The single record that every property below reads and writes. VB runs field initialisers before
''' the constructor body, so the object exists as soon as the instance does.
''' </summary>
Private pvFields As FieldsClass = New FieldsClass
''' <summary>
''' Declared without bounds, so it is Nothing until an array is assigned to it.
''' </summary>
Private pvFieldsExtr() As FieldsClass
''' <summary>
''' Declared without New. Each constructor calls initi on it as its final step.
''' </summary>
Private pvFieldsIntern As FieldsClass_priv
''' <summary>
''' Status structures from lybtrcom.Globals, one of each kept per instance.
''' </summary>
Private pvStatExt As lybtrcom.Globals.StatExtended
Private pvStatInfo As lybtrcom.Globals.StatInfo


    ''' <summary>
    ''' Keeps the default pvDataPath and leaves pvTrimStrings False. Its only action is to
    ''' initialise pvFieldsIntern.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, except that it records the trimming choice before
    ''' initialising pvFieldsIntern.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' GetFileName reads pvDataPath after its initialiser has run, so it always sees the default
    ''' path here. The caller's directory goes in front of that name: "D:\data" gives
    ''' "D:\data\kafasql.mkd", and "D:\data\" gives the same, because Path.Combine adds no second
    ''' separator. An empty DataPath leaves just the file name. Nothing makes Path.Combine throw
    ''' ArgumentNullException before initi is reached.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Builds the path exactly as the one-argument path constructor does, then records the trimming
    ''' choice. A Nothing DataPath throws at Path.Combine, so neither pvTrimStrings nor
    ''' pvFieldsIntern is touched.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub


    ''' <summary>
    ''' String properties hand back whatever pvFields holds for that member. No trimming or padding
    ''' happens in the accessor, whatever pvTrimStrings is set to.
    ''' </summary>
    Public Property fldfakey() As String
        Get
            Return pvFields.fldfakey
        End Get
        Set(ByVal value As String)
            ' The setter passes the value on unchanged, including Nothing. What happens to it
            ' after that is up to the pvFields member.
            pvFields.fldfakey = value
        End Set
    End Property
    Public Property fldfaname() As String
        Get
            Return pvFields.fldfaname
        End Get
        Set(ByVal value As String)
            pvFields.fldfaname = value
        End Set
    End Property
    ''' <summary>
    ''' Numeric columns are exposed as Decimal, and the property adds no rounding or range check.
    ''' Any limit or conversion comes from the type of the pvFields member behind it.
    ''' </summary>
    Public Property fldfaanzuser() As Decimal
        Get
            Return pvFields.fldfaanzuser
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaanzuser = value
        End Set
    End Property
    ''' <summary>
    ''' The setter takes a ByVal Decimal, so an Integer argument widens implicitly. A Double
    ''' argument needs an explicit CDec under Option Strict On.
    ''' </summary>
    Public Property fldfaanzkassen() As Decimal
        Get
            Return pvFields.fldfaanzkassen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaanzkassen = value
        End Set
    End Property
    ''' <summary>
    ''' The property name matches its pvFields member name here, as it does for every property in
    ''' this file except three.
    ''' </summary>
    Public Property fldfalizenznr6() As Decimal
        Get
            Return pvFields.fldfalizenznr6
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfalizenznr6 = value
        End Set
    End Property
    Public Property fldfaablaufdatum() As Decimal
        Get
            Return pvFields.fldfaablaufdatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaablaufdatum = value
        End Set
    End Property
    ''' <summary>
    ''' Reading a property only returns the pvFields member, so calling a getter any number of times
    ''' never changes the record.
    ''' </summary>
    Public Property fldfademoversion() As Decimal
        Get
            Return pvFields.fldfademoversion
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfademoversion = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike fldfalizenznr6 above, which is Decimal, this similarly named property is a String.
    ''' Copying one into the other needs an explicit conversion.
    ''' </summary>
    Public Property fldfalizenznr12() As String
        Get
            Return pvFields.fldfalizenznr12
        End Get
        Set(ByVal value As String)
            pvFields.fldfalizenznr12 = value
        End Set
    End Property
    Public Property fldfaort() As String
        Get
            Return pvFields.fldfaort
        End Get
        Set(ByVal value As String)
            pvFields.fldfaort = value
        End Set
    End Property
    Public Property fldfastaat() As String
        Get
            Return pvFields.fldfastaat
        End Get
        Set(ByVal value As String)
            pvFields.fldfastaat = value
        End Set
    End Property
    ''' <summary>
    ''' Plain String pass-through like fldfaort and fldfastaat above. Nothing here ties these three
    ''' values together.
    ''' </summary>
    Public Property fldfabetrieb() As String
        Get
            Return pvFields.fldfabetrieb
        End Get
        Set(ByVal value As String)
            pvFields.fldfabetrieb = value
        End Set
    End Property
    ''' <summary>
    ''' From here the many module properties follow one pattern: a Decimal passed straight to the
    ''' pvFields member of the same name. Adding a column therefore needs the member in FieldsClass
    ''' as well as one more pair of accessors here, or this file will not compile.
    ''' </summary>
    Public Property fldfamodullagerbasis() As Decimal
        Get
            Return pvFields.fldfamodullagerbasis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodullagerbasis = value
        End Set
    End Property
    Public Property fldfamodullagerkontr() As Decimal
        Get
            Return pvFields.fldfamodullagerkontr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodullagerkontr = value
        End Set
    End Property
    Public Property fldfamodullagereinkauf() As Decimal
        Get
            Return pvFields.fldfamodullagereinkauf
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodullagereinkauf = value
        End Set
    End Property
    Public Property fldfamoduletiketten() As Decimal
        Get
            Return pvFields.fldfamoduletiketten
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamoduletiketten = value
        End Set
    End Property
    Public Property fldfamodulmobileinv() As Decimal
        Get
            Return pvFields.fldfamodulmobileinv
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulmobileinv = value
        End Set
    End Property
    Public Property fldfamodulimportlief() As Decimal
        Get
            Return pvFields.fldfamodulimportlief
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulimportlief = value
        End Set
    End Property
    Public Property fldfamodulpck() As Decimal
        Get
            Return pvFields.fldfamodulpck
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulpck = value
        End Set
    End Property
    Public Property fldfamodulschank() As Decimal
        Get
            Return pvFields.fldfamodulschank
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulschank = value
        End Set
    End Property
    ''' <summary>
    ''' Properties sharing a name prefix, such as the sc_ group starting here, are still independent
    ''' pvFields members. Setting one never changes another.
    ''' </summary>
    Public Property fldfamodulsc_anschl() As Decimal
        Get
            Return pvFields.fldfamodulsc_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_anschl = value
        End Set
    End Property
    Public Property fldfamodulsc_walla() As Decimal
        Get
            Return pvFields.fldfamodulsc_walla
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_walla = value
        End Set
    End Property
    Public Property fldfamodulsc_noris() As Decimal
        Get
            Return pvFields.fldfamodulsc_noris
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_noris = value
        End Set
    End Property
    Public Property fldfamodulsc_hartek1() As Decimal
        Get
            Return pvFields.fldfamodulsc_hartek1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_hartek1 = value
        End Set
    End Property
    Public Property fldfamodulsc_hartekalt() As Decimal
        Get
            Return pvFields.fldfamodulsc_hartekalt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_hartekalt = value
        End Set
    End Property
    Public Property fldfamodulsc_hartek2() As Decimal
        Get
            Return pvFields.fldfamodulsc_hartek2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_hartek2 = value
        End Set
    End Property
    Public Property fldfamodulsc_elresta() As Decimal
        Get
            Return pvFields.fldfamodulsc_elresta
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_elresta = value
        End Set
    End Property
    Public Property fldfamodulsc_news() As Decimal
        Get
            Return pvFields.fldfamodulsc_news
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_news = value
        End Set
    End Property
    Public Property fldfamodulsc_gruber() As Decimal
        Get
            Return pvFields.fldfamodulsc_gruber
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_gruber = value
        End Set
    End Property
    Public Property fldfamodulsc_e8() As Decimal
        Get
            Return pvFields.fldfamodulsc_e8
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_e8 = value
        End Set
    End Property
    Public Property fldfamodulsc_e9() As Decimal
        Get
            Return pvFields.fldfamodulsc_e9
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_e9 = value
        End Set
    End Property
    Public Property fldfamodulsc_tbtalt() As Decimal
        Get
            Return pvFields.fldfamodulsc_tbtalt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_tbtalt = value
        End Set
    End Property
    Public Property fldfamodulsc_tbt() As Decimal
        Get
            Return pvFields.fldfamodulsc_tbt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_tbt = value
        End Set
    End Property
    Public Property fldfamodulsc_addimat() As Decimal
        Get
            Return pvFields.fldfamodulsc_addimat
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_addimat = value
        End Set
    End Property
    Public Property fldfamodulsc_melitta() As Decimal
        Get
            Return pvFields.fldfamodulsc_melitta
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_melitta = value
        End Set
    End Property
    Public Property fldfamodulsc_din66019() As Decimal
        Get
            Return pvFields.fldfamodulsc_din66019
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsc_din66019 = value
        End Set
    End Property
    ''' <summary>
    ''' The chip group uses the same one-member-per-property pattern. fldfamodulchip and
    ''' fldfamodulchip_anschl write different members.
    ''' </summary>
    Public Property fldfamodulchip() As Decimal
        Get
            Return pvFields.fldfamodulchip
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip = value
        End Set
    End Property
    Public Property fldfamodulchip_anschl() As Decimal
        Get
            Return pvFields.fldfamodulchip_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_anschl = value
        End Set
    End Property
    Public Property fldfamodulchip_evis() As Decimal
        Get
            Return pvFields.fldfamodulchip_evis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_evis = value
        End Set
    End Property
    Public Property fldfamodulchip_dialock() As Decimal
        Get
            Return pvFields.fldfamodulchip_dialock
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_dialock = value
        End Set
    End Property
    Public Property fldfamodulchip_kaba() As Decimal
        Get
            Return pvFields.fldfamodulchip_kaba
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_kaba = value
        End Set
    End Property
    Public Property fldfamodulchip_kaufmann() As Decimal
        Get
            Return pvFields.fldfamodulchip_kaufmann
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_kaufmann = value
        End Set
    End Property
    Public Property fldfamodulchip_gantner() As Decimal
        Get
            Return pvFields.fldfamodulchip_gantner
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_gantner = value
        End Set
    End Property
    Public Property fldfamodulchip_dallmayr() As Decimal
        Get
            Return pvFields.fldfamodulchip_dallmayr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_dallmayr = value
        End Set
    End Property
    Public Property fldfamodulchip_siemens() As Decimal
        Get
            Return pvFields.fldfamodulchip_siemens
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_siemens = value
        End Set
    End Property
    Public Property fldfamodulchip_orderc() As Decimal
        Get
            Return pvFields.fldfamodulchip_orderc
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulchip_orderc = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through pattern for the cc group that starts here.
    ''' </summary>
    Public Property fldfamodulcc() As Decimal
        Get
            Return pvFields.fldfamodulcc
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulcc = value
        End Set
    End Property
    Public Property fldfamodulcc_anschl() As Decimal
        Get
            Return pvFields.fldfamodulcc_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulcc_anschl = value
        End Set
    End Property
    Public Property fldfamodulcc_kiew() As Decimal
        Get
            Return pvFields.fldfamodulcc_kiew
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulcc_kiew = value
        End Set
    End Property
    Public Property fldfamodulcc_pepper() As Decimal
        Get
            Return pvFields.fldfamodulcc_pepper
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulcc_pepper = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through pattern for the funk group. fldfamodulfunkch_anschl further down is a
    ''' separate member from fldfamodulfunk_anschl, though the two names differ by only two letters.
    ''' </summary>
    Public Property fldfamodulfunk() As Decimal
        Get
            Return pvFields.fldfamodulfunk
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunk = value
        End Set
    End Property
    Public Property fldfamodulfunk_ppc() As Decimal
        Get
            Return pvFields.fldfamodulfunk_ppc
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunk_ppc = value
        End Set
    End Property
    Public Property fldfamodulfunk_omdonmax() As Decimal
        Get
            Return pvFields.fldfamodulfunk_omdonmax
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunk_omdonmax = value
        End Set
    End Property
    Public Property fldfamodulfunk_omsol() As Decimal
        Get
            Return pvFields.fldfamodulfunk_omsol
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunk_omsol = value
        End Set
    End Property
    Public Property fldfamodulfunk_anschl() As Decimal
        Get
            Return pvFields.fldfamodulfunk_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunk_anschl = value
        End Set
    End Property
    Public Property fldfamodulfunkch_anschl() As Decimal
        Get
            Return pvFields.fldfamodulfunkch_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfunkch_anschl = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through pattern for the ekarte group.
    ''' </summary>
    Public Property fldfamodulekarte() As Decimal
        Get
            Return pvFields.fldfamodulekarte
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulekarte = value
        End Set
    End Property
    Public Property fldfamodulekarte_anschl() As Decimal
        Get
            Return pvFields.fldfamodulekarte_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulekarte_anschl = value
        End Set
    End Property
    Public Property fldfamodulekarte_ipad() As Decimal
        Get
            Return pvFields.fldfamodulekarte_ipad
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulekarte_ipad = value
        End Set
    End Property
    Public Property fldfamodulwaage() As Decimal
        Get
            Return pvFields.fldfamodulwaage
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulwaage = value
        End Set
    End Property
    Public Property fldfamodulwaage_anschl() As Decimal
        Get
            Return pvFields.fldfamodulwaage_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulwaage_anschl = value
        End Set
    End Property
    ''' <summary>
    ''' The public name differs from the member behind it: FaModulWaage0204 reads and writes
    ''' pvFields.fldfamodulwaage_0204. A text search for either name alone will miss the other.
    ''' </summary>
    Public Property FaModulWaage0204() As Decimal
        Get
            Return pvFields.fldfamodulwaage_0204
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulwaage_0204 = value
        End Set
    End Property
    Public Property fldfamodulscanner() As Decimal
        Get
            Return pvFields.fldfamodulscanner
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulscanner = value
        End Set
    End Property
    Public Property fldfamodulscan_anschl() As Decimal
        Get
            Return pvFields.fldfamodulscan_anschl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulscan_anschl = value
        End Set
    End Property
    Public Property fldfamodultischgr() As Decimal
        Get
            Return pvFields.fldfamodultischgr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodultischgr = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through pattern for the hotel group that starts here. fldfamodulhotel is a
    ''' different member from fldfahotel further down.
    ''' </summary>
    Public Property fldfamodulhotel() As Decimal
        Get
            Return pvFields.fldfamodulhotel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhotel = value
        End Set
    End Property
    Public Property fldfamodulhot_lima() As Decimal
        Get
            Return pvFields.fldfamodulhot_lima
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_lima = value
        End Set
    End Property
    Public Property fldfamodulhot_fidelio() As Decimal
        Get
            Return pvFields.fldfamodulhot_fidelio
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_fidelio = value
        End Set
    End Property
    Public Property fldfamodulhot_gastrodat() As Decimal
        Get
            Return pvFields.fldfamodulhot_gastrodat
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_gastrodat = value
        End Set
    End Property
    Public Property fldfamodulhot_aida() As Decimal
        Get
            Return pvFields.fldfamodulhot_aida
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_aida = value
        End Set
    End Property
    Public Property fldfamodulhot_protel() As Decimal
        Get
            Return pvFields.fldfamodulhot_protel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_protel = value
        End Set
    End Property
    Public Property fldfamodulhot_hotcom() As Decimal
        Get
            Return pvFields.fldfamodulhot_hotcom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_hotcom = value
        End Set
    End Property
    Public Property fldfamodulhot_galretor() As Decimal
        Get
            Return pvFields.fldfamodulhot_galretor
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_galretor = value
        End Set
    End Property
    Public Property fldfamodulhot_bap() As Decimal
        Get
            Return pvFields.fldfamodulhot_bap
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_bap = value
        End Set
    End Property
    Public Property fldfamodulhot_elite() As Decimal
        Get
            Return pvFields.fldfamodulhot_elite
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_elite = value
        End Set
    End Property
    Public Property fldfamodulhot_casa() As Decimal
        Get
            Return pvFields.fldfamodulhot_casa
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_casa = value
        End Set
    End Property
    Public Property fldfamodulhot_casaneu() As Decimal
        Get
            Return pvFields.fldfamodulhot_casaneu
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_casaneu = value
        End Set
    End Property
    Public Property fldfamodulhot_gms() As Decimal
        Get
            Return pvFields.fldfamodulhot_gms
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_gms = value
        End Set
    End Property
    Public Property fldfamodulhot_hogatex() As Decimal
        Get
            Return pvFields.fldfamodulhot_hogatex
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_hogatex = value
        End Set
    End Property
    Public Property fldfamodulhot_anzzi() As Decimal
        Get
            Return pvFields.fldfamodulhot_anzzi
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulhot_anzzi = value
        End Set
    End Property
    Public Property fldfamodultires() As Decimal
        Get
            Return pvFields.fldfamodultires
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodultires = value
        End Set
    End Property
    ''' <summary>
    ''' Same pass-through pattern for kassabuch and the fibu group that follows.
    ''' </summary>
    Public Property fldfamodulkassabuch() As Decimal
        Get
            Return pvFields.fldfamodulkassabuch
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulkassabuch = value
        End Set
    End Property
    Public Property fldfamodulfibu() As Decimal
        Get
            Return pvFields.fldfamodulfibu
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfibu = value
        End Set
    End Property
    Public Property fldfamodulfibu_ikra() As Decimal
        Get
            Return pvFields.fldfamodulfibu_ikra
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfibu_ikra = value
        End Set
    End Property
    Public Property fldfamodulfibu_mettler() As Decimal
        Get
            Return pvFields.fldfamodulfibu_mettler
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfibu_mettler = value
        End Set
    End Property
    Public Property fldfamodulfibu_navision() As Decimal
        Get
            Return pvFields.fldfamodulfibu_navision
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfibu_navision = value
        End Set
    End Property
    Public Property fldfamodulfibu_winline() As Decimal
        Get
            Return pvFields.fldfamodulfibu_winline
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfibu_winline = value
        End Set
    End Property
    ''' <summary>
    ''' Same Decimal pass-through, continuing the module properties.
    ''' </summary>
    Public Property fldfamodulsammelfunkt() As Decimal
        Get
            Return pvFields.fldfamodulsammelfunkt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulsammelfunkt = value
        End Set
    End Property
    Public Property fldfamodulmb() As Decimal
        Get
            Return pvFields.fldfamodulmb
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulmb = value
        End Set
    End Property
    Public Property fldfamodulfilialverw() As Decimal
        Get
            Return pvFields.fldfamodulfilialverw
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulfilialverw = value
        End Set
    End Property
    Public Property fldfamodulimportar() As Decimal
        Get
            Return pvFields.fldfamodulimportar
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulimportar = value
        End Set
    End Property
    Public Property fldfamodulkdisp() As Decimal
        Get
            Return pvFields.fldfamodulkdisp
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamodulkdisp = value
        End Set
    End Property
    ''' <summary>
    ''' The fldfa properties from here on, without "modul" in the name, use the same Decimal
    ''' pass-through.
    ''' </summary>
    Public Property fldfalager() As Decimal
        Get
            Return pvFields.fldfalager
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfalager = value
        End Set
    End Property
    ''' <summary>
    ''' Another of the three renamed properties: FaEkvk is backed by pvFields.fldfaekvk. VB names
    ''' are case-insensitive, so its lower-case spelling refers to the same property.
    ''' </summary>
    Public Property FaEkvk() As Decimal
        Get
            Return pvFields.fldfaekvk
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaekvk = value
        End Set
    End Property
    Public Property fldfainveintragen() As Decimal
        Get
            Return pvFields.fldfainveintragen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfainveintragen = value
        End Set
    End Property
    Public Property fldfabestklmindpruefen() As Decimal
        Get
            Return pvFields.fldfabestklmindpruefen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfabestklmindpruefen = value
        End Set
    End Property
    Public Property fldfabestminuspruefen() As Decimal
        Get
            Return pvFields.fldfabestminuspruefen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfabestminuspruefen = value
        End Set
    End Property
    ''' <summary>
    ''' Distinct from fldfamodulmobileinv above. The two write different pvFields members, so
    ''' setting this one leaves the other as it was.
    ''' </summary>
    Public Property fldfamobileinv() As Decimal
        Get
            Return pvFields.fldfamobileinv
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfamobileinv = value
        End Set
    End Property
    Public Property fldfawelagerauswahl() As Decimal
        Get
            Return pvFields.fldfawelagerauswahl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfawelagerauswahl = value
        End Set
    End Property
    Public Property fldfaduplikatfassung() As Decimal
        Get
            Return pvFields.fldfaduplikatfassung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaduplikatfassung = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from fldfamodulpck. Assigning one does not update the other.
    ''' </summary>
    Public Property fldfapck() As Decimal
        Get
            Return pvFields.fldfapck
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapck = value
        End Set
    End Property
    Public Property fldfapckimportar() As Decimal
        Get
            Return pvFields.fldfapckimportar
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapckimportar = value
        End Set
    End Property
    Public Property fldfachipsaldeninkartei() As Decimal
        Get
            Return pvFields.fldfachipsaldeninkartei
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfachipsaldeninkartei = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from fldfamodulhotel. The two properties never share storage.
    ''' </summary>
    Public Property fldfahotel() As Decimal
        Get
            Return pvFields.fldfahotel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfahotel = value
        End Set
    End Property
    Public Property fldfafidelioverbuchenrg() As Decimal
        Get
            Return pvFields.fldfafidelioverbuchenrg
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfafidelioverbuchenrg = value
        End Set
    End Property
    Public Property fldfaprotelprebenehotel() As Decimal
        Get
            Return pvFields.fldfaprotelprebenehotel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaprotelprebenehotel = value
        End Set
    End Property
    Public Property fldfahotelverbuchenki() As Decimal
        Get
            Return pvFields.fldfahotelverbuchenki
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfahotelverbuchenki = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Decimal pass-through, like the other hotel-named properties around it.
    ''' </summary>
    Public Property fldfahotelverbuart() As Decimal
        Get
            Return pvFields.fldfahotelverbuart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfahotelverbuart = value
        End Set
    End Property
    Public Property fldfahotelcheckoutpruef() As Decimal
        Get
            Return pvFields.fldfahotelcheckoutpruef
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfahotelcheckoutpruef = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from fldfamodulfibu, which backs a different pvFields member.
    ''' </summary>
    Public Property fldfafibu() As Decimal
        Get
            Return pvFields.fldfafibu
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfafibu = value
        End Set
    End Property
    Public Property fldfasammelrgart() As Decimal
        Get
            Return pvFields.fldfasammelrgart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfasammelrgart = value
        End Set
    End Property
    Public Property fldfasammelrgvonbisdat() As Decimal
        Get
            Return pvFields.fldfasammelrgvonbisdat
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfasammelrgvonbisdat = value
        End Set
    End Property
    ''' <summary>
    ''' The third renamed property: FaSammelAufzi is backed by pvFields.fldfasammelraufzi, which has
    ''' an "r" the property name lacks. Renaming either side does not rename the other.
    ''' </summary>
    Public Property FaSammelAufzi() As Decimal
        Get
            Return pvFields.fldfasammelraufzi
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfasammelraufzi = value
        End Set
    End Property
    Public Property fldfabetriebsverwaltung() As Decimal
        Get
            Return pvFields.fldfabetriebsverwaltung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfabetriebsverwaltung = value
        End Set
    End Property
    Public Property fldfabetriebsart() As Decimal
        Get
            Return pvFields.fldfabetriebsart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfabetriebsart = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the Decimal properties before the String group. It uses the same pass-through
    ''' pattern.
    ''' </summary>
    Public Property fldfafilialverwimportla() As Decimal
        Get
            Return pvFields.fldfafilialverwimportla
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfafilialverwimportla = value
        End Set
    End Property
    ''' <summary>
    ''' Ten password-named String properties follow: spezial, chef, then 2 through 9. Each backs its
    ''' own pvFields member, so setting fldfapasswort2 leaves fldfapasswort3 unchanged. Values are
    ''' returned exactly as stored.
    ''' </summary>
    Public Property fldfapasswortspezial() As String
        Get
            Return pvFields.fldfapasswortspezial
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswortspezial = value
        End Set
    End Property
    Public Property fldfapasswortchef() As String
        Get
            Return pvFields.fldfapasswortchef
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswortchef = value
        End Set
    End Property
    Public Property fldfapasswort2() As String
        Get
            Return pvFields.fldfapasswort2
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort2 = value
        End Set
    End Property
    Public Property fldfapasswort3() As String
        Get
            Return pvFields.fldfapasswort3
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort3 = value
        End Set
    End Property
    Public Property fldfapasswort4() As String
        Get
            Return pvFields.fldfapasswort4
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort4 = value
        End Set
    End Property
    Public Property fldfapasswort5() As String
        Get
            Return pvFields.fldfapasswort5
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort5 = value
        End Set
    End Property
    Public Property fldfapasswort6() As String
        Get
            Return pvFields.fldfapasswort6
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort6 = value
        End Set
    End Property
    Public Property fldfapasswort7() As String
        Get
            Return pvFields.fldfapasswort7
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort7 = value
        End Set
    End Property
    Public Property fldfapasswort8() As String
        Get
            Return pvFields.fldfapasswort8
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort8 = value
        End Set
    End Property
    Public Property fldfapasswort9() As String
        Get
            Return pvFields.fldfapasswort9
        End Get
        Set(ByVal value As String)
            pvFields.fldfapasswort9 = value
        End Set
    End Property
    ''' <summary>
    ''' Nine String properties ending in prebene follow, with prefixes bs, pe, ev, ku, ai, br, sc,
    ''' vw and fa. Each is a plain pass-through to the member of the same name.
    ''' </summary>
    Public Property fldfabsprebene() As String
        Get
            Return pvFields.fldfabsprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfabsprebene = value
        End Set
    End Property
    Public Property fldfapeprebene() As String
        Get
            Return pvFields.fldfapeprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfapeprebene = value
        End Set
    End Property
    Public Property fldfaevprebene() As String
        Get
            Return pvFields.fldfaevprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfaevprebene = value
        End Set
    End Property
    Public Property fldfakuprebene() As String
        Get
            Return pvFields.fldfakuprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfakuprebene = value
        End Set
    End Property
    Public Property fldfaaiprebene() As String
        Get
            Return pvFields.fldfaaiprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfaaiprebene = value
        End Set
    End Property
    Public Property fldfabrprebene() As String
        Get
            Return pvFields.fldfabrprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfabrprebene = value
        End Set
    End Property
    Public Property fldfascprebene() As String
        Get
            Return pvFields.fldfascprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfascprebene = value
        End Set
    End Property
    Public Property fldfavwprebene() As String
        Get
            Return pvFields.fldfavwprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfavwprebene = value
        End Set
    End Property
    Public Property fldfafaprebene() As String
        Get
            Return pvFields.fldfafaprebene
        End Get
        Set(ByVal value As String)
            pvFields.fldfafaprebene = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal properties ending in prozvonpreis1 exist in this file only for the bs, pe, ev, ku
    ''' and ai prefixes. The br, sc, vw and fa prefixes have none.
    ''' </summary>
    Public Property fldfabsprozvonpreis1() As Decimal
        Get
            Return pvFields.fldfabsprozvonpreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfabsprozvonpreis1 = value
        End Set
    End Property
    Public Property fldfapeprozvonpreis1() As Decimal
        Get
            Return pvFields.fldfapeprozvonpreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapeprozvonpreis1 = value
        End Set
    End Property
    Public Property fldfaevprozvonpreis1() As Decimal
        Get
            Return pvFields.fldfaevprozvonpreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaevprozvonpreis1 = value
        End Set
    End Property
    Public Property fldfakuprozvonpreis1() As Decimal
        Get
            Return pvFields.fldfakuprozvonpreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfakuprozvonpreis1 = value
        End Set
    End Property
    ''' <summary>
    ''' Final accessor. Like all the others, it touches only pvFields and leaves pvFieldsIntern,
    ''' pvKeys, the buffers and pvDataPath alone.
    ''' </summary>
    Public Property fldfaaiprozvonpreis1() As Decimal
        Get
            Return pvFields.fldfaaiprozvonpreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaaiprozvonpreis1 = value
        End Set
    End Property
    
End Class
