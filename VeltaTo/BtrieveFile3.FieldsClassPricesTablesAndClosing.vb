Imports System.Data.SqlClient
Imports Ly000008

Partial Public Class BtrieveFile3

    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Every setter in this class compares the incoming value with the stored one and returns
        ''' quietly when they are equal. Assigning the same value twice raises one notice at most. A
        ''' two-way binding that writes back the value it just read therefore does not trigger
        ''' itself again.
        ''' </summary>
        Public Property fldfaaiprebene As String
            Get
                ' Reading raises no notice and changes nothing, so handlers and bound views can
                ' call this getter any number of times while they refresh.
                Return fldfaaiprebene_priv
            End Get
            Set(value As String)
                ' VB's <> on strings treats Nothing and "" as equal. Assigning "" while the field
                ' holds Nothing, or the other way round, therefore stores nothing and raises no
                ' event, so the field keeps its old form.
                If fldfaaiprebene_priv <> value Then
                    ' The field is written before the event is raised, so a handler that reads the
                    ' property back inside the event gets the new value.
                    fldfaaiprebene_priv = value
                    ' The name is a plain string that the compiler does not check. A misspelt name
                    ' still raises the event, but bound views look for a property of that name,
                    ' find none and do not refresh.
                    OnPropertyChanged("fldfaaiprebene")
                End If
            End Set
        End Property

        Public Property fldfabrprebene As String
            Get
                Return fldfabrprebene_priv
            End Get
            Set(value As String)
                ' Whether a change in letter case alone counts as a change depends on the Option
                ' Compare setting in effect for this file, because <> on strings follows that
                ' setting.
                If fldfabrprebene_priv <> value Then
                    ' Because the field is stored before the notify call, an exception thrown from
                    ' that call leaves the new value in place; nothing here restores the old one.
                    fldfabrprebene_priv = value
                    ' Traced: with "a" stored, assigning "b" passes the test, the field becomes
                    ' "b" and this call passes "fldfabrprebene" once; assigning "b" a second time
                    ' stops at the test.
                    OnPropertyChanged("fldfabrprebene")
                End If
            End Set
        End Property

        Public Property fldfascprebene As String
            Get
                ' A trailing space counts as a change under a binary compare: "ABC" and "ABC "
                ' differ, so assigning the second stores it, raises a notice, and the getter then
                ' returns the padded text.
                Return fldfascprebene_priv
            End Get
            Set(value As String)
                ' Nothing and "" are folded together only with each other. With "X" stored,
                ' assigning "" passes this test and stores "", so the field can end as "" or as
                ' Nothing depending on the order of assignments.
                If fldfascprebene_priv <> value Then
                    ' Code that writes fldfascprebene_priv directly skips both this test and the
                    ' notice, so only assignments made through the property reach listeners.
                    fldfascprebene_priv = value
                    ' A handler that assigns this property again from inside the notice re-enters
                    ' the setter. With a different value it stores and notifies again before the
                    ' outer call returns; with the same value it stops at the test.
                    OnPropertyChanged("fldfascprebene")
                End If
            End Set
        End Property

        Public Property fldfavwprebene As String
            Get
                ' The string comes back exactly as stored, because the setter neither trims nor
                ' pads; any trimming or padding must be done by callers.
                Return fldfavwprebene_priv
            End Get
            Set(value As String)
                ' Traced with the sequence Nothing, "A", "A", "": the first assignment stores "A"
                ' with one notice, the second stops here, and the third stores "" with a second
                ' notice.
                If fldfavwprebene_priv <> value Then
                    fldfavwprebene_priv = value
                    OnPropertyChanged("fldfavwprebene")
                End If
            End Set
        End Property

        Public Property fldfafaprebene As String
            Get
                ' Only the setter below can raise the notice for "fldfafaprebene"; reading the
                ' property never does.
                Return fldfafaprebene_priv
            End Get
            Set(value As String)
                ' The test compares whole strings, so a change of even one character leads to a
                ' store and a notice at once; there is no partial or delayed update.
                If fldfafaprebene_priv <> value Then
                    fldfafaprebene_priv = value
                    OnPropertyChanged("fldfafaprebene")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The percentage properties are plain Decimals with no range check. A value such as 150 or
        ''' -10 is stored unchanged.
        ''' </summary>
        Public Property fldfabsprozvonpreis1 As Decimal
            Get
                ' The getter returns the stored Decimal with its scale. If 5.50 is stored first, a
                ' later 5.5 compares equal and is not stored, so callers keep reading 5.50.
                Return fldfabsprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' Decimal equality ignores scale. With 1.0 stored, assigning 1.00 compares equal,
                ' so the field keeps scale 1 and ToString still gives "1.0". Only a change in
                ' numeric value is stored and announced.
                If fldfabsprozvonpreis1_priv <> value Then
                    ' A fractional percentage such as 12.345 is kept exactly as a Decimal, without
                    ' the binary rounding a Double would bring, and nothing here rounds it to a
                    ' fixed number of places.
                    fldfabsprozvonpreis1_priv = value
                    ' Traced: with 10 stored, assigning 12.5 passes the test, the field becomes
                    ' 12.5 and "fldfabsprozvonpreis1" is passed once; assigning 12.50 next stops
                    ' at the test.
                    OnPropertyChanged("fldfabsprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfapeprozvonpreis1 As Decimal
            Get
                ' The value read back is exactly what was last stored, so a percentage set to -10
                ' or 150 reaches any calculation that reads it unchanged.
                Return fldfapeprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' A Decimal zero with a different scale, such as 0.00, equals 0, so assigning 0.00
                ' over a stored 0 raises no notice.
                If fldfapeprozvonpreis1_priv <> value Then
                    fldfapeprozvonpreis1_priv = value
                    OnPropertyChanged("fldfapeprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfaevprozvonpreis1 As Decimal
            Get
                Return fldfaevprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' Each percentage property has its own field and its own notice. Changing this one
                ' leaves the other percentage fields as they are, and no total across them is kept
                ' or checked.
                If fldfaevprozvonpreis1_priv <> value Then
                    fldfaevprozvonpreis1_priv = value
                    OnPropertyChanged("fldfaevprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfakuprozvonpreis1 As Decimal
            Get
                Return fldfakuprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' Going from 0 to 0.01 is a change of numeric value, so it is stored and announced
                ' even when a view shows both values the same way after rounding.
                If fldfakuprozvonpreis1_priv <> value Then
                    fldfakuprozvonpreis1_priv = value
                    OnPropertyChanged("fldfakuprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfaaiprozvonpreis1 As Decimal
            Get
                Return fldfaaiprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' Because the notice follows only a real change, a listener that recalculates on
                ' it runs once per new value, not once per assignment.
                If fldfaaiprozvonpreis1_priv <> value Then
                    fldfaaiprozvonpreis1_priv = value
                    OnPropertyChanged("fldfaaiprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfabrprozvonpreis1 As Decimal
            Get
                Return fldfabrprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' Decimal comparison is exact: 33.333333 and 33.3333333 differ, so assigning the
                ' longer value over the shorter stores it and raises a notice.
                If fldfabrprozvonpreis1_priv <> value Then
                    fldfabrprozvonpreis1_priv = value
                    OnPropertyChanged("fldfabrprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfascprozvonpreis1 As Decimal
            Get
                Return fldfascprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                ' The order in which callers run these setters decides the order of the notices. A
                ' view gets one notice per changed property and never one for a group of them.
                If fldfascprozvonpreis1_priv <> value Then
                    fldfascprozvonpreis1_priv = value
                    OnPropertyChanged("fldfascprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfavwprozvonpreis1 As Decimal
            Get
                Return fldfavwprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                If fldfavwprozvonpreis1_priv <> value Then
                    fldfavwprozvonpreis1_priv = value
                    ' As elsewhere, the name passed here must be the property name itself; a bound
                    ' view matches on that text.
                    OnPropertyChanged("fldfavwprozvonpreis1")
                End If
            End Set
        End Property

        Public Property fldfafaprozvonpreis1 As Decimal
            Get
                Return fldfafaprozvonpreis1_priv
            End Get
            Set(value As Decimal)
                If fldfafaprozvonpreis1_priv <> value Then
                    fldfafaprozvonpreis1_priv = value
                    ' The notice is raised only after the field holds the new value, so any code
                    ' it triggers reads the updated percentage.
                    OnPropertyChanged("fldfafaprozvonpreis1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Switches and options in this class are held as Decimal and accept any value. Which
        ''' values have meaning is not restricted here.
        ''' </summary>
        Public Property fldfagasort As Decimal
            Get
                ' The stored Decimal may hold a fraction such as 2.5; code that needs a whole
                ' number must convert it and decide how to round.
                Return fldfagasort_priv
            End Get
            Set(value As Decimal)
                ' Assigning 1 over a stored 1.0 stops at this test, since the two numbers are
                ' equal.
                If fldfagasort_priv <> value Then
                    fldfagasort_priv = value
                    OnPropertyChanged("fldfagasort")
                End If
            End Set
        End Property

        Public Property fldfaarsort As Decimal
            Get
                Return fldfaarsort_priv
            End Get
            Set(value As Decimal)
                If fldfaarsort_priv <> value Then
                    fldfaarsort_priv = value
                    ' Changing this sort value raises only the notice for "fldfaarsort";
                    ' fldfagasort keeps its value and raises nothing.
                    OnPropertyChanged("fldfaarsort")
                End If
            End Set
        End Property

        Public Property fldfajederaufjedentisch As Decimal
            Get
                Return fldfajederaufjedentisch_priv
            End Get
            Set(value As Decimal)
                ' Any Decimal passes through, so 0, 1 or 7 are all stored as given; code that
                ' reads this switch decides how to treat a value it does not expect.
                If fldfajederaufjedentisch_priv <> value Then
                    fldfajederaufjedentisch_priv = value
                    OnPropertyChanged("fldfajederaufjedentisch")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldfatinrv and fldfatinrb are stored independently. Neither setter checks one against
        ''' the other, so a range whose first value is larger than the second is accepted.
        ''' </summary>
        Public Property fldfatinrv As Decimal
            Get
                Return fldfatinrv_priv
            End Get
            Set(value As Decimal)
                ' Traced with fldfatinrv 1 and fldfatinrb 20: assigning 30 here stores 30 and
                ' notifies at once, so until fldfatinrb is raised a listener reads the pair 30 and
                ' 20.
                If fldfatinrv_priv <> value Then
                    fldfatinrv_priv = value
                    OnPropertyChanged("fldfatinrv")
                End If
            End Set
        End Property

        Public Property fldfatinrb As Decimal
            Get
                Return fldfatinrb_priv
            End Get
            Set(value As Decimal)
                ' Setting both ends to the same number, such as 5 and 5, is accepted too, because
                ' each setter compares only against its own stored value.
                If fldfatinrb_priv <> value Then
                    fldfatinrb_priv = value
                    OnPropertyChanged("fldfatinrb")
                End If
            End Set
        End Property

        Public Property fldfarefreshtischart As Decimal
            Get
                Return fldfarefreshtischart_priv
            End Get
            Set(value As Decimal)
                ' Between two assignments of the same value nothing is stored and no notice goes
                ' out, so a view that waits for a notice to refresh after a reload of unchanged
                ' data does not get one.
                If fldfarefreshtischart_priv <> value Then
                    fldfarefreshtischart_priv = value
                    OnPropertyChanged("fldfarefreshtischart")
                End If
            End Set
        End Property

        Public Property fldfaposregetr As Decimal
            Get
                Return fldfaposregetr_priv
            End Get
            Set(value As Decimal)
                ' This setter and the one for fldfaposzwregetr are independent; changing one does
                ' not touch or announce the other.
                If fldfaposregetr_priv <> value Then
                    fldfaposregetr_priv = value
                    OnPropertyChanged("fldfaposregetr")
                End If
            End Set
        End Property

        Public Property fldfaposzwregetr As Decimal
            Get
                Return fldfaposzwregetr_priv
            End Get
            Set(value As Decimal)
                ' Traced: with 0 stored, assigning 1 stores 1 and raises one notice; assigning 1.0
                ' next is equal and is skipped.
                If fldfaposzwregetr_priv <> value Then
                    fldfaposzwregetr_priv = value
                    OnPropertyChanged("fldfaposzwregetr")
                End If
            End Set
        End Property

        Public Property fldfaduplikatabbetrag As Decimal
            Get
                Return fldfaduplikatabbetrag_priv
            End Get
            Set(value As Decimal)
                ' A zero or negative amount is stored like any other Decimal; the setter tests
                ' only whether the value has changed.
                If fldfaduplikatabbetrag_priv <> value Then
                    fldfaduplikatabbetrag_priv = value
                    OnPropertyChanged("fldfaduplikatabbetrag")
                End If
            End Set
        End Property

        Public Property fldfatischueb As Decimal
            Get
                Return fldfatischueb_priv
            End Get
            Set(value As Decimal)
                ' The event argument is the exact property name, so a rename of the property must
                ' change this text as well.
                If fldfatischueb_priv <> value Then
                    fldfatischueb_priv = value
                    OnPropertyChanged("fldfatischueb")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The property name differs from its backing field fldfaumsatzueb_priv. Bound views match
        ''' change notices by property name, so the event carries "TurnoverOverview" and not the
        ''' field name. If the property is renamed, this string must change with it.
        ''' </summary>
        Public Property TurnoverOverview As Decimal
            Get
                ' The getter reads fldfaumsatzueb_priv, so a search for the property name does not
                ' find the field and a search for the field does not find the property.
                Return fldfaumsatzueb_priv
            End Get
            Set(value As Decimal)
                If fldfaumsatzueb_priv <> value Then
                    ' Code that writes fldfaumsatzueb_priv directly changes what this getter
                    ' returns without any notice reaching bound views.
                    fldfaumsatzueb_priv = value
                    OnPropertyChanged("TurnoverOverview")
                End If
            End Set
        End Property

        Public Property fldfaersterstischkartei As Decimal
            Get
                Return fldfaersterstischkartei_priv
            End Get
            Set(value As Decimal)
                ' Each assignment of a new value produces exactly one notice, raised after the
                ' field has been written.
                If fldfaersterstischkartei_priv <> value Then
                    fldfaersterstischkartei_priv = value
                    OnPropertyChanged("fldfaersterstischkartei")
                End If
            End Set
        End Property

        Public Property fldfaerstertischname As Decimal
            Get
                Return fldfaerstertischname_priv
            End Get
            Set(value As Decimal)
                ' The property is a Decimal, so a caller with text must convert it first; the
                ' setter does no parsing of its own.
                If fldfaerstertischname_priv <> value Then
                    fldfaerstertischname_priv = value
                    OnPropertyChanged("fldfaerstertischname")
                End If
            End Set
        End Property

        Public Property fldfapreis1verw As Decimal
            Get
                Return fldfapreis1verw_priv
            End Get
            Set(value As Decimal)
                ' A switch stored as Decimal compares by number, so 1 and 1.00 count as the same
                ' setting and the second assignment is ignored.
                If fldfapreis1verw_priv <> value Then
                    fldfapreis1verw_priv = value
                    OnPropertyChanged("fldfapreis1verw")
                End If
            End Set
        End Property

        Public Property fldfaswitchmwebene As Decimal
            Get
                Return fldfaswitchmwebene_priv
            End Get
            Set(value As Decimal)
                ' Nothing here links this value to any other property; setting it raises only its
                ' own notice.
                If fldfaswitchmwebene_priv <> value Then
                    fldfaswitchmwebene_priv = value
                    OnPropertyChanged("fldfaswitchmwebene")
                End If
            End Set
        End Property

        Public Property fldfatibarformular As Decimal
            Get
                Return fldfatibarformular_priv
            End Get
            Set(value As Decimal)
                ' Traced: 0 stored, 2 assigned, the test passes, 2 is stored and
                ' "fldfatibarformular" is announced; assigning 2 again is skipped.
                If fldfatibarformular_priv <> value Then
                    fldfatibarformular_priv = value
                    OnPropertyChanged("fldfatibarformular")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only Nothing and "" are taken as equal. Assigning Nothing while a non-empty string is
        ''' stored does store Nothing and raises the event, so the getter can return Nothing to
        ''' callers.
        ''' </summary>
        Public Property fldfakiformular As String
            Get
                Return fldfakiformular_priv
            End Get
            Set(value As String)
                ' Traced with "F1" stored: assigning Nothing passes the test, stores Nothing and
                ' raises a notice; assigning "" afterwards compares equal to Nothing and is
                ' skipped, so the field stays Nothing.
                If fldfakiformular_priv <> value Then
                    fldfakiformular_priv = value
                    OnPropertyChanged("fldfakiformular")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldfazeitstartarnr and fldfazeitendearnr are stored independently with no check between
        ''' them. Any ordering rule must be kept by callers.
        ''' </summary>
        Public Property fldfazeitstartarnr As Decimal
            Get
                ' The getter returns the stored number as is, with no check against
                ' fldfazeitendearnr.
                Return fldfazeitstartarnr_priv
            End Get
            Set(value As Decimal)
                ' Traced: with start 100 and end 200, assigning 800 here stores 800 and notifies,
                ' leaving a start above the end until a caller changes one of them.
                If fldfazeitstartarnr_priv <> value Then
                    fldfazeitstartarnr_priv = value
                    OnPropertyChanged("fldfazeitstartarnr")
                End If
            End Set
        End Property

        Public Property fldfazeitendearnr As Decimal
            Get
                Return fldfazeitendearnr_priv
            End Get
            Set(value As Decimal)
                ' Each end of the pair is compared only with its own old value, so setting the end
                ' to a value below the start is accepted and announced.
                If fldfazeitendearnr_priv <> value Then
                    fldfazeitendearnr_priv = value
                    OnPropertyChanged("fldfazeitendearnr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldfaomletztearaenddate and fldfaomletztearaendtime are set and announced independently.
        ''' Nothing here keeps them consistent with each other.
        ''' </summary>
        Public Property fldfaomletztearaenddate As Decimal
            Get
                Return fldfaomletztearaenddate_priv
            End Get
            Set(value As Decimal)
                ' Setting the date and then the time produces two notices; a listener reacting to
                ' the first reads the new date together with the old time.
                If fldfaomletztearaenddate_priv <> value Then
                    fldfaomletztearaenddate_priv = value
                    OnPropertyChanged("fldfaomletztearaenddate")
                End If
            End Set
        End Property

        Public Property fldfaomletztearaendtime As Decimal
            Get
                Return fldfaomletztearaendtime_priv
            End Get
            Set(value As Decimal)
                ' The time is compared as a Decimal number, so two representations of the same
                ' numeric value raise no notice.
                If fldfaomletztearaendtime_priv <> value Then
                    fldfaomletztearaendtime_priv = value
                    OnPropertyChanged("fldfaomletztearaendtime")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfaomletztegaaenddate_priv field behind
        ''' it.
        ''' </summary>
        Public Property LastTegaaEndDate As Decimal
            Get
                Return fldfaomletztegaaenddate_priv
            End Get
            Set(value As Decimal)
                ' Code that writes fldfaomletztegaaenddate_priv directly bypasses both the
                ' equality test and the "LastTegaaEndDate" notice.
                If fldfaomletztegaaenddate_priv <> value Then
                    fldfaomletztegaaenddate_priv = value
                    OnPropertyChanged("LastTegaaEndDate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date and time are two separate properties, each announced on its own. A view listening
        ''' to both sees a moment where LastTegaaEndTime has changed and LastTegaaEndDate has not
        ''' yet, or the reverse.
        ''' </summary>
        Public Property LastTegaaEndTime As Decimal
            Get
                Return fldfaomletztegaaendtime_priv
            End Get
            Set(value As Decimal)
                ' The notice passes "LastTegaaEndTime", the property name, so listeners filtering
                ' by name must use that text and not the field name.
                If fldfaomletztegaaendtime_priv <> value Then
                    fldfaomletztegaaendtime_priv = value
                    OnPropertyChanged("LastTegaaEndTime")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfaomletztebdaenddate_priv field behind
        ''' it.
        ''' </summary>
        Public Property LastTebdaEndDate As Decimal
            Get
                Return fldfaomletztebdaenddate_priv
            End Get
            Set(value As Decimal)
                ' Direct writes to fldfaomletztebdaenddate_priv change the getter's result
                ' silently, because the notice is raised only here.
                If fldfaomletztebdaenddate_priv <> value Then
                    fldfaomletztebdaenddate_priv = value
                    OnPropertyChanged("LastTebdaEndDate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' As with the LastTegaa pair, this time and LastTebdaEndDate change in two steps with two
        ''' notices, never as one update.
        ''' </summary>
        Public Property LastTebdaEndTime As Decimal
            Get
                Return fldfaomletztebdaendtime_priv
            End Get
            Set(value As Decimal)
                ' A handler that reacts to this notice by reading LastTebdaEndDate gets whatever
                ' date is stored at that moment, which may not yet be the matching one.
                If fldfaomletztebdaendtime_priv <> value Then
                    fldfaomletztebdaendtime_priv = value
                    OnPropertyChanged("LastTebdaEndTime")
                End If
            End Set
        End Property

        ''' <summary>
        ''' fldfabonierlimit, fldfabonlimhinwabbetr and fldfabonlimsperreabbetr are stored
        ''' independently. The setters enforce no ordering or relation between them, and any Decimal
        ''' value is accepted, including zero and negatives.
        ''' </summary>
        Public Property fldfabonierlimit As Decimal
            Get
                Return fldfabonierlimit_priv
            End Get
            Set(value As Decimal)
                ' Traced: with limit 100, notice amount 80 and lock amount 120 stored, setting the
                ' limit to 0 stores 0 and notifies, while 80 and 120 stay as they are.
                If fldfabonierlimit_priv <> value Then
                    fldfabonierlimit_priv = value
                    OnPropertyChanged("fldfabonierlimit")
                End If
            End Set
        End Property

        Public Property fldfabonlimhinwabbetr As Decimal
            Get
                Return fldfabonlimhinwabbetr_priv
            End Get
            Set(value As Decimal)
                ' This amount is compared with its own old value only, so it can be set above,
                ' below or equal to the other limit amounts.
                If fldfabonlimhinwabbetr_priv <> value Then
                    fldfabonlimhinwabbetr_priv = value
                    OnPropertyChanged("fldfabonlimhinwabbetr")
                End If
            End Set
        End Property

        Public Property fldfabonlimsperreabbetr As Decimal
            Get
                Return fldfabonlimsperreabbetr_priv
            End Get
            Set(value As Decimal)
                ' Assigning the same amount twice raises one notice, so repeated writes from a
                ' bound input that hold the same number cause no further updates.
                If fldfabonlimsperreabbetr_priv <> value Then
                    fldfabonlimsperreabbetr_priv = value
                    OnPropertyChanged("fldfabonlimsperreabbetr")
                End If
            End Set
        End Property

        Public Property fldfabonlimarnr As Decimal
            Get
                Return fldfabonlimarnr_priv
            End Get
            Set(value As Decimal)
                ' Any Decimal, including fractions and negatives, is stored here as given.
                If fldfabonlimarnr_priv <> value Then
                    fldfabonlimarnr_priv = value
                    OnPropertyChanged("fldfabonlimarnr")
                End If
            End Set
        End Property

        Public Property fldfabonlimtinr As Decimal
            Get
                Return fldfabonlimtinr_priv
            End Get
            Set(value As Decimal)
                ' Each notice names only this property; a listener needing the whole set of limit
                ' values must read the others itself.
                If fldfabonlimtinr_priv <> value Then
                    fldfabonlimtinr_priv = value
                    OnPropertyChanged("fldfabonlimtinr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfabonlimzakurz_priv field. Nothing and
        ''' "" are taken as equal here too.
        ''' </summary>
        Public Property BonusLimitShortCode As String
            Get
                Return fldfabonlimzakurz_priv
            End Get
            Set(value As String)
                ' Traced: under Option Compare Text, "ab" stored and "AB" assigned compare equal,
                ' so the old casing stays; under Binary, "AB" is stored and announced.
                If fldfabonlimzakurz_priv <> value Then
                    fldfabonlimzakurz_priv = value
                    OnPropertyChanged("BonusLimitShortCode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfabdabrwg_priv field behind it.
        ''' </summary>
        Public Property BdAbrWg As Decimal
            Get
                Return fldfabdabrwg_priv
            End Get
            Set(value As Decimal)
                ' Writing fldfabdabrwg_priv directly gives no notice, and the notice here uses
                ' "BdAbrWg", not the field name.
                If fldfabdabrwg_priv <> value Then
                    fldfabdabrwg_priv = value
                    OnPropertyChanged("BdAbrWg")
                End If
            End Set
        End Property

        Public Property fldfabdabrstornobons As Decimal
            Get
                Return fldfabdabrstornobons_priv
            End Get
            Set(value As Decimal)
                ' Each of these settings is independent; changing one raises only its own notice
                ' and leaves the others unchanged.
                If fldfabdabrstornobons_priv <> value Then
                    fldfabdabrstornobons_priv = value
                    OnPropertyChanged("fldfabdabrstornobons")
                End If
            End Set
        End Property

        Public Property fldfabdabrbedentgelt As Decimal
            Get
                Return fldfabdabrbedentgelt_priv
            End Get
            Set(value As Decimal)
                If fldfabdabrbedentgelt_priv <> value Then
                    fldfabdabrbedentgelt_priv = value
                    OnPropertyChanged("fldfabdabrbedentgelt")
                End If
            End Set
        End Property

        Public Property fldfabdabrzeiterfassung As Decimal
            Get
                Return fldfabdabrzeiterfassung_priv
            End Get
            Set(value As Decimal)
                ' Traced: with 1 stored, assigning 0 stores 0 and raises one notice; assigning 0.0
                ' next is equal to 0 and is skipped.
                If fldfabdabrzeiterfassung_priv <> value Then
                    fldfabdabrzeiterfassung_priv = value
                    OnPropertyChanged("fldfabdabrzeiterfassung")
                End If
            End Set
        End Property

        Public Property fldfabdabrhausbelege As Decimal
            Get
                Return fldfabdabrhausbelege_priv
            End Get
            Set(value As Decimal)
                If fldfabdabrhausbelege_priv <> value Then
                    fldfabdabrhausbelege_priv = value
                    OnPropertyChanged("fldfabdabrhausbelege")
                End If
            End Set
        End Property

        Public Property fldfabdabrzimmersumme As Decimal
            Get
                Return fldfabdabrzimmersumme_priv
            End Get
            Set(value As Decimal)
                ' The setter does not restrict the value to a set of options; 3 or -1 is stored
                ' like 0 or 1.
                If fldfabdabrzimmersumme_priv <> value Then
                    fldfabdabrzimmersumme_priv = value
                    OnPropertyChanged("fldfabdabrzimmersumme")
                End If
            End Set
        End Property

        Public Property fldfabdabrfile As Decimal
            Get
                Return fldfabdabrfile_priv
            End Get
            Set(value As Decimal)
                If fldfabdabrfile_priv <> value Then
                    fldfabdabrfile_priv = value
                    OnPropertyChanged("fldfabdabrfile")
                End If
            End Set
        End Property

        Public Property fldfabdabristeingabe As Decimal
            Get
                Return fldfabdabristeingabe_priv
            End Get
            Set(value As Decimal)
                ' This setting and fldfabdabristeingabe1x are stored and announced separately,
                ' with no rule linking them.
                If fldfabdabristeingabe_priv <> value Then
                    fldfabdabristeingabe_priv = value
                    OnPropertyChanged("fldfabdabristeingabe")
                End If
            End Set
        End Property

        Public Property fldfabdabristeingabe1x As Decimal
            Get
                Return fldfabdabristeingabe1x_priv
            End Get
            Set(value As Decimal)
                If fldfabdabristeingabe1x_priv <> value Then
                    fldfabdabristeingabe1x_priv = value
                    OnPropertyChanged("fldfabdabristeingabe1x")
                End If
            End Set
        End Property

        Public Property fldfabdabrzusammenf As Decimal
            Get
                Return fldfabdabrzusammenf_priv
            End Get
            Set(value As Decimal)
                ' The notice is raised after the store, so a handler that reads this property
                ' inside the notice sees the new number.
                If fldfabdabrzusammenf_priv <> value Then
                    fldfabdabrzusammenf_priv = value
                    OnPropertyChanged("fldfabdabrzusammenf")
                End If
            End Set
        End Property

        Public Property fldfadatum As Decimal
            Get
                Return fldfadatum_priv
            End Get
            Set(value As Decimal)
                ' The value is a plain Decimal, and any number, 0 included, is stored without a
                ' format or range check.
                If fldfadatum_priv <> value Then
                    fldfadatum_priv = value
                    OnPropertyChanged("fldfadatum")
                End If
            End Set
        End Property

        Public Property fldfataart As Decimal
            Get
                Return fldfataart_priv
            End Get
            Set(value As Decimal)
                ' Assigning a value equal in number but written with another scale is skipped, so
                ' the field keeps the scale first stored.
                If fldfataart_priv <> value Then
                    fldfataart_priv = value
                    OnPropertyChanged("fldfataart")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfatauhrz_priv field behind it.
        ''' </summary>
        Public Property TimeClock As Decimal
            Get
                Return fldfatauhrz_priv
            End Get
            Set(value As Decimal)
                ' The notice passes "TimeClock", while the value lives in fldfatauhrz_priv; a
                ' direct write to that field reaches no listener.
                If fldfatauhrz_priv <> value Then
                    fldfatauhrz_priv = value
                    OnPropertyChanged("TimeClock")
                End If
            End Set
        End Property

        Public Property fldfatabdabr As Decimal
            Get
                Return fldfatabdabr_priv
            End Get
            Set(value As Decimal)
                ' Each setting in this group is compared only with its own old value, so the order
                ' in which callers set them is also the order of the notices.
                If fldfatabdabr_priv <> value Then
                    fldfatabdabr_priv = value
                    OnPropertyChanged("fldfatabdabr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Although this holds a count, the type is Decimal and the setter does no range check.
        ''' Fractions such as 1.5 and negative numbers are stored and announced as given.
        ''' </summary>
        Public Property fldfatabdabrcopies As Decimal
            Get
                Return fldfatabdabrcopies_priv
            End Get
            Set(value As Decimal)
                ' Traced: with 2 stored, assigning 1.5 stores 1.5 and notifies; assigning 1.50
                ' next is equal and is skipped, so the getter still returns 1.5.
                If fldfatabdabrcopies_priv <> value Then
                    fldfatabdabrcopies_priv = value
                    OnPropertyChanged("fldfatabdabrcopies")
                End If
            End Set
        End Property

        Public Property fldfatabdabrdetails As Decimal
            Get
                Return fldfatabdabrdetails_priv
            End Get
            Set(value As Decimal)
                ' Only a change of numeric value is stored, so writing the same setting back from
                ' a form raises no notice.
                If fldfatabdabrdetails_priv <> value Then
                    fldfatabdabrdetails_priv = value
                    OnPropertyChanged("fldfatabdabrdetails")
                End If
            End Set
        End Property

        Public Property fldfatatagesabdrucken As Decimal
            Get
                Return fldfatatagesabdrucken_priv
            End Get
            Set(value As Decimal)
                If fldfatatagesabdrucken_priv <> value Then
                    fldfatatagesabdrucken_priv = value
                    OnPropertyChanged("fldfatatagesabdrucken")
                End If
            End Set
        End Property

        Public Property fldfatatibar As Decimal
            Get
                Return fldfatatibar_priv
            End Get
            Set(value As Decimal)
                ' The getter and setter share fldfatatibar_priv alone; no other property here
                ' reads or writes it.
                If fldfatatibar_priv <> value Then
                    fldfatatibar_priv = value
                    OnPropertyChanged("fldfatatibar")
                End If
            End Set
        End Property

        Public Property fldfatatibardrucken As Decimal
            Get
                Return fldfatatibardrucken_priv
            End Get
            Set(value As Decimal)
                ' Traced: 0 stored, 1 assigned, the field becomes 1 and "fldfatatibardrucken" is
                ' announced once.
                If fldfatatibardrucken_priv <> value Then
                    fldfatatibardrucken_priv = value
                    OnPropertyChanged("fldfatatibardrucken")
                End If
            End Set
        End Property

        Public Property fldfatabon0 As Decimal
            Get
                Return fldfatabon0_priv
            End Get
            Set(value As Decimal)
                ' Any Decimal is accepted, so a caller using this as an on-off value must keep to
                ' the values it expects itself.
                If fldfatabon0_priv <> value Then
                    fldfatabon0_priv = value
                    OnPropertyChanged("fldfatabon0")
                End If
            End Set
        End Property

        Public Property fldfatawsnr As Decimal
            Get
                Return fldfatawsnr_priv
            End Get
            Set(value As Decimal)
                ' A number such as 3 or 3.00 is the same value to this test; only the first of
                ' them is stored.
                If fldfatawsnr_priv <> value Then
                    fldfatawsnr_priv = value
                    OnPropertyChanged("fldfatawsnr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name follows the property, not the fldfataderzeitbeiwsnr_priv field. Like the
        ''' other string properties, this can hold and return Nothing.
        ''' </summary>
        Public Property TableTimeWsNo As String
            Get
                ' The getter can return Nothing, "" or text, depending on the order of earlier
                ' assignments, so callers must handle all three.
                Return fldfataderzeitbeiwsnr_priv
            End Get
            Set(value As String)
                ' With "5" stored, assigning "05" is a change under a binary compare, because the
                ' texts differ even where the numbers they show are the same.
                If fldfataderzeitbeiwsnr_priv <> value Then
                    fldfataderzeitbeiwsnr_priv = value
                    OnPropertyChanged("TableTimeWsNo")
                End If
            End Set
        End Property

        Public Property fldfataprogende As Decimal
            Get
                Return fldfataprogende_priv
            End Get
            Set(value As Decimal)
                ' The setter stores the number without any side effect besides the notice.
                If fldfataprogende_priv <> value Then
                    fldfataprogende_priv = value
                    OnPropertyChanged("fldfataprogende")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This string is stored as given, with no length or format check. Only a different string,
        ''' other than the Nothing/"" pair, raises the event.
        ''' </summary>
        Public Property fldfataprotokollkette As String
            Get
                Return fldfataprotokollkette_priv
            End Get
            Set(value As String)
                ' A string of any length is stored whole; no length limit or truncation is applied
                ' here.
                If fldfataprotokollkette_priv <> value Then
                    fldfataprotokollkette_priv = value
                    OnPropertyChanged("fldfataprotokollkette")
                End If
            End Set
        End Property

        Public Property fldfatasteuerauswertung As Decimal
            Get
                Return fldfatasteuerauswertung_priv
            End Get
            Set(value As Decimal)
                ' Each notice names a single property, so a listener interested in several
                ' settings must subscribe to each name.
                If fldfatasteuerauswertung_priv <> value Then
                    fldfatasteuerauswertung_priv = value
                    OnPropertyChanged("fldfatasteuerauswertung")
                End If
            End Set
        End Property

        Public Property fldfatahideneutral As Decimal
            Get
                Return fldfatahideneutral_priv
            End Get
            Set(value As Decimal)
                If fldfatahideneutral_priv <> value Then
                    fldfatahideneutral_priv = value
                    OnPropertyChanged("fldfatahideneutral")
                End If
            End Set
        End Property

        Public Property fldfatatioffen As Decimal
            Get
                Return fldfatatioffen_priv
            End Get
            Set(value As Decimal)
                ' Traced: with 0 stored, assigning 1 stores it and notifies; assigning 0
                ' afterwards stores 0 and notifies again.
                If fldfatatioffen_priv <> value Then
                    fldfatatioffen_priv = value
                    OnPropertyChanged("fldfatatioffen")
                End If
            End Set
        End Property

        Public Property fldfatalisteoffeneti As Decimal
            Get
                Return fldfatalisteoffeneti_priv
            End Get
            Set(value As Decimal)
                If fldfatalisteoffeneti_priv <> value Then
                    fldfatalisteoffeneti_priv = value
                    OnPropertyChanged("fldfatalisteoffeneti")
                End If
            End Set
        End Property

        Public Property fldfatastornobons As Decimal
            Get
                Return fldfatastornobons_priv
            End Get
            Set(value As Decimal)
                ' This setting and fldfabdabrstornobons are separate fields with separate notices;
                ' changing one does not change the other.
                If fldfatastornobons_priv <> value Then
                    fldfatastornobons_priv = value
                    OnPropertyChanged("fldfatastornobons")
                End If
            End Set
        End Property

        Public Property fldfatazi As Decimal
            Get
                Return fldfatazi_priv
            End Get
            Set(value As Decimal)
                If fldfatazi_priv <> value Then
                    fldfatazi_priv = value
                    OnPropertyChanged("fldfatazi")
                End If
            End Set
        End Property

        Public Property fldfataziprorg As Decimal
            Get
                Return fldfataziprorg_priv
            End Get
            Set(value As Decimal)
                ' The comparison and the store are two steps, and no lock is taken around them.
                If fldfataziprorg_priv <> value Then
                    fldfataziprorg_priv = value
                    OnPropertyChanged("fldfataziprorg")
                End If
            End Set
        End Property

        Public Property fldfatabd As Decimal
            Get
                Return fldfatabd_priv
            End Get
            Set(value As Decimal)
                If fldfatabd_priv <> value Then
                    fldfatabd_priv = value
                    OnPropertyChanged("fldfatabd")
                End If
            End Set
        End Property

        Public Property fldfatabdeigeneseite As Decimal
            Get
                Return fldfatabdeigeneseite_priv
            End Get
            Set(value As Decimal)
                ' A handler that sets this property to another value from inside its own notice
                ' causes a second, nested notice before the first call returns.
                If fldfatabdeigeneseite_priv <> value Then
                    fldfatabdeigeneseite_priv = value
                    OnPropertyChanged("fldfatabdeigeneseite")
                End If
            End Set
        End Property

        Public Property fldfataausgprobetrstand As Decimal
            Get
                Return fldfataausgprobetrstand_priv
            End Get
            Set(value As Decimal)
                If fldfataausgprobetrstand_priv <> value Then
                    fldfataausgprobetrstand_priv = value
                    OnPropertyChanged("fldfataausgprobetrstand")
                End If
            End Set
        End Property

        Public Property fldfataverbuchenhotel As Decimal
            Get
                Return fldfataverbuchenhotel_priv
            End Get
            Set(value As Decimal)
                ' This setting and fldfataverbuchenhotelrz are independent; the setter checks
                ' neither against the other.
                If fldfataverbuchenhotel_priv <> value Then
                    fldfataverbuchenhotel_priv = value
                    OnPropertyChanged("fldfataverbuchenhotel")
                End If
            End Set
        End Property

        Public Property fldfataverbuchenhotelrz As Decimal
            Get
                Return fldfataverbuchenhotelrz_priv
            End Get
            Set(value As Decimal)
                If fldfataverbuchenhotelrz_priv <> value Then
                    fldfataverbuchenhotelrz_priv = value
                    OnPropertyChanged("fldfataverbuchenhotelrz")
                End If
            End Set
        End Property

        Public Property fldfazeiterfassung As Decimal
            Get
                Return fldfazeiterfassung_priv
            End Get
            Set(value As Decimal)
                ' Assigning the stored number again is skipped, so repeated writes cause no
                ' further refresh.
                If fldfazeiterfassung_priv <> value Then
                    fldfazeiterfassung_priv = value
                    OnPropertyChanged("fldfazeiterfassung")
                End If
            End Set
        End Property

        Public Property fldfawgprotokollkette As String
            Get
                Return fldfawgprotokollkette_priv
            End Get
            Set(value As String)
                ' As in fldfataprotokollkette, the string is stored and announced without any
                ' check on its content.
                If fldfawgprotokollkette_priv <> value Then
                    fldfawgprotokollkette_priv = value
                    ' Traced: "A" stored, "AB" assigned, the test passes, "AB" is stored and
                    ' "fldfawgprotokollkette" is announced once.
                    OnPropertyChanged("fldfawgprotokollkette")
                End If
            End Set
        End Property

        Public Property fldfazabetrag0anfuehren As Decimal
            Get
                Return fldfazabetrag0anfuehren_priv
            End Get
            Set(value As Decimal)
                If fldfazabetrag0anfuehren_priv <> value Then
                    fldfazabetrag0anfuehren_priv = value
                    ' A zero or negative value is stored like any other; the setter tests for
                    ' change only.
                    OnPropertyChanged("fldfazabetrag0anfuehren")
                End If
            End Set
        End Property

        Public Property fldfapauschprebene As Decimal
            Get
                Return fldfapauschprebene_priv
            End Get
            Set(value As Decimal)
                If fldfapauschprebene_priv <> value Then
                    fldfapauschprebene_priv = value
                    ' This is a Decimal, while fldfaaiprebene and the other similarly named
                    ' properties are strings, so values cannot be copied between them without
                    ' conversion.
                    OnPropertyChanged("fldfapauschprebene")
                End If
            End Set
        End Property

        Public Property fldfamodulfilverwanzfil As Decimal
            Get
                Return fldfamodulfilverwanzfil_priv
            End Get
            Set(value As Decimal)
                If fldfamodulfilverwanzfil_priv <> value Then
                    fldfamodulfilverwanzfil_priv = value
                    ' The number is stored as given; no minimum or maximum is applied.
                    OnPropertyChanged("fldfamodulfilverwanzfil")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event name must match the property name exactly, underscore included, or bound views
        ''' will not pick up the change.
        ''' </summary>
        Public Property fldfamodulfibu_bmd As Decimal
            Get
                Return fldfamodulfibu_bmd_priv
            End Get
            Set(value As Decimal)
                ' A direct write to fldfamodulfibu_bmd_priv changes the getter's result without
                ' any notice.
                If fldfamodulfibu_bmd_priv <> value Then
                    fldfamodulfibu_bmd_priv = value
                    OnPropertyChanged("fldfamodulfibu_bmd")
                End If
            End Set
        End Property

        Public Property fldfamodulfunkccanschl As Decimal
            Get
                Return fldfamodulfunkccanschl_priv
            End Get
            Set(value As Decimal)
                If fldfamodulfunkccanschl_priv <> value Then
                    fldfamodulfunkccanschl_priv = value
                    ' Traced: 0 stored, 1 assigned, 1 stored and "fldfamodulfunkccanschl" passed
                    ' once; 1 again is skipped.
                    OnPropertyChanged("fldfamodulfunkccanschl")
                End If
            End Set
        End Property

        Public Property fldfakdispbonsofortdr As Decimal
            Get
                Return fldfakdispbonsofortdr_priv
            End Get
            Set(value As Decimal)
                If fldfakdispbonsofortdr_priv <> value Then
                    fldfakdispbonsofortdr_priv = value
                    ' As with every setter in this class, the notice comes only after the store
                    ' and only when the numeric value has changed.
                    OnPropertyChanged("fldfakdispbonsofortdr")
                End If
            End Set
        End Property

    End Class

End Class
