' Holds the in-memory state for one table record. A FieldsClass instance in pvFields carries the
' column values, and the public fld* properties read and write its members directly, with no
' conversion, trimming or validation. The constructors set the data file location and the
' string-trimming flag, then initialise pvFieldsIntern through its initi method. Fixed-size byte
' buffers, a key length, native pointers, a pin handle and one-value scratch arrays are kept per
' instance as working storage. Whole-object properties let callers swap the field container, the
' extra field array, the key set and the path settings, and read the two statistics values.
Imports LYBTRCOM.Globals

Partial Public Class BtrieveTable16
    ''' <summary>
    ''' VB array bounds are upper indexes, not lengths, so (127) gives 128 bytes here. By the same
    ''' rule _byteScratch holds 30 bytes and each scratch array declared with (0) holds exactly one
    ''' element.
    ''' </summary>
    Private PositionBlock(127) As Byte
    ''' <summary>
    ''' Stored as a Short. 255 is only the initial value, and none of the four constructors changes
    ''' it.
    ''' </summary>
    Private KeyBufferLength As Short = 255 '        'DE: Max Key-Laenge 255.
    ''' <summary>
    ''' IntPtr is a structure, so both pointer fields start as IntPtr.Zero; none of the four
    ''' constructors assigns them.
    ''' </summary>
    Private pvPtr As IntPtr
    ''' <summary>
    ''' Created once per instance during field initialisation, so whatever is appended stays in the
    ''' builder between uses until it is cleared.
    ''' </summary>
    Private _textBuilder As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr    'DE: ein Reserve-pointer.
    ''' <summary>
    ''' GCHandle is a structure, so this starts unallocated, with IsAllocated False, until a handle
    ''' from GCHandle.Alloc is stored here.
    ''' </summary>
    Private _pinHandle As System.Runtime.InteropServices.GCHandle

    ''' <summary>
    ''' Index 0 through 29 are valid, so writing a 31st byte throws IndexOutOfRangeException rather
    ''' than growing the array.
    ''' </summary>
    Private _byteScratch(29) As Byte
    Private _ushortScratch(0) As UInt16 '        'DE: fuer Short und Word Felder
    Private _uintScratch(0) As UInt32 '        'DE: fuer Integer und Smallint Felder
    Private _ulongScratch(0) As UInt64 '        'DE: fuer Int64 Felder
    Private _floatScratch(0) As Single
    Private _doubleScratch(0) As Double '        'DE: fuer Floats (Double, Single)
    ''' <summary>
    ''' Constructors that take a DataPath keep only the file-name part of this default and place it
    ''' in the given directory; the other two constructors leave it unchanged.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kalksql.mkd"
    ''' <summary>
    ''' Both start empty rather than Nothing and change only through the Directory and Owner
    ''' properties.
    ''' </summary>
    Private pvDirectory As String = String.Empty 'DE: Kann temporär ein anderes Verzeichnis verwenden.
    Private pvOwnerName As String = String.Empty
    Private pvKeys As KeysStruct = New KeysStruct
    ''' <summary>
    ''' Stays False unless a constructor with Trim_Strings or the TrimStrings property sets it.
    ''' </summary>
    Private pvTrimStrings As Boolean = False

    Private pvFields As FieldsClass = New FieldsClass 'DE: Felder-Werte ausserhalb des BDE-Puffers.
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until Fields_ext is assigned; callers must check
    ''' for Nothing before indexing or reading Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Each of the four constructors calls initi on this field as its last step, after MyBase.New.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Exposed only through the read-only ExtendedStatInfo and StatInformation properties, so
    ''' outside code cannot replace either value through this class part.
    ''' </summary>
    Private pvStatExt As StatExtended
    Private pvStatInfo As StatInfo


    ''' <summary>
    ''' Keeps the default data path and leaves trimming off; MyBase.New must come first because VB
    ''' requires the base constructor call to be the first statement.
    ''' </summary>
    Sub New()
        MyBase.New()
        Call pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Sets pvTrimStrings before initi runs; the data path stays at the default.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Swaps only the directory. For example, "d:\data" plus the default's file name F gives
    ''' "d:\data\F". An empty DataPath gives just F, and Nothing makes Path.Combine throw
    ''' ArgumentNullException.
    ''' </summary>
    Sub New(ByVal DataPath As String)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Call pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Applies the same directory rule as the DataPath-only constructor, then stores the trim flag
    ''' before initi runs.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        Call pvFieldsIntern.initi()
    End Sub


    ''' <summary>
    ''' Like every fld* property here, Get and Set go straight to the pvFields member, so assigning
    ''' a new object through Fields redirects all of them at once.
    ''' </summary>
    Public Property fldlkdatum As Decimal
        Get
            fldlkdatum = pvFields.fldlkdatum
        End Get
        Set(value As Decimal)
            pvFields.fldlkdatum = value
        End Set
    End Property

    Public Property fldlksortierung As Decimal
        Get
            fldlksortierung = pvFields.fldlksortierung
        End Get
        Set(value As Decimal)
            pvFields.fldlksortierung = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Ekarnr, not a member named like the property; renaming one side does not
    ''' rename the other.
    ''' </summary>
    Public Property fldlkekarnr As Decimal
        Get
            fldlkekarnr = pvFields.Ekarnr
        End Get
        Set(value As Decimal)
            pvFields.Ekarnr = value
        End Set
    End Property

    Public Property fldlksort As Decimal
        Get
            fldlksort = pvFields.fldlksort
        End Get
        Set(value As Decimal)
            pvFields.fldlksort = value
        End Set
    End Property

    Public Property fldlkart1 As Decimal
        Get
            fldlkart1 = pvFields.fldlkart1
        End Get
        Set(value As Decimal)
            pvFields.fldlkart1 = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Ekarnr1; the property name and the backing member name differ.
    ''' </summary>
    Public Property fldlkekarnr1 As Decimal
        Get
            fldlkekarnr1 = pvFields.Ekarnr1
        End Get
        Set(value As Decimal)
            pvFields.Ekarnr1 = value
        End Set
    End Property

    Public Property fldlkdatum1 As Decimal
        Get
            fldlkdatum1 = pvFields.fldlkdatum1
        End Get
        Set(value As Decimal)
            pvFields.fldlkdatum1 = value
        End Set
    End Property

    Public Property fldlksort1 As Decimal
        Get
            fldlksort1 = pvFields.fldlksort1
        End Get
        Set(value As Decimal)
            pvFields.fldlksort1 = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.LagernrNum2 rather than a member named like the property.
    ''' </summary>
    Public Property fldlklagernrnum2 As Decimal
        Get
            fldlklagernrnum2 = pvFields.LagernrNum2
        End Get
        Set(value As Decimal)
            pvFields.LagernrNum2 = value
        End Set
    End Property

    Public Property fldlkekarnr2 As Decimal
        Get
            fldlkekarnr2 = pvFields.Ekarnr2
        End Get
        Set(value As Decimal)
            pvFields.Ekarnr2 = value
        End Set
    End Property

    Public Property fldlkdatum2 As Decimal
        Get
            fldlkdatum2 = pvFields.fldlkdatum2
        End Get
        Set(value As Decimal)
            pvFields.fldlkdatum2 = value
        End Set
    End Property

    Public Property fldlksort2 As Decimal
        Get
            fldlksort2 = pvFields.fldlksort2
        End Get
        Set(value As Decimal)
            pvFields.fldlksort2 = value
        End Set
    End Property

    Public Property fldlkekarnr3 As Decimal
        Get
            fldlkekarnr3 = pvFields.Ekarnr3
        End Get
        Set(value As Decimal)
            pvFields.Ekarnr3 = value
        End Set
    End Property

    Public Property fldlklagernrnum3 As Decimal
        Get
            fldlklagernrnum3 = pvFields.LagernrNum3
        End Get
        Set(value As Decimal)
            pvFields.LagernrNum3 = value
        End Set
    End Property

    Public Property fldlkdatum3 As Decimal
        Get
            fldlkdatum3 = pvFields.fldlkdatum3
        End Get
        Set(value As Decimal)
            pvFields.fldlkdatum3 = value
        End Set
    End Property

    Public Property fldlksortierung3 As Decimal
        Get
            fldlksortierung3 = pvFields.fldlksortierung3
        End Get
        Set(value As Decimal)
            pvFields.fldlksortierung3 = value
        End Set
    End Property

    Public Property fldlksort3 As Decimal
        Get
            fldlksort3 = pvFields.fldlksort3
        End Get
        Set(value As Decimal)
            pvFields.fldlksort3 = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Wsnr.
    ''' </summary>
    Public Property fldlkwsnr As Decimal
        Get
            fldlkwsnr = pvFields.Wsnr
        End Get
        Set(value As Decimal)
            pvFields.Wsnr = value
        End Set
    End Property

    ''' <summary>
    ''' String setters store the value as given. pvTrimStrings is not applied here, and Nothing
    ''' passes through unchanged.
    ''' </summary>
    Public Property fldlkbediener As String
        Get
            fldlkbediener = pvFields.fldlkbediener
        End Get
        Set(value As String)
            pvFields.fldlkbediener = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Bdname.
    ''' </summary>
    Public Property fldlkbdname As String
        Get
            fldlkbdname = pvFields.Bdname
        End Get
        Set(value As String)
            pvFields.Bdname = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.LagernrText, a member whose name differs from the property.
    ''' </summary>
    Public Property fldlklagernrx As String
        Get
            fldlklagernrx = pvFields.LagernrText
        End Get
        Set(value As String)
            pvFields.LagernrText = value
        End Set
    End Property

    Public Property fldlkumvon As Decimal
        Get
            fldlkumvon = pvFields.fldlkumvon
        End Get
        Set(value As Decimal)
            pvFields.fldlkumvon = value
        End Set
    End Property

    Public Property fldlkumbis As Decimal
        Get
            fldlkumbis = pvFields.fldlkumbis
        End Get
        Set(value As Decimal)
            pvFields.fldlkumbis = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Grund.
    ''' </summary>
    Public Property fldlkgrund As String
        Get
            fldlkgrund = pvFields.Grund
        End Get
        Set(value As String)
            pvFields.Grund = value
        End Set
    End Property

    Public Property fldlkinterneskonto As String
        Get
            fldlkinterneskonto = pvFields.fldlkinterneskonto
        End Get
        Set(value As String)
            pvFields.fldlkinterneskonto = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Uhrz.
    ''' </summary>
    Public Property fldlkuhrz As Decimal
        Get
            fldlkuhrz = pvFields.Uhrz
        End Get
        Set(value As Decimal)
            pvFields.Uhrz = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.Passw and passed through as a Decimal with no transformation.
    ''' </summary>
    Public Property fldlkpassw As Decimal
        Get
            fldlkpassw = pvFields.Passw
        End Get
        Set(value As Decimal)
            pvFields.Passw = value
        End Set
    End Property

    Public Property fldlkekarbez As String
        Get
            fldlkekarbez = pvFields.Ekarbez
        End Get
        Set(value As String)
            pvFields.Ekarbez = value
        End Set
    End Property

    Public Property fldlkekbetragnetto As Decimal
        Get
            fldlkekbetragnetto = pvFields.fldlkekbetragnetto
        End Get
        Set(value As Decimal)
            pvFields.fldlkekbetragnetto = value
        End Set
    End Property

    Public Property fldlkvkarnr As Decimal
        Get
            fldlkvkarnr = pvFields.Vkarnr
        End Get
        Set(value As Decimal)
            pvFields.Vkarnr = value
        End Set
    End Property

    Public Property fldlkvkarbez As String
        Get
            fldlkvkarbez = pvFields.Vkarbez
        End Get
        Set(value As String)
            pvFields.Vkarbez = value
        End Set
    End Property

    Public Property fldlkvkmenge As Decimal
        Get
            fldlkvkmenge = pvFields.Vkmenge
        End Get
        Set(value As Decimal)
            pvFields.Vkmenge = value
        End Set
    End Property

    Public Property fldlkwebeleg As Decimal
        Get
            fldlkwebeleg = pvFields.fldlkwebeleg
        End Get
        Set(value As Decimal)
            pvFields.fldlkwebeleg = value
        End Set
    End Property

    Public Property fldlkdatensatznichtverw As Decimal
        Get
            fldlkdatensatznichtverw = pvFields.fldlkdatensatznichtverw
        End Get
        Set(value As Decimal)
            pvFields.fldlkdatensatznichtverw = value
        End Set
    End Property

    Public Property fldlkekeinheit As String
        Get
            fldlkekeinheit = pvFields.fldlkekeinheit
        End Get
        Set(value As String)
            pvFields.fldlkekeinheit = value
        End Set
    End Property

    Public Property fldlkekinhalt As Decimal
        Get
            fldlkekinhalt = pvFields.fldlkekinhalt
        End Get
        Set(value As Decimal)
            pvFields.fldlkekinhalt = value
        End Set
    End Property

    Public Property fldlktextgebinde As String
        Get
            fldlktextgebinde = pvFields.fldlktextgebinde
        End Get
        Set(value As String)
            pvFields.fldlktextgebinde = value
        End Set
    End Property

    Public Property fldlkekeinhprogebinde As Decimal
        Get
            fldlkekeinhprogebinde = pvFields.fldlkekeinhprogebinde
        End Get
        Set(value As Decimal)
            pvFields.fldlkekeinhprogebinde = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by pvFields.UnitOfMeasure, so searching for the property name will not find the
    ''' backing member.
    ''' </summary>
    Public Property fldlkekme As String
        Get
            fldlkekme = pvFields.UnitOfMeasure
        End Get
        Set(value As String)
            pvFields.UnitOfMeasure = value
        End Set
    End Property

    Public Property fldlkeinheitoffen As String
        Get
            fldlkeinheitoffen = pvFields.fldlkeinheitoffen
        End Get
        Set(value As String)
            pvFields.fldlkeinheitoffen = value
        End Set
    End Property

    Public Property fldlkbestandaltgebinde As Decimal
        Get
            fldlkbestandaltgebinde = pvFields.fldlkbestandaltgebinde
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandaltgebinde = value
        End Set
    End Property

    Public Property fldlkbestandaltganze As Decimal
        Get
            fldlkbestandaltganze = pvFields.fldlkbestandaltganze
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandaltganze = value
        End Set
    End Property

    Public Property fldlkbestandaltoffen As Decimal
        Get
            fldlkbestandaltoffen = pvFields.fldlkbestandaltoffen
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandaltoffen = value
        End Set
    End Property

    Public Property fldlkbestandaltinkle As Decimal
        Get
            fldlkbestandaltinkle = pvFields.fldlkbestandaltinkle
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandaltinkle = value
        End Set
    End Property

    Public Property fldlkbestveraendgeb As Decimal
        Get
            fldlkbestveraendgeb = pvFields.fldlkbestveraendgeb
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestveraendgeb = value
        End Set
    End Property

    Public Property fldlkbestveraendganze As Decimal
        Get
            fldlkbestveraendganze = pvFields.fldlkbestveraendganze
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestveraendganze = value
        End Set
    End Property

    Public Property fldlkbestveraendoffen As Decimal
        Get
            fldlkbestveraendoffen = pvFields.fldlkbestveraendoffen
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestveraendoffen = value
        End Set
    End Property

    Public Property fldlkbestveraendinkle As Decimal
        Get
            fldlkbestveraendinkle = pvFields.fldlkbestveraendinkle
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestveraendinkle = value
        End Set
    End Property

    Public Property fldlkbestandneugebinde As Decimal
        Get
            fldlkbestandneugebinde = pvFields.fldlkbestandneugebinde
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandneugebinde = value
        End Set
    End Property

    Public Property fldlkbestandneuganze As Decimal
        Get
            fldlkbestandneuganze = pvFields.fldlkbestandneuganze
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandneuganze = value
        End Set
    End Property

    Public Property fldlkbestandneuoffen As Decimal
        Get
            fldlkbestandneuoffen = pvFields.fldlkbestandneuoffen
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandneuoffen = value
        End Set
    End Property

    Public Property fldlkbestandneuinkle As Decimal
        Get
            fldlkbestandneuinkle = pvFields.fldlkbestandneuinkle
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandneuinkle = value
        End Set
    End Property

    Public Property fldlkbestandaltinanteil As Decimal
        Get
            fldlkbestandaltinanteil = pvFields.fldlkbestandaltinanteil
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandaltinanteil = value
        End Set
    End Property

    Public Property fldlkbestveraendinant As Decimal
        Get
            fldlkbestveraendinant = pvFields.fldlkbestveraendinant
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestveraendinant = value
        End Set
    End Property

    Public Property fldlkbestandneuinanteil As Decimal
        Get
            fldlkbestandneuinanteil = pvFields.fldlkbestandneuinanteil
        End Get
        Set(value As Decimal)
            pvFields.fldlkbestandneuinanteil = value
        End Set
    End Property

    ''' <summary>
    ''' Passed through like the other string fields; no length or padding is enforced in this
    ''' setter.
    ''' </summary>
    Public Property fldfiller As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property


    ''' <summary>
    ''' The setter replaces the whole path, directory and file name alike, unlike the constructors,
    ''' which swap only the directory. No validation is done.
    ''' </summary>
    Public Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as given, including Nothing.
    ''' </summary>
    Public Property Owner() As String 'DE: Eigentümer / Besitzer eines Datenbestandes. 04.08.2009
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property
    ''' <summary>
    ''' Only stores the value; setting it does not alter pvDataPath.
    ''' </summary>
    Public Property Directory() As String 'DE: Kann temporär ein anderes Verzeichnis verwenden.
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property
    ''' <summary>
    ''' Get and Set pass pvKeys through with no logic of their own.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this after construction has the same effect on pvTrimStrings as passing Trim_Strings
    ''' to a constructor.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting replaces the object behind every fld* property, so values set earlier through those
    ''' properties stay with the old object.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the array reference itself, so element changes made through the returned array alter
    ''' pvFieldsExtr. It is Nothing until first set.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property
    ''' <summary>
    ''' Has no setter; callers can read the value held in pvStatExt but cannot replace it here.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended 'DE: Erweiterte Statistics-Information SQL-Datenbank.
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Read-only, like ExtendedStatInfo; it returns whatever pvStatInfo currently holds.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property


End Class 'BtrieveTable16
