Partial Public Class BtrieveFile3

    ''' <summary>
    ''' All Decimal setters in this file pass Value to pvFields unchanged. They do no range, sign or
    ''' rounding check, so switch-like settings accept any Decimal, such as 2 or -1.
    ''' </summary>
    Public Property fldfabrprozvonpreis1() As Decimal
        Get
            ' The getter assigns to the property's own name, which in Visual Basic sets the value
            ' returned at End Get. Decimal is a value type, so the caller gets a copy. Changing
            ' that copy leaves pvFields.fldfabrprozvonpreis1 as it was until the setter runs.
            fldfabrprozvonpreis1 = pvFields.fldfabrprozvonpreis1
        End Get
        Set(Value As Decimal)
            ' The assignment goes straight into the object pvFields refers to at the moment of the
            ' call. A later read returns the same Decimal with its scale. If 12.50 is set, it
            ' reads back as 12.50 and prints with two decimals. A stored 12.5 prints as 12.5,
            ' although both compare equal.
            pvFields.fldfabrprozvonpreis1 = Value
        End Set
    End Property

    Public Property fldfascprozvonpreis1() As Decimal
        Get
            fldfascprozvonpreis1 = pvFields.fldfascprozvonpreis1
        End Get
        Set(Value As Decimal)
            ' fldfabrprozvonpreis1, fldfascprozvonpreis1, fldfavwprozvonpreis1 and
            ' fldfafaprozvonpreis1 are four separate members. Setting one does not adjust the
            ' others, and no sum across them is computed or limited here. Values such as 60, 60, 0
            ' and 0 are all kept as given.
            pvFields.fldfascprozvonpreis1 = Value
        End Set
    End Property

    Public Property fldfavwprozvonpreis1() As Decimal
        Get
            fldfavwprozvonpreis1 = pvFields.fldfavwprozvonpreis1
        End Get
        Set(Value As Decimal)
            pvFields.fldfavwprozvonpreis1 = Value
        End Set
    End Property

    Public Property fldfafaprozvonpreis1() As Decimal
        Get
            fldfafaprozvonpreis1 = pvFields.fldfafaprozvonpreis1
        End Get
        Set(Value As Decimal)
            pvFields.fldfafaprozvonpreis1 = Value
        End Set
    End Property

    Public Property fldfagasort() As Decimal
        Get
            ' Each getter reads pvFields again on every call and caches nothing. Reading the same
            ' property twice can give two results if a setter or a new Fields object came in
            ' between.
            fldfagasort = pvFields.fldfagasort
        End Get
        Set(Value As Decimal)
            ' An Integer argument such as 3 widens to Decimal 3 without loss, so callers can pass
            ' whole numbers directly. What is stored is exactly the value that arrives after that
            ' conversion.
            pvFields.fldfagasort = Value
        End Set
    End Property

    Public Property fldfaarsort() As Decimal
        Get
            fldfaarsort = pvFields.fldfaarsort
        End Get
        Set(Value As Decimal)
            pvFields.fldfaarsort = Value
        End Set
    End Property

    Public Property fldfajederaufjedentisch() As Decimal
        Get
            fldfajederaufjedentisch = pvFields.fldfajederaufjedentisch
        End Get
        Set(Value As Decimal)
            ' A test such as If fldfajederaufjedentisch = 1 compares Decimal values, so a stored
            ' 1, 1.0 or 1.00 matches and a stored 2 or -1 does not. A test against 0 instead, such
            ' as <> 0, is true for 1, 2 and -1 alike.
            pvFields.fldfajederaufjedentisch = Value
        End Set
    End Property

    ''' <summary>
    ''' fldfatinrv and fldfatinrb are stored independently. Nothing here checks that one is below
    ''' the other, so a caller can store a reversed pair such as 50 and 10.
    ''' </summary>
    Public Property fldfatinrv() As Decimal
        Get
            fldfatinrv = pvFields.fldfatinrv
        End Get
        Set(Value As Decimal)
            ' Callers that need fldfatinrv and fldfatinrb in order must compare them after both
            ' are set. The two setter calls run one after the other, so a read between them sees
            ' the new value of one beside the old value of the other.
            pvFields.fldfatinrv = Value
        End Set
    End Property

    Public Property fldfatinrb() As Decimal
        Get
            fldfatinrb = pvFields.fldfatinrb
        End Get
        Set(Value As Decimal)
            pvFields.fldfatinrb = Value
        End Set
    End Property

    Public Property fldfarefreshtischart() As Decimal
        Get
            fldfarefreshtischart = pvFields.fldfarefreshtischart
        End Get
        Set(Value As Decimal)
            pvFields.fldfarefreshtischart = Value
        End Set
    End Property

    Public Property fldfaposregetr() As Decimal
        Get
            fldfaposregetr = pvFields.fldfaposregetr
        End Get
        Set(Value As Decimal)
            ' fldfaposregetr and fldfaposzwregetr are written to different members. A call to one
            ' setter never writes the other.
            pvFields.fldfaposregetr = Value
        End Set
    End Property

    Public Property fldfaposzwregetr() As Decimal
        Get
            fldfaposzwregetr = pvFields.fldfaposzwregetr
        End Get
        Set(Value As Decimal)
            pvFields.fldfaposzwregetr = Value
        End Set
    End Property

    Public Property fldfaduplikatabbetrag() As Decimal
        Get
            fldfaduplikatabbetrag = pvFields.fldfaduplikatabbetrag
        End Get
        Set(Value As Decimal)
            ' Because the type is Decimal, an amount such as 0.01 is held exactly, without the
            ' binary approximation a Double would bring. Whatever is assigned is what later reads
            ' return.
            pvFields.fldfaduplikatabbetrag = Value
        End Set
    End Property

    Public Property fldfatischueb() As Decimal
        Get
            fldfatischueb = pvFields.fldfatischueb
        End Get
        Set(Value As Decimal)
            pvFields.fldfatischueb = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the backing member TurnoverOverview. Search for both names when
    ''' tracing where this value is used.
    ''' </summary>
    Public Property RevenueOverview() As Decimal
        Get
            ' The getter reads TurnoverOverview and the setter writes that same member, so a write
            ' followed by a read returns the written value. If only one of the two lines is
            ' renamed, setting 100 would read back whatever the getter's member holds instead.
            RevenueOverview = pvFields.TurnoverOverview
        End Get
        Set(Value As Decimal)
            pvFields.TurnoverOverview = Value
        End Set
    End Property

    Public Property fldfaersterstischkartei() As Decimal
        Get
            fldfaersterstischkartei = pvFields.fldfaersterstischkartei
        End Get
        Set(Value As Decimal)
            pvFields.fldfaersterstischkartei = Value
        End Set
    End Property

    Public Property fldfaerstertischname() As Decimal
        Get
            ' fldfaerstertischname holds a Decimal. Assigning a String relies on an implicit
            ' conversion that Option Strict On rejects at compile time. With Option Strict Off,
            ' non-numeric text throws InvalidCastException at run time.
            fldfaerstertischname = pvFields.fldfaerstertischname
        End Get
        Set(Value As Decimal)
            pvFields.fldfaerstertischname = Value
        End Set
    End Property

    Public Property fldfapreis1verw() As Decimal
        Get
            fldfapreis1verw = pvFields.fldfapreis1verw
        End Get
        Set(Value As Decimal)
            pvFields.fldfapreis1verw = Value
        End Set
    End Property

    Public Property fldfaswitchmwebene() As Decimal
        Get
            fldfaswitchmwebene = pvFields.fldfaswitchmwebene
        End Get
        Set(Value As Decimal)
            pvFields.fldfaswitchmwebene = Value
        End Set
    End Property

    Public Property fldfatibarformular() As Decimal
        Get
            fldfatibarformular = pvFields.fldfatibarformular
        End Get
        Set(Value As Decimal)
            pvFields.fldfatibarformular = Value
        End Set
    End Property

    ''' <summary>
    ''' String setters store Value as given, including Nothing. They do not trim, pad or check its
    ''' length, so any fixed width of the record field is not enforced here.
    ''' </summary>
    Public Property fldfakiformular() As String
        Get
            fldfakiformular = pvFields.fldfakiformular
        End Get
        Set(Value As String)
            ' Nothing and an empty string are stored as different values. Visual Basic's =
            ' operator treats them as equal, so If fldfakiformular = "" is true for both. Is
            ' Nothing and String.Equals tell them apart.
            pvFields.fldfakiformular = Value
        End Set
    End Property

    ''' <summary>
    ''' fldfazeitstartarnr and fldfazeitendearnr are set independently. No ordering between the
    ''' start and end values is enforced here.
    ''' </summary>
    Public Property fldfazeitstartarnr() As Decimal
        Get
            fldfazeitstartarnr = pvFields.fldfazeitstartarnr
        End Get
        Set(Value As Decimal)
            ' Because the two setters are separate calls, the order of the calls matters to any
            ' read in between. Moving a range from 10–20 to 30–40 by setting the start first
            ' briefly leaves 30–20. Setting the end first gives 10–40 instead.
            pvFields.fldfazeitstartarnr = Value
        End Set
    End Property

    Public Property fldfazeitendearnr() As Decimal
        Get
            fldfazeitendearnr = pvFields.fldfazeitendearnr
        End Get
        Set(Value As Decimal)
            pvFields.fldfazeitendearnr = Value
        End Set
    End Property

    ''' <summary>
    ''' The date and the time are kept in two separate Decimal members. Setting one never changes
    ''' the other.
    ''' </summary>
    Public Property fldfaomletztearaenddate() As Decimal
        Get
            fldfaomletztearaenddate = pvFields.fldfaomletztearaenddate
        End Get
        Set(Value As Decimal)
            ' To keep a matching pair, set the date and the time back to back, and read both
            ' before any further setter call. Otherwise the date from one moment can be paired
            ' with the time from another.
            pvFields.fldfaomletztearaenddate = Value
        End Set
    End Property

    Public Property fldfaomletztearaendtime() As Decimal
        Get
            fldfaomletztearaendtime = pvFields.fldfaomletztearaendtime
        End Get
        Set(Value As Decimal)
            pvFields.fldfaomletztearaendtime = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the backing member LastTegaaEndDate, not to a member of the same name. Its time half
    ''' is LastGaAmendTime, which is stored separately.
    ''' </summary>
    Public Property LastGaAmendDate() As Decimal
        Get
            LastGaAmendDate = pvFields.LastTegaaEndDate
        End Get
        Set(Value As Decimal)
            ' The setter writes the same backing member the getter reads, so a value set through
            ' LastGaAmendDate reads back unchanged. Code that reads pvFields.LastTegaaEndDate
            ' directly sees the same value.
            pvFields.LastTegaaEndDate = Value
        End Set
    End Property

    Public Property LastGaAmendTime() As Decimal
        Get
            LastGaAmendTime = pvFields.LastTegaaEndTime
        End Get
        Set(Value As Decimal)
            ' LastGaAmendTime reads and writes LastTegaaEndTime. It is tied to LastGaAmendDate
            ' only through naming, and neither accessor updates the other member.
            pvFields.LastTegaaEndTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the backing member LastTebdaEndDate. Its time half is LastBdaAmendTime, which is
    ''' stored separately. Setting one of the two does not change the other.
    ''' </summary>
    Public Property LastBdaAmendDate() As Decimal
        Get
            LastBdaAmendDate = pvFields.LastTebdaEndDate
        End Get
        Set(Value As Decimal)
            pvFields.LastTebdaEndDate = Value
        End Set
    End Property

    Public Property LastBdaAmendTime() As Decimal
        Get
            LastBdaAmendTime = pvFields.LastTebdaEndTime
        End Get
        Set(Value As Decimal)
            pvFields.LastTebdaEndTime = Value
        End Set
    End Property

    Public Property fldfabonierlimit() As Decimal
        Get
            fldfabonierlimit = pvFields.fldfabonierlimit
        End Get
        Set(Value As Decimal)
            ' Any Decimal is kept, including 0 and negative amounts. What a 0 means to the caller
            ' is decided outside these accessors.
            pvFields.fldfabonierlimit = Value
        End Set
    End Property

    ''' <summary>
    ''' fldfabonlimhinwabbetr and fldfabonlimsperreabbetr are two separate amounts. Nothing here
    ''' requires one to be below the other.
    ''' </summary>
    Public Property fldfabonlimhinwabbetr() As Decimal
        Get
            fldfabonlimhinwabbetr = pvFields.fldfabonlimhinwabbetr
        End Get
        Set(Value As Decimal)
            ' If callers keep fldfabonlimhinwabbetr below fldfabonlimsperreabbetr, the order of
            ' the setter calls matters when both rise. Going from 50/100 to 150/200 by setting
            ' this one first leaves 150/100 for a moment. Setting fldfabonlimsperreabbetr first
            ' avoids that.
            pvFields.fldfabonlimhinwabbetr = Value
        End Set
    End Property

    Public Property fldfabonlimsperreabbetr() As Decimal
        Get
            fldfabonlimsperreabbetr = pvFields.fldfabonlimsperreabbetr
        End Get
        Set(Value As Decimal)
            pvFields.fldfabonlimsperreabbetr = Value
        End Set
    End Property

    Public Property fldfabonlimarnr() As Decimal
        Get
            fldfabonlimarnr = pvFields.fldfabonlimarnr
        End Get
        Set(Value As Decimal)
            pvFields.fldfabonlimarnr = Value
        End Set
    End Property

    Public Property fldfabonlimtinr() As Decimal
        Get
            fldfabonlimtinr = pvFields.fldfabonlimtinr
        End Get
        Set(Value As Decimal)
            pvFields.fldfabonlimtinr = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the backing member BonusLimitShortCode.
    ''' </summary>
    Public Property BonLimitShortName() As String
        Get
            ' The getter hands back the String held in BonusLimitShortCode. Strings are immutable,
            ' so the caller cannot change the stored text through the result, only through the
            ' setter.
            BonLimitShortName = pvFields.BonusLimitShortCode
        End Get
        Set(Value As String)
            pvFields.BonusLimitShortCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the backing member BdAbrWg.
    ''' </summary>
    Public Property BdaSettlementWg() As Decimal
        Get
            BdaSettlementWg = pvFields.BdAbrWg
        End Get
        Set(Value As Decimal)
            ' Both accessors use BdAbrWg, so code that reads or writes pvFields.BdAbrWg directly
            ' shares its value with BdaSettlementWg.
            pvFields.BdAbrWg = Value
        End Set
    End Property

    Public Property fldfabdabrstornobons() As Decimal
        Get
            fldfabdabrstornobons = pvFields.fldfabdabrstornobons
        End Get
        Set(Value As Decimal)
            ' Each fldfabdabr… value below is its own Decimal member. Setting one leaves the rest
            ' as they were, so changing several takes one setter call each.
            pvFields.fldfabdabrstornobons = Value
        End Set
    End Property

    Public Property fldfabdabrbedentgelt() As Decimal
        Get
            fldfabdabrbedentgelt = pvFields.fldfabdabrbedentgelt
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrbedentgelt = Value
        End Set
    End Property

    Public Property fldfabdabrzeiterfassung() As Decimal
        Get
            fldfabdabrzeiterfassung = pvFields.fldfabdabrzeiterfassung
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrzeiterfassung = Value
        End Set
    End Property

    Public Property fldfabdabrhausbelege() As Decimal
        Get
            fldfabdabrhausbelege = pvFields.fldfabdabrhausbelege
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrhausbelege = Value
        End Set
    End Property

    Public Property fldfabdabrzimmersumme() As Decimal
        Get
            fldfabdabrzimmersumme = pvFields.fldfabdabrzimmersumme
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrzimmersumme = Value
        End Set
    End Property

    Public Property fldfabdabrfile() As Decimal
        Get
            fldfabdabrfile = pvFields.fldfabdabrfile
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrfile = Value
        End Set
    End Property

    Public Property fldfabdabristeingabe() As Decimal
        Get
            fldfabdabristeingabe = pvFields.fldfabdabristeingabe
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabristeingabe = Value
        End Set
    End Property

    Public Property fldfabdabristeingabe1x() As Decimal
        Get
            fldfabdabristeingabe1x = pvFields.fldfabdabristeingabe1x
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabristeingabe1x = Value
        End Set
    End Property

    Public Property fldfabdabrzusammenf() As Decimal
        Get
            fldfabdabrzusammenf = pvFields.fldfabdabrzusammenf
        End Get
        Set(Value As Decimal)
            pvFields.fldfabdabrzusammenf = Value
        End Set
    End Property

    Public Property fldfadatum() As Decimal
        Get
            ' fldfadatum and TransactionTime are kept in different members, and setting one does
            ' not change the other.
            fldfadatum = pvFields.fldfadatum
        End Get
        Set(Value As Decimal)
            pvFields.fldfadatum = Value
        End Set
    End Property

    Public Property fldfataart() As Decimal
        Get
            fldfataart = pvFields.fldfataart
        End Get
        Set(Value As Decimal)
            pvFields.fldfataart = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the backing member TimeClock.
    ''' </summary>
    Public Property TransactionTime() As Decimal
        Get
            TransactionTime = pvFields.TimeClock
        End Get
        Set(Value As Decimal)
            ' TransactionTime writes TimeClock, so a search for TransactionTime alone misses
            ' direct uses of pvFields.TimeClock.
            pvFields.TimeClock = Value
        End Set
    End Property

    Public Property fldfatabdabr() As Decimal
        Get
            fldfatabdabr = pvFields.fldfatabdabr
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabdabr = Value
        End Set
    End Property

    Public Property fldfatabdabrcopies() As Decimal
        Get
            fldfatabdabrcopies = pvFields.fldfatabdabrcopies
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabdabrcopies = Value
        End Set
    End Property

    Public Property fldfatabdabrdetails() As Decimal
        Get
            fldfatabdabrdetails = pvFields.fldfatabdabrdetails
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabdabrdetails = Value
        End Set
    End Property

    Public Property fldfatatagesabdrucken() As Decimal
        Get
            fldfatatagesabdrucken = pvFields.fldfatatagesabdrucken
        End Get
        Set(Value As Decimal)
            pvFields.fldfatatagesabdrucken = Value
        End Set
    End Property

    Public Property fldfatatibar() As Decimal
        Get
            fldfatatibar = pvFields.fldfatatibar
        End Get
        Set(Value As Decimal)
            pvFields.fldfatatibar = Value
        End Set
    End Property

    Public Property fldfatatibardrucken() As Decimal
        Get
            fldfatatibardrucken = pvFields.fldfatatibardrucken
        End Get
        Set(Value As Decimal)
            pvFields.fldfatatibardrucken = Value
        End Set
    End Property

    Public Property fldfatabon0() As Decimal
        Get
            fldfatabon0 = pvFields.fldfatabon0
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabon0 = Value
        End Set
    End Property

    Public Property fldfatawsnr() As Decimal
        Get
            fldfatawsnr = pvFields.fldfatawsnr
        End Get
        Set(Value As Decimal)
            ' fldfatawsnr is a Decimal while TaTimeAtWsNumber is a String. Copying between them
            ' needs a conversion: CStr of 7 gives "7", and "07" converted back gives 7, so a
            ' leading zero is lost on the round trip.
            pvFields.fldfatawsnr = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the backing member TableTimeWsNo. Unlike the neighbouring
    ''' settings, this value is a String.
    ''' </summary>
    Public Property TaTimeAtWsNumber() As String
        Get
            TaTimeAtWsNumber = pvFields.TableTimeWsNo
        End Get
        Set(Value As String)
            ' The text is stored as given. A value such as " 3" with a leading space reads back
            ' with that space, and it is not equal to "3".
            pvFields.TableTimeWsNo = Value
        End Set
    End Property

    Public Property fldfataprogende() As Decimal
        Get
            fldfataprogende = pvFields.fldfataprogende
        End Get
        Set(Value As Decimal)
            pvFields.fldfataprogende = Value
        End Set
    End Property

    Public Property fldfataprotokollkette() As String
        Get
            fldfataprotokollkette = pvFields.fldfataprotokollkette
        End Get
        Set(Value As String)
            ' fldfataprotokollkette holds whatever String is assigned, Nothing included. Code that
            ' reads it should allow for Nothing before calling methods such as Length or Split on
            ' the result.
            pvFields.fldfataprotokollkette = Value
        End Set
    End Property

    Public Property fldfatasteuerauswertung() As Decimal
        Get
            fldfatasteuerauswertung = pvFields.fldfatasteuerauswertung
        End Get
        Set(Value As Decimal)
            pvFields.fldfatasteuerauswertung = Value
        End Set
    End Property

    Public Property fldfatahideneutral() As Decimal
        Get
            fldfatahideneutral = pvFields.fldfatahideneutral
        End Get
        Set(Value As Decimal)
            pvFields.fldfatahideneutral = Value
        End Set
    End Property

    Public Property fldfatatioffen() As Decimal
        Get
            fldfatatioffen = pvFields.fldfatatioffen
        End Get
        Set(Value As Decimal)
            ' fldfatatioffen and fldfatalisteoffeneti are separate members. Neither setter reads
            ' or changes the other value.
            pvFields.fldfatatioffen = Value
        End Set
    End Property

    Public Property fldfatalisteoffeneti() As Decimal
        Get
            fldfatalisteoffeneti = pvFields.fldfatalisteoffeneti
        End Get
        Set(Value As Decimal)
            pvFields.fldfatalisteoffeneti = Value
        End Set
    End Property

    Public Property fldfatastornobons() As Decimal
        Get
            fldfatastornobons = pvFields.fldfatastornobons
        End Get
        Set(Value As Decimal)
            pvFields.fldfatastornobons = Value
        End Set
    End Property

    Public Property fldfatazi() As Decimal
        Get
            fldfatazi = pvFields.fldfatazi
        End Get
        Set(Value As Decimal)
            pvFields.fldfatazi = Value
        End Set
    End Property

    Public Property fldfataziprorg() As Decimal
        Get
            fldfataziprorg = pvFields.fldfataziprorg
        End Get
        Set(Value As Decimal)
            pvFields.fldfataziprorg = Value
        End Set
    End Property

    Public Property fldfatabd() As Decimal
        Get
            fldfatabd = pvFields.fldfatabd
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabd = Value
        End Set
    End Property

    Public Property fldfatabdeigeneseite() As Decimal
        Get
            fldfatabdeigeneseite = pvFields.fldfatabdeigeneseite
        End Get
        Set(Value As Decimal)
            pvFields.fldfatabdeigeneseite = Value
        End Set
    End Property

    Public Property fldfataausgprobetrstand() As Decimal
        Get
            fldfataausgprobetrstand = pvFields.fldfataausgprobetrstand
        End Get
        Set(Value As Decimal)
            pvFields.fldfataausgprobetrstand = Value
        End Set
    End Property

    Public Property fldfataverbuchenhotel() As Decimal
        Get
            fldfataverbuchenhotel = pvFields.fldfataverbuchenhotel
        End Get
        Set(Value As Decimal)
            pvFields.fldfataverbuchenhotel = Value
        End Set
    End Property

    Public Property fldfataverbuchenhotelrz() As Decimal
        Get
            fldfataverbuchenhotelrz = pvFields.fldfataverbuchenhotelrz
        End Get
        Set(Value As Decimal)
            pvFields.fldfataverbuchenhotelrz = Value
        End Set
    End Property

    Public Property fldfazeiterfassung() As Decimal
        Get
            fldfazeiterfassung = pvFields.fldfazeiterfassung
        End Get
        Set(Value As Decimal)
            pvFields.fldfazeiterfassung = Value
        End Set
    End Property

    Public Property fldfawgprotokollkette() As String
        Get
            fldfawgprotokollkette = pvFields.fldfawgprotokollkette
        End Get
        Set(Value As String)
            ' fldfawgprotokollkette and fldfataprotokollkette are two distinct String members.
            ' Writing one leaves the other unchanged.
            pvFields.fldfawgprotokollkette = Value
        End Set
    End Property

    Public Property fldfazabetrag0anfuehren() As Decimal
        Get
            fldfazabetrag0anfuehren = pvFields.fldfazabetrag0anfuehren
        End Get
        Set(Value As Decimal)
            pvFields.fldfazabetrag0anfuehren = Value
        End Set
    End Property

    Public Property fldfapauschprebene() As Decimal
        Get
            fldfapauschprebene = pvFields.fldfapauschprebene
        End Get
        Set(Value As Decimal)
            pvFields.fldfapauschprebene = Value
        End Set
    End Property

    Public Property fldfamodulfilverwanzfil() As Decimal
        Get
            fldfamodulfilverwanzfil = pvFields.fldfamodulfilverwanzfil
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulfilverwanzfil = Value
        End Set
    End Property

    Public Property fldfamodulfibu_bmd() As Decimal
        Get
            fldfamodulfibu_bmd = pvFields.fldfamodulfibu_bmd
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulfibu_bmd = Value
        End Set
    End Property

    Public Property fldfamodulfunkccanschl() As Decimal
        Get
            fldfamodulfunkccanschl = pvFields.fldfamodulfunkccanschl
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulfunkccanschl = Value
        End Set
    End Property

    Public Property fldfakdispbonsofortdr() As Decimal
        Get
            fldfakdispbonsofortdr = pvFields.fldfakdispbonsofortdr
        End Get
        Set(Value As Decimal)
            pvFields.fldfakdispbonsofortdr = Value
        End Set
    End Property

    Public Property fldfamodulcc_elpay() As Decimal
        Get
            fldfamodulcc_elpay = pvFields.fldfamodulcc_elpay
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulcc_elpay = Value
        End Set
    End Property

    Public Property fldfafilenamelogo() As String
        Get
            fldfafilenamelogo = pvFields.fldfafilenamelogo
        End Get
        Set(Value As String)
            ' Only the name is stored. Nothing here opens or checks the file, and a relative name
            ' is not combined with DataPath or Directory.
            pvFields.fldfafilenamelogo = Value
        End Set
    End Property

    Public Property fldfamodulimportga() As Decimal
        Get
            fldfamodulimportga = pvFields.fldfamodulimportga
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulimportga = Value
        End Set
    End Property

    Public Property fldfaimportga() As Decimal
        Get
            fldfaimportga = pvFields.fldfaimportga
        End Get
        Set(Value As Decimal)
            ' fldfamodulimportga and fldfaimportga are kept in different members, so setting one
            ' does not set the other.
            pvFields.fldfaimportga = Value
        End Set
    End Property

    Public Property fldfamodulhot_hs3() As Decimal
        Get
            fldfamodulhot_hs3 = pvFields.fldfamodulhot_hs3
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulhot_hs3 = Value
        End Set
    End Property

    Public Property fldfamodulfunk_spwp() As Decimal
        Get
            fldfamodulfunk_spwp = pvFields.fldfamodulfunk_spwp
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulfunk_spwp = Value
        End Set
    End Property

    Public Property fldfamodulchip_gantner2() As Decimal
        Get
            fldfamodulchip_gantner2 = pvFields.fldfamodulchip_gantner2
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulchip_gantner2 = Value
        End Set
    End Property

    Public Property fldfatibar989formular() As Decimal
        Get
            fldfatibar989formular = pvFields.fldfatibar989formular
        End Get
        Set(Value As Decimal)
            pvFields.fldfatibar989formular = Value
        End Set
    End Property

    Public Property fldfamodulgutschein() As Decimal
        Get
            fldfamodulgutschein = pvFields.fldfamodulgutschein
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulgutschein = Value
        End Set
    End Property

    Public Property fldfamodulgutsch_eguma() As Decimal
        Get
            fldfamodulgutsch_eguma = pvFields.fldfamodulgutsch_eguma
        End Get
        Set(Value As Decimal)
            pvFields.fldfamodulgutsch_eguma = Value
        End Set
    End Property

    Public Property fldfafilialverwexportbd() As Decimal
        Get
            fldfafilialverwexportbd = pvFields.fldfafilialverwexportbd
        End Get
        Set(Value As Decimal)
            pvFields.fldfafilialverwexportbd = Value
        End Set
    End Property

    Public Property fldfamodulmarketing() As Decimal
        Get
            fldfamodulmarketing = pvFields.fldfamodulmarketing
        End Get
        Set(Value As Decimal)
            ' fldfamodulmarketing and fldfamarketing are likewise two separate members with no
            ' link kept between them here.
            pvFields.fldfamodulmarketing = Value
        End Set
    End Property

    Public Property fldfamarketing() As Decimal
        Get
            fldfamarketing = pvFields.fldfamarketing
        End Get
        Set(Value As Decimal)
            pvFields.fldfamarketing = Value
        End Set
    End Property

    Public Property fldfatischplanaenderung() As String
        Get
            fldfatischplanaenderung = pvFields.fldfatischplanaenderung
        End Get
        Set(Value As String)
            pvFields.fldfatischplanaenderung = Value
        End Set
    End Property

    Public Property fldfaprotmengekomma() As Decimal
        Get
            fldfaprotmengekomma = pvFields.fldfaprotmengekomma
        End Get
        Set(Value As Decimal)
            pvFields.fldfaprotmengekomma = Value
        End Set
    End Property

    Public Property fldfaprotbetragkomma() As Decimal
        Get
            fldfaprotbetragkomma = pvFields.fldfaprotbetragkomma
        End Get
        Set(Value As Decimal)
            ' fldfaprotmengekomma and fldfaprotbetragkomma are Decimals, so 2.5 is kept as 2.5.
            ' Code that uses either as a count must convert it, and CInt rounds half to even:
            ' CInt(2.5) gives 2 while CInt(3.5) gives 4.
            pvFields.fldfaprotbetragkomma = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed like any other field. Writing it replaces whatever pvFields holds in fldfiller1.
    ''' </summary>
    Public Property fldfiller1() As String
        Get
            fldfiller1 = pvFields.fldfiller1
        End Get
        Set(Value As String)
            pvFields.fldfiller1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the string. Changing it here does not open, close or move any file.
    ''' </summary>
    Public Property DataPath() As String
        Get
            ' pvDataPath is returned exactly as stored, Nothing included. Callers that combine it
            ' with a file name should handle Nothing or an empty value first.
            DataPath = pvDataPath
        End Get
        Set(value As String)
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the name. Nothing in this file passes it on to Btrieve.
    ''' </summary>
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(value As String)
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of DataPath. No path is combined or checked here.
    ''' </summary>
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(value As String)
            ' Because Directory and DataPath are separate fields, updating one leaves the other
            ' holding its earlier value.
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Stores whatever KeysStruct value is assigned, without validation.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(value As KeysStruct)
            ' The getter returns pvKeys as stored and the setter replaces it whole. Nothing here
            ' reacts to the change or reapplies it elsewhere.
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag. The string properties in this file return the pvFields values as they
    ''' are, without trimming.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(value As Boolean)
            ' A stored "AB  " reads back through the string properties as "AB  " whether this flag
            ' is True or False.
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing makes every record property in this file throw until a new object is set.
    ''' Assigning another object redirects all of them to it.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            ' Unlike the record properties, this getter does not dereference pvFields. When
            ' pvFields is Nothing it returns Nothing instead of throwing.
            Fields = pvFields
        End Get
        Set(value As FieldsClass)
            ' The setter copies no values from the previous object. Values set earlier through the
            ' record properties stay with the old object and are not seen through the new one.
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the getter returns the stored array itself. Changing an
    ''' element through the result changes pvFieldsExtr. The setter accepts Nothing or an array of
    ''' any length.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            ' If pvFieldsExtr was never assigned, the getter returns Nothing and indexing the
            ' result throws NullReferenceException. For a 3-element array the valid indexes are 0
            ' to 2, and index 3 throws IndexOutOfRangeException.
            Fields_ext = pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            ' The setter keeps the caller's array reference rather than a copy. Element changes
            ' the caller later makes in its own array therefore show through Fields_ext as well.
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter, so pvStatExt can change only from inside the class. Callers always see its
    ''' current value.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ' The getter runs no status query. It hands back whatever class code last stored in
            ' pvStatExt, or that member's default if nothing was stored.
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Has no setter, so pvStatInfo can change only from inside the class.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            ' pvStatInfo and pvStatExt are separate members, and neither getter derives one from
            ' the other. Each returns only what class code assigned.
            StatInformation = pvStatInfo
        End Get
    End Property

End Class
