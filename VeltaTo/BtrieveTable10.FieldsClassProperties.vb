Partial Public Class BtrieveTable10
    Partial Public Class FieldsClass
        Implements ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Each setter follows one pattern. It compares the new value with the stored one, stores
        ''' the value only when they differ, and then raises PropertyChanged under the property's
        ''' own name. Getters return the stored field unchanged. A setting that was never assigned
        ''' therefore reads as the field's initial value.
        ''' </summary>
        Public Property fldfapalttab As Decimal
            Get
                ' Reading never passes through OnPropertyChanged, so this getter can be called any
                ' number of times without producing further events, including from inside a
                ' PropertyChanged handler.
                Return fldfapalttab_priv
            End Get
            Set(value As Decimal)
                ' Decimal equality ignores scale, so 1.0 and 1.00 compare equal. Assigning 1.00
                ' over a stored 1.0 keeps the 1.0 and raises nothing, and the difference shows up
                ' when the value is formatted. The same holds for every Decimal setter in this
                ' class.
                If fldfapalttab_priv <> value Then
                    ' The field is written before the notification so that a handler reading
                    ' fldfapalttab back sees the new value. Swapping these two lines would give
                    ' listeners the old value.
                    fldfapalttab_priv = Value
                    ' The string must match the property name exactly. The compiler does not check
                    ' it, and listeners that filter by name would silently miss a misspelt one.
                    OnPropertyChanged("fldfapalttab")
                End If
            End Set
        End Property
        ''' <summary>
        ''' No Decimal setter here checks range or sign. Negative, zero or fractional values are
        ''' stored and announced exactly as given.
        ''' </summary>
        Public Property fldfapbonsort As Decimal
            Get
                ' Decimal is a value type, so the caller receives its own copy of the number.
                ' Changing that copy leaves fldfapbonsort_priv as it was and raises nothing.
                Return fldfapbonsort_priv
            End Get
            Set(value As Decimal)
                ' Assigning Nothing to this Decimal property arrives here as 0D. With 0 stored,
                ' the test is False and nothing happens. With 7 stored, the field becomes 0 and
                ' one event is raised.
                If fldfapbonsort_priv <> value Then
                    fldfapbonsort_priv = Value
                    ' The notification is the setter's last statement. Whatever it sets off runs
                    ' with the new value already stored, and no further work in this setter
                    ' follows it.
                    OnPropertyChanged("fldfapbonsort")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starting from a stored 0, assigning 1, then 2, then 2 again raises two notifications.
        ''' The steps 0 to 1 and 1 to 2 pass the inequality test, while the repeated 2 stops at it.
        ''' </summary>
        Public Property fldfaprgsort As Decimal
            Get
                Return fldfaprgsort_priv
            End Get
            Set(value As Decimal)
                ' The inequality test is what ends update cycles. When a two-way binding writes
                ' the value it was just told about back into the property, the values compare
                ' equal and no second event follows.
                If fldfaprgsort_priv <> value Then
                    fldfaprgsort_priv = Value
                    ' Only the property name is passed, not the old value. By this point
                    ' fldfaprgsort_priv has already been overwritten, so a listener that needs the
                    ' previous number must have recorded it earlier.
                    OnPropertyChanged("fldfaprgsort")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Under Option Strict On, a Double must be converted with CDec before it can be assigned
        ''' here, because Double to Decimal is a narrowing conversion. Integer and Long widen to
        ''' Decimal without a cast.
        ''' </summary>
        Public Property fldfapsofortbon As Decimal
            Get
                Return fldfapsofortbon_priv
            End Get
            Set(value As Decimal)
                ' Suppose a listener answers the change from 0 to 1 by assigning 2. That nested
                ' call stores 2 and notifies again before this outer call returns, so the value
                ' left in fldfapsofortbon_priv is 2, not 1.
                If fldfapsofortbon_priv <> value Then
                    fldfapsofortbon_priv = Value
                    OnPropertyChanged("fldfapsofortbon")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The comparison and the write are separate steps with no lock around them. Callers that
        ''' set this property from more than one thread must serialise those calls themselves.
        ''' </summary>
        Public Property fldfapretrueberspringen As Decimal
            Get
                Return fldfapretrueberspringen_priv
            End Get
            Set(value As Decimal)
                ' Assigning an equal value, such as 0 over a stored 0, leaves both the field and
                ' the listeners untouched. Rewriting unchanged data from a record therefore costs
                ' only this comparison.
                If fldfapretrueberspringen_priv <> value Then
                    fldfapretrueberspringen_priv = Value
                    ' If OnPropertyChanged throws, fldfapretrueberspringen_priv already holds the
                    ' new value. The exception reaches the caller of the setter, and the
                    ' assignment is not rolled back.
                    OnPropertyChanged("fldfapretrueberspringen")
                End If
            End Set
        End Property
        ''' <summary>
        ''' String setters compare with the VB &lt;&gt; operator, which treats Nothing and "" as
        ''' equal. Assigning "" while the field holds Nothing, or the reverse, stores nothing and
        ''' raises no event. The getter keeps returning whichever of the two was there before, so
        ''' callers that must tell them apart cannot count on this property to normalise the value.
        ''' </summary>
        Public Property fldfapkarte As String
            Get
                ' String is immutable, so handing out the stored reference cannot let a caller
                ' alter fldfapkarte_priv. A caller that may get Nothing back must check for it
                ' before calling members on the result.
                Return fldfapkarte_priv
            End Get
            Set(value As String)
                ' The result also depends on the file's Option Compare setting. Under Option
                ' Compare Text, "ABC" assigned over "abc" counts as unchanged, and the old casing
                ' is kept without notification.
                If fldfapkarte_priv <> value Then
                    fldfapkarte_priv = Value
                    ' Under the default binary compare, trailing spaces count. Assigning "A1 "
                    ' over "A1" stores the padded text and raises an event, since nothing in this
                    ' setter trims the value.
                    OnPropertyChanged("fldfapkarte")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Nothing-versus-"" rule from fldfapkarte applies here too. Any text is accepted
        ''' without a format check.
        ''' </summary>
        Public Property fldfapkartela As String
            Get
                ' The getter returns Nothing or "" depending on which of the two was stored first,
                ' because the setter treats them as equal. Callers that need one form should test
                ' with String.IsNullOrEmpty rather than comparing with "".
                Return fldfapkartela_priv
            End Get
            Set(value As String)
                ' Under the default binary compare, "x" and "X" differ. Changing only the letter
                ' case of this text therefore stores the new casing and raises an event.
                If fldfapkartela_priv <> value Then
                    fldfapkartela_priv = Value
                    OnPropertyChanged("fldfapkartela")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Nothing-versus-"" rule from fldfapkarte applies here too. Any text is accepted
        ''' without a format check.
        ''' </summary>
        Public Property fldfapkartemb As String
            Get
                Return fldfapkartemb_priv
            End Get
            Set(value As String)
                ' Assigning Nothing over "abc" is a real change. The test is True, the field
                ' becomes Nothing, and from then on the getter returns Nothing, not "".
                If fldfapkartemb_priv <> value Then
                    fldfapkartemb_priv = Value
                    OnPropertyChanged("fldfapkartemb")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Nothing-versus-"" rule from fldfapkarte applies here too. Any text is accepted
        ''' without a format check.
        ''' </summary>
        Public Property fldfaplanrx As String
            Get
                Return fldfaplanrx_priv
            End Get
            Set(value As String)
                ' The field keeps the very reference the caller passed. Strings cannot be
                ' modified, so any later work the caller does on its own string builds new strings
                ' and never reaches fldfaplanrx_priv.
                If fldfaplanrx_priv <> value Then
                    fldfaplanrx_priv = Value
                    OnPropertyChanged("fldfaplanrx")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal holds base-ten fractions exactly, so 0.1D + 0.2D assigned here compares equal to
        ''' a stored 0.3D and raises nothing. Double arithmetic on the same figures would not give
        ''' exactly 0.3.
        ''' </summary>
        Public Property fldfapkredit As Decimal
            Get
                Return fldfapkredit_priv
            End Get
            Set(value As Decimal)
                ' Consecutive assignments of 10, 10, 12, 12 over a stored 0 raise two events, one
                ' for 10 and one for 12. A listener counting events sees one per distinct value in
                ' a row, not one per assignment.
                If fldfapkredit_priv <> value Then
                    fldfapkredit_priv = Value
                    OnPropertyChanged("fldfapkredit")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal spans roughly plus or minus 7.9E+28. A larger source value fails with an
        ''' OverflowException during the conversion to Decimal, before this setter's body runs.
        ''' </summary>
        Public Property fldfaptigrstatistik As Decimal
            Get
                Return fldfaptigrstatistik_priv
            End Get
            Set(value As Decimal)
                ' This setter announces fldfaptigrstatistik only and touches no other property.
                ' Anything derived from several settings must react to each name separately.
                If fldfaptigrstatistik_priv <> value Then
                    fldfaptigrstatistik_priv = Value
                    OnPropertyChanged("fldfaptigrstatistik")
                End If
            End Set
        End Property
        ''' <summary>
        ''' With Option Strict Off, assigning True here converts to -1 and False to 0 under the
        ''' Visual Basic Boolean conversion. True assigned over a stored 0 therefore stores -1 and
        ''' notifies.
        ''' </summary>
        Public Property fldfapexit1min As Decimal
            Get
                Return fldfapexit1min_priv
            End Get
            Set(value As Decimal)
                ' With Option Strict Off, a String assigned here is converted to Decimal with the
                ' current culture before this test runs. Text that does not parse as a number
                ' throws InvalidCastException and leaves the field unchanged.
                If fldfapexit1min_priv <> value Then
                    fldfapexit1min_priv = Value
                    OnPropertyChanged("fldfapexit1min")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Properties set in a With object initializer run through these setters after the
        ''' constructor. Outside code cannot attach a handler until that expression finishes, so it
        ''' never hears about those initial values.
        ''' </summary>
        Public Property fldfapautoloetisch As Decimal
            Get
                Return fldfapautoloetisch_priv
            End Get
            Set(value As Decimal)
                ' A fraction such as 1D / 3D is stored as 0.3333333333333333333333333333.
                ' Assigning the result of the same division again compares equal and raises
                ' nothing.
                If fldfapautoloetisch_priv <> value Then
                    fldfapautoloetisch_priv = Value
                    OnPropertyChanged("fldfapautoloetisch")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Neighbouring settings are independent. Assigning fldfaplogti and then
        ''' fldfaplogboniersystem raises two separate events in that order, and a listener handling
        ''' the first still sees the second holding its old value.
        ''' </summary>
        Public Property fldfaplogti As Decimal
            Get
                Return fldfaplogti_priv
            End Get
            Set(value As Decimal)
                If fldfaplogti_priv <> value Then
                    fldfaplogti_priv = Value
                    ' The exact name is passed, so a listener filtering on "fldfaplogti" ignores
                    ' changes to fldfaplogboniersystem even though the names share a prefix.
                    OnPropertyChanged("fldfaplogti")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Decimal.MaxValue and Decimal.MinValue are accepted like any other number. The test only
        ''' checks equality, so it cannot overflow.
        ''' </summary>
        Public Property fldfaplogboniersystem As Decimal
            Get
                Return fldfaplogboniersystem_priv
            End Get
            Set(value As Decimal)
                If fldfaplogboniersystem_priv <> value Then
                    fldfaplogboniersystem_priv = Value
                    OnPropertyChanged("fldfaplogboniersystem")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Integer values widen to Decimal exactly. Assigning 42 gives 42D, which equals a stored
        ''' 42D and raises nothing.
        ''' </summary>
        Public Property fldfapbdabrmitcode As Decimal
            Get
                Return fldfapbdabrmitcode_priv
            End Get
            Set(value As Decimal)
                If fldfapbdabrmitcode_priv <> value Then
                    fldfapbdabrmitcode_priv = Value
                    OnPropertyChanged("fldfapbdabrmitcode")
                End If
            End Set
        End Property
        ''' <summary>
        ''' A stored 3 and an assigned 3.5 differ, so the fraction is kept and announced. This
        ''' setter neither rounds nor truncates to whole numbers.
        ''' </summary>
        Public Property fldfaptiplan As Decimal
            Get
                Return fldfaptiplan_priv
            End Get
            Set(value As Decimal)
                If fldfaptiplan_priv <> value Then
                    fldfaptiplan_priv = Value
                    OnPropertyChanged("fldfaptiplan")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starting from a stored 0, assigning 2 and then 0 raises two events and leaves 0. A
        ''' listener that only inspects the final value cannot tell that anything happened.
        ''' </summary>
        Public Property fldfaptiplanzi As Decimal
            Get
                Return fldfaptiplanzi_priv
            End Get
            Set(value As Decimal)
                If fldfaptiplanzi_priv <> value Then
                    fldfaptiplanzi_priv = Value
                    OnPropertyChanged("fldfaptiplanzi")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The getter performs no conversion or rounding, so it returns exactly the number the
        ''' setter last accepted.
        ''' </summary>
        Public Property fldfapvorgabetinr As Decimal
            Get
                Return fldfapvorgabetinr_priv
            End Get
            Set(value As Decimal)
                ' Sign counts in the test: -1 assigned over a stored 1 is a change, so the field
                ' becomes -1 and an event is raised.
                If fldfapvorgabetinr_priv <> value Then
                    fldfapvorgabetinr_priv = Value
                    OnPropertyChanged("fldfapvorgabetinr")
                End If
            End Set
        End Property
        Public Property fldfapvorgaberaumnr As Decimal
            Get
                Return fldfapvorgaberaumnr_priv
            End Get
            Set(value As Decimal)
                ' A listener reading fldfapvorgabetinr while handling this change sees whatever
                ' that setting last held, because each property is updated only by its own setter.
                If fldfapvorgaberaumnr_priv <> value Then
                    fldfapvorgaberaumnr_priv = Value
                    OnPropertyChanged("fldfapvorgaberaumnr")
                End If
            End Set
        End Property
        Public Property fldfaptinrueberspringen As Decimal
            Get
                Return fldfaptinrueberspringen_priv
            End Get
            Set(value As Decimal)
                ' Without this guard, every assignment would notify, including writes of an
                ' unchanged 0, and a two-way binding's echo would turn into a further event.
                If fldfaptinrueberspringen_priv <> value Then
                    fldfaptinrueberspringen_priv = Value
                    OnPropertyChanged("fldfaptinrueberspringen")
                End If
            End Set
        End Property
        Public Property fldfaptischgleichzimmer As Decimal
            Get
                Return fldfaptischgleichzimmer_priv
            End Get
            Set(value As Decimal)
                ' Assigning 0 over a stored 1 counts as a change, so the field becomes 0 and the
                ' event is raised. Clearing a setting to zero is announced like any other edit.
                If fldfaptischgleichzimmer_priv <> value Then
                    fldfaptischgleichzimmer_priv = Value
                    OnPropertyChanged("fldfaptischgleichzimmer")
                End If
            End Set
        End Property
        ''' <summary>
        ''' fldfapautotizizuordnung and fldfapautozitizuordnung differ only in the order of two
        ''' letter groups, and each raises its own name. A handler wired to one string does not see
        ''' changes to the other.
        ''' </summary>
        Public Property fldfapautotizizuordnung As Decimal
            Get
                Return fldfapautotizizuordnung_priv
            End Get
            Set(value As Decimal)
                If fldfapautotizizuordnung_priv <> value Then
                    fldfapautotizizuordnung_priv = Value
                    OnPropertyChanged("fldfapautotizizuordnung")
                End If
            End Set
        End Property
        Public Property fldfapautozitizuordnung As Decimal
            Get
                Return fldfapautozitizuordnung_priv
            End Get
            Set(value As Decimal)
                ' The name passed here must match this property and not its near twin above.
                ' Copying the string from fldfapautotizizuordnung would announce the wrong
                ' property.
                If fldfapautozitizuordnung_priv <> value Then
                    fldfapautozitizuordnung_priv = Value
                    OnPropertyChanged("fldfapautozitizuordnung")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This value is held as one String, so the comparison covers the whole text. The same
        ''' entries in a different order or with different spacing count as a change and raise an
        ''' event. The Nothing-versus-"" rule from fldfapkarte applies.
        ''' </summary>
        Public Property fldfaperlaubteraumnrn As String
            Get
                ' The whole text is returned as stored. Nothing here splits it into entries, so
                ' any parsing of the list is left to the caller.
                Return fldfaperlaubteraumnrn_priv
            End Get
            Set(value As String)
                If fldfaperlaubteraumnrn_priv <> value Then
                    fldfaperlaubteraumnrn_priv = Value
                    OnPropertyChanged("fldfaperlaubteraumnrn")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This value is held as one String, so the comparison covers the whole text. The same
        ''' entries in a different order or with different spacing count as a change and raise an
        ''' event. The Nothing-versus-"" rule from fldfapkarte applies.
        ''' </summary>
        Public Property fldfaperlaubtetigr As String
            Get
                ' Assigning "" over a stored "5" is a change, so the field becomes "" and an event
                ' is raised. Clearing a filled list is announced, but replacing Nothing with "" is
                ' not.
                Return fldfaperlaubtetigr_priv
            End Get
            Set(value As String)
                If fldfaperlaubtetigr_priv <> value Then
                    fldfaperlaubtetigr_priv = Value
                    OnPropertyChanged("fldfaperlaubtetigr")
                End If
            End Set
        End Property
        Public Property fldfaptischtimeoutfarbe As Decimal
            Get
                Return fldfaptischtimeoutfarbe_priv
            End Get
            Set(value As Decimal)
                ' Assigning the same number in a different type, such as 4 as Integer or 4D,
                ' reaches this test as the same Decimal, so neither raises an event over a stored
                ' 4.
                If fldfaptischtimeoutfarbe_priv <> value Then
                    fldfaptischtimeoutfarbe_priv = Value
                    OnPropertyChanged("fldfaptischtimeoutfarbe")
                End If
            End Set
        End Property
        Public Property fldfapmengenkzzw As Decimal
            Get
                Return fldfapmengenkzzw_priv
            End Get
            Set(value As Decimal)
                If fldfapmengenkzzw_priv <> value Then
                    fldfapmengenkzzw_priv = Value
                    OnPropertyChanged("fldfapmengenkzzw")
                End If
            End Set
        End Property
        ''' <summary>
        ''' fldfapbonsteuerung and fldfapbonsteuerungchef are separate settings with separate
        ''' backing fields. Changing one never changes or announces the other.
        ''' </summary>
        Public Property fldfapbonsteuerung As Decimal
            Get
                Return fldfapbonsteuerung_priv
            End Get
            Set(value As Decimal)
                If fldfapbonsteuerung_priv <> value Then
                    fldfapbonsteuerung_priv = Value
                    OnPropertyChanged("fldfapbonsteuerung")
                End If
            End Set
        End Property
        Public Property fldfapbonsteuerungchef As Decimal
            Get
                Return fldfapbonsteuerungchef_priv
            End Get
            Set(value As Decimal)
                ' A handler that compares both values sees them change one at a time when a caller
                ' assigns the two in sequence, never both at once.
                If fldfapbonsteuerungchef_priv <> value Then
                    fldfapbonsteuerungchef_priv = Value
                    OnPropertyChanged("fldfapbonsteuerungchef")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Nothing-versus-"" rule from fldfapkarte applies here too. Any text is accepted
        ''' without a format check.
        ''' </summary>
        Public Property fldfapparkenbeidrucker As String
            Get
                ' Whitespace-only text such as " " equals neither "" nor Nothing. It is stored and
                ' announced as a real value.
                Return fldfapparkenbeidrucker_priv
            End Get
            Set(value As String)
                If fldfapparkenbeidrucker_priv <> value Then
                    fldfapparkenbeidrucker_priv = Value
                    OnPropertyChanged("fldfapparkenbeidrucker")
                End If
            End Set
        End Property
        Public Property fldfapkommentarerot As Decimal
            Get
                Return fldfapkommentarerot_priv
            End Get
            Set(value As Decimal)
                ' The three settings here and below follow the same guard. Assigning 1 to all
                ' three from a stored 0 raises three events, one per name, in the order of the
                ' assignments.
                If fldfapkommentarerot_priv <> value Then
                    fldfapkommentarerot_priv = Value
                    OnPropertyChanged("fldfapkommentarerot")
                End If
            End Set
        End Property
        Public Property fldfapbeilagenrot As Decimal
            Get
                Return fldfapbeilagenrot_priv
            End Get
            Set(value As Decimal)
                If fldfapbeilagenrot_priv <> value Then
                    fldfapbeilagenrot_priv = Value
                    OnPropertyChanged("fldfapbeilagenrot")
                End If
            End Set
        End Property
        Public Property fldfapstornorot As Decimal
            Get
                Return fldfapstornorot_priv
            End Get
            Set(value As Decimal)
                If fldfapstornorot_priv <> value Then
                    fldfapstornorot_priv = Value
                    OnPropertyChanged("fldfapstornorot")
                End If
            End Set
        End Property
        Public Property fldfapcopydatumkasseoff As Decimal
            Get
                Return fldfapcopydatumkasseoff_priv
            End Get
            Set(value As Decimal)
                ' A value of 0 here is indistinguishable from a setting that was never assigned,
                ' if the field starts at 0. The getter gives no way to tell the two apart.
                If fldfapcopydatumkasseoff_priv <> value Then
                    fldfapcopydatumkasseoff_priv = Value
                    OnPropertyChanged("fldfapcopydatumkasseoff")
                End If
            End Set
        End Property
        Public Property fldfapausgabea4 As Decimal
            Get
                Return fldfapausgabea4_priv
            End Get
            Set(value As Decimal)
                If fldfapausgabea4_priv <> value Then
                    fldfapausgabea4_priv = Value
                    OnPropertyChanged("fldfapausgabea4")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The property is named PfadCrw but its backing field is fldfappfadcrw_priv. The event
        ''' carries "PfadCrw" because listeners match on the public property name, so renaming the
        ''' property means changing this string as well.
        ''' </summary>
        Public Property PfadCrw As String
            Get
                ' Text is returned exactly as stored, with no path normalisation. In the setter,
                ' "a\b" and "a/b" compare as different, and each switch between them raises an
                ' event.
                Return fldfappfadcrw_priv
            End Get
            Set(value As String)
                If fldfappfadcrw_priv <> value Then
                    fldfappfadcrw_priv = Value
                    ' This must stay the property name. Raising the backing field's name instead
                    ' would leave listeners that filter on "PfadCrw" without notice of the change.
                    OnPropertyChanged("PfadCrw")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The Nothing-versus-"" rule from fldfapkarte applies here too. Any text is accepted
        ''' without a format check.
        ''' </summary>
        Public Property fldfapdruckerkasseoff As String
            Get
                Return fldfapdruckerkasseoff_priv
            End Get
            Set(value As String)
                ' No trimming or case folding happens before the test, so " P1" and "P1" count as
                ' different and the switch between them is stored and announced.
                If fldfapdruckerkasseoff_priv <> value Then
                    fldfapdruckerkasseoff_priv = Value
                    OnPropertyChanged("fldfapdruckerkasseoff")
                End If
            End Set
        End Property
        Public Property fldfaplade As Decimal
            Get
                Return fldfaplade_priv
            End Get
            Set(value As Decimal)
                ' fldfaplade and the three settings after it each keep their own number. Setting
                ' fldfaplade to 0 leaves fldfapladecom, fldfaplade2com and fldfaplade3com
                ' untouched.
                If fldfaplade_priv <> value Then
                    fldfaplade_priv = Value
                    OnPropertyChanged("fldfaplade")
                End If
            End Set
        End Property
        Public Property fldfapladecom As Decimal
            Get
                Return fldfapladecom_priv
            End Get
            Set(value As Decimal)
                If fldfapladecom_priv <> value Then
                    fldfapladecom_priv = Value
                    OnPropertyChanged("fldfapladecom")
                End If
            End Set
        End Property
        Public Property fldfaplade2com As Decimal
            Get
                Return fldfaplade2com_priv
            End Get
            Set(value As Decimal)
                ' Assigning 2 over a stored 2.0 is no change here, because Decimal equality is
                ' numeric. Only a different number such as 3 passes the test.
                If fldfaplade2com_priv <> value Then
                    fldfaplade2com_priv = Value
                    OnPropertyChanged("fldfaplade2com")
                End If
            End Set
        End Property
        Public Property fldfaplade3com As Decimal
            Get
                Return fldfaplade3com_priv
            End Get
            Set(value As Decimal)
                If fldfaplade3com_priv <> value Then
                    fldfaplade3com_priv = Value
                    OnPropertyChanged("fldfaplade3com")
                End If
            End Set
        End Property
        Public Property fldfapladeaufsbleererti As Decimal
            Get
                Return fldfapladeaufsbleererti_priv
            End Get
            Set(value As Decimal)
                ' If a listener reacts to this change by assigning the same value again, the
                ' nested call finds the values equal and returns at once, so there is no endless
                ' recursion.
                If fldfapladeaufsbleererti_priv <> value Then
                    fldfapladeaufsbleererti_priv = Value
                    OnPropertyChanged("fldfapladeaufsbleererti")
                End If
            End Set
        End Property
        Public Property fldfapdisplay As Decimal
            Get
                Return fldfapdisplay_priv
            End Get
            Set(value As Decimal)
                ' Reading fldfapdisplay does not raise anything. A listener that reads
                ' fldfapdisplaycom while handling this change gets that property's current value
                ' only.
                If fldfapdisplay_priv <> value Then
                    fldfapdisplay_priv = Value
                    OnPropertyChanged("fldfapdisplay")
                End If
            End Set
        End Property
        Public Property fldfapdisplaycom As Decimal
            Get
                Return fldfapdisplaycom_priv
            End Get
            Set(value As Decimal)
                If fldfapdisplaycom_priv <> value Then
                    fldfapdisplaycom_priv = Value
                    OnPropertyChanged("fldfapdisplaycom")
                End If
            End Set
        End Property
        Public Property fldfapdisplayohnepreis As Decimal
            Get
                Return fldfapdisplayohnepreis_priv
            End Get
            Set(value As Decimal)
                If fldfapdisplayohnepreis_priv <> value Then
                    fldfapdisplayohnepreis_priv = Value
                    OnPropertyChanged("fldfapdisplayohnepreis")
                End If
            End Set
        End Property
        Public Property fldfapdisplaypreisbetr As Decimal
            Get
                Return fldfapdisplaypreisbetr_priv
            End Get
            Set(value As Decimal)
                ' A negative amount such as -0.5 is compared and stored exactly as given. Nothing
                ' here clamps it to zero.
                If fldfapdisplaypreisbetr_priv <> value Then
                    fldfapdisplaypreisbetr_priv = Value
                    OnPropertyChanged("fldfapdisplaypreisbetr")
                End If
            End Set
        End Property
        Public Property fldfapchip As Decimal
            Get
                Return fldfapchip_priv
            End Get
            Set(value As Decimal)
                If fldfapchip_priv <> value Then
                    fldfapchip_priv = Value
                    OnPropertyChanged("fldfapchip")
                End If
            End Set
        End Property
        Public Property fldfapchipcom As Decimal
            Get
                Return fldfapchipcom_priv
            End Get
            Set(value As Decimal)
                ' The setter handles one property per call. Copying a whole record into this
                ' object raises one event per field that actually differs, and none for fields
                ' that match.
                If fldfapchipcom_priv <> value Then
                    fldfapchipcom_priv = Value
                    OnPropertyChanged("fldfapchipcom")
                End If
            End Set
        End Property
        Public Property fldfapchippreisumrechn As Decimal
            Get
                Return fldfapchippreisumrechn_priv
            End Get
            Set(value As Decimal)
                If fldfapchippreisumrechn_priv <> value Then
                    fldfapchippreisumrechn_priv = Value
                    OnPropertyChanged("fldfapchippreisumrechn")
                End If
            End Set
        End Property
        Public Property fldfaphandychip As Decimal
            Get
                Return fldfaphandychip_priv
            End Get
            Set(value As Decimal)
                If fldfaphandychip_priv <> value Then
                    ' Assigning Nothing here stores 0 when the field holds something else, so a
                    ' caller that means "leave unchanged" must skip the assignment, not pass
                    ' Nothing.
                    fldfaphandychip_priv = Value
                    OnPropertyChanged("fldfaphandychip")
                End If
            End Set
        End Property
        Public Property fldfaphandychipzi As Decimal
            Get
                Return fldfaphandychipzi_priv
            End Get
            Set(value As Decimal)
                If fldfaphandychipzi_priv <> value Then
                    fldfaphandychipzi_priv = Value
                    OnPropertyChanged("fldfaphandychipzi")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The event name "Cc" is the property name, not the name of its backing field
        ''' fldfapcc_priv. Both must be kept in step if either is renamed.
        ''' </summary>
        Public Property Cc As Decimal
            Get
                Return fldfapcc_priv
            End Get
            Set(value As Decimal)
                ' The backing field name and the event name differ here. A listener must filter on
                ' "Cc", because the string "fldfapcc" is never raised.
                If fldfapcc_priv <> value Then
                    fldfapcc_priv = Value
                    OnPropertyChanged("Cc")
                End If
            End Set
        End Property
        Public Property fldfapcccom As Decimal
            Get
                Return fldfapcccom_priv
            End Get
            Set(value As Decimal)
                If fldfapcccom_priv <> value Then
                    fldfapcccom_priv = Value
                    OnPropertyChanged("fldfapcccom")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The event name "Bk" is the property name, not the name of its backing field
        ''' fldfapbk_priv. Both must be kept in step if either is renamed.
        ''' </summary>
        Public Property Bk As Decimal
            Get
                Return fldfapbk_priv
            End Get
            Set(value As Decimal)
                ' As with Cc, a listener must filter on "Bk", because "fldfapbk" is never raised.
                ' A search by the field name alone will not find the event string.
                If fldfapbk_priv <> value Then
                    fldfapbk_priv = Value
                    OnPropertyChanged("Bk")
                End If
            End Set
        End Property
        Public Property fldfapwaage As Decimal
            Get
                Return fldfapwaage_priv
            End Get
            Set(value As Decimal)
                If fldfapwaage_priv <> value Then
                    fldfapwaage_priv = Value
                    OnPropertyChanged("fldfapwaage")
                End If
            End Set
        End Property
        Public Property fldfapwaagecom As Decimal
            Get
                Return fldfapwaagecom_priv
            End Get
            Set(value As Decimal)
                If fldfapwaagecom_priv <> value Then
                    fldfapwaagecom_priv = Value
                    OnPropertyChanged("fldfapwaagecom")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This value is held as a String, not a Decimal, so the comparison is textual. "1.0" and
        ''' "1.00" count as different and raise an event, unlike the Decimal settings around it. The
        ''' Nothing-versus-"" rule from fldfapkarte applies here too.
        ''' </summary>
        Public Property fldfapwaageprobergrenze As String
            Get
                ' The text is never parsed here, so a value such as "abc" is stored and announced
                ' just as numeric text would be. Any numeric check falls to the code that reads
                ' it.
                Return fldfapwaageprobergrenze_priv
            End Get
            Set(value As String)
                If fldfapwaageprobergrenze_priv <> value Then
                    fldfapwaageprobergrenze_priv = Value
                    OnPropertyChanged("fldfapwaageprobergrenze")
                End If
            End Set
        End Property
        Public Property fldfapscanner As Decimal
            Get
                Return fldfapscanner_priv
            End Get
            Set(value As Decimal)
                If fldfapscanner_priv <> value Then
                    fldfapscanner_priv = Value
                    OnPropertyChanged("fldfapscanner")
                End If
            End Set
        End Property
        Public Property fldfapscannerpreisprokg As Decimal
            Get
                Return fldfapscannerpreisprokg_priv
            End Get
            Set(value As Decimal)
                ' A price-like value such as 12.345 is kept with all its digits. No rounding to
                ' two places happens before the comparison or the store.
                If fldfapscannerpreisprokg_priv <> value Then
                    fldfapscannerpreisprokg_priv = Value
                    OnPropertyChanged("fldfapscannerpreisprokg")
                End If
            End Set
        End Property
        Public Property fldfapschluessel As Decimal
            Get
                Return fldfapschluessel_priv
            End Get
            Set(value As Decimal)
                If fldfapschluessel_priv <> value Then
                    fldfapschluessel_priv = Value
                    OnPropertyChanged("fldfapschluessel")
                End If
            End Set
        End Property
        Public Property fldfapschluesselcom As Decimal
            Get
                Return fldfapschluesselcom_priv
            End Get
            Set(value As Decimal)
                If fldfapschluesselcom_priv <> value Then
                    ' Switching between 1 and 2 repeatedly raises an event on every switch, since
                    ' each assignment differs from the value stored just before it.
                    fldfapschluesselcom_priv = Value
                    OnPropertyChanged("fldfapschluesselcom")
                End If
            End Set
        End Property
        Public Property fldfapschluesselautoab As Decimal
            Get
                Return fldfapschluesselautoab_priv
            End Get
            Set(value As Decimal)
                If fldfapschluesselautoab_priv <> value Then
                    fldfapschluesselautoab_priv = Value
                    OnPropertyChanged("fldfapschluesselautoab")
                End If
            End Set
        End Property
        Public Property fldfapmanuellanmelden As Decimal
            Get
                Return fldfapmanuellanmelden_priv
            End Get
            Set(value As Decimal)
                If fldfapmanuellanmelden_priv <> value Then
                    fldfapmanuellanmelden_priv = Value
                    OnPropertyChanged("fldfapmanuellanmelden")
                End If
            End Set
        End Property
        Public Property fldfaptransfer As Decimal
            Get
                Return fldfaptransfer_priv
            End Get
            Set(value As Decimal)
                If fldfaptransfer_priv <> value Then
                    fldfaptransfer_priv = Value
                    OnPropertyChanged("fldfaptransfer")
                End If
            End Set
        End Property
        Public Property fldfaptransfercom As Decimal
            Get
                Return fldfaptransfercom_priv
            End Get
            Set(value As Decimal)
                If fldfaptransfercom_priv <> value Then
                    fldfaptransfercom_priv = Value
                    OnPropertyChanged("fldfaptransfercom")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The text is stored as given; nothing here parses or checks it. The Nothing-versus-""
        ''' rule from fldfapkarte applies, so clearing an unset value to "" raises no event.
        ''' </summary>
        Public Property fldfaptransferip As String
            Get
                ' Leading or trailing spaces are kept, so text that differs from the stored value
                ' only by a space counts as a change and raises an event.
                Return fldfaptransferip_priv
            End Get
            Set(value As String)
                If fldfaptransferip_priv <> value Then
                    fldfaptransferip_priv = Value
                    OnPropertyChanged("fldfaptransferip")
                End If
            End Set
        End Property
        Public Property fldfapschankersteplu As Decimal
            Get
                Return fldfapschankersteplu_priv
            End Get
            Set(value As Decimal)
                If fldfapschankersteplu_priv <> value Then
                    fldfapschankersteplu_priv = Value
                    OnPropertyChanged("fldfapschankersteplu")
                End If
            End Set
        End Property
        Public Property fldfapschankdebit1zu1 As Decimal
            Get
                Return fldfapschankdebit1zu1_priv
            End Get
            Set(value As Decimal)
                If fldfapschankdebit1zu1_priv <> value Then
                    ' Integer 1 and Decimal 1D reach this comparison as the same number, so
                    ' assigning either over a stored 1 raises nothing.
                    fldfapschankdebit1zu1_priv = Value
                    OnPropertyChanged("fldfapschankdebit1zu1")
                End If
            End Set
        End Property
        Public Property fldfapschankdebitadd1 As Decimal
            Get
                Return fldfapschankdebitadd1_priv
            End Get
            Set(value As Decimal)
                If fldfapschankdebitadd1_priv <> value Then
                    fldfapschankdebitadd1_priv = Value
                    OnPropertyChanged("fldfapschankdebitadd1")
                End If
            End Set
        End Property
        Public Property fldfapschankdebitsubtr1 As Decimal
            Get
                Return fldfapschankdebitsubtr1_priv
            End Get
            Set(value As Decimal)
                If fldfapschankdebitsubtr1_priv <> value Then
                    ' Assigning 0.01 over a stored 0 is a change that is stored and announced.
                    ' Small fractions are not treated as zero.
                    fldfapschankdebitsubtr1_priv = Value
                    OnPropertyChanged("fldfapschankdebitsubtr1")
                End If
            End Set
        End Property
        Public Property fldfapschankdebitsubtrv As Decimal
            Get
                Return fldfapschankdebitsubtrv_priv
            End Get
            Set(value As Decimal)
                If fldfapschankdebitsubtrv_priv <> value Then
                    fldfapschankdebitsubtrv_priv = Value
                    OnPropertyChanged("fldfapschankdebitsubtrv")
                End If
            End Set
        End Property
        Public Property fldfapschankdebitsubtrb As Decimal
            Get
                Return fldfapschankdebitsubtrb_priv
            End Get
            Set(value As Decimal)
                If fldfapschankdebitsubtrb_priv <> value Then
                    fldfapschankdebitsubtrb_priv = Value
                    OnPropertyChanged("fldfapschankdebitsubtrb")
                End If
            End Set
        End Property
        Public Property fldfapschankausgang As Decimal
            Get
                Return fldfapschankausgang_priv
            End Get
            Set(value As Decimal)
                ' This guard makes a write of the current value harmless. Reloading a record that
                ' holds the same number leaves the field unchanged and raises nothing.
                If fldfapschankausgang_priv <> value Then
                    fldfapschankausgang_priv = Value
                    OnPropertyChanged("fldfapschankausgang")
                End If
            End Set
        End Property
        Public Property fldfapschankausgangv As Decimal
            Get
                Return fldfapschankausgangv_priv
            End Get
            Set(value As Decimal)
                If fldfapschankausgangv_priv <> value Then
                    fldfapschankausgangv_priv = Value
                    OnPropertyChanged("fldfapschankausgangv")
                End If
            End Set
        End Property
        Public Property fldfapschankausgangb As Decimal
            Get
                Return fldfapschankausgangb_priv
            End Get
            Set(value As Decimal)
                If fldfapschankausgangb_priv <> value Then
                    fldfapschankausgangb_priv = Value
                    OnPropertyChanged("fldfapschankausgangb")
                End If
            End Set
        End Property
        Public Property fldfapschankumschalter As Decimal
            Get
                Return fldfapschankumschalter_priv
            End Get
            Set(value As Decimal)
                If fldfapschankumschalter_priv <> value Then
                    fldfapschankumschalter_priv = Value
                    OnPropertyChanged("fldfapschankumschalter")
                End If
            End Set
        End Property
        Public Property fldfapschanktieingabe As Decimal
            Get
                Return fldfapschanktieingabe_priv
            End Get
            Set(value As Decimal)
                If fldfapschanktieingabe_priv <> value Then
                    fldfapschanktieingabe_priv = Value
                    ' If a listener assigns a different value during this notification, the nested
                    ' store replaces the one just made. Callers reading the property afterwards
                    ' see the listener's value.
                    OnPropertyChanged("fldfapschanktieingabe")
                End If
            End Set
        End Property
        Public Property fldfapschankisb As Decimal
            Get
                Return fldfapschankisb_priv
            End Get
            Set(value As Decimal)
                If fldfapschankisb_priv <> value Then
                    fldfapschankisb_priv = Value
                    OnPropertyChanged("fldfapschankisb")
                End If
            End Set
        End Property
        Public Property fldfapschankkreditbed As Decimal
            Get
                Return fldfapschankkreditbed_priv
            End Get
            Set(value As Decimal)
                If fldfapschankkreditbed_priv <> value Then
                    fldfapschankkreditbed_priv = Value
                    OnPropertyChanged("fldfapschankkreditbed")
                End If
            End Set
        End Property
        Public Property fldfapschankkreditmenge As Decimal
            Get
                Return fldfapschankkreditmenge_priv
            End Get
            Set(value As Decimal)
                If fldfapschankkreditmenge_priv <> value Then
                    fldfapschankkreditmenge_priv = Value
                    ' Large counts are held exactly. Assigning 1000000 over 999999 is one change
                    ' and one event, with no loss of precision.
                    OnPropertyChanged("fldfapschankkreditmenge")
                End If
            End Set
        End Property
        Public Property fldfapschankchecksumme As Decimal
            Get
                Return fldfapschankchecksumme_priv
            End Get
            Set(value As Decimal)
                If fldfapschankchecksumme_priv <> value Then
                    fldfapschankchecksumme_priv = Value
                    ' A stored value here is compared as a whole number or fraction like every
                    ' other Decimal. Nothing in this setter recomputes or checks it against other
                    ' settings.
                    OnPropertyChanged("fldfapschankchecksumme")
                End If
            End Set
        End Property
        Public Property fldfapschankkasmast As Decimal
            Get
                Return fldfapschankkasmast_priv
            End Get
            Set(value As Decimal)
                If fldfapschankkasmast_priv <> value Then
                    fldfapschankkasmast_priv = Value
                    OnPropertyChanged("fldfapschankkasmast")
                End If
            End Set
        End Property
        Public Property fldfapschankanzzapf As Decimal
            Get
                Return fldfapschankanzzapf_priv
            End Get
            Set(value As Decimal)
                If fldfapschankanzzapf_priv <> value Then
                    fldfapschankanzzapf_priv = Value
                    ' Assigning 0 over a stored 0 raises nothing. A listener that needs to know a
                    ' count was written, not only changed, gets no signal from this property.
                    OnPropertyChanged("fldfapschankanzzapf")
                End If
            End Set
        End Property
        Public Property fldfapschankanzbon As Decimal
            Get
                Return fldfapschankanzbon_priv
            End Get
            Set(value As Decimal)
                If fldfapschankanzbon_priv <> value Then
                    fldfapschankanzbon_priv = Value
                    OnPropertyChanged("fldfapschankanzbon")
                End If
            End Set
        End Property
        Public Property fldfapschankanzbd As Decimal
            Get
                Return fldfapschankanzbd_priv
            End Get
            Set(value As Decimal)
                If fldfapschankanzbd_priv <> value Then
                    fldfapschankanzbd_priv = Value
                    OnPropertyChanged("fldfapschankanzbd")
                End If
            End Set
        End Property
        Public Property fldfapschankmitpreis As Decimal
            Get
                Return fldfapschankmitpreis_priv
            End Get
            Set(value As Decimal)
                If fldfapschankmitpreis_priv <> value Then
                    fldfapschankmitpreis_priv = Value
                    ' With Option Strict Off, True assigned here becomes -1 and False becomes 0. A
                    ' caller treating the value as on or off should compare with 0, not with 1.
                    OnPropertyChanged("fldfapschankmitpreis")
                End If
            End Set
        End Property
        Public Property fldfapschankanznachk As Decimal
            Get
                Return fldfapschankanznachk_priv
            End Get
            Set(value As Decimal)
                If fldfapschankanznachk_priv <> value Then
                    fldfapschankanznachk_priv = Value
                    OnPropertyChanged("fldfapschankanznachk")
                End If
            End Set
        End Property
        Public Property fldfapschankwallamini As Decimal
            Get
                Return fldfapschankwallamini_priv
            End Get
            Set(value As Decimal)
                If fldfapschankwallamini_priv <> value Then
                    fldfapschankwallamini_priv = Value
                    ' The two settings at the end behave alike. Assigning 5 to
                    ' fldfapschankwallamini raises only "fldfapschankwallamini", never
                    ' "fldfapschankwallaadd".
                    OnPropertyChanged("fldfapschankwallamini")
                End If
            End Set
        End Property
        Public Property fldfapschankwallaadd As Decimal
            Get
                Return fldfapschankwallaadd_priv
            End Get
            Set(value As Decimal)
                If fldfapschankwallaadd_priv <> value Then
                    fldfapschankwallaadd_priv = Value
                    ' Like every setter in this class, this one ends with the notification, so the
                    ' field holds the new value by the time any listener is told.
                    OnPropertyChanged("fldfapschankwallaadd")
                End If
            End Set
        End Property
    End Class
End Class
