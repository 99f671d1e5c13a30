' ArticleTable holds one record in memory, in pvFields, and exposes each of its values through a
' pass-through property that reads or writes the matching member. Most wrappers keep the member's
' name, but BlockTimeFrom, BlockTimeTo and LastSupplier front members with other names. Beside the
' record it keeps settings (data file path, owner, directory, keys, trim flag), an optional array
' of further records, and two status structures that callers can only read. Every constructor ends
' by calling initi on pvFieldsIntern. Constructors that take a DataPath keep the default data
' file's name and put it in the given directory. The byte, numeric and pointer buffers start with
' fixed sizes or zero values.
Partial Public Class ArticleTable


    ''' <summary>
    ''' Allocates 128 bytes, since a VB array bound is the highest index and 127 covers indices 0 to
    ''' 127.
    ''' </summary>
    Private _pageBuffer() As Byte = New Byte(127) {}

    ''' Length of KeyBuffer length
    Private _keyBufferLength As Int16 = 255

    ''' <summary>
    ''' Starts as IntPtr.Zero, as does pvPtr2, until other code assigns a pointer.
    ''' </summary>
    Private pvPtr As IntPtr
    ''' <summary>
    ''' One builder per instance, created with the object, so any code that reuses it across calls
    ''' must clear it first.
    ''' </summary>
    Private _textBuilder As New System.Text.StringBuilder()
    Private pvPtr2 As IntPtr
    ''' <summary>
    ''' A default GCHandle is not allocated, so IsAllocated is False until GCHandle.Alloc is called
    ''' and the result is stored here.
    ''' </summary>
    Private _pinHandle As System.Runtime.InteropServices.GCHandle

    ''' <summary>
    ''' Bound 255 gives 256 elements, indices 0 to 255.
    ''' </summary>
    Private _byteBuffer() As Byte = New Byte(255) {}
    ''' <summary>
    ''' This array and the four below each have bound 0, so each holds exactly one element of its
    ''' type: 2-byte UInt16, 4-byte UInt32, 8-byte UInt64, 4-byte Single and 8-byte Double.
    ''' </summary>
    Private _ushortBuffer() As UInt16 = New UInt16(0) {}
    Private _uintBuffer() As UInt32 = New UInt32(0) {}
    Private _ulongBuffer() As UInt64 = New UInt64(0) {}
    Private _floatBuffer() As Single = New Single(0) {}
    Private _doubleBuffer() As Double = New Double(0) {}


    ''' <summary>
    ''' The default full path of the data file; the DataPath constructors use only its file name,
    ''' while the DataPath property replaces the whole string.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kaarsql.mkd"
    ''' <summary>
    ''' Empty until the Directory property is set; no constructor touches it, and it is kept apart
    ''' from pvDataPath.
    ''' </summary>
    Private pvDirectory As String = String.Empty

    ''' <summary>
    ''' Empty until the Owner property assigns a name.
    ''' </summary>
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Created with the object, so Keys returns an instance even if the setter is never called.
    ''' </summary>
    Private pvKeys As New ArticleTable.KeysStruct


    ''' <summary>
    ''' Only the Trim_Strings constructors and the TrimStrings setter change this; the other
    ''' constructors leave it False.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Every record property of the class reads and writes this one instance, so replacing it
    ''' through Fields changes what all of them return.
    ''' </summary>
    Private pvFields As New FieldsClass

    ''' <summary>
    ''' Has no initializer, so it is Nothing and Fields_ext returns Nothing until an array is
    ''' assigned.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Declared without New; each constructor calls initi on it as its last step.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Neither status value is assigned by the constructors, so both properties return the default
    ''' value of their type until other code sets the fields.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Keeps the default data path and leaves string trimming off.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Sets only the trim flag and keeps the default data path.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Path.GetFileName takes just the file name from the default path, and Path.Combine joins it
    ''' to DataPath. For example, DataPath "D:\shop" gives "D:\shop\" followed by that file name. An
    ''' empty DataPath leaves the bare file name as a relative path, and Nothing makes Path.Combine
    ''' throw ArgumentNullException.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Rebuilds the path exactly as the single DataPath constructor does, then stores the trim
    ''' flag; the two steps do not depend on each other's order.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Like every record property below, the getter returns the member of pvFields and the setter
    ''' writes it back; no range or Nothing check is made here.
    ''' </summary>
    Public Property fldarnr() As Decimal
        Get
            Return pvFields.fldarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarnr = value
        End Set
    End Property

    Public Property fldarbez() As String
        Get
            Return pvFields.fldarbez
        End Get
        Set(ByVal value As String)
            pvFields.fldarbez = value
        End Set
    End Property

    Public Property fldarkua2() As String
        Get
            Return pvFields.fldarkua2
        End Get
        Set(ByVal value As String)
            pvFields.fldarkua2 = value
        End Set
    End Property

    Public Property fldarnra2() As Decimal
        Get
            Return pvFields.fldarnra2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarnra2 = value
        End Set
    End Property

    ''' <summary>
    ''' fldarean_a to fldarean_e are five Decimal siblings, each tied to its own member of pvFields,
    ''' so setting one never changes another.
    ''' </summary>
    Public Property fldarean_a() As Decimal
        Get
            Return pvFields.fldarean_a
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarean_a = value
        End Set
    End Property

    Public Property fldarean_b() As Decimal
        Get
            Return pvFields.fldarean_b
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarean_b = value
        End Set
    End Property

    Public Property fldarean_c() As Decimal
        Get
            Return pvFields.fldarean_c
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarean_c = value
        End Set
    End Property

    Public Property fldarean_d() As Decimal
        Get
            Return pvFields.fldarean_d
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarean_d = value
        End Set
    End Property

    Public Property fldarean_e() As Decimal
        Get
            Return pvFields.fldarean_e
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarean_e = value
        End Set
    End Property

    ''' <summary>
    ''' fldarku_a to fldarku_n are fourteen String properties handled the same way; a Nothing value
    ''' is passed straight to the member.
    ''' </summary>
    Public Property fldarku_a() As String
        Get
            Return pvFields.fldarku_a
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_a = value
        End Set
    End Property

    Public Property fldarku_b() As String
        Get
            Return pvFields.fldarku_b
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_b = value
        End Set
    End Property

    Public Property fldarku_c() As String
        Get
            Return pvFields.fldarku_c
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_c = value
        End Set
    End Property

    Public Property fldarku_d() As String
        Get
            Return pvFields.fldarku_d
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_d = value
        End Set
    End Property

    Public Property fldarku_e() As String
        Get
            Return pvFields.fldarku_e
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_e = value
        End Set
    End Property

    Public Property fldarku_f() As String
        Get
            Return pvFields.fldarku_f
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_f = value
        End Set
    End Property

    Public Property fldarku_g() As String
        Get
            Return pvFields.fldarku_g
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_g = value
        End Set
    End Property

    Public Property fldarku_h() As String
        Get
            Return pvFields.fldarku_h
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_h = value
        End Set
    End Property

    Public Property fldarku_i() As String
        Get
            Return pvFields.fldarku_i
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_i = value
        End Set
    End Property

    Public Property fldarku_j() As String
        Get
            Return pvFields.fldarku_j
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_j = value
        End Set
    End Property

    Public Property fldarku_k() As String
        Get
            Return pvFields.fldarku_k
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_k = value
        End Set
    End Property

    Public Property fldarku_l() As String
        Get
            Return pvFields.fldarku_l
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_l = value
        End Set
    End Property

    Public Property fldarku_m() As String
        Get
            Return pvFields.fldarku_m
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_m = value
        End Set
    End Property

    Public Property fldarku_n() As String
        Get
            Return pvFields.fldarku_n
        End Get
        Set(ByVal value As String)
            pvFields.fldarku_n = value
        End Set
    End Property

    ''' <summary>
    ''' Although it sits among Decimal properties, this one is a String and takes any text
    ''' unchanged.
    ''' </summary>
    Public Property fldarsortkzinv() As String
        Get
            Return pvFields.fldarsortkzinv
        End Get
        Set(ByVal value As String)
            pvFields.fldarsortkzinv = value
        End Set
    End Property

    Public Property fldarzeile2() As Decimal
        Get
            Return pvFields.fldarzeile2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarzeile2 = value
        End Set
    End Property

    Public Property fldarzeile3() As Decimal
        Get
            Return pvFields.fldarzeile3
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarzeile3 = value
        End Set
    End Property

    Public Property fldarbezlang() As String
        Get
            Return pvFields.fldarbezlang
        End Get
        Set(ByVal value As String)
            pvFields.fldarbezlang = value
        End Set
    End Property

    Public Property fldarme() As String
        Get
            Return pvFields.fldarme
        End Get
        Set(ByVal value As String)
            pvFields.fldarme = value
        End Set
    End Property

    Public Property fldarproduktinfo() As String
        Get
            Return pvFields.fldarproduktinfo
        End Get
        Set(ByVal value As String)
            pvFields.fldarproduktinfo = value
        End Set
    End Property

    Public Property fldarbon() As String
        Get
            Return pvFields.fldarbon
        End Get
        Set(ByVal value As String)
            pvFields.fldarbon = value
        End Set
    End Property

    Public Property fldarbonsort() As Decimal
        Get
            Return pvFields.fldarbonsort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarbonsort = value
        End Set
    End Property

    Public Property fldarkalkekp() As Decimal
        Get
            Return pvFields.fldarkalkekp
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarkalkekp = value
        End Set
    End Property

    Public Property fldarkalkekpbetrag() As Decimal
        Get
            Return pvFields.fldarkalkekpbetrag
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarkalkekpbetrag = value
        End Set
    End Property

    Public Property fldarkalkekpprozent() As Decimal
        Get
            Return pvFields.fldarkalkekpprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarkalkekpprozent = value
        End Set
    End Property

    Public Property fldarsperretag() As String
        Get
            Return pvFields.fldarsperretag
        End Get
        Set(ByVal value As String)
            pvFields.fldarsperretag = value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the member it reads: it gets and sets fldarsperreuhrzv.
    ''' </summary>
    Public Property BlockTimeFrom() As Decimal
        Get
            Return pvFields.fldarsperreuhrzv
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsperreuhrzv = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes fldarsperreuhrzb, the partner member of BlockTimeFrom; nothing here checks
    ''' how the two values relate.
    ''' </summary>
    Public Property BlockTimeTo() As Decimal
        Get
            Return pvFields.fldarsperreuhrzb
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsperreuhrzb = value
        End Set
    End Property

    Public Property fldareanprintcode() As String
        Get
            Return pvFields.fldareanprintcode
        End Get
        Set(ByVal value As String)
            pvFields.fldareanprintcode = value
        End Set
    End Property

    Public Property fldarinhalt() As Decimal
        Get
            Return pvFields.fldarinhalt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarinhalt = value
        End Set
    End Property

    Public Property fldareinheit() As String
        Get
            Return pvFields.fldareinheit
        End Get
        Set(ByVal value As String)
            pvFields.fldareinheit = value
        End Set
    End Property

    Public Property fldarschwund() As Decimal
        Get
            Return pvFields.fldarschwund
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarschwund = value
        End Set
    End Property

    Public Property fldareinheitschwund() As String
        Get
            Return pvFields.fldareinheitschwund
        End Get
        Set(ByVal value As String)
            pvFields.fldareinheitschwund = value
        End Set
    End Property

    Public Property fldareinheitoffen() As String
        Get
            Return pvFields.fldareinheitoffen
        End Get
        Set(ByVal value As String)
            pvFields.fldareinheitoffen = value
        End Set
    End Property

    Public Property fldarinvgesamtgew() As Decimal
        Get
            Return pvFields.fldarinvgesamtgew
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarinvgesamtgew = value
        End Set
    End Property

    Public Property fldarinvleergew() As Decimal
        Get
            Return pvFields.fldarinvleergew
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarinvleergew = value
        End Set
    End Property

    Public Property fldarinvanzeinheiten() As Decimal
        Get
            Return pvFields.fldarinvanzeinheiten
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarinvanzeinheiten = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Decimal with no conversion, so whatever encoding a caller uses is kept exactly
    ''' as given.
    ''' </summary>
    Public Property fldarbestdatum() As Decimal
        Get
            Return pvFields.fldarbestdatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarbestdatum = value
        End Set
    End Property

    ''' <summary>
    ''' Another renamed wrapper that works on fldarletztlief.
    ''' </summary>
    Public Property LastSupplier() As Decimal
        Get
            Return pvFields.fldarletztlief
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarletztlief = value
        End Set
    End Property

    Public Property fldarwaagetara() As Decimal
        Get
            Return pvFields.fldarwaagetara
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarwaagetara = value
        End Set
    End Property

    Public Property fldarlagernr() As String
        Get
            Return pvFields.fldarlagernr
        End Get
        Set(ByVal value As String)
            pvFields.fldarlagernr = value
        End Set
    End Property

    Public Property fldareinkauf() As Decimal
        Get
            Return pvFields.fldareinkauf
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldareinkauf = value
        End Set
    End Property

    Public Property fldarneutral() As Decimal
        Get
            Return pvFields.fldarneutral
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarneutral = value
        End Set
    End Property

    Public Property fldarneutral2() As Decimal
        Get
            Return pvFields.fldarneutral2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarneutral2 = value
        End Set
    End Property

    Public Property fldarmenuebestellung() As Decimal
        Get
            Return pvFields.fldarmenuebestellung
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarmenuebestellung = value
        End Set
    End Property

    Public Property fldarbeilage() As Decimal
        Get
            Return pvFields.fldarbeilage
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarbeilage = value
        End Set
    End Property

    Public Property fldarbusbon() As Decimal
        Get
            Return pvFields.fldarbusbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarbusbon = value
        End Set
    End Property

    Public Property fldarcolor() As Decimal
        Get
            Return pvFields.fldarcolor
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarcolor = value
        End Set
    End Property

    Public Property fldarvorschalttaste() As Decimal
        Get
            Return pvFields.fldarvorschalttaste
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarvorschalttaste = value
        End Set
    End Property

    Public Property fldarmengenach() As Decimal
        Get
            Return pvFields.fldarmengenach
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarmengenach = value
        End Set
    End Property

    Public Property fldarekvkardispvanzeig() As Decimal
        Get
            Return pvFields.fldarekvkardispvanzeig
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarekvkardispvanzeig = value
        End Set
    End Property

    Public Property fldarsperrebistagesab() As Decimal
        Get
            Return pvFields.fldarsperrebistagesab
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsperrebistagesab = value
        End Set
    End Property

    Public Property fldarkredit() As Decimal
        Get
            Return pvFields.fldarkredit
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarkredit = value
        End Set
    End Property

    Public Property fldarbonanschankkredit() As Decimal
        Get
            Return pvFields.fldarbonanschankkredit
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarbonanschankkredit = value
        End Set
    End Property

    Public Property fldarscti() As Decimal
        Get
            Return pvFields.fldarscti
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarscti = value
        End Set
    End Property

    Public Property fldarpreisnachbon() As Decimal
        Get
            Return pvFields.fldarpreisnachbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarpreisnachbon = value
        End Set
    End Property

    Public Property fldarpreis0erl() As Decimal
        Get
            Return pvFields.fldarpreis0erl
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarpreis0erl = value
        End Set
    End Property

    Public Property fldarpreis0rech() As Decimal
        Get
            Return pvFields.fldarpreis0rech
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarpreis0rech = value
        End Set
    End Property

    Public Property fldarkeabr() As Decimal
        Get
            Return pvFields.fldarkeabr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarkeabr = value
        End Set
    End Property

    Public Property fldarminus() As Decimal
        Get
            Return pvFields.fldarminus
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarminus = value
        End Set
    End Property

    Public Property fldarinvgrammverw() As Decimal
        Get
            Return pvFields.fldarinvgrammverw
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarinvgrammverw = value
        End Set
    End Property

    Public Property fldarwaageartikel() As Decimal
        Get
            Return pvFields.fldarwaageartikel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarwaageartikel = value
        End Set
    End Property

    Public Property fldarsperrbest() As Decimal
        Get
            Return pvFields.fldarsperrbest
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarsperrbest = value
        End Set
    End Property

    Public Property fldarrabattfaehig() As Decimal
        Get
            Return pvFields.fldarrabattfaehig
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarrabattfaehig = value
        End Set
    End Property

    Public Property fldaretikettedrucken() As Decimal
        Get
            Return pvFields.fldaretikettedrucken
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldaretikettedrucken = value
        End Set
    End Property

    Public Property fldarverbucht() As Decimal
        Get
            Return pvFields.fldarverbucht
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarverbucht = value
        End Set
    End Property

    Public Property fldarfixebeilmaxmenge() As Decimal
        Get
            Return pvFields.fldarfixebeilmaxmenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarfixebeilmaxmenge = value
        End Set
    End Property

    Public Property fldarexportmarketing() As Decimal
        Get
            Return pvFields.fldarexportmarketing
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarexportmarketing = value
        End Set
    End Property

    Public Property fldarpreisabzugprozent() As Decimal
        Get
            Return pvFields.fldarpreisabzugprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarpreisabzugprozent = value
        End Set
    End Property

    Public Property fldarpreisabzugprebene() As Decimal
        Get
            Return pvFields.fldarpreisabzugprebene
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarpreisabzugprebene = value
        End Set
    End Property

    ''' <summary>
    ''' The last record property; like the others it passes values through to pvFields without
    ''' change.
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
    ''' Unlike the DataPath constructors, the setter replaces the whole path, file name included,
    ''' with the given string.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property

    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from DataPath; setting one does not change the other.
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
    ''' Setting Keys replaces the stored KeysStruct with the value the caller supplies.
    ''' </summary>
    Public Property Keys() As ArticleTable.KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As ArticleTable.KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Changing the flag after construction only changes the stored Boolean.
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
    ''' Assigning a new FieldsClass redirects every record property to it, and the values held by
    ''' the previous instance no longer show through this class.
    ''' </summary>
    Public Property Fields() As ArticleTable.FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As ArticleTable.FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the array exactly as it was last assigned, or Nothing if none was, so callers must
    ''' check for Nothing before indexing.
    ''' </summary>
    Public Property Fields_ext() As ArticleTable.FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As ArticleTable.FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers can read the extended status but cannot replace it through this
    ''' property.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Read-only like ExtendedStatInfo; it returns whatever pvStatInfo currently holds.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

End Class
