' Holds one group of FieldsClass values as change-notifying properties: a long run typed Decimal,
' then a closing run typed String, each kept in its own _priv field. Every getter returns its
' stored field as it is. Every setter first compares the incoming value with the stored one. Only
' when they differ does it store the value and call OnPropertyChanged with the property's own
' name, so INotifyPropertyChanged listeners know to read it again. No property reads or writes
' another property's field, so values can be assigned in any order and in any combination.
Option Explicit On 

Imports System
Imports System.ComponentModel


Partial Public Class BtrieveFile3

    Partial Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Each Decimal property below follows one pattern: a getter that returns its _priv field
        ''' untouched, and a setter that stores and notifies only on a real change. The setter
        ''' checks no range, so negative, zero and fractional values are all stored exactly as
        ''' given.
        ''' </summary>
        Public Property fldfamodulchip_gantner() As Decimal

            Get
                ' Decimal is a value type, so the caller gets a copy. Changing that copy never
                ' alters fldfamodulchip_gantner_priv and raises no notification.
                Return fldfamodulchip_gantner_priv
            End Get
            Set(ByVal value As Decimal)

                ' Decimal.Equals compares numeric value, not scale. With 5 stored, assigning 5.00
                ' counts as equal, so the field keeps 5 and no event fires. Assigning 5.01
                ' differs, so it is stored and the notification follows.
                If Not Decimal.Equals(fldfamodulchip_gantner_priv, value) Then
                    fldfamodulchip_gantner_priv = value
                    ' This literal must spell the property name exactly, because listeners match
                    ' on it. If the property is renamed without changing this string, bound views
                    ' watch a name that is never raised.
                    OnPropertyChanged("fldfamodulchip_gantner")
                End If
            End Set
        End Property

        Public Property fldfamodulchip_dallmayr() As Decimal

            Get
                ' A read returns whatever the last accepted assignment stored. An assignment
                ' rejected by the equality guard leaves the earlier value here, including its
                ' scale.
                Return fldfamodulchip_dallmayr_priv
            End Get
            Set(ByVal value As Decimal)

                ' The guard stops two-way bindings from looping. When a bound control writes back
                ' the value it was just told about, Decimal.Equals finds it equal and no second
                ' notification goes out.
                If Not Decimal.Equals(fldfamodulchip_dallmayr_priv, value) Then
                    ' The field is assigned before OnPropertyChanged is called, so a handler that
                    ' reads fldfamodulchip_dallmayr during the notification already sees the new
                    ' value. Swapping these two lines would hand listeners the old one.
                    fldfamodulchip_dallmayr_priv = value
                    OnPropertyChanged("fldfamodulchip_dallmayr")
                End If
            End Set
        End Property

        Public Property fldfamodulchip_siemens() As Decimal

            Get
                Return fldfamodulchip_siemens_priv
            End Get
            Set(ByVal value As Decimal)

                ' Zero and negative zero compare equal for Decimal. With 0 stored, assigning -0.0
                ' is treated as no change and raises nothing.
                If Not Decimal.Equals(fldfamodulchip_siemens_priv, value) Then
                    fldfamodulchip_siemens_priv = value
                    OnPropertyChanged("fldfamodulchip_siemens")
                End If
            End Set
        End Property

        Public Property fldfamodulchip_orderc() As Decimal

            Get
                Return fldfamodulchip_orderc_priv
            End Get
            Set(ByVal value As Decimal)

                ' Worked sequence: stored 1, set 2 stores 2 with one OnPropertyChanged call; set 2
                ' again calls nothing; set 1 stores 1 with one call. Each real transition gives
                ' exactly one call from this setter.
                If Not Decimal.Equals(fldfamodulchip_orderc_priv, value) Then
                    fldfamodulchip_orderc_priv = value
                    OnPropertyChanged("fldfamodulchip_orderc")
                End If
            End Set
        End Property

        Public Property fldfamodulcc() As Decimal

            Get
                Return fldfamodulcc_priv
            End Get
            Set(ByVal value As Decimal)

                ' Setting fldfamodulcc writes only fldfamodulcc_priv. Siblings such as
                ' fldfamodulcc_anschl keep their values and raise nothing, since no setter here
                ' touches another property's field.
                If Not Decimal.Equals(fldfamodulcc_priv, value) Then
                    fldfamodulcc_priv = value
                    OnPropertyChanged("fldfamodulcc")
                End If
            End Set
        End Property

        Public Property fldfamodulcc_anschl() As Decimal

            Get
                Return fldfamodulcc_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                ' Decimal keeps up to 28 to 29 significant digits exactly, so a value like 0.1 is
                ' stored without the binary rounding a Double would bring. Later equality checks
                ' therefore compare exact digits.
                If Not Decimal.Equals(fldfamodulcc_anschl_priv, value) Then
                    fldfamodulcc_anschl_priv = value
                    OnPropertyChanged("fldfamodulcc_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodulcc_kiew() As Decimal

            Get
                Return fldfamodulcc_kiew_priv
            End Get
            Set(ByVal value As Decimal)

                ' Because the check is by value, assigning 7 three times in a row, starting from a
                ' different stored value, stores and notifies on the first assignment only. The
                ' other two cost one comparison each.
                If Not Decimal.Equals(fldfamodulcc_kiew_priv, value) Then
                    fldfamodulcc_kiew_priv = value
                    OnPropertyChanged("fldfamodulcc_kiew")
                End If
            End Set
        End Property

        Public Property fldfamodulcc_pepper() As Decimal

            Get
                Return fldfamodulcc_pepper_priv
            End Get
            Set(ByVal value As Decimal)

                ' The notification carries only the name "fldfamodulcc_pepper", not the old or new
                ' number. A listener that needs the value must read the property again, which then
                ' returns the freshly stored Decimal.
                If Not Decimal.Equals(fldfamodulcc_pepper_priv, value) Then
                    fldfamodulcc_pepper_priv = value
                    OnPropertyChanged("fldfamodulcc_pepper")
                End If
            End Set
        End Property

        Public Property fldfamodulfunk() As Decimal

            Get
                Return fldfamodulfunk_priv
            End Get
            Set(ByVal value As Decimal)

                ' Decimal cannot hold Nothing. Assigning Nothing to this property in VB passes 0,
                ' which then goes through the same comparison as any other 0.
                If Not Decimal.Equals(fldfamodulfunk_priv, value) Then
                    fldfamodulfunk_priv = value
                    OnPropertyChanged("fldfamodulfunk")
                End If
            End Set
        End Property

        Public Property fldfamodulfunk_ppc() As Decimal

            Get
                Return fldfamodulfunk_ppc_priv
            End Get
            Set(ByVal value As Decimal)

                ' The getter does no computing or lookup. Reading fldfamodulfunk_ppc from a
                ' binding or in a loop has no side effect and never raises PropertyChanged.
                If Not Decimal.Equals(fldfamodulfunk_ppc_priv, value) Then
                    fldfamodulfunk_ppc_priv = value
                    OnPropertyChanged("fldfamodulfunk_ppc")
                End If
            End Set
        End Property

        Public Property fldfamodulfunk_omdonmax() As Decimal

            Get
                Return fldfamodulfunk_omdonmax_priv
            End Get
            Set(ByVal value As Decimal)

                ' With 2.50 stored, a later assignment of 2.5 is equal, so 2.50 stays in place
                ' with its two decimal places. Formatted output may therefore still show the
                ' trailing zero.
                If Not Decimal.Equals(fldfamodulfunk_omdonmax_priv, value) Then
                    fldfamodulfunk_omdonmax_priv = value
                    OnPropertyChanged("fldfamodulfunk_omdonmax")
                End If
            End Set
        End Property

        Public Property fldfamodulfunk_omsol() As Decimal

            Get
                Return fldfamodulfunk_omsol_priv
            End Get
            Set(ByVal value As Decimal)

                ' Both statements sit inside the If, so an equal value skips them together. No
                ' path stores without notifying, and none notifies without storing.
                If Not Decimal.Equals(fldfamodulfunk_omsol_priv, value) Then
                    fldfamodulfunk_omsol_priv = value
                    OnPropertyChanged("fldfamodulfunk_omsol")
                End If
            End Set
        End Property

        Public Property fldfamodulfunk_anschl() As Decimal

            Get
                Return fldfamodulfunk_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                ' The names fldfamodulfunk_anschl and fldfamodulfunkch_anschl differ by only two
                ' letters. A listener comparing notification names must use the exact string for
                ' the one it wants.
                If Not Decimal.Equals(fldfamodulfunk_anschl_priv, value) Then
                    fldfamodulfunk_anschl_priv = value
                    OnPropertyChanged("fldfamodulfunk_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodulfunkch_anschl() As Decimal

            Get
                Return fldfamodulfunkch_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfamodulfunkch_anschl has its own field, separate from fldfamodulfunk_anschl.
                ' Assigning one never changes the other or raises the other's name.
                If Not Decimal.Equals(fldfamodulfunkch_anschl_priv, value) Then
                    fldfamodulfunkch_anschl_priv = value
                    OnPropertyChanged("fldfamodulfunkch_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodulekarte() As Decimal

            Get
                Return fldfamodulekarte_priv
            End Get
            Set(ByVal value As Decimal)

                ' Setting fldfamodulekarte leaves fldfamodulekarte_anschl and
                ' fldfamodulekarte_ipad untouched. The three are stored and notified
                ' independently, and no rule here ties one to another.
                If Not Decimal.Equals(fldfamodulekarte_priv, value) Then
                    fldfamodulekarte_priv = value
                    OnPropertyChanged("fldfamodulekarte")
                End If
            End Set
        End Property

        Public Property fldfamodulekarte_anschl() As Decimal

            Get
                Return fldfamodulekarte_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulekarte_anschl_priv, value) Then
                    fldfamodulekarte_anschl_priv = value
                    OnPropertyChanged("fldfamodulekarte_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodulekarte_ipad() As Decimal

            Get
                Return fldfamodulekarte_ipad_priv
            End Get
            Set(ByVal value As Decimal)

                ' Assigning 1 when 1 is already stored is a no-op, so code that writes every field
                ' of a record can run repeatedly without flooding listeners for
                ' fldfamodulekarte_ipad.
                If Not Decimal.Equals(fldfamodulekarte_ipad_priv, value) Then
                    fldfamodulekarte_ipad_priv = value
                    OnPropertyChanged("fldfamodulekarte_ipad")
                End If
            End Set
        End Property

        Public Property fldfamodulwaage() As Decimal

            Get
                Return fldfamodulwaage_priv
            End Get
            Set(ByVal value As Decimal)

                ' Apart from the OnPropertyChanged call, this setter only stores the value. A
                ' change stays in this object until other code reads the property.
                If Not Decimal.Equals(fldfamodulwaage_priv, value) Then
                    fldfamodulwaage_priv = value
                    OnPropertyChanged("fldfamodulwaage")
                End If
            End Set
        End Property

        Public Property fldfamodulwaage_anschl() As Decimal

            Get
                Return fldfamodulwaage_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                ' Comparison happens before assignment, so a handler that reacts to
                ' "fldfamodulwaage_anschl" and sets the same value again finds it equal and stops
                ' there.
                If Not Decimal.Equals(fldfamodulwaage_anschl_priv, value) Then
                    fldfamodulwaage_anschl_priv = value
                    OnPropertyChanged("fldfamodulwaage_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodulwaage_0204() As Decimal

            Get
                Return fldfamodulwaage_0204_priv
            End Get
            Set(ByVal value As Decimal)

                ' The literal keeps the "_0204" suffix, leading zero included. Dropping or
                ' altering it would raise a name that matches no property.
                If Not Decimal.Equals(fldfamodulwaage_0204_priv, value) Then
                    fldfamodulwaage_0204_priv = value
                    OnPropertyChanged("fldfamodulwaage_0204")
                End If
            End Set
        End Property

        Public Property fldfamodulscanner() As Decimal

            Get
                Return fldfamodulscanner_priv
            End Get
            Set(ByVal value As Decimal)

                ' After an accepted assignment, reading fldfamodulscanner returns the exact
                ' Decimal assigned, scale included. For example, 3.10 comes back as 3.10, not 3.1.
                If Not Decimal.Equals(fldfamodulscanner_priv, value) Then
                    fldfamodulscanner_priv = value
                    OnPropertyChanged("fldfamodulscanner")
                End If
            End Set
        End Property

        Public Property fldfamodulscan_anschl() As Decimal

            Get
                Return fldfamodulscan_anschl_priv
            End Get
            Set(ByVal value As Decimal)

                ' This name is spelled with "scan", unlike fldfamodulscanner above. The
                ' notification literal follows this property's own spelling, and listeners must
                ' too.
                If Not Decimal.Equals(fldfamodulscan_anschl_priv, value) Then
                    fldfamodulscan_anschl_priv = value
                    OnPropertyChanged("fldfamodulscan_anschl")
                End If
            End Set
        End Property

        Public Property fldfamodultischgr() As Decimal

            Get
                Return fldfamodultischgr_priv
            End Get
            Set(ByVal value As Decimal)

                ' Decimal keeps up to 28 decimal places, so 0.0000000001 is stored exactly and
                ' differs from 0. With 0 stored, assigning it counts as a change and raises
                ' "fldfamodultischgr".
                If Not Decimal.Equals(fldfamodultischgr_priv, value) Then
                    fldfamodultischgr_priv = value
                    OnPropertyChanged("fldfamodultischgr")
                End If
            End Set
        End Property

        Public Property fldfamodulhotel() As Decimal

            Get
                Return fldfamodulhotel_priv
            End Get
            Set(ByVal value As Decimal)

                ' Changing fldfamodulhotel raises only its own name. None of the fldfamodulhot_
                ' properties that follow is notified or altered, even though their names share a
                ' prefix.
                If Not Decimal.Equals(fldfamodulhotel_priv, value) Then
                    fldfamodulhotel_priv = value
                    OnPropertyChanged("fldfamodulhotel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each fldfamodulhot_ property owns its own _priv field. Setting all of them to 1 gives
        ''' one notification for each property that did not already hold 1, and none for the rest.
        ''' </summary>
        Public Property fldfamodulhot_lima() As Decimal

            Get
                Return fldfamodulhot_lima_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_lima_priv, value) Then
                    fldfamodulhot_lima_priv = value
                    OnPropertyChanged("fldfamodulhot_lima")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_fidelio() As Decimal

            Get
                Return fldfamodulhot_fidelio_priv
            End Get
            Set(ByVal value As Decimal)

                ' Assigning a value that differs only in scale, such as 4.0 over 4, counts as
                ' equal here. fldfamodulhot_fidelio keeps reporting 4, unchanged.
                If Not Decimal.Equals(fldfamodulhot_fidelio_priv, value) Then
                    fldfamodulhot_fidelio_priv = value
                    OnPropertyChanged("fldfamodulhot_fidelio")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_gastrodat() As Decimal

            Get
                Return fldfamodulhot_gastrodat_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_gastrodat_priv, value) Then
                    fldfamodulhot_gastrodat_priv = value
                    OnPropertyChanged("fldfamodulhot_gastrodat")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_aida() As Decimal

            Get
                Return fldfamodulhot_aida_priv
            End Get
            Set(ByVal value As Decimal)

                ' Reloading a record whose fldfamodulhot_aida value has not changed costs no
                ' event. Only values that truly differ reach bound views.
                If Not Decimal.Equals(fldfamodulhot_aida_priv, value) Then
                    fldfamodulhot_aida_priv = value
                    OnPropertyChanged("fldfamodulhot_aida")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_protel() As Decimal

            Get
                Return fldfamodulhot_protel_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_protel_priv, value) Then
                    fldfamodulhot_protel_priv = value
                    OnPropertyChanged("fldfamodulhot_protel")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_hotcom() As Decimal

            Get
                Return fldfamodulhot_hotcom_priv
            End Get
            Set(ByVal value As Decimal)

                ' Writes land directly in fldfamodulhot_hotcom_priv with no conversion. The getter
                ' therefore returns the same Decimal that was assigned, not a rounded or scaled
                ' form.
                If Not Decimal.Equals(fldfamodulhot_hotcom_priv, value) Then
                    fldfamodulhot_hotcom_priv = value
                    OnPropertyChanged("fldfamodulhot_hotcom")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_galretor() As Decimal

            Get
                Return fldfamodulhot_galretor_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_galretor_priv, value) Then
                    fldfamodulhot_galretor_priv = value
                    OnPropertyChanged("fldfamodulhot_galretor")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_bap() As Decimal

            Get
                Return fldfamodulhot_bap_priv
            End Get
            Set(ByVal value As Decimal)

                ' There is no tolerance in the check. With 1 stored, assigning 1.0000000001 is a
                ' change, so it is stored and "fldfamodulhot_bap" is raised.
                If Not Decimal.Equals(fldfamodulhot_bap_priv, value) Then
                    fldfamodulhot_bap_priv = value
                    OnPropertyChanged("fldfamodulhot_bap")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_elite() As Decimal

            Get
                Return fldfamodulhot_elite_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_elite_priv, value) Then
                    fldfamodulhot_elite_priv = value
                    OnPropertyChanged("fldfamodulhot_elite")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_casa() As Decimal

            Get
                Return fldfamodulhot_casa_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfamodulhot_casa and fldfamodulhot_casaneu are separate values with separate
                ' fields. Assigning 1 to one leaves the other at whatever it held and raises only
                ' the assigned property's name.
                If Not Decimal.Equals(fldfamodulhot_casa_priv, value) Then
                    fldfamodulhot_casa_priv = value
                    OnPropertyChanged("fldfamodulhot_casa")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_casaneu() As Decimal

            Get
                Return fldfamodulhot_casaneu_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_casaneu_priv, value) Then
                    fldfamodulhot_casaneu_priv = value
                    OnPropertyChanged("fldfamodulhot_casaneu")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_gms() As Decimal

            Get
                Return fldfamodulhot_gms_priv
            End Get
            Set(ByVal value As Decimal)

                ' Equal values are detected before any write, so fldfamodulhot_gms_priv is left as
                ' it was. Nothing in this object changes on such an assignment.
                If Not Decimal.Equals(fldfamodulhot_gms_priv, value) Then
                    fldfamodulhot_gms_priv = value
                    OnPropertyChanged("fldfamodulhot_gms")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_hogatex() As Decimal

            Get
                Return fldfamodulhot_hogatex_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulhot_hogatex_priv, value) Then
                    fldfamodulhot_hogatex_priv = value
                    OnPropertyChanged("fldfamodulhot_hogatex")
                End If
            End Set
        End Property

        Public Property fldfamodulhot_anzzi() As Decimal

            Get
                Return fldfamodulhot_anzzi_priv
            End Get
            Set(ByVal value As Decimal)

                ' No upper or lower bound is enforced, so a value like -3 or 1000.5 is stored for
                ' fldfamodulhot_anzzi as given. Any range rule must be applied by the caller.
                If Not Decimal.Equals(fldfamodulhot_anzzi_priv, value) Then
                    fldfamodulhot_anzzi_priv = value
                    OnPropertyChanged("fldfamodulhot_anzzi")
                End If
            End Set
        End Property

        Public Property fldfamodultires() As Decimal

            Get
                Return fldfamodultires_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfamodultires follows the same compare, store and notify steps. Its name
                ' literal must stay in step with the property name if either is edited.
                If Not Decimal.Equals(fldfamodultires_priv, value) Then
                    fldfamodultires_priv = value
                    OnPropertyChanged("fldfamodultires")
                End If
            End Set
        End Property

        Public Property fldfamodulkassabuch() As Decimal

            Get
                Return fldfamodulkassabuch_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulkassabuch_priv, value) Then
                    fldfamodulkassabuch_priv = value
                    OnPropertyChanged("fldfamodulkassabuch")
                End If
            End Set
        End Property

        Public Property fldfamodulfibu() As Decimal

            Get
                Return fldfamodulfibu_priv
            End Get
            Set(ByVal value As Decimal)

                ' Going from 0.1 to 0.10 counts as no change, but going from 0.1 to 0.11 does.
                ' Only the numeric value decides whether "fldfamodulfibu" is raised.
                If Not Decimal.Equals(fldfamodulfibu_priv, value) Then
                    fldfamodulfibu_priv = value
                    OnPropertyChanged("fldfamodulfibu")
                End If
            End Set
        End Property

        Public Property fldfamodulfibu_ikra() As Decimal

            Get
                Return fldfamodulfibu_ikra_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulfibu_ikra_priv, value) Then
                    fldfamodulfibu_ikra_priv = value
                    OnPropertyChanged("fldfamodulfibu_ikra")
                End If
            End Set
        End Property

        Public Property fldfamodulfibu_mettler() As Decimal

            Get
                Return fldfamodulfibu_mettler_priv
            End Get
            Set(ByVal value As Decimal)

                ' Notifications are sent one property at a time. Updating fldfamodulfibu_mettler
                ' together with other fields produces a separate call for each field that changed,
                ' in the order the assignments are made.
                If Not Decimal.Equals(fldfamodulfibu_mettler_priv, value) Then
                    fldfamodulfibu_mettler_priv = value
                    OnPropertyChanged("fldfamodulfibu_mettler")
                End If
            End Set
        End Property

        Public Property fldfamodulfibu_navision() As Decimal

            Get
                Return fldfamodulfibu_navision_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulfibu_navision_priv, value) Then
                    fldfamodulfibu_navision_priv = value
                    OnPropertyChanged("fldfamodulfibu_navision")
                End If
            End Set
        End Property

        Public Property fldfamodulfibu_winline() As Decimal

            Get
                Return fldfamodulfibu_winline_priv
            End Get
            Set(ByVal value As Decimal)

                ' The setter has no return value and throws nothing of its own. An equal
                ' assignment is silently ignored rather than reported as a failure.
                If Not Decimal.Equals(fldfamodulfibu_winline_priv, value) Then
                    fldfamodulfibu_winline_priv = value
                    OnPropertyChanged("fldfamodulfibu_winline")
                End If
            End Set
        End Property

        Public Property fldfamodulsammelfunkt() As Decimal

            Get
                Return fldfamodulsammelfunkt_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulsammelfunkt_priv, value) Then
                    fldfamodulsammelfunkt_priv = value
                    OnPropertyChanged("fldfamodulsammelfunkt")
                End If
            End Set
        End Property

        Public Property fldfamodulmb() As Decimal

            Get
                Return fldfamodulmb_priv
            End Get
            Set(ByVal value As Decimal)

                ' Setting fldfamodulmb to its current value keeps listeners quiet. A caller cannot
                ' use this setter to force a refresh without actually changing the number.
                If Not Decimal.Equals(fldfamodulmb_priv, value) Then
                    fldfamodulmb_priv = value
                    OnPropertyChanged("fldfamodulmb")
                End If
            End Set
        End Property

        Public Property fldfamodulfilialverw() As Decimal

            Get
                Return fldfamodulfilialverw_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulfilialverw_priv, value) Then
                    fldfamodulfilialverw_priv = value
                    OnPropertyChanged("fldfamodulfilialverw")
                End If
            End Set
        End Property

        Public Property fldfamodulimportar() As Decimal

            Get
                Return fldfamodulimportar_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfamodulimportar and fldfapckimportar further down are separate properties
                ' with separate fields and names. A listener for one is not told of changes to the
                ' other.
                If Not Decimal.Equals(fldfamodulimportar_priv, value) Then
                    fldfamodulimportar_priv = value
                    OnPropertyChanged("fldfamodulimportar")
                End If
            End Set
        End Property

        Public Property fldfamodulkdisp() As Decimal

            Get
                Return fldfamodulkdisp_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamodulkdisp_priv, value) Then
                    fldfamodulkdisp_priv = value
                    OnPropertyChanged("fldfamodulkdisp")
                End If
            End Set
        End Property

        Public Property fldfalager() As Decimal

            Get
                Return fldfalager_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfalager starts a run of names without the "modul" part. The code treats them
                ' exactly like the earlier ones: a Decimal stored after a value comparison and
                ' announced under its own name.
                If Not Decimal.Equals(fldfalager_priv, value) Then
                    fldfalager_priv = value
                    OnPropertyChanged("fldfalager")
                End If
            End Set
        End Property

        Public Property fldfaekvk() As Decimal

            Get
                Return fldfaekvk_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfaekvk_priv, value) Then
                    fldfaekvk_priv = value
                    OnPropertyChanged("fldfaekvk")
                End If
            End Set
        End Property

        Public Property fldfainveintragen() As Decimal

            Get
                Return fldfainveintragen_priv
            End Get
            Set(ByVal value As Decimal)

                ' Toggling fldfainveintragen from 0 to 1 and back to 0 makes two OnPropertyChanged
                ' calls, one per transition. A third assignment of 0 makes none.
                If Not Decimal.Equals(fldfainveintragen_priv, value) Then
                    fldfainveintragen_priv = value
                    OnPropertyChanged("fldfainveintragen")
                End If
            End Set
        End Property

        Public Property fldfabestklmindpruefen() As Decimal

            Get
                Return fldfabestklmindpruefen_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfabestklmindpruefen_priv, value) Then
                    fldfabestklmindpruefen_priv = value
                    OnPropertyChanged("fldfabestklmindpruefen")
                End If
            End Set
        End Property

        Public Property fldfabestminuspruefen() As Decimal

            Get
                Return fldfabestminuspruefen_priv
            End Get
            Set(ByVal value As Decimal)

                ' The property accepts any Decimal, not only 0 and 1. A value like 2 or -1 is
                ' stored and notified like any other, because the setter tests only whether it
                ' differs.
                If Not Decimal.Equals(fldfabestminuspruefen_priv, value) Then
                    fldfabestminuspruefen_priv = value
                    OnPropertyChanged("fldfabestminuspruefen")
                End If
            End Set
        End Property

        Public Property fldfamobileinv() As Decimal

            Get
                Return fldfamobileinv_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfamobileinv_priv, value) Then
                    fldfamobileinv_priv = value
                    OnPropertyChanged("fldfamobileinv")
                End If
            End Set
        End Property

        Public Property fldfawelagerauswahl() As Decimal

            Get
                Return fldfawelagerauswahl_priv
            End Get
            Set(ByVal value As Decimal)

                ' The getter and setter use the same field, fldfawelagerauswahl_priv. A write
                ' accepted by the setter is exactly what the next read returns.
                If Not Decimal.Equals(fldfawelagerauswahl_priv, value) Then
                    fldfawelagerauswahl_priv = value
                    OnPropertyChanged("fldfawelagerauswahl")
                End If
            End Set
        End Property

        Public Property fldfaduplikatfassung() As Decimal

            Get
                Return fldfaduplikatfassung_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfaduplikatfassung_priv, value) Then
                    fldfaduplikatfassung_priv = value
                    OnPropertyChanged("fldfaduplikatfassung")
                End If
            End Set
        End Property

        Public Property fldfapck() As Decimal

            Get
                Return fldfapck_priv
            End Get
            Set(ByVal value As Decimal)

                ' Because Decimal.Equals compares whole values, a change anywhere in the number,
                ' even in its smallest fractional digit, counts and raises "fldfapck".
                If Not Decimal.Equals(fldfapck_priv, value) Then
                    fldfapck_priv = value
                    OnPropertyChanged("fldfapck")
                End If
            End Set
        End Property

        Public Property fldfapckimportar() As Decimal

            Get
                Return fldfapckimportar_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfapckimportar_priv, value) Then
                    fldfapckimportar_priv = value
                    OnPropertyChanged("fldfapckimportar")
                End If
            End Set
        End Property

        Public Property fldfachipsaldeninkartei() As Decimal

            Get
                Return fldfachipsaldeninkartei_priv
            End Get
            Set(ByVal value As Decimal)

                ' Reading this property never triggers an update. Only assignments that change the
                ' value call OnPropertyChanged for "fldfachipsaldeninkartei".
                If Not Decimal.Equals(fldfachipsaldeninkartei_priv, value) Then
                    fldfachipsaldeninkartei_priv = value
                    OnPropertyChanged("fldfachipsaldeninkartei")
                End If
            End Set
        End Property

        Public Property fldfahotel() As Decimal

            Get
                Return fldfahotel_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfahotel is a separate value from fldfamodulhotel above. Both are Decimal and
                ' both notify only under their own names, so setting one has no effect on the
                ' other.
                If Not Decimal.Equals(fldfahotel_priv, value) Then
                    fldfahotel_priv = value
                    OnPropertyChanged("fldfahotel")
                End If
            End Set
        End Property

        Public Property fldfafidelioverbuchenrg() As Decimal

            Get
                Return fldfafidelioverbuchenrg_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfafidelioverbuchenrg_priv, value) Then
                    fldfafidelioverbuchenrg_priv = value
                    OnPropertyChanged("fldfafidelioverbuchenrg")
                End If
            End Set
        End Property

        Public Property fldfaprotelprebenehotel() As Decimal

            Get
                Return fldfaprotelprebenehotel_priv
            End Get
            Set(ByVal value As Decimal)

                ' The literal carries the full name "fldfaprotelprebenehotel". A shortened or
                ' retyped string here would notify a name that no binding can resolve.
                If Not Decimal.Equals(fldfaprotelprebenehotel_priv, value) Then
                    fldfaprotelprebenehotel_priv = value
                    OnPropertyChanged("fldfaprotelprebenehotel")
                End If
            End Set
        End Property

        Public Property fldfahotelverbuchenki() As Decimal

            Get
                Return fldfahotelverbuchenki_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfahotelverbuchenki_priv, value) Then
                    fldfahotelverbuchenki_priv = value
                    OnPropertyChanged("fldfahotelverbuchenki")
                End If
            End Set
        End Property

        Public Property fldfahotelverbuart() As Decimal

            Get
                Return fldfahotelverbuart_priv
            End Get
            Set(ByVal value As Decimal)

                ' With 3 stored, assigning 3 leaves fldfahotelverbuart_priv and listeners
                ' untouched. Assigning 4 stores 4 and raises one notification.
                If Not Decimal.Equals(fldfahotelverbuart_priv, value) Then
                    fldfahotelverbuart_priv = value
                    OnPropertyChanged("fldfahotelverbuart")
                End If
            End Set
        End Property

        Public Property fldfahotelcheckoutpruef() As Decimal

            Get
                Return fldfahotelcheckoutpruef_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfahotelcheckoutpruef_priv, value) Then
                    fldfahotelcheckoutpruef_priv = value
                    OnPropertyChanged("fldfahotelcheckoutpruef")
                End If
            End Set
        End Property

        Public Property fldfafibu() As Decimal

            Get
                Return fldfafibu_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfafibu is independent of fldfamodulfibu and the fldfamodulfibu_ group above.
                ' Each has its own field, and none of their setters reads the others.
                If Not Decimal.Equals(fldfafibu_priv, value) Then
                    fldfafibu_priv = value
                    OnPropertyChanged("fldfafibu")
                End If
            End Set
        End Property

        Public Property fldfasammelrgart() As Decimal

            Get
                Return fldfasammelrgart_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfasammelrgart_priv, value) Then
                    fldfasammelrgart_priv = value
                    OnPropertyChanged("fldfasammelrgart")
                End If
            End Set
        End Property

        Public Property fldfasammelrgvonbisdat() As Decimal

            Get
                Return fldfasammelrgvonbisdat_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfasammelrgvonbisdat holds a Decimal, so its comparison is numeric. 20 and
                ' 20.0 are equal, and the second of those assignments raises nothing.
                If Not Decimal.Equals(fldfasammelrgvonbisdat_priv, value) Then
                    fldfasammelrgvonbisdat_priv = value
                    OnPropertyChanged("fldfasammelrgvonbisdat")
                End If
            End Set
        End Property

        Public Property fldfasammelraufzi() As Decimal

            Get
                Return fldfasammelraufzi_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfasammelraufzi_priv, value) Then
                    fldfasammelraufzi_priv = value
                    OnPropertyChanged("fldfasammelraufzi")
                End If
            End Set
        End Property

        Public Property fldfabetriebsverwaltung() As Decimal

            Get
                Return fldfabetriebsverwaltung_priv
            End Get
            Set(ByVal value As Decimal)

                ' Assigning a new number replaces the old one outright. No previous value is kept,
                ' so undo or comparison with an earlier value needs the caller to save it first.
                If Not Decimal.Equals(fldfabetriebsverwaltung_priv, value) Then
                    fldfabetriebsverwaltung_priv = value
                    OnPropertyChanged("fldfabetriebsverwaltung")
                End If
            End Set
        End Property

        Public Property fldfabetriebsart() As Decimal

            Get
                Return fldfabetriebsart_priv
            End Get
            Set(ByVal value As Decimal)

                If Not Decimal.Equals(fldfabetriebsart_priv, value) Then
                    fldfabetriebsart_priv = value
                    OnPropertyChanged("fldfabetriebsart")
                End If
            End Set
        End Property

        Public Property fldfafilialverwimportla() As Decimal

            Get
                Return fldfafilialverwimportla_priv
            End Get
            Set(ByVal value As Decimal)

                ' fldfafilialverwimportla is the last Decimal property. Those that follow are
                ' String, and their guard compares text instead of numbers.
                If Not Decimal.Equals(fldfafilialverwimportla_priv, value) Then
                    fldfafilialverwimportla_priv = value
                    OnPropertyChanged("fldfafilialverwimportla")
                End If
            End Set
        End Property

        ''' <summary>
        ''' From here on, the String properties keep the same get, store and notify shape. Their
        ''' guard uses VB's &lt;&gt; operator instead of Decimal.Equals, so VB string comparison
        ''' rules and the Option Compare mode in force decide what counts as a change.
        ''' </summary>
        Public Property fldfapasswortspezial() As String

            Get
                ' Strings are immutable, so handing out the stored reference lets no caller change
                ' the text in fldfapasswortspezial_priv. Only this setter can replace it.
                Return fldfapasswortspezial_priv
            End Get
            Set(ByVal value As String)

                ' VB's <> treats Nothing and a zero-length string as equal. Switching between
                ' those two neither replaces the stored value nor raises a notification, and the
                ' field keeps whichever of the two it held.
                If fldfapasswortspezial_priv <> value Then
                    fldfapasswortspezial_priv = value
                    OnPropertyChanged("fldfapasswortspezial")
                End If
            End Set
        End Property

        Public Property fldfapasswortchef() As String

            Get
                Return fldfapasswortchef_priv
            End Get
            Set(ByVal value As String)

                ' Under Option Compare Binary, the comparison is by character code, so "Abc" and
                ' "abc" differ and the new casing is stored and notified. Under Option Compare
                ' Text they compare equal, and the stored casing stays.
                If fldfapasswortchef_priv <> value Then
                    fldfapasswortchef_priv = value
                    OnPropertyChanged("fldfapasswortchef")
                End If
            End Set
        End Property

        Public Property fldfapasswort2() As String

            Get
                Return fldfapasswort2_priv
            End Get
            Set(ByVal value As String)

                ' Trailing spaces count under binary comparison. With "x" stored, assigning "x "
                ' is a change, so the padded text replaces it and "fldfapasswort2" is raised.
                If fldfapasswort2_priv <> value Then
                    fldfapasswort2_priv = value
                    OnPropertyChanged("fldfapasswort2")
                End If
            End Set
        End Property

        Public Property fldfapasswort3() As String

            Get
                Return fldfapasswort3_priv
            End Get
            Set(ByVal value As String)

                ' Comparison is by content, not by object. A new String holding the same
                ' characters as the stored one counts as equal, so no event fires.
                If fldfapasswort3_priv <> value Then
                    fldfapasswort3_priv = value
                    OnPropertyChanged("fldfapasswort3")
                End If
            End Set
        End Property

        Public Property fldfapasswort4() As String

            Get
                Return fldfapasswort4_priv
            End Get
            Set(ByVal value As String)

                ' Each numbered fldfapasswort property has its own field and notification name.
                ' Giving fldfapasswort4 the same text as fldfapasswort3 is allowed, and nothing
                ' here checks one against the other.
                If fldfapasswort4_priv <> value Then
                    fldfapasswort4_priv = value
                    OnPropertyChanged("fldfapasswort4")
                End If
            End Set
        End Property

        Public Property fldfapasswort5() As String

            Get
                Return fldfapasswort5_priv
            End Get
            Set(ByVal value As String)

                If fldfapasswort5_priv <> value Then
                    fldfapasswort5_priv = value
                    OnPropertyChanged("fldfapasswort5")
                End If
            End Set
        End Property

        Public Property fldfapasswort6() As String

            Get
                Return fldfapasswort6_priv
            End Get
            Set(ByVal value As String)

                ' No trimming, length limit or format check happens before storing. Whatever text
                ' differs from the current value is kept as given.
                If fldfapasswort6_priv <> value Then
                    fldfapasswort6_priv = value
                    OnPropertyChanged("fldfapasswort6")
                End If
            End Set
        End Property

        Public Property fldfapasswort7() As String

            Get
                Return fldfapasswort7_priv
            End Get
            Set(ByVal value As String)

                If fldfapasswort7_priv <> value Then
                    fldfapasswort7_priv = value
                    OnPropertyChanged("fldfapasswort7")
                End If
            End Set
        End Property

        Public Property fldfapasswort8() As String

            Get
                Return fldfapasswort8_priv
            End Get
            Set(ByVal value As String)

                ' A setter call that changes the text makes one OnPropertyChanged call naming
                ' "fldfapasswort8". Listeners must then read the property to get the new text,
                ' since the notification does not carry it.
                If fldfapasswort8_priv <> value Then
                    fldfapasswort8_priv = value
                    OnPropertyChanged("fldfapasswort8")
                End If
            End Set
        End Property

        Public Property fldfapasswort9() As String

            Get
                Return fldfapasswort9_priv
            End Get
            Set(ByVal value As String)

                ' fldfapasswort9 ends the numbered run. A new numbered property must repeat this
                ' pattern, including a literal that matches its name, or bindings to it never
                ' refresh.
                If fldfapasswort9_priv <> value Then
                    fldfapasswort9_priv = value
                    OnPropertyChanged("fldfapasswort9")
                End If
            End Set
        End Property

        Public Property fldfabsprebene() As String

            Get
                Return fldfabsprebene_priv
            End Get
            Set(ByVal value As String)

                ' fldfabsprebene, fldfapeprebene, fldfaevprebene and fldfakuprebene are also
                ' Strings, so any text is accepted. A value is stored as given once <> finds it
                ' different from the current one.
                If fldfabsprebene_priv <> value Then
                    fldfabsprebene_priv = value
                    OnPropertyChanged("fldfabsprebene")
                End If
            End Set
        End Property

        Public Property fldfapeprebene() As String

            Get
                Return fldfapeprebene_priv
            End Get
            Set(ByVal value As String)

                If fldfapeprebene_priv <> value Then
                    fldfapeprebene_priv = value
                    OnPropertyChanged("fldfapeprebene")
                End If
            End Set
        End Property

        Public Property fldfaevprebene() As String

            Get
                Return fldfaevprebene_priv
            End Get
            Set(ByVal value As String)

                ' Setting fldfaevprebene leaves the other three properties of this group untouched
                ' and raises only its own name.
                If fldfaevprebene_priv <> value Then
                    fldfaevprebene_priv = value
                    OnPropertyChanged("fldfaevprebene")
                End If
            End Set
        End Property

        Public Property fldfakuprebene() As String

            Get
                Return fldfakuprebene_priv
            End Get
            Set(ByVal value As String)

                ' Assigning Nothing when non-empty text is stored counts as a change: the field
                ' becomes Nothing and "fldfakuprebene" is raised. Code reading this property must
                ' therefore allow for Nothing.
                If fldfakuprebene_priv <> value Then
                    fldfakuprebene_priv = value
                    OnPropertyChanged("fldfakuprebene")
                End If
            End Set
        End Property

    End Class
End Class
