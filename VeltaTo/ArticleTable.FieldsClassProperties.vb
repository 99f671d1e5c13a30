' Holds the column values of one article record as typed properties that announce their own
' changes, so bound views or other listeners can follow edits to a single row. Every property is
' backed by a private field with a _priv suffix. That field starts at 0 for Decimal columns and at
' String.Empty for text columns. Each setter compares the incoming value with the stored one,
' stores it only if it differs, and then calls OnPropertyChanged with the property's name as a
' literal string. No setter reads or writes another property, so the properties can be assigned in
' any order.
Partial Public Class ArticleTable
    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The backing field starts at 0, so a newly created record reports 0 here until it is
        ''' assigned, and nothing in this class tells an unset value apart from an assigned 0.
        ''' </summary>
        Private fldarnr_priv As Decimal = 0
        ''' <summary>
        ''' The getter returns the backing field unchanged. All logic sits in the setter, and every
        ''' property in this class follows the same get-compare-store-notify pattern.
        ''' </summary>
        Public Property fldarnr() As Decimal
            'Grundartikelnummer
            Get
                Return fldarnr_priv
            End Get
            Set(ByVal value As Decimal)
                ' The inequality check suppresses redundant notifications. Assigning 12345 while 0
                ' is stored updates the field and raises one notification, but assigning 12345 a
                ' second time does nothing. Decimal equality ignores scale, so assigning 1.00 over
                ' a stored 1.0 counts as no change, and the field keeps 1.0 with its original
                ' scale.
                If fldarnr_priv <> value Then
                    fldarnr_priv = value
                    ' The field is written before the notification, so any handler that reads
                    ' fldarnr during the notification sees the new value. The literal must match
                    ' the property name exactly, because listeners match on this string. Renaming
                    ' the property without updating the literal stops change reporting for it.
                    OnPropertyChanged("fldarnr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text fields start as String.Empty rather than Nothing. A new record can therefore be
        ''' read and concatenated without null checks until something explicitly stores Nothing.
        ''' </summary>
        Private fldarbez_priv As String = String.Empty
        Public Property fldarbez() As String
            'Artikelbezeichnung
            Get
                Return fldarbez_priv
            End Get
            Set(ByVal value As String)
                ' The Visual Basic <> operator on strings treats Nothing as equal to an empty
                ' string. Assigning Nothing while the field holds String.Empty counts as no
                ' change, and the field stays String.Empty. Assigning Nothing over "abc" counts as
                ' a change and stores Nothing, after which this getter returns Nothing.
                If fldarbez_priv <> value Then
                    fldarbez_priv = value
                    ' Only the name fldarbez is announced here. A listener that shows a value
                    ' built from several properties must react to each of their names separately,
                    ' since no setter reports another property.
                    OnPropertyChanged("fldarbez")
                End If
            End Set
        End Property

        Private fldarkua2_priv As String = String.Empty
        Public Property fldarkua2() As String
            'Suchfeld 1
            Get
                Return fldarkua2_priv
            End Get
            Set(ByVal value As String)
                ' With the default binary string comparison, a change of letter case alone, such
                ' as "abc" to "ABC", or one added trailing space counts as a difference and is
                ' stored and announced. Under Option Compare Text a case-only change would compare
                ' equal, so the old casing would remain with no notification.
                If fldarkua2_priv <> value Then
                    fldarkua2_priv = value
                    OnPropertyChanged("fldarkua2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' As with every Decimal column in this class, the default 0 is also what the getter
        ''' returns for a record whose value was never set.
        ''' </summary>
        Private fldarnra2_priv As Decimal = 0
        Public Property fldarnra2() As Decimal
            'Mutterartikelnummer für Symbol alternativartikel
            Get
                Return fldarnra2_priv
            End Get
            Set(ByVal value As Decimal)
                ' The setter enforces no range. Negative numbers and fractions such as -1 or 2.5
                ' pass the comparison and are stored exactly as given.
                If fldarnra2_priv <> value Then
                    fldarnra2_priv = value
                    OnPropertyChanged("fldarnra2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Because this value is held as a Decimal, leading zeros cannot survive: an input of
        ''' 0401234 is stored and read back as 401234. Decimal carries 28 or more significant
        ''' digits, so a 13- or 14-digit number fits without rounding.
        ''' </summary>
        Private fldarean_a_priv As Decimal = 0
        ''' <summary>
        ''' The five properties fldarean_a through fldarean_e are separate slots with identical
        ''' behaviour. Nothing here keeps them distinct or ordered, so the same number may sit in
        ''' more than one of them.
        ''' </summary>
        Public Property fldarean_a() As Decimal
            'EAN Lieferantenartikelnummer,gehäuft
            Get
                Return fldarean_a_priv
            End Get
            Set(ByVal value As Decimal)
                ' Setting fldarean_a to 0 while it holds a number clears it and raises a
                ' notification. Setting 0 while it already holds 0, which is the state of a new
                ' record, raises nothing.
                If fldarean_a_priv <> value Then
                    fldarean_a_priv = value
                    OnPropertyChanged("fldarean_a")
                End If
            End Set
        End Property

        Private fldarean_b_priv As Decimal = 0
        Public Property fldarean_b() As Decimal
            'EAN Lieferantenartikelnummer,gehäuft
            Get
                Return fldarean_b_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarean_b_priv <> value Then
                    fldarean_b_priv = value
                    OnPropertyChanged("fldarean_b")
                End If
            End Set
        End Property

        Private fldarean_c_priv As Decimal = 0
        Public Property fldarean_c() As Decimal
            'EAN Lieferantenartikelnummer,gehäuft
            Get
                Return fldarean_c_priv
            End Get
            Set(ByVal value As Decimal)
                ' Each slot announces only its own name. Writing fldarean_c raises "fldarean_c"
                ' and never the names of the neighbouring slots, even when those hold the same
                ' number.
                If fldarean_c_priv <> value Then
                    fldarean_c_priv = value
                    OnPropertyChanged("fldarean_c")
                End If
            End Set
        End Property

        Private fldarean_d_priv As Decimal = 0
        Public Property fldarean_d() As Decimal
            'EAN Lieferantenartikelnummer,gehäuft
            Get
                Return fldarean_d_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarean_d_priv <> value Then
                    fldarean_d_priv = value
                    OnPropertyChanged("fldarean_d")
                End If
            End Set
        End Property

        Private fldarean_e_priv As Decimal = 0
        Public Property fldarean_e() As Decimal
            'EAN Lieferantenartikelnummer,gehäuft
            Get
                Return fldarean_e_priv
            End Get
            Set(ByVal value As Decimal)
                ' fldarean_e is the last of the five slots. The setter behaves exactly like the
                ' other four, and no property in this class counts or collects the filled slots.
                If fldarean_e_priv <> value Then
                    fldarean_e_priv = value
                    OnPropertyChanged("fldarean_e")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The fourteen text properties fldarku_a through fldarku_n all follow the string pattern
        ''' above. None of them trims, pads, truncates or validates input, so text of any length or
        ''' content is stored as given.
        ''' </summary>
        Private fldarku_a_priv As String = String.Empty
        Public Property fldarku_a() As String
            'Frei zur Definition
            Get
                Return fldarku_a_priv
            End Get
            Set(ByVal value As String)
                ' A worked sequence: if fldarku_a holds "x" and Nothing is assigned, the
                ' comparison sees "x" against an empty string, so it stores Nothing and notifies.
                ' A later assignment of String.Empty then compares equal to that Nothing, so no
                ' notification follows and the field keeps Nothing.
                If fldarku_a_priv <> value Then
                    fldarku_a_priv = value
                    OnPropertyChanged("fldarku_a")
                End If
            End Set
        End Property

        Private fldarku_b_priv As String = String.Empty
        Public Property fldarku_b() As String
            'Frei zur Definition
            Get
                Return fldarku_b_priv
            End Get
            Set(ByVal value As String)
                If fldarku_b_priv <> value Then
                    fldarku_b_priv = value
                    OnPropertyChanged("fldarku_b")
                End If
            End Set
        End Property

        Private fldarku_c_priv As String = String.Empty
        Public Property fldarku_c() As String
            'Frei zur Definition
            Get
                Return fldarku_c_priv
            End Get
            Set(ByVal value As String)
                If fldarku_c_priv <> value Then
                    fldarku_c_priv = value
                    OnPropertyChanged("fldarku_c")
                End If
            End Set
        End Property

        Private fldarku_d_priv As String = String.Empty
        Public Property fldarku_d() As String
            'Frei zur Definition
            Get
                Return fldarku_d_priv
            End Get
            Set(ByVal value As String)
                If fldarku_d_priv <> value Then
                    fldarku_d_priv = value
                    OnPropertyChanged("fldarku_d")
                End If
            End Set
        End Property

        Private fldarku_e_priv As String = String.Empty
        Public Property fldarku_e() As String
            'Frei zur Definition
            Get
                Return fldarku_e_priv
            End Get
            Set(ByVal value As String)
                ' Strings are immutable in .NET, so storing the reference is enough. A caller
                ' cannot alter the text held in fldarku_e after assigning it, only replace it
                ' through this setter.
                If fldarku_e_priv <> value Then
                    fldarku_e_priv = value
                    OnPropertyChanged("fldarku_e")
                End If
            End Set
        End Property

        Private fldarku_f_priv As String = String.Empty
        Public Property fldarku_f() As String
            'Frei zur Definition
            Get
                Return fldarku_f_priv
            End Get
            Set(ByVal value As String)
                If fldarku_f_priv <> value Then
                    fldarku_f_priv = value
                    OnPropertyChanged("fldarku_f")
                End If
            End Set
        End Property

        Private fldarku_g_priv As String = String.Empty
        Public Property fldarku_g() As String
            'Frei zur Definition
            Get
                Return fldarku_g_priv
            End Get
            Set(ByVal value As String)
                If fldarku_g_priv <> value Then
                    fldarku_g_priv = value
                    OnPropertyChanged("fldarku_g")
                End If
            End Set
        End Property

        Private fldarku_h_priv As String = String.Empty
        Public Property fldarku_h() As String
            'Frei zur Definition
            Get
                Return fldarku_h_priv
            End Get
            Set(ByVal value As String)
                If fldarku_h_priv <> value Then
                    fldarku_h_priv = value
                    OnPropertyChanged("fldarku_h")
                End If
            End Set
        End Property

        Private fldarku_i_priv As String = String.Empty
        Public Property fldarku_i() As String
            'Frei zur Definition
            Get
                Return fldarku_i_priv
            End Get
            Set(ByVal value As String)
                If fldarku_i_priv <> value Then
                    fldarku_i_priv = value
                    ' The field is assigned before OnPropertyChanged is called. An exception
                    ' raised during notification therefore leaves fldarku_i already holding the
                    ' new value.
                    OnPropertyChanged("fldarku_i")
                End If
            End Set
        End Property

        Private fldarku_j_priv As String = String.Empty
        Public Property fldarku_j() As String
            'Frei zur Definition
            Get
                Return fldarku_j_priv
            End Get
            Set(ByVal value As String)
                If fldarku_j_priv <> value Then
                    fldarku_j_priv = value
                    OnPropertyChanged("fldarku_j")
                End If
            End Set
        End Property

        Private fldarku_k_priv As String = String.Empty
        Public Property fldarku_k() As String
            'Frei zur Definition
            Get
                Return fldarku_k_priv
            End Get
            Set(ByVal value As String)
                If fldarku_k_priv <> value Then
                    fldarku_k_priv = value
                    OnPropertyChanged("fldarku_k")
                End If
            End Set
        End Property

        Private fldarku_l_priv As String = String.Empty
        Public Property fldarku_l() As String
            'Frei zur Definition
            Get
                Return fldarku_l_priv
            End Get
            Set(ByVal value As String)
                If fldarku_l_priv <> value Then
                    fldarku_l_priv = value
                    OnPropertyChanged("fldarku_l")
                End If
            End Set
        End Property

        Private fldarku_m_priv As String = String.Empty
        Public Property fldarku_m() As String
            'Frei zur Definition
            Get
                Return fldarku_m_priv
            End Get
            Set(ByVal value As String)
                If fldarku_m_priv <> value Then
                    fldarku_m_priv = value
                    OnPropertyChanged("fldarku_m")
                End If
            End Set
        End Property

        Private fldarku_n_priv As String = String.Empty
        Public Property fldarku_n() As String
            'Frei zur Definition
            Get
                Return fldarku_n_priv
            End Get
            Set(ByVal value As String)
                ' fldarku_n is the last of the fourteen text slots. No property here reads across
                ' the series, so filling them in any order gives the same final state.
                If fldarku_n_priv <> value Then
                    fldarku_n_priv = value
                    OnPropertyChanged("fldarku_n")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value is text, so any comparison of it works on characters, not numbers: under
        ''' ordinal comparison "10" sorts before "9". Padding the text to a fixed width keeps
        ''' character order and numeric order the same.
        ''' </summary>
        Private fldarsortkzinv_priv As String = String.Empty
        Public Property fldarsortkzinv() As String
            'Sortierkennzeichen zur Listung
            Get
                Return fldarsortkzinv_priv
            End Get
            Set(ByVal value As String)
                If fldarsortkzinv_priv <> value Then
                    fldarsortkzinv_priv = value
                    OnPropertyChanged("fldarsortkzinv")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This indicator is a Decimal, and the setter does not restrict it to 0 and 1. A value
        ''' such as 2 is stored and announced like any other.
        ''' </summary>
        Private fldarzeile2_priv As Decimal = 0
        Public Property fldarzeile2() As Decimal
            'Kennzeichen für übergroße Zeile 2
            Get
                Return fldarzeile2_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarzeile2_priv <> value Then
                    fldarzeile2_priv = value
                    OnPropertyChanged("fldarzeile2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter is independent of fldarzeile2. Changing one raises a notification only for
        ''' its own name and leaves the other untouched.
        ''' </summary>
        Private fldarzeile3_priv As Decimal = 0
        Public Property fldarzeile3() As Decimal
            'Kennzeichen für übergroße Zeile 3
            Get
                Return fldarzeile3_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarzeile3_priv <> value Then
                    fldarzeile3_priv = value
                    OnPropertyChanged("fldarzeile3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarbezlang and fldarbez are separate fields. Setting one neither copies into nor
        ''' clears the other, and each has its own notification name.
        ''' </summary>
        Private fldarbezlang_priv As String = String.Empty
        Public Property fldarbezlang() As String
            'Artikelbezeichnung2
            Get
                Return fldarbezlang_priv
            End Get
            Set(ByVal value As String)
                If fldarbezlang_priv <> value Then
                    fldarbezlang_priv = value
                    OnPropertyChanged("fldarbezlang")
                End If
            End Set
        End Property

        Private fldarme_priv As String = String.Empty
        Public Property fldarme() As String
            'Mengeneinheit für Preis if nötig
            Get
                Return fldarme_priv
            End Get
            Set(ByVal value As String)
                If fldarme_priv <> value Then
                    fldarme_priv = value
                    OnPropertyChanged("fldarme")
                End If
            End Set
        End Property

        Private fldarproduktinfo_priv As String = String.Empty
        Public Property fldarproduktinfo() As String
            'Produktinforamtionsartikel
            Get
                Return fldarproduktinfo_priv
            End Get
            Set(ByVal value As String)
                If fldarproduktinfo_priv <> value Then
                    fldarproduktinfo_priv = value
                    OnPropertyChanged("fldarproduktinfo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike most indicators in this class, this one is text. Under binary comparison "N" and
        ''' "n" are different values, so switching between them stores the new one and raises a
        ''' notification.
        ''' </summary>
        Private fldarbon_priv As String = String.Empty
        Public Property fldarbon() As String
            'Verkauf über Kassenbon (=N)
            Get
                Return fldarbon_priv
            End Get
            Set(ByVal value As String)
                If fldarbon_priv <> value Then
                    fldarbon_priv = value
                    OnPropertyChanged("fldarbon")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a plain Decimal with default 0. Equal numbers with different scale, such as 3
        ''' and 3.0, count as no change.
        ''' </summary>
        Private fldarbonsort_priv As Decimal = 0
        Public Property fldarbonsort() As Decimal
            'Verkaufssortierung nach Rechnung
            Get
                Return fldarbonsort_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarbonsort_priv <> value Then
                    fldarbonsort_priv = value
                    OnPropertyChanged("fldarbonsort")
                End If
            End Set
        End Property

        Private fldarkalkekp_priv As Decimal = 0
        Public Property fldarkalkekp() As Decimal
            'Einkaufspreis für Kalkulation (immer netto)
            Get
                Return fldarkalkekp_priv
            End Get
            Set(ByVal value As Decimal)
                ' No calculation runs in these setters. Changing fldarkalkekp does not recompute
                ' or announce fldarkalkekpbetrag or fldarkalkekpprozent, so any value derived from
                ' them has to be recomputed by the code that assigns them.
                If fldarkalkekp_priv <> value Then
                    fldarkalkekp_priv = value
                    OnPropertyChanged("fldarkalkekp")
                End If
            End Set
        End Property

        Private fldarkalkekpbetrag_priv As Decimal = 0
        Public Property fldarkalkekpbetrag() As Decimal
            'Betrag für Aufschlag vom Wareneinsatz
            Get
                Return fldarkalkekpbetrag_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarkalkekpbetrag_priv <> value Then
                    fldarkalkekpbetrag_priv = value
                    OnPropertyChanged("fldarkalkekpbetrag")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the number without scaling. For example, 5 and 0.05 are different
        ''' stored values, and nothing here converts between them.
        ''' </summary>
        Private fldarkalkekpprozent_priv As Decimal = 0
        Public Property fldarkalkekpprozent() As Decimal
            'Prozent Aufschlag vom Wareneinsatz
            Get
                Return fldarkalkekpprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarkalkekpprozent_priv <> value Then
                    fldarkalkekpprozent_priv = value
                    OnPropertyChanged("fldarkalkekpprozent")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value is held as free text. The setter does not parse or validate it, so any
        ''' string, including one that names no day, is stored and announced.
        ''' </summary>
        Private fldarsperretag_priv As String = String.Empty
        Public Property fldarsperretag() As String
            'Sperrung von 'Tag' bis 'Tag'
            Get
                Return fldarsperretag_priv
            End Get
            Set(ByVal value As String)
                If fldarsperretag_priv <> value Then
                    fldarsperretag_priv = value
                    OnPropertyChanged("fldarsperretag")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarsperreuhrzv and fldarsperreuhrzb are set independently. Updating both raises two
        ''' separate notifications, so a listener can observe the first already changed while the
        ''' second still holds its old value.
        ''' </summary>
        Private fldarsperreuhrzv_priv As Decimal = 0
        Public Property fldarsperreuhrzv() As Decimal
            'Sperrung von 'Uhrzeit' bis 'Uhrzeit'
            Get
                Return fldarsperreuhrzv_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarsperreuhrzv_priv <> value Then
                    fldarsperreuhrzv_priv = value
                    OnPropertyChanged("fldarsperreuhrzv")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter does not compare this value with fldarsperreuhrzv. Either order of the two
        ''' numbers is stored as given.
        ''' </summary>
        Private fldarsperreuhrzb_priv As Decimal = 0
        Public Property fldarsperreuhrzb() As Decimal
            'Sperrung von 'Uhrzeit' bis 'Uhrzeit'
            Get
                Return fldarsperreuhrzb_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarsperreuhrzb_priv <> value Then
                    fldarsperreuhrzb_priv = value
                    OnPropertyChanged("fldarsperreuhrzb")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the Decimal fldarean_a through fldarean_e, this property is a String. Leading
        ''' zeros and any other characters are kept exactly as assigned.
        ''' </summary>
        Private fldareanprintcode_priv As String = String.Empty
        Public Property fldareanprintcode() As String
            'EAN-Strichcode
            Get
                Return fldareanprintcode_priv
            End Get
            Set(ByVal value As String)
                If fldareanprintcode_priv <> value Then
                    fldareanprintcode_priv = value
                    OnPropertyChanged("fldareanprintcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarinhalt and fldareinheit are paired only by meaning. Changing the number does not
        ''' notify the unit's name, and changing the unit does not notify the number's name.
        ''' </summary>
        Private fldarinhalt_priv As Decimal = 0
        Public Property fldarinhalt() As Decimal
            'Inhalt je Liefereinheit
            Get
                Return fldarinhalt_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarinhalt_priv <> value Then
                    fldarinhalt_priv = value
                    OnPropertyChanged("fldarinhalt")
                End If
            End Set
        End Property

        Private fldareinheit_priv As String = String.Empty
        Public Property fldareinheit() As String
            'Mengeneinheit bezogen auf Inhalt
            Get
                Return fldareinheit_priv
            End Get
            Set(ByVal value As String)
                If fldareinheit_priv <> value Then
                    fldareinheit_priv = value
                    OnPropertyChanged("fldareinheit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Decimal with default 0. Fractional amounts such as 0.25 are kept exactly, without
        ''' binary rounding.
        ''' </summary>
        Private fldarschwund_priv As Decimal = 0
        Public Property fldarschwund() As Decimal
            'Schwundmenge unverkäuflich
            Get
                Return fldarschwund_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarschwund_priv <> value Then
                    fldarschwund_priv = value
                    OnPropertyChanged("fldarschwund")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The unit is free text, and no check ties it to fldarschwund or to fldareinheit. Any text
        ''' is stored as given.
        ''' </summary>
        Private fldareinheitschwund_priv As String = String.Empty
        Public Property fldareinheitschwund() As String
            'Einheit der Schwundmenge
            Get
                Return fldareinheitschwund_priv
            End Get
            Set(ByVal value As String)
                If fldareinheitschwund_priv <> value Then
                    fldareinheitschwund_priv = value
                    OnPropertyChanged("fldareinheitschwund")
                End If
            End Set
        End Property

        Private fldareinheitoffen_priv As String = String.Empty
        Public Property fldareinheitoffen() As String
            'Einheit abweischend bei Inventur
            Get
                Return fldareinheitoffen_priv
            End Get
            Set(ByVal value As String)
                If fldareinheitoffen_priv <> value Then
                    fldareinheitoffen_priv = value
                    OnPropertyChanged("fldareinheitoffen")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarinvgesamtgew and fldarinvleergew are stored independently. Nothing here subtracts
        ''' one from the other or checks that the total is not smaller than the empty weight.
        ''' </summary>
        Private fldarinvgesamtgew_priv As Decimal = 0
        Public Property fldarinvgesamtgew() As Decimal
            'Inventurgewicht Leergewicht+...
            Get
                Return fldarinvgesamtgew_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarinvgesamtgew_priv <> value Then
                    fldarinvgesamtgew_priv = value
                    OnPropertyChanged("fldarinvgesamtgew")
                End If
            End Set
        End Property

        Private fldarinvleergew_priv As Decimal = 0
        Public Property fldarinvleergew() As Decimal
            'Leergewicht zur Inventur
            Get
                Return fldarinvleergew_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarinvleergew_priv <> value Then
                    fldarinvleergew_priv = value
                    OnPropertyChanged("fldarinvleergew")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The count is a Decimal, so a fractional value such as 1.5 is accepted and stored
        ''' unchanged.
        ''' </summary>
        Private fldarinvanzeinheiten_priv As Decimal = 0
        Public Property fldarinvanzeinheiten() As Decimal
            'Anzahl Einheiten zur Inventur
            Get
                Return fldarinvanzeinheiten_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarinvanzeinheiten_priv <> value Then
                    fldarinvanzeinheiten_priv = value
                    OnPropertyChanged("fldarinvanzeinheiten")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value is a number, not a DateTime. The setter does not check that it forms a valid
        ''' date, and a new record holds 0.
        ''' </summary>
        Private fldarbestdatum_priv As Decimal = 0
        Public Property fldarbestdatum() As Decimal
            'Datum zur Bestelldatumsberechnung
            Get
                Return fldarbestdatum_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarbestdatum_priv <> value Then
                    fldarbestdatum_priv = value
                    OnPropertyChanged("fldarbestdatum")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Decimal with default 0. Negative and fractional numbers pass the comparison like any
        ''' others.
        ''' </summary>
        Private fldarletztlief_priv As Decimal = 0
        Public Property fldarletztlief() As Decimal
            'Wochen vor letzter Lieferung für Bst.datum
            Get
                Return fldarletztlief_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarletztlief_priv <> value Then
                    fldarletztlief_priv = value
                    OnPropertyChanged("fldarletztlief")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Decimal with default 0. The setter applies no unit conversion.
        ''' </summary>
        Private fldarwaagetara_priv As Decimal = 0
        Public Property fldarwaagetara() As Decimal
            'Tara für Waageneinsatz
            Get
                Return fldarwaagetara_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarwaagetara_priv <> value Then
                    fldarwaagetara_priv = value
                    OnPropertyChanged("fldarwaagetara")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value is a String rather than a number. A code with leading zeros such as "007"
        ''' keeps them, and "007" and "7" are different values.
        ''' </summary>
        Private fldarlagernr_priv As String = String.Empty
        Public Property fldarlagernr() As String
            'Lagerortnummer
            Get
                Return fldarlagernr_priv
            End Get
            Set(ByVal value As String)
                If fldarlagernr_priv <> value Then
                    fldarlagernr_priv = value
                    OnPropertyChanged("fldarlagernr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Though paired in meaning with the text indicator fldarbon, this value is a Decimal.
        ''' Callers must supply a number, and assigning the same number again raises nothing.
        ''' </summary>
        Private fldareinkauf_priv As Decimal = 0
        Public Property fldareinkauf() As Decimal
            'Kennzeichen Verkauf Lieferscheinverkauf (=N)
            Get
                Return fldareinkauf_priv
            End Get
            Set(ByVal value As Decimal)
                If fldareinkauf_priv <> value Then
                    fldareinkauf_priv = value
                    OnPropertyChanged("fldareinkauf")
                End If
            End Set
        End Property

        Private fldarneutral_priv As Decimal = 0
        Public Property fldarneutral() As Decimal
            'Lieferschein neutral umbuchen
            Get
                Return fldarneutral_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarneutral_priv <> value Then
                    fldarneutral_priv = value
                    OnPropertyChanged("fldarneutral")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Independent of fldarneutral. Each of the two setters reports only its own name.
        ''' </summary>
        Private fldarneutral2_priv As Decimal = 0
        Public Property fldarneutral2() As Decimal
            'Lieferschein neutral Differenz umbuchen
            Get
                Return fldarneutral2_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarneutral2_priv <> value Then
                    fldarneutral2_priv = value
                    OnPropertyChanged("fldarneutral2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The indicators from here to fldaretikettedrucken are all Decimal with default 0.
        ''' Toggling one from 0 to 1 and back to 0 stores each change and raises two notifications,
        ''' while re-assigning the current value raises none.
        ''' </summary>
        Private fldarmenuebestellung_priv As Decimal = 0
        Public Property fldarmenuebestellung() As Decimal
            'Kennzeichen Menuebestellung an Küche
            Get
                Return fldarmenuebestellung_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarmenuebestellung_priv <> value Then
                    fldarmenuebestellung_priv = value
                    OnPropertyChanged("fldarmenuebestellung")
                End If
            End Set
        End Property

        Private fldarbeilage_priv As Decimal = 0
        Public Property fldarbeilage() As Decimal
            'Kennzeichen Menueabfragebeilage
            Get
                Return fldarbeilage_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarbeilage_priv <> value Then
                    fldarbeilage_priv = value
                    OnPropertyChanged("fldarbeilage")
                End If
            End Set
        End Property

        Private fldarbusbon_priv As Decimal = 0
        Public Property fldarbusbon() As Decimal
            'Kennzeichen Kassenbon Busbon
            Get
                Return fldarbusbon_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarbusbon_priv <> value Then
                    fldarbusbon_priv = value
                    OnPropertyChanged("fldarbusbon")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any Decimal is accepted, so values other than 0 and 1 are stored unchanged.
        ''' </summary>
        Private fldarcolor_priv As Decimal = 0
        Public Property fldarcolor() As Decimal
            'Kennzeichen Color für Menue Farbabfrage
            Get
                Return fldarcolor_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarcolor_priv <> value Then
                    fldarcolor_priv = value
                    OnPropertyChanged("fldarcolor")
                End If
            End Set
        End Property

        Private fldarvorschalttaste_priv As Decimal = 0
        Public Property fldarvorschalttaste() As Decimal
            'Kennzeichen Vorschalttaste bei Kassenaufruf
            Get
                Return fldarvorschalttaste_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarvorschalttaste_priv <> value Then
                    fldarvorschalttaste_priv = value
                    OnPropertyChanged("fldarvorschalttaste")
                End If
            End Set
        End Property

        Private fldarmengenach_priv As Decimal = 0
        Public Property fldarmengenach() As Decimal
            'Kennzeichen Mengen nachfrage bei Kasse
            Get
                Return fldarmengenach_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarmengenach_priv <> value Then
                    fldarmengenach_priv = value
                    OnPropertyChanged("fldarmengenach")
                End If
            End Set
        End Property

        Private fldarekvkardispvanzeig_priv As Decimal = 0
        Public Property fldarekvkardispvanzeig() As Decimal
            'Kennzeichen einkaufskartendisposition vorgzeigen
            Get
                Return fldarekvkardispvanzeig_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarekvkardispvanzeig_priv <> value Then
                    fldarekvkardispvanzeig_priv = value
                    OnPropertyChanged("fldarekvkardispvanzeig")
                End If
            End Set
        End Property

        ''' <summary>
        ''' As with every property here, the setter only records the value. It does not start,
        ''' schedule or clear anything itself.
        ''' </summary>
        Private fldarsperrebistagesab_priv As Decimal = 0
        Public Property fldarsperrebistagesab() As Decimal
            'Kennzeichen Sperre bis tagesabschluss
            Get
                Return fldarsperrebistagesab_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarsperrebistagesab_priv <> value Then
                    fldarsperrebistagesab_priv = value
                    OnPropertyChanged("fldarsperrebistagesab")
                End If
            End Set
        End Property

        Private fldarkredit_priv As Decimal = 0
        Public Property fldarkredit() As Decimal
            'Kennzeichen Kredit bei Bonabschluss
            Get
                Return fldarkredit_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarkredit_priv <> value Then
                    fldarkredit_priv = value
                    OnPropertyChanged("fldarkredit")
                End If
            End Set
        End Property

        Private fldarbonanschankkredit_priv As Decimal = 0
        Public Property fldarbonanschankkredit() As Decimal
            'Verkauf nu mit Bar bezahlten Bons
            Get
                Return fldarbonanschankkredit_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarbonanschankkredit_priv <> value Then
                    fldarbonanschankkredit_priv = value
                    OnPropertyChanged("fldarbonanschankkredit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A single Decimal, not a separate property per kind. Every distinct number assigned is
        ''' stored and announced.
        ''' </summary>
        Private fldarscti_priv As Decimal = 0
        Public Property fldarscti() As Decimal
            'Kennzeichen Schankbon,Tischbon
            Get
                Return fldarscti_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarscti_priv <> value Then
                    fldarscti_priv = value
                    OnPropertyChanged("fldarscti")
                End If
            End Set
        End Property

        Private fldarpreisnachbon_priv As Decimal = 0
        Public Property fldarpreisnachbon() As Decimal
            'Kennzeichen Preis bei Kassenverkauf nach Bonabschluss
            Get
                Return fldarpreisnachbon_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarpreisnachbon_priv <> value Then
                    fldarpreisnachbon_priv = value
                    OnPropertyChanged("fldarpreisnachbon")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarpreis0erl and fldarpreis0rech are separate fields. Setting one leaves the other
        ''' unchanged and unreported.
        ''' </summary>
        Private fldarpreis0erl_priv As Decimal = 0
        Public Property fldarpreis0erl() As Decimal
            'Kennzeichen Null Preiserlaubt
            Get
                Return fldarpreis0erl_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarpreis0erl_priv <> value Then
                    fldarpreis0erl_priv = value
                    OnPropertyChanged("fldarpreis0erl")
                End If
            End Set
        End Property

        Private fldarpreis0rech_priv As Decimal = 0
        Public Property fldarpreis0rech() As Decimal
            'Kennzeichen null Preis bei Rechnung
            Get
                Return fldarpreis0rech_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarpreis0rech_priv <> value Then
                    fldarpreis0rech_priv = value
                    OnPropertyChanged("fldarpreis0rech")
                End If
            End Set
        End Property

        Private fldarkeabr_priv As Decimal = 0
        Public Property fldarkeabr() As Decimal
            'Kennzeichen Einkommensartikel Abrechnung
            Get
                Return fldarkeabr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarkeabr_priv <> value Then
                    fldarkeabr_priv = value
                    OnPropertyChanged("fldarkeabr")
                End If
            End Set
        End Property

        Private fldarminus_priv As Decimal = 0
        Public Property fldarminus() As Decimal
            'MinusArtikelbonabschluss
            Get
                Return fldarminus_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarminus_priv <> value Then
                    fldarminus_priv = value
                    OnPropertyChanged("fldarminus")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Decimal with default 0. The setter does not round or bound the amount.
        ''' </summary>
        Private fldarinvgrammverw_priv As Decimal = 0
        Public Property fldarinvgrammverw() As Decimal
            'Gramm Voreinstellung bei Inventureingabe
            Get
                Return fldarinvgrammverw_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarinvgrammverw_priv <> value Then
                    fldarinvgrammverw_priv = value
                    OnPropertyChanged("fldarinvgrammverw")
                End If
            End Set
        End Property

        Private fldarwaageartikel_priv As Decimal = 0
        Public Property fldarwaageartikel() As Decimal
            'Kennzeichen Waagenartikel
            Get
                Return fldarwaageartikel_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarwaageartikel_priv <> value Then
                    fldarwaageartikel_priv = value
                    OnPropertyChanged("fldarwaageartikel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The same compare-store-notify pattern. A repeated assignment of the stored value raises
        ''' nothing.
        ''' </summary>
        Private fldarsperrbest_priv As Decimal = 0
        Public Property fldarsperrbest() As Decimal
            'Kenzeichen Sperrbestellung
            Get
                Return fldarsperrbest_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarsperrbest_priv <> value Then
                    fldarsperrbest_priv = value
                    OnPropertyChanged("fldarsperrbest")
                End If
            End Set
        End Property

        Private fldarrabattfaehig_priv As Decimal = 0
        Public Property fldarrabattfaehig() As Decimal
            'Kenzeichen rabattfähig
            Get
                Return fldarrabattfaehig_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarrabattfaehig_priv <> value Then
                    fldarrabattfaehig_priv = value
                    OnPropertyChanged("fldarrabattfaehig")
                End If
            End Set
        End Property

        Private fldaretikettedrucken_priv As Decimal = 0
        Public Property fldaretikettedrucken() As Decimal
            'Kenzeichen Etiketten drucken
            Get
                Return fldaretikettedrucken_priv
            End Get
            Set(ByVal value As Decimal)
                If fldaretikettedrucken_priv <> value Then
                    fldaretikettedrucken_priv = value
                    OnPropertyChanged("fldaretikettedrucken")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning a value here does not lock the other properties. All of them stay writable
        ''' whatever this field holds.
        ''' </summary>
        Private fldarverbucht_priv As Decimal = 0
        Public Property fldarverbucht() As Decimal
            'Kenzeichen verbucht
            Get
                Return fldarverbucht_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarverbucht_priv <> value Then
                    fldarverbucht_priv = value
                    OnPropertyChanged("fldarverbucht")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The properties from here to fldarpreisabzugprebene follow the same Decimal pattern with
        ''' default 0.
        ''' </summary>
        Private fldarfixebeilmaxmenge_priv As Decimal = 0
        Public Property fldarfixebeilmaxmenge() As Decimal
            Get
                Return fldarfixebeilmaxmenge_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarfixebeilmaxmenge_priv <> value Then
                    fldarfixebeilmaxmenge_priv = value
                    OnPropertyChanged("fldarfixebeilmaxmenge")
                End If
            End Set
        End Property

        Private fldarexportmarketing_priv As Decimal = 0
        Public Property fldarexportmarketing() As Decimal
            Get
                Return fldarexportmarketing_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarexportmarketing_priv <> value Then
                    fldarexportmarketing_priv = value
                    OnPropertyChanged("fldarexportmarketing")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldarpreisabzugprozent and fldarpreisabzugprebene are set independently. Neither setter
        ''' reads or validates the other.
        ''' </summary>
        Private fldarpreisabzugprozent_priv As Decimal = 0
        Public Property fldarpreisabzugprozent() As Decimal
            Get
                Return fldarpreisabzugprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarpreisabzugprozent_priv <> value Then
                    fldarpreisabzugprozent_priv = value
                    OnPropertyChanged("fldarpreisabzugprozent")
                End If
            End Set
        End Property

        Private fldarpreisabzugprebene_priv As Decimal = 0
        Public Property fldarpreisabzugprebene() As Decimal
            Get
                Return fldarpreisabzugprebene_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarpreisabzugprebene_priv <> value Then
                    fldarpreisabzugprebene_priv = value
                    OnPropertyChanged("fldarpreisabzugprebene")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The last property in the class uses the same text pattern, with default String.Empty and
        ''' the Nothing-equals-empty comparison.
        ''' </summary>
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            'Filler auf Ende korr
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    ' Like every setter here, this notifies only after the field is updated, and
                    ' only when the new text differs from the stored text.
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
    End Class
End Class
