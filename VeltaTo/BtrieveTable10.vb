Imports System.Runtime.InteropServices

Partial Public Class BtrieveTable10

    ''' <summary>
    ''' Btrieve expects a 128-byte position block for each open file. An upper bound of 127
    ''' gives 128 elements.
    ''' </summary>
    Private PositionBlock(127) As Byte
    ''' <summary>
    ''' 255 is the longest key Btrieve allows, so a buffer of this length holds any key it can
    ''' return.
    ''' </summary>
    Private _keyBufferLength As Short = 255
    ''' <summary>
    ''' Starts as IntPtr.Zero, the default for IntPtr, and holds that value until something assigns
    ''' it.
    ''' </summary>
    Private pvPtr As IntPtr

    ''' <summary>
    ''' Created empty together with the object and kept for its whole lifetime, so any text appended
    ''' to it stays in it until it is cleared.
    ''' </summary>
    Private _stringBuilder As New System.Text.StringBuilder
    ''' <summary>
    ''' Like pvPtr, this starts as IntPtr.Zero and keeps that value until it is assigned.
    ''' </summary>
    Private pvPtr2 As IntPtr
    ''' <summary>
    ''' A GCHandle field starts as the default structure, whose IsAllocated is False, so no object
    ''' is pinned or referenced through it until a real handle is stored here.
    ''' </summary>
    Private _gcHandle As GCHandle

    ''' <summary>
    ''' An upper bound of 100 makes this buffer 101 bytes long.
    ''' </summary>
    Private _byteBuffer(100) As Byte
    ''' <summary>
    ''' Each of these arrays has upper bound 0 and so exactly one element. The widths are 2, 4,
    ''' 8, 4 and 8 bytes.
    ''' </summary>
    Private _ushortBuffer(0) As UInt16
    Private _uintBuffer(0) As UInt32
    Private _ulongBuffer(0) As UInt64
    Private _floatBuffer(0) As Single
    Private _doubleBuffer(0) As Double

    ''' <summary>
    ''' The parameterless and Trim_Strings constructors use this full path unchanged. The
    ''' DataPath constructors keep only its file name and replace the folder.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafapsql.mkd"
    ''' <summary>
    ''' Starts as String.Empty rather than Nothing, and none of the constructors here changes it, so
    ''' it is an empty string right after construction.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Starts the same way as pvDirectory: String.Empty, not Nothing, and no constructor here
    ''' changes it.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Its initializer runs right after MyBase.New in every constructor, so pvKeys already exists
    ''' before the first line of any constructor body.
    ''' </summary>
    Private pvKeys As New KeysStruct

    ''' <summary>
    ''' Stays False unless a constructor with Trim_Strings sets it. None of the properties shown
    ''' here read it.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    ''' <summary>
    ''' Created by its initializer before any constructor body line, so every property below can
    ''' read or write it as soon as the object exists. Each instance builds its own, so values set
    ''' on one table object do not show on another.
    ''' </summary>
    Private pvFields As New FieldsClass

    ''' <summary>
    ''' No array is created here, so pvFieldsExtr is Nothing until something assigns it.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Declared without New, unlike pvFields and pvKeys. In these constructors its only setup is
    ''' the initi call that closes each of them.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Neither this field nor pvStatInfo has an initializer, so each holds its type's default value
    ''' until it is assigned.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Initializes object
    ''' </summary>
    Public Sub New()
        ' With no arguments, pvTrimStrings is still False and pvDirectory and pvOwnerName are
        ' still empty strings when initi runs.
        MyBase.New()
        'Supply all properties with default values
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, except that it records Trim_Strings. The data
    ''' path stays at the default.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)
        MyBase.New()
        'Supply all properties with default values
        pvTrimStrings = Trim_Strings
        ' pvTrimStrings is assigned before initi, so initi already sees the caller's choice.
        ' New(True) leaves it True, and New(False) leaves the same False it would have had by
        ' default.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Points the object at another folder while keeping the default file name.
    ''' </summary>
    Public Sub New(DataPath As String)
        MyBase.New()
        ' The folder comes from DataPath and the file name from the default in pvDataPath, so
        ' a caller can only choose the folder. For example, DataPath "d:\kasse" gives
        ' "d:\kasse\kafapsql.mkd". A DataPath that already ends in a file name is still
        ' treated as a folder, so "d:\kasse\x.mkd" gives "d:\kasse\x.mkd\kafapsql.mkd". An
        ' empty DataPath leaves only the file name, which then resolves against the current
        ' directory. Nothing, or a path with invalid characters, makes Path.Combine throw, and
        ' the object is not created. GetFileName sees the default here because VB runs the
        ' field initializers right after MyBase.New.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        'Supply all properties with default values
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Takes both options at once. For example, DataPath "e:\data\" with Trim_Strings True gives
    ''' pvDataPath "e:\data\kafapsql.mkd" and pvTrimStrings True. The trailing backslash does not
    ''' double, because Path.Combine adds a separator only when the first part lacks one. A bare
    ''' drive such as "d:" gives "d:kafapsql.mkd", which is relative to that drive's current folder.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)
        MyBase.New()
        ' Same folder rule as the DataPath-only constructor: the default file name is kept and
        ' placed under DataPath. The path and the trim flag both get their final values before
        ' initi runs.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        'Supply all properties with default values
        pvTrimStrings = Trim_Strings
        ' In every constructor initi is called last, after pvDataPath and pvTrimStrings have
        ' their final values.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Each property below passes straight through to a member of pvFields. A setter only
    ''' changes the in-memory value. Nothing here checks ranges, trims strings or writes to the
    ''' database file, so any Decimal or String, including Nothing, is accepted as given.
    ''' </summary>
    Public Property WorkstationNumber As Decimal
        Get
            ' Returns the stored Decimal with its scale intact, so a value set as 12.50 reads back
            ' as 12.50, not 12.5. Nothing here rounds or normalizes it on the way out.
            Return pvFields.WorkstationNumber
        End Get
        Set(ByVal value As Decimal)
            ' Only this object's pvFields changes. Another BtrieveTable10 instance keeps its own
            ' value, because each object builds its own pvFields.
            pvFields.WorkstationNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Strings are kept exactly as set. After Nothing is assigned, the getter returns Nothing
    ''' rather than an empty string, so callers that call string methods on the result must check
    ''' for Nothing first.
    ''' </summary>
    Public Property Description As String
        Get
            Return pvFields.Description
        End Get
        Set(ByVal value As String)
            pvFields.Description = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer or Short assigned here widens to Decimal without loss, because every value of
    ''' those types fits in Decimal's range. The value then reads back as the same whole number.
    ''' </summary>
    Public Property fldfapwsart As Decimal
        Get
            Return pvFields.fldfapwsart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapwsart = value
        End Set
    End Property

    Public Property fldfapvollbild As Decimal
        Get
            Return pvFields.fldfapvollbild
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapvollbild = value
        End Set
    End Property

    Public Property fldfappasswvorgabe As Decimal
        Get
            Return pvFields.fldfappasswvorgabe
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfappasswvorgabe = value
        End Set
    End Property

    Public Property fldfapbenr As Decimal
        Get
            Return pvFields.fldfapbenr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbenr = value
        End Set
    End Property

    ''' <summary>
    ''' This setter writes only fldfapomcom. fldfapomip and fldfapomart below are separate members,
    ''' so a caller who changes one of the three and needs the others to match must set those as
    ''' well.
    ''' </summary>
    Public Property fldfapomcom As Decimal
        Get
            Return pvFields.fldfapomcom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapomcom = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String with no format check here. Text of any form, an empty string or Nothing is
    ''' stored and returned unchanged.
    ''' </summary>
    Public Property fldfapomip As String
        Get
            Return pvFields.fldfapomip
        End Get
        Set(ByVal value As String)
            pvFields.fldfapomip = value
        End Set
    End Property

    ''' <summary>
    ''' This is the third of the om group, with fldfapomcom and fldfapomip. Only its own setter
    ''' changes it, and setting it leaves the other two as they were.
    ''' </summary>
    Public Property fldfapomart As Decimal
        Get
            Return pvFields.fldfapomart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapomart = value
        End Set
    End Property

    ''' <summary>
    ''' The backing member is GalvoNiaagerMarginBefore, so searching for the public name alone
    ''' does not find where the value lives.
    ''' </summary>
    Public Property OmMarginSignBefore As Decimal
        Get
            Return pvFields.GalvoNiaagerMarginBefore
        End Get
        Set(ByVal value As Decimal)
            pvFields.GalvoNiaagerMarginBefore = value
        End Set
    End Property

    ''' <summary>
    ''' This is separate from OmMarginSignBefore above, which stores its value under the backing
    ''' name GalvoNiaagerMarginBefore. Each of the two setters assigns only its own member.
    ''' </summary>
    Public Property fldfapomrgnachza As Decimal
        Get
            Return pvFields.fldfapomrgnachza
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapomrgnachza = value
        End Set
    End Property

    ''' <summary>
    ''' Whether or not the object was built with Trim_Strings True, a value such as "ab  " set here
    ''' reads back as "ab  ", trailing spaces included, because these accessors copy the string
    ''' untouched.
    ''' </summary>
    Public Property fldfapgalvoniainix As String
        Get
            Return pvFields.fldfapgalvoniainix
        End Get
        Set(ByVal value As String)
            pvFields.fldfapgalvoniainix = value
        End Set
    End Property

    Public Property fldfapombudispsort As Decimal
        Get
            Return pvFields.fldfapombudispsort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapombudispsort = value
        End Set
    End Property

    Public Property fldfapomsammelnnachbon As Decimal
        Get
            Return pvFields.fldfapomsammelnnachbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapomsammelnnachbon = value
        End Set
    End Property

    Public Property fldfapombdcodestellenx As String
        Get
            Return pvFields.fldfapombdcodestellenx
        End Get
        Set(ByVal value As String)
            pvFields.fldfapombdcodestellenx = value
        End Set
    End Property

    Public Property fldfapkraeftigefarben As Decimal
        Get
            Return pvFields.fldfapkraeftigefarben
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkraeftigefarben = value
        End Set
    End Property

    Public Property fldfapschnellearbuttons As Decimal
        Get
            Return pvFields.fldfapschnellearbuttons
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschnellearbuttons = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes pvFields.ScreenBrightness, not a member named QuickBooking. Renaming
    ''' either side must keep this pairing.
    ''' </summary>
    Public Property QuickBooking As Decimal
        Get
            Return pvFields.ScreenBrightness
        End Get
        Set(ByVal value As Decimal)
            pvFields.ScreenBrightness = value
        End Set
    End Property

    Public Property fldfapprebene As Decimal
        Get
            Return pvFields.fldfapprebene
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapprebene = value
        End Set
    End Property

    Public Property fldfaprabattproartikel As Decimal
        Get
            Return pvFields.fldfaprabattproartikel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaprabattproartikel = value
        End Set
    End Property

    ''' <summary>
    ''' fldfaprgpflicht and fldfaprgfragen below are separate members of pvFields. Setting one does
    ''' not change the other.
    ''' </summary>
    Public Property fldfaprgpflicht As Decimal
        Get
            Return pvFields.fldfaprgpflicht
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaprgpflicht = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Decimal, not Boolean, so any number, including values such as 2 or -1 as well as 0 and
    ''' 1, is stored and read back exactly as given.
    ''' </summary>
    Public Property ReceiptWithoutPrint As Decimal
        Get
            Return pvFields.ReceiptWithoutPrint
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReceiptWithoutPrint = value
        End Set
    End Property

    Public Property fldfaprgfragen As Decimal
        Get
            Return pvFields.fldfaprgfragen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaprgfragen = value
        End Set
    End Property

    Public Property fldfaphauptmaske As Decimal
        Get
            Return pvFields.fldfaphauptmaske
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaphauptmaske = value
        End Set
    End Property

    ''' <summary>
    ''' The public name and the backing member are the same here, unlike QuickBooking or CreditCard,
    ''' so a search for ReturnTo finds both the property and the member it wraps.
    ''' </summary>
    Public Property ReturnTo As Decimal
        Get
            Return pvFields.ReturnTo
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReturnTo = value
        End Set
    End Property

    ''' <summary>
    ''' A String, while its neighbour fldfapautoboniermaske is Decimal. Each property takes the type
    ''' of its pvFields member, so changing the type on one side means changing it on the other, or
    ''' the assignment would need a conversion.
    ''' </summary>
    Public Property fldfapautobd As String
        Get
            Return pvFields.fldfapautobd
        End Get
        Set(ByVal value As String)
            pvFields.fldfapautobd = value
        End Set
    End Property

    Public Property fldfapautoboniermaske As Decimal
        Get
            Return pvFields.fldfapautoboniermaske
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapautoboniermaske = value
        End Set
    End Property

    Public Property fldfapalttab As Decimal
        Get
            Return pvFields.fldfapalttab
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapalttab = value
        End Set
    End Property

    Public Property fldfapbonsort As Decimal
        Get
            Return pvFields.fldfapbonsort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbonsort = value
        End Set
    End Property

    Public Property fldfaprgsort As Decimal
        Get
            Return pvFields.fldfaprgsort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaprgsort = value
        End Set
    End Property

    Public Property fldfapsofortbon As Decimal
        Get
            Return pvFields.fldfapsofortbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapsofortbon = value
        End Set
    End Property

    Public Property fldfapretrueberspringen As Decimal
        Get
            Return pvFields.fldfapretrueberspringen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapretrueberspringen = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapkarte, fldfapkartela and fldfapkartemb wrap three distinct String members. None of
    ''' them is built from the others here, so each one must be set on its own.
    ''' </summary>
    Public Property fldfapkarte As String
        Get
            Return pvFields.fldfapkarte
        End Get
        Set(ByVal value As String)
            pvFields.fldfapkarte = value
        End Set
    End Property

    Public Property fldfapkartela As String
        Get
            Return pvFields.fldfapkartela
        End Get
        Set(ByVal value As String)
            pvFields.fldfapkartela = value
        End Set
    End Property

    Public Property fldfapkartemb As String
        Get
            Return pvFields.fldfapkartemb
        End Get
        Set(ByVal value As String)
            pvFields.fldfapkartemb = value
        End Set
    End Property

    Public Property fldfaplanrx As String
        Get
            Return pvFields.fldfaplanrx
        End Get
        Set(ByVal value As String)
            pvFields.fldfaplanrx = value
        End Set
    End Property

    Public Property fldfapkredit As Decimal
        Get
            Return pvFields.fldfapkredit
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkredit = value
        End Set
    End Property

    Public Property fldfaptigrstatistik As Decimal
        Get
            Return pvFields.fldfaptigrstatistik
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptigrstatistik = value
        End Set
    End Property

    Public Property fldfapexit1min As Decimal
        Get
            Return pvFields.fldfapexit1min
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapexit1min = value
        End Set
    End Property

    Public Property fldfapautoloetisch As Decimal
        Get
            Return pvFields.fldfapautoloetisch
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapautoloetisch = value
        End Set
    End Property

    Public Property fldfaplogti As Decimal
        Get
            Return pvFields.fldfaplogti
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaplogti = value
        End Set
    End Property

    Public Property fldfaplogboniersystem As Decimal
        Get
            Return pvFields.fldfaplogboniersystem
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaplogboniersystem = value
        End Set
    End Property

    Public Property fldfapbdabrmitcode As Decimal
        Get
            Return pvFields.fldfapbdabrmitcode
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbdabrmitcode = value
        End Set
    End Property

    ''' <summary>
    ''' fldfaptiplan and fldfaptiplanzi are stored independently. Setting one leaves the other as it
    ''' was, and nothing here keeps them in step.
    ''' </summary>
    Public Property fldfaptiplan As Decimal
        Get
            Return pvFields.fldfaptiplan
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptiplan = value
        End Set
    End Property

    Public Property fldfaptiplanzi As Decimal
        Get
            Return pvFields.fldfaptiplanzi
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptiplanzi = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapvorgabetinr and fldfapvorgaberaumnr hold separate Decimals. Nothing here checks either
    ''' value against any other member before storing it.
    ''' </summary>
    Public Property fldfapvorgabetinr As Decimal
        Get
            Return pvFields.fldfapvorgabetinr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapvorgabetinr = value
        End Set
    End Property

    Public Property fldfapvorgaberaumnr As Decimal
        Get
            Return pvFields.fldfapvorgaberaumnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapvorgaberaumnr = value
        End Set
    End Property

    Public Property fldfaptinrueberspringen As Decimal
        Get
            Return pvFields.fldfaptinrueberspringen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptinrueberspringen = value
        End Set
    End Property

    Public Property fldfaptischgleichzimmer As Decimal
        Get
            Return pvFields.fldfaptischgleichzimmer
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptischgleichzimmer = value
        End Set
    End Property

    Public Property fldfapautotizizuordnung As Decimal
        Get
            Return pvFields.fldfapautotizizuordnung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapautotizizuordnung = value
        End Set
    End Property

    Public Property fldfapautozitizuordnung As Decimal
        Get
            Return pvFields.fldfapautozitizuordnung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapautozitizuordnung = value
        End Set
    End Property

    ''' <summary>
    ''' A single String, not a collection. Nothing here splits, parses or validates its content, so
    ''' whatever separator a caller uses is kept exactly as written.
    ''' </summary>
    Public Property fldfaperlaubteraumnrn As String
        Get
            Return pvFields.fldfaperlaubteraumnrn
        End Get
        Set(ByVal value As String)
            pvFields.fldfaperlaubteraumnrn = value
        End Set
    End Property

    Public Property fldfaperlaubtetigr As String
        Get
            Return pvFields.fldfaperlaubtetigr
        End Get
        Set(ByVal value As String)
            pvFields.fldfaperlaubtetigr = value
        End Set
    End Property

    Public Property fldfaptischtimeoutfarbe As Decimal
        Get
            Return pvFields.fldfaptischtimeoutfarbe
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptischtimeoutfarbe = value
        End Set
    End Property

    Public Property fldfapmengenkzzw As Decimal
        Get
            Return pvFields.fldfapmengenkzzw
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapmengenkzzw = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapbonsteuerung and fldfapbonsteuerungchef are two separate members. Neither setter
    ''' copies its value into the other.
    ''' </summary>
    Public Property fldfapbonsteuerung As Decimal
        Get
            Return pvFields.fldfapbonsteuerung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbonsteuerung = value
        End Set
    End Property

    Public Property fldfapbonsteuerungchef As Decimal
        Get
            Return pvFields.fldfapbonsteuerungchef
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbonsteuerungchef = value
        End Set
    End Property

    Public Property fldfapparkenbeidrucker As String
        Get
            Return pvFields.fldfapparkenbeidrucker
        End Get
        Set(ByVal value As String)
            pvFields.fldfapparkenbeidrucker = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapkommentarerot, fldfapbeilagenrot and fldfapstornorot each map to their own member, so
    ''' each of the three must be set on its own.
    ''' </summary>
    Public Property fldfapkommentarerot As Decimal
        Get
            Return pvFields.fldfapkommentarerot
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkommentarerot = value
        End Set
    End Property

    Public Property fldfapbeilagenrot As Decimal
        Get
            Return pvFields.fldfapbeilagenrot
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbeilagenrot = value
        End Set
    End Property

    Public Property fldfapstornorot As Decimal
        Get
            Return pvFields.fldfapstornorot
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapstornorot = value
        End Set
    End Property

    Public Property fldfapcopydatumkasseoff As Decimal
        Get
            Return pvFields.fldfapcopydatumkasseoff
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapcopydatumkasseoff = value
        End Set
    End Property

    Public Property fldfapausgabea4 As Decimal
        Get
            Return pvFields.fldfapausgabea4
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapausgabea4 = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.PfadCrw, under a different public name.
    ''' </summary>
    Public Property PdfCrwPath As String
        Get
            Return pvFields.PfadCrw
        End Get
        Set(ByVal value As String)
            pvFields.PfadCrw = value
        End Set
    End Property

    ''' <summary>
    ''' A String, while the properties around it are Decimal. Each property here keeps the type of
    ''' the pvFields member it wraps.
    ''' </summary>
    Public Property fldfapdruckerkasseoff As String
        Get
            Return pvFields.fldfapdruckerkasseoff
        End Get
        Set(ByVal value As String)
            pvFields.fldfapdruckerkasseoff = value
        End Set
    End Property

    ''' <summary>
    ''' fldfaplade and the three members below it, fldfapladecom, fldfaplade2com and fldfaplade3com,
    ''' are independent. None of the numbered ones is derived from the first or from each other.
    ''' </summary>
    Public Property fldfaplade As Decimal
        Get
            Return pvFields.fldfaplade
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaplade = value
        End Set
    End Property

    Public Property fldfapladecom As Decimal
        Get
            Return pvFields.fldfapladecom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapladecom = value
        End Set
    End Property

    Public Property fldfaplade2com As Decimal
        Get
            Return pvFields.fldfaplade2com
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaplade2com = value
        End Set
    End Property

    Public Property fldfaplade3com As Decimal
        Get
            Return pvFields.fldfaplade3com
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaplade3com = value
        End Set
    End Property

    Public Property fldfapladeaufsbleererti As Decimal
        Get
            Return pvFields.fldfapladeaufsbleererti
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapladeaufsbleererti = value
        End Set
    End Property

    ''' <summary>
    ''' The four display properties, from fldfapdisplay to fldfapdisplaypreisbetr, each wrap their
    ''' own member, and nothing here links them.
    ''' </summary>
    Public Property fldfapdisplay As Decimal
        Get
            Return pvFields.fldfapdisplay
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapdisplay = value
        End Set
    End Property

    Public Property fldfapdisplaycom As Decimal
        Get
            Return pvFields.fldfapdisplaycom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapdisplaycom = value
        End Set
    End Property

    Public Property fldfapdisplayohnepreis As Decimal
        Get
            Return pvFields.fldfapdisplayohnepreis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapdisplayohnepreis = value
        End Set
    End Property

    Public Property fldfapdisplaypreisbetr As Decimal
        Get
            Return pvFields.fldfapdisplaypreisbetr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapdisplaypreisbetr = value
        End Set
    End Property

    ''' <summary>
    ''' Like the display group, the chip properties from here to fldfaphandychipzi each store one
    ''' value and touch no other member.
    ''' </summary>
    Public Property fldfapchip As Decimal
        Get
            Return pvFields.fldfapchip
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapchip = value
        End Set
    End Property

    Public Property fldfapchipcom As Decimal
        Get
            Return pvFields.fldfapchipcom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapchipcom = value
        End Set
    End Property

    Public Property fldfapchippreisumrechn As Decimal
        Get
            Return pvFields.fldfapchippreisumrechn
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapchippreisumrechn = value
        End Set
    End Property

    Public Property fldfaphandychip As Decimal
        Get
            Return pvFields.fldfaphandychip
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaphandychip = value
        End Set
    End Property

    Public Property fldfaphandychipzi As Decimal
        Get
            Return pvFields.fldfaphandychipzi
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaphandychipzi = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Cc, under a different public name.
    ''' </summary>
    Public Property CreditCard As Decimal
        Get
            Return pvFields.Cc
        End Get
        Set(ByVal value As Decimal)
            pvFields.Cc = value
        End Set
    End Property

    ''' <summary>
    ''' This keeps its field-style name, although the neighbouring CreditCard was given a readable
    ''' one, so a search for CreditCard will not find this companion member.
    ''' </summary>
    Public Property fldfapcccom As Decimal
        Get
            Return pvFields.fldfapcccom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapcccom = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Bk, under a different public name.
    ''' </summary>
    Public Property BankCard As Decimal
        Get
            Return pvFields.Bk
        End Get
        Set(ByVal value As Decimal)
            pvFields.Bk = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the value of the field Waage
    ''' </summary>
    Public Property fldfapwaage As Decimal
        Get
            Return pvFields.fldfapwaage
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapwaage = value
        End Set
    End Property

    Public Property fldfapwaagecom As Decimal
        Get
            Return pvFields.fldfapwaagecom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapwaagecom = value
        End Set
    End Property

    ''' <summary>
    ''' A String between two Decimal properties, so no numeric check applies. A value such as "1,5"
    ''' is kept as text exactly as given and is not parsed into a number.
    ''' </summary>
    Public Property fldfapwaageprobergrenze As String
        Get
            Return pvFields.fldfapwaageprobergrenze
        End Get
        Set(ByVal value As String)
            pvFields.fldfapwaageprobergrenze = value
        End Set
    End Property

    Public Property fldfapscanner As Decimal
        Get
            Return pvFields.fldfapscanner
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapscanner = value
        End Set
    End Property

    Public Property fldfapscannerpreisprokg As Decimal
        Get
            Return pvFields.fldfapscannerpreisprokg
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapscannerpreisprokg = value
        End Set
    End Property

    Public Property fldfapschluessel As Decimal
        Get
            Return pvFields.fldfapschluessel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschluessel = value
        End Set
    End Property

    Public Property fldfapschluesselcom As Decimal
        Get
            Return pvFields.fldfapschluesselcom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschluesselcom = value
        End Set
    End Property

    Public Property fldfapschluesselautoab As Decimal
        Get
            Return pvFields.fldfapschluesselautoab
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschluesselautoab = value
        End Set
    End Property

    Public Property fldfapmanuellanmelden As Decimal
        Get
            Return pvFields.fldfapmanuellanmelden
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapmanuellanmelden = value
        End Set
    End Property

    Public Property fldfaptransfer As Decimal
        Get
            Return pvFields.fldfaptransfer
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransfer = value
        End Set
    End Property

    Public Property fldfaptransfercom As Decimal
        Get
            Return pvFields.fldfaptransfercom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransfercom = value
        End Set
    End Property

    ''' <summary>
    ''' A String with no format check here, like fldfapomip. Any text, including an empty string, is
    ''' stored as given.
    ''' </summary>
    Public Property fldfaptransferip As String
        Get
            Return pvFields.fldfaptransferip
        End Get
        Set(ByVal value As String)
            pvFields.fldfaptransferip = value
        End Set
    End Property

    ''' <summary>
    ''' The fldfapschank properties from here to fldfapschankwallawvs are each a plain Decimal
    ''' pass-through. No setter in this group updates any other member of the group.
    ''' </summary>
    Public Property fldfapschankersteplu As Decimal
        Get
            Return pvFields.fldfapschankersteplu
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankersteplu = value
        End Set
    End Property

    Public Property fldfapschankdebit1zu1 As Decimal
        Get
            Return pvFields.fldfapschankdebit1zu1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankdebit1zu1 = value
        End Set
    End Property

    Public Property fldfapschankdebitadd1 As Decimal
        Get
            Return pvFields.fldfapschankdebitadd1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankdebitadd1 = value
        End Set
    End Property

    Public Property fldfapschankdebitsubtr1 As Decimal
        Get
            Return pvFields.fldfapschankdebitsubtr1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankdebitsubtr1 = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapschankdebitsubtr1, fldfapschankdebitsubtrv and fldfapschankdebitsubtrb each hold their
    ''' own value. None is computed from the others here.
    ''' </summary>
    Public Property fldfapschankdebitsubtrv As Decimal
        Get
            Return pvFields.fldfapschankdebitsubtrv
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankdebitsubtrv = value
        End Set
    End Property

    Public Property fldfapschankdebitsubtrb As Decimal
        Get
            Return pvFields.fldfapschankdebitsubtrb
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankdebitsubtrb = value
        End Set
    End Property

    Public Property fldfapschankausgang As Decimal
        Get
            Return pvFields.fldfapschankausgang
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankausgang = value
        End Set
    End Property

    ''' <summary>
    ''' fldfapschankausgang, fldfapschankausgangv and fldfapschankausgangb are three separate
    ''' members. The two with suffixes are not computed from the first.
    ''' </summary>
    Public Property fldfapschankausgangv As Decimal
        Get
            Return pvFields.fldfapschankausgangv
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankausgangv = value
        End Set
    End Property

    Public Property fldfapschankausgangb As Decimal
        Get
            Return pvFields.fldfapschankausgangb
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankausgangb = value
        End Set
    End Property

    Public Property fldfapschankumschalter As Decimal
        Get
            Return pvFields.fldfapschankumschalter
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankumschalter = value
        End Set
    End Property

    Public Property fldfapschanktieingabe As Decimal
        Get
            Return pvFields.fldfapschanktieingabe
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschanktieingabe = value
        End Set
    End Property

    Public Property fldfapschankisb As Decimal
        Get
            Return pvFields.fldfapschankisb
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankisb = value
        End Set
    End Property

    Public Property fldfapschankkreditbed As Decimal
        Get
            Return pvFields.fldfapschankkreditbed
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankkreditbed = value
        End Set
    End Property

    Public Property fldfapschankkreditmenge As Decimal
        Get
            Return pvFields.fldfapschankkreditmenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankkreditmenge = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. Nothing in this class derives this value from the other schank members or
    ''' checks it against them, so it changes only when this setter is called.
    ''' </summary>
    Public Property fldfapschankchecksumme As Decimal
        Get
            Return pvFields.fldfapschankchecksumme
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankchecksumme = value
        End Set
    End Property

    Public Property fldfapschankkasmast As Decimal
        Get
            Return pvFields.fldfapschankkasmast
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankkasmast = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Decimal, so a fraction or a negative number such as -3 is accepted here as readily as
    ''' a whole count. No range check is applied.
    ''' </summary>
    Public Property fldfapschankanzzapf As Decimal
        Get
            Return pvFields.fldfapschankanzzapf
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankanzzapf = value
        End Set
    End Property

    Public Property fldfapschankanzbon As Decimal
        Get
            Return pvFields.fldfapschankanzbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankanzbon = value
        End Set
    End Property

    Public Property fldfapschankanzbd As Decimal
        Get
            Return pvFields.fldfapschankanzbd
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankanzbd = value
        End Set
    End Property

    Public Property fldfapschankmitpreis As Decimal
        Get
            Return pvFields.fldfapschankmitpreis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankmitpreis = value
        End Set
    End Property

    Public Property fldfapschankanznachk As Decimal
        Get
            Return pvFields.fldfapschankanznachk
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankanznachk = value
        End Set
    End Property

    ''' <summary>
    ''' The four fldfapschankwalla properties store one Decimal each. Nothing here checks ranges or
    ''' ties them to one another.
    ''' </summary>
    Public Property fldfapschankwallamini As Decimal
        Get
            Return pvFields.fldfapschankwallamini
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankwallamini = value
        End Set
    End Property

    Public Property fldfapschankwallaadd As Decimal
        Get
            Return pvFields.fldfapschankwallaadd
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankwallaadd = value
        End Set
    End Property

    Public Property fldfapschankwallaeurom As Decimal
        Get
            Return pvFields.fldfapschankwallaeurom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankwallaeurom = value
        End Set
    End Property

    Public Property fldfapschankwallawvs As Decimal
        Get
            Return pvFields.fldfapschankwallawvs
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankwallawvs = value
        End Set
    End Property

    Public Property fldfapziaktualisieren As Decimal
        Get
            Return pvFields.fldfapziaktualisieren
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapziaktualisieren = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.FilialVerwTcp, under a different public name.
    ''' </summary>
    Public Property BranchManagementTcp As Decimal
        Get
            Return pvFields.FilialVerwTcp
        End Get
        Set(ByVal value As Decimal)
            pvFields.FilialVerwTcp = value
        End Set
    End Property

    ''' <summary>
    ''' These four properties pick up the schank group again after fldfapziaktualisieren and
    ''' BranchManagementTcp. Each of them also wraps a single member.
    ''' </summary>
    Public Property fldfapschanktisch As Decimal
        Get
            Return pvFields.fldfapschanktisch
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschanktisch = value
        End Set
    End Property

    Public Property fldfapschanktischaddbd As Decimal
        Get
            Return pvFields.fldfapschanktischaddbd
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschanktischaddbd = value
        End Set
    End Property

    Public Property fldfapschankbdan As Decimal
        Get
            Return pvFields.fldfapschankbdan
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankbdan = value
        End Set
    End Property

    Public Property fldfapschankbdab As Decimal
        Get
            Return pvFields.fldfapschankbdab
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapschankbdab = value
        End Set
    End Property

    ''' <summary>
    ''' The four fldfaptransfer settings here are set one at a time. None of them depends on
    ''' fldfaptransfer or fldfaptransfercom above.
    ''' </summary>
    Public Property fldfaptransferminimize As Decimal
        Get
            Return pvFields.fldfaptransferminimize
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransferminimize = value
        End Set
    End Property

    Public Property fldfaptransferpruefen As Decimal
        Get
            Return pvFields.fldfaptransferpruefen
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransferpruefen = value
        End Set
    End Property

    Public Property fldfaptransferstart As Decimal
        Get
            Return pvFields.fldfaptransferstart
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransferstart = value
        End Set
    End Property

    Public Property fldfaptransferpause As Decimal
        Get
            Return pvFields.fldfaptransferpause
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaptransferpause = value
        End Set
    End Property

    ''' <summary>
    ''' Date and time are separate Decimal properties. Neither setter changes the other, and
    ''' nothing here converts them to DateTime.
    ''' </summary>
    Public Property fldfaparuebertrdate As Decimal
        Get
            Return pvFields.fldfaparuebertrdate
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaparuebertrdate = value
        End Set
    End Property

    Public Property fldfaparuebertrtime As Decimal
        Get
            Return pvFields.fldfaparuebertrtime
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaparuebertrtime = value
        End Set
    End Property

    ''' <summary>
    ''' This follows the same split of date and time as fldfaparuebertrdate. After this date is set,
    ''' fldfapbduebertrtime keeps its old value until it is set as well.
    ''' </summary>
    Public Property fldfapbduebertrdate As Decimal
        Get
            Return pvFields.fldfapbduebertrdate
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbduebertrdate = value
        End Set
    End Property

    ''' <summary>
    ''' This is the time half of the bduebertr pair. Setting it leaves fldfapbduebertrdate as it
    ''' was.
    ''' </summary>
    Public Property fldfapbduebertrtime As Decimal
        Get
            Return pvFields.fldfapbduebertrtime
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapbduebertrtime = value
        End Set
    End Property

    ''' <summary>
    ''' The same split applies here: fldfapgauebertrdate and fldfapgauebertrtime must each be set to
    ''' change both.
    ''' </summary>
    Public Property fldfapgauebertrdate As Decimal
        Get
            Return pvFields.fldfapgauebertrdate
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapgauebertrdate = value
        End Set
    End Property

    Public Property fldfapgauebertrtime As Decimal
        Get
            Return pvFields.fldfapgauebertrtime
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapgauebertrtime = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the transfer dates above, this date and fldfapkostimpabenddate have no matching time
    ''' property in this class.
    ''' </summary>
    Public Property fldfapkostimpmittagdate As Decimal
        Get
            Return pvFields.fldfapkostimpmittagdate
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkostimpmittagdate = value
        End Set
    End Property

    Public Property fldfapkostimpabenddate As Decimal
        Get
            Return pvFields.fldfapkostimpabenddate
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkostimpabenddate = value
        End Set
    End Property

    ''' <summary>
    ''' A date held as a plain Decimal. Nothing here converts it to DateTime or checks that the
    ''' number forms a valid date.
    ''' </summary>
    Public Property fldfapkreditloeschdatum As Decimal
        Get
            Return pvFields.fldfapkreditloeschdatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapkreditloeschdatum = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only stores the number in pvFields. The setter performs no other action.
    ''' </summary>
    Public Property fldfapdellogfiles As Decimal
        Get
            Return pvFields.fldfapdellogfiles
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapdellogfiles = value
        End Set
    End Property

    ''' <summary>
    ''' Typed Decimal, so a fractional value such as 2.5 is stored as given. Nothing here rounds it
    ''' to a whole number.
    ''' </summary>
    Public Property fldfapladeanzimpulse As Decimal
        Get
            Return pvFields.fldfapladeanzimpulse
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapladeanzimpulse = value
        End Set
    End Property

    Public Property fldfaphandycc As Decimal
        Get
            Return pvFields.fldfaphandycc
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfaphandycc = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last pass-through. Like every property in this file, it reads and writes
    ''' pvFields directly and adds no conversion, trimming or check.
    ''' </summary>
    Public Property fldfapelpayclient As Decimal
        Get
            Return pvFields.fldfapelpayclient
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldfapelpayclient = value
        End Set
    End Property

End Class
