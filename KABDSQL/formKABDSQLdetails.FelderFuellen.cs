/*
 * Fills the controls of the details form from one kabdsql row chosen by its short name.
 * Felder_fuellen first checks through the Btrieve record buffer in formKABDSQL.help that the row
 * still exists. If that read fails, it calls SetToStatusNeu(false), sets formKABDSQL.bRefresh and
 * stops. Otherwise it runs one parameterised SQL query through the shared cmd and _dr fields and
 * copies each reader column, by fixed index, into a control or into the fields sCommis and
 * sBedienerFuer. Slash-separated lists check items in three list views, whose ClosedUp handlers
 * are then run by hand, and lblBediener_Text and XTextBox_alle_formatieren run last.
 */
using System;
using System.Data;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Text;

using BtLib;
using kahelp;
using kalog;
using kalock;

using Pervasive.Data.SqlClient;

using Infragistics.Win;

namespace KABDSQL
{
	public partial class formKABDSQLdetails : System.Windows.Forms.Form
	{
        /// <summary>
        /// Kurzbezeichnung is the value bound to the SQL parameter, while the existence check
        /// before it is keyed on the field sKurzbez. Errors are shown in a message box and never
        /// rethrown, so a caller cannot tell from the return whether the controls were filled.
        /// </summary>
        private void Felder_fuellen(string Kurzbezeichnung)
        {
            // Holds each slash-separated entry while it is looked up as a list-view item key.
            string s;
            try
            {
                // Sets the key field in the Btrieve record buffer for BDSQL, so the GetEqual read
                // below looks up exactly this value.
                formKABDSQL.help.BtrvRec[clsKahelp.Table.BDSQL]["bdsqlkurz"] = sKurzbez;
                // Any nonzero status from the GetEqual read takes this branch, not only a
                // not-found status.
                if (formKABDSQL.help.BtrvRec[clsKahelp.Table.BDSQL].Read(Operation.GetEqual) != 0)
                {
                    formKABDSQL.help.log.Show_MessageBox(clsKalog.enumTabellen.BDSQL, "Datensatz ist nicht mehr vorhanden!", MessageBoxButtons.OK);
                    // No SQL runs on this path, so the controls keep their previous content while
                    // the form is switched by SetToStatusNeu(false) and the owning form's bRefresh
                    // is set to true.
                    SetToStatusNeu(false);
                    formKABDSQL.bRefresh = true;
                    return;
                }
            }
            catch (BtLib.Exception BtrvE)
            {
                // Btrieve errors are caught before the general handler because they have their own
                // message box. Both paths return without filling any control.
                formKABDSQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.BDSQL, BtrvE, MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.BDSQL, ex, MessageBoxButtons.OK);
                return;
            }
            // The reader indexes below follow this column order exactly, and sSpaltennamen[6, 0]
            // is not selected, so from reader index 6 onward each index is one lower than its
            // sSpaltennamen row (e.g. index 6 holds row 7). Inserting, removing or reordering a
            // column shifts every later GetXxx index. The CAST to BIT lets the reader return
            // bools, and the CAST to INTEGER lets it return ints. Table areas 1 to 9 come in as
            // von/bis/price-level triples at indexes 82 to 108, and discount tiers 1 to 4 at
            // indexes 109 to 112. A missing row in kabdtisql or kabdrasql (the save deletes rows
            // of 0) yields NULL, which is read as an empty field and formatted to 0.
            sSQL = "SELECT RTRIM(kabdsql." + sSpaltennamen[0, 0] + "), RTRIM(" + sSpaltennamen[1, 0] + "), RTRIM(" + sSpaltennamen[2, 0] + "), RTRIM(" + sSpaltennamen[3, 0] + "), RTRIM(" + sSpaltennamen[4, 0] + "), " + sSpaltennamen[5, 0] + ", RTRIM(" + sSpaltennamen[7, 0] + "), CAST(" + sSpaltennamen[8, 0] + " AS BIT), " + sSpaltennamen[9, 0] + ", CAST(" + sSpaltennamen[10, 0] + " AS BIT), CAST(" + sSpaltennamen[11, 0] + " AS BIT), CAST(" + sSpaltennamen[12, 0] + " AS BIT), " + sSpaltennamen[13, 0] + ", " + sSpaltennamen[14, 0] + ", RTRIM(UPPER(" + sSpaltennamen[15, 0] + ")), CAST(" + sSpaltennamen[16, 0] + " AS BIT), CAST(" + sSpaltennamen[17, 0] + " AS BIT), CAST(" + sSpaltennamen[18, 0] + " AS BIT), CAST(" + sSpaltennamen[19, 0] + " AS BIT), CAST(" + sSpaltennamen[20, 0] + " AS BIT), CAST(" + sSpaltennamen[21, 0] + " AS BIT), CAST(" + sSpaltennamen[22, 0] + " AS BIT), CAST(" + sSpaltennamen[23, 0] + " AS BIT), " + sSpaltennamen[24, 0] +
                ", " + sSpaltennamen[25, 0] + ", " + sSpaltennamen[26, 0] + ", " + sSpaltennamen[27, 0] + ", CAST(" + sSpaltennamen[28, 0] + " AS INTEGER), CAST(" + sSpaltennamen[29, 0] + " AS INTEGER), RTRIM(" + sSpaltennamen[30, 0] + "), RTRIM(" + sSpaltennamen[31, 0] + "), CAST(" + sSpaltennamen[32, 0] + " AS BIT), CAST(" + sSpaltennamen[33, 0] + " AS BIT), CAST(" + sSpaltennamen[34, 0] + " AS BIT), " + sSpaltennamen[35, 0] + ", CAST(" + sSpaltennamen[36, 0] + " AS BIT), CAST(" + sSpaltennamen[37, 0] + " AS BIT), CAST(" + sSpaltennamen[38, 0] + " AS BIT), CAST(" + sSpaltennamen[39, 0] + " AS BIT), CAST(" + sSpaltennamen[40, 0] + " AS BIT), CAST(" + sSpaltennamen[41, 0] +
                " AS BIT), CAST(" + sSpaltennamen[42, 0] + " AS BIT), CAST(" + sSpaltennamen[43, 0] + " AS BIT), CAST(" + sSpaltennamen[44, 0] + " AS BIT), CAST(" + sSpaltennamen[45, 0] + " AS BIT), CAST(" + sSpaltennamen[46, 0] + " AS BIT), CAST(" + sSpaltennamen[47, 0] + " AS BIT), CAST(" + sSpaltennamen[48, 0] + " AS BIT), CAST(" + sSpaltennamen[49, 0] + " AS BIT), CAST(" + sSpaltennamen[50, 0] + " AS BIT), CAST(" + sSpaltennamen[51, 0] + " AS BIT), CAST(" + sSpaltennamen[52, 0] + " AS BIT), CAST(" + sSpaltennamen[53, 0] + " AS BIT), CAST(" + sSpaltennamen[54, 0] + " AS BIT), CAST(" + sSpaltennamen[55, 0] +
                " AS BIT), CAST(" + sSpaltennamen[56, 0] + " AS BIT), CAST(" + sSpaltennamen[57, 0] + " AS BIT), CAST(" + sSpaltennamen[58, 0] + " AS BIT), CAST(" + sSpaltennamen[59, 0] + " AS BIT), CAST(" + sSpaltennamen[60, 0] + " AS BIT), CAST(" + sSpaltennamen[61, 0] + " AS BIT), CAST(" + sSpaltennamen[62, 0] + " AS BIT), CAST(" + sSpaltennamen[63, 0] + " AS BIT), CAST(" + sSpaltennamen[64, 0] + " AS BIT), CAST(" + sSpaltennamen[65, 0] + " AS BIT), CAST(" + sSpaltennamen[66, 0] + " AS BIT), CAST(" + sSpaltennamen[67, 0] +
                " AS BIT), CAST(" + sSpaltennamen[68, 0] + " AS BIT), CAST(" + sSpaltennamen[69, 0] + " AS BIT), CAST(" + sSpaltennamen[70, 0] + " AS BIT), CAST(" + sSpaltennamen[71, 0] + " AS BIT), CAST(" + sSpaltennamen[72, 0] + " AS BIT), CAST(" + sSpaltennamen[73, 0] + " AS BIT), CAST(" + sSpaltennamen[74, 0] + " AS BIT), CAST(" + sSpaltennamen[75, 0] + " AS INTEGER), CAST(" + sSpaltennamen[76, 0] + " AS BIT), CAST(" + sSpaltennamen[77, 0] + " AS BIT), CAST(" + sSpaltennamen[78, 0] + " AS BIT), CAST(" + sSpaltennamen[79, 0] + " AS BIT), RTRIM(" + sSpaltennamen[80, 0] + "), RTRIM(" + sSpaltennamen[81, 0] + "), bdheutebarkassiert, (SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1), (SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2), " +
                "(SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3), (SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4), " +
                "(SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5), (SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6), " +
                "(SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7), (SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8), " +
                "(SELECT bdtisqltischvon FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9), (SELECT bdtisqltischbis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9), (SELECT bdtisqlpreisebene FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9), " +
                "(SELECT bdrasqlRabattStaffel FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 1), " +
                "(SELECT bdrasqlRabattStaffel FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 2), " +
                "(SELECT bdrasqlRabattStaffel FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 3), " +
                "(SELECT bdrasqlRabattStaffel FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 4), " +
                "CAST(bdsqlketteumsatz0 AS BIT), CAST(bdsqlrekorraendernza AS BIT), CAST(bdzeiterfassung AS BIT), CAST(bduebungbondruck AS BIT) " +
                "FROM kabdsql WHERE bdsqlkurz = ? ORDER BY bdsqlkurz";
            try
            {
                cmd.CommandText = sSQL;
                // cmd is a shared field, so parameters added by an earlier command are removed
                // before the single placeholder is bound.
                cmd.Parameters.Clear();
                // The short name is passed as a Char parameter for the ? in the WHERE clause
                // instead of being joined into the SQL text.
                cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value = Kurzbezeichnung;
                // The reader is kept in the shared field _dr so the finally block can close it
                // whatever happens.
                _dr = cmd.ExecuteReader();
                // The body runs once per returned row. With no matching row nothing is set, and if
                // several rows came back, the values of the last one would remain in the controls.
                while (_dr.Read())
                {
                    // GetString and GetBoolean throw on a NULL value, so a NULL in any such column
                    // ends the loop in the catch below, leaving the controls set before that
                    // column with their new values.
                    xtbKurzbez.Text = _dr.GetString(0);
                    tbName.Text = _dr.GetString(1);
                    tbCode1.Text = _dr.GetString(2);
                    tbCode2.Text = _dr.GetString(3);
                    xtbCommis.Text = _dr.GetString(4);
                    // sCommis keeps the value as read, separate from the textbox text.
                    sCommis = _dr.GetString(4);
                    // GetValue(...).ToString() yields an empty string for a NULL instead of
                    // throwing, unlike GetString.
                    xtbZimmerNr.Text = _dr.GetValue(5).ToString();

                    // Workstation
                    if (_dr.GetString(6) == String.Empty)
                    {
                        // An empty workstation string checks every item. For example, an empty
                        // value leaves all items checked, while "K1/K3" unchecks all and then
                        // checks only the items keyed K1 and K3.
                        ulvWS.Items.SetCheckState(CheckState.Checked);
                    }
                    else
                    {
                        ulvWS.Items.SetCheckState(CheckState.Unchecked);
                        // Entries are separated by '/', so for "K1/K3" the loop runs for K1 and
                        // then for K3.
                        foreach (string wstext in _dr.GetString(6).Split('/'))
                        {
                            s = wstext;
                            try
                            {
                                // A key with no matching item makes the indexer throw. The empty
                                // catch skips only that entry, so unknown keys are dropped
                                // silently and the remaining entries are still checked.
                                ulvWS.Items[s].CheckState = CheckState.Checked;
                            }
                            catch
                            {
                            }
                        }
                    }
                    // The ClosedUp handler is invoked directly, with the dropdown as sender, so
                    // whatever it derives from the check states is computed now and not only when
                    // the user closes the dropdown.
                    uDropDownBtnWS_ClosedUp(uDropDownBtnWS, new EventArgs());

                    ucbMwStRechnung.Checked = _dr.GetBoolean(7);
                    uComboEditorLager.Value = _dr.GetValue(8);
                    // If the combo's Value reads back as null, the first entry is selected so the
                    // combo is not left without a selection.
                    if (uComboEditorLager.Value == null) uComboEditorLager.SelectedIndex = 0;
                    ucbFassungAufHL.Checked = _dr.GetBoolean(9);
                    ucbLagerNichtVeraendern.Checked = _dr.GetBoolean(10);
                    ucbLagerUmbuchenVorgabe.Checked = _dr.GetBoolean(11);
                    xtbLagerUmbuchenVon.Text = _dr.GetValue(12).ToString();
                    xtbLagerUmbuchenNach.Text = _dr.GetValue(13).ToString();
                    uOptionSetBedienerFuer.Value = _dr.GetValue(14);
                    if (uOptionSetBedienerFuer.Value == null) uOptionSetBedienerFuer.CheckedIndex = 0;
                    // The option set gets the raw value while sBedienerFuer keeps its text. The
                    // SQL already applies UPPER, so ToUpper changes nothing here, and a NULL
                    // becomes an empty string.
                    sBedienerFuer = _dr.GetValue(14).ToString().ToUpper();
                    ucbKontoBS.Checked = _dr.GetBoolean(15);
                    ucbKontoPE.Checked = _dr.GetBoolean(16);
                    ucbKontoEV.Checked = _dr.GetBoolean(17);
                    ucbKontoKU.Checked = _dr.GetBoolean(18);
                    ucbKontoAI.Checked = _dr.GetBoolean(19);
                    ucbKontoBR.Checked = _dr.GetBoolean(20);
                    ucbKontoSC.Checked = _dr.GetBoolean(21);
                    ucbKontoVW.Checked = _dr.GetBoolean(22);
                    xtbBedEntgelt.Text = _dr.GetValue(23).ToString();
                    xtbTischvorgabe.Text = _dr.GetValue(24).ToString();
                    xtbPersonalNr.Text = _dr.GetValue(25).ToString();
                    xtbKassenlade.Text = _dr.GetValue(26).ToString();
                    // Reader indexes 27 and 28 are the two columns cast to INTEGER, so GetInt32
                    // matches the query. The number is used directly as the checked option
                    // position, so 0 selects the first option.
                    uOptionSetMinusmenge.CheckedIndex = _dr.GetInt32(27);
                    uOptionSetRabatte.CheckedIndex = _dr.GetInt32(28);

                    ulvProtokoll.Items.SetCheckState(CheckState.Unchecked);
                    // Unlike the workstation list, an empty string is not special-cased. Split
                    // gives one empty entry, its lookup throws and is swallowed, so all protocol
                    // items stay unchecked.
                    foreach (string wstext in _dr.GetString(29).Split('/'))
                    {
                        s = wstext;
                        try
                        {
                            ulvProtokoll.Items[s].CheckState = CheckState.Checked;
                        }
                        catch
                        {
                        }
                    }
                    uDropDownBtnProtokoll_ClosedUp(uDropDownBtnProtokoll, new EventArgs());

                    // The inventory list follows the same steps: clear all, check each '/' entry
                    // that exists, then run its ClosedUp handler.
                    ulvInvListe.Items.SetCheckState(CheckState.Unchecked);
                    foreach (string wstext in _dr.GetString(30).Split('/'))
                    {
                        s = wstext;
                        try
                        {
                            ulvInvListe.Items[s].CheckState = CheckState.Checked;
                        }
                        catch
                        {
                        }
                    }
                    uDropDownBtnInvListe_ClosedUp(uDropDownBtnInvListe, new EventArgs());
                    
                    ucbTischVerschieben.Checked = _dr.GetBoolean(31);
                    ucbTischgestaltung.Checked = _dr.GetBoolean(32);
                    ucbRaumgestaltung.Checked = _dr.GetBoolean(33);
                    // The value is passed as a string, so a NULL column arrives as an empty string
                    // and not as null.
                    uceRaeume.Value = _dr.GetValue(34).ToString();
                    if (uceRaeume.Value == null) uceRaeume.SelectedIndex = 0;
                    ucbMitZiStarten.Checked = _dr.GetBoolean(35);
                    ucbStammgaeste.Checked = _dr.GetBoolean(36);
                    ucbZimmerzuordnung.Checked = _dr.GetBoolean(37);
                    ucbMitBelTiStarten.Checked = _dr.GetBoolean(38);
                    ucbTischplanDrucken.Checked = _dr.GetBoolean(39);
                    ucbTischreservierung.Checked = _dr.GetBoolean(40);
                    ucbRgAendernAktuell.Checked = _dr.GetBoolean(41);
                    ucbRgAusdruckFrueher.Checked = _dr.GetBoolean(42);
                    ucbRgAusdruckAktuell.Checked = _dr.GetBoolean(43);
                    ucbRgStornieren.Checked = _dr.GetBoolean(44);
                    ucbRgAendernStornoSperren.Checked = _dr.GetBoolean(45);
                    ucbTischUmbuchen.Checked = _dr.GetBoolean(46);
                    ucbTischUmbuchenBon.Checked = _dr.GetBoolean(47);
                    ucbZimmerBuchen.Checked = _dr.GetBoolean(48);
                    ucbSammeltischBuchen.Checked = _dr.GetBoolean(49);
                    ucbTischuebergabe.Checked = _dr.GetBoolean(50);
                    ucbTischuebernahme.Checked = _dr.GetBoolean(51);
                    ucbLagerfassung.Checked = _dr.GetBoolean(52);
                    ucbWareneingang.Checked = _dr.GetBoolean(53);
                    ucbLagerUmbuchen.Checked = _dr.GetBoolean(54);
                    ucbRechnung.Checked = _dr.GetBoolean(55);
                    ucbZwischenrechnung.Checked = _dr.GetBoolean(56);
                    ucbSammeltischAbrechnen.Checked = _dr.GetBoolean(57);
                    ucbSB_ZW_Bon.Checked = _dr.GetBoolean(58);
                    ucbMaison.Checked = _dr.GetBoolean(59);
                    ucbNurEigeneTische.Checked = _dr.GetBoolean(60);
                    ucbAlleTischeAbrechnen.Checked = _dr.GetBoolean(61);
                    ucbKartenwechsel.Checked = _dr.GetBoolean(62);
                    ucbSofortkorrektur.Checked = _dr.GetBoolean(63);
                    ucbOffeneTischeDrucken.Checked = _dr.GetBoolean(64);
                    ucbKartei.Checked = _dr.GetBoolean(65);
                    ucbAdressUebersicht.Checked = _dr.GetBoolean(66);
                    ucbUmsatzabfrage.Checked = _dr.GetBoolean(67);
                    ucbAnzahlung.Checked = _dr.GetBoolean(68);
                    ucbMenubestellung.Checked = _dr.GetBoolean(69);
                    ucbTerminaljournal.Checked = _dr.GetBoolean(70);
                    ucbPGM.Checked = _dr.GetBoolean(71);
                    ucbPreisaenderung.Checked = _dr.GetBoolean(72);
                    // Index 73 decides whether the index-74 column is used at all. Only when it is
                    // true does GetInt32(74) set the selection. In the false case uceSchank keeps
                    // whatever selection it had before.
                    if (_dr.GetBoolean(73))
                    {
                        ucbSchank.Checked = true;
                        // GetInt32(74) reads the only INTEGER cast among the permission flags and
                        // uses it directly as a list position, so 2 selects the third entry.
                        uceSchank.SelectedIndex = _dr.GetInt32(74);
                    }
                    else
                    {
                        ucbSchank.Checked = false;
                    }
                    ucbChipAufwerten.Checked = _dr.GetBoolean(75);
                    ucbChipLoeschen.Checked = _dr.GetBoolean(76);
                    ucbChipNeu.Checked = _dr.GetBoolean(77);
                    ucbIstbestand.Checked = _dr.GetBoolean(78);
                    // Index 79 is the first of the two RTRIM columns after the flags, so it is
                    // read as a string.
                    tbSchankbediener.Text = _dr.GetString(79);
                    uceKarte.Value = _dr.GetValue(80);
                    if (uceKarte.Value == null) uceKarte.SelectedIndex = 0;
                    // Index 81 is the uncast bdheutebarkassiert column, the last one before the
                    // table-area subqueries.
                    xtbBargeldBestand.Text = _dr.GetValue(81).ToString();
                    // Each triple of controls maps to one kabdtisql line number: area n uses
                    // indexes 82+3(n-1) to 84+3(n-1), so area 4 reads 91, 92 and 93. A missing
                    // line shows as empty text until the formatting call below.
                    xtbRevierVon1.Text = _dr.GetValue(82).ToString();
                    xtbRevierBis1.Text = _dr.GetValue(83).ToString();
                    xtbRevierPreis1.Text = _dr.GetValue(84).ToString();
                    xtbRevierVon2.Text = _dr.GetValue(85).ToString();
                    xtbRevierBis2.Text = _dr.GetValue(86).ToString();
                    xtbRevierPreis2.Text = _dr.GetValue(87).ToString();
                    xtbRevierVon3.Text = _dr.GetValue(88).ToString();
                    xtbRevierBis3.Text = _dr.GetValue(89).ToString();
                    xtbRevierPreis3.Text = _dr.GetValue(90).ToString();
                    xtbRevierVon4.Text = _dr.GetValue(91).ToString();
                    xtbRevierBis4.Text = _dr.GetValue(92).ToString();
                    xtbRevierPreis4.Text = _dr.GetValue(93).ToString();
                    xtbRevierVon5.Text = _dr.GetValue(94).ToString();
                    xtbRevierBis5.Text = _dr.GetValue(95).ToString();
                    xtbRevierPreis5.Text = _dr.GetValue(96).ToString();
                    xtbRevierVon6.Text = _dr.GetValue(97).ToString();
                    xtbRevierBis6.Text = _dr.GetValue(98).ToString();
                    xtbRevierPreis6.Text = _dr.GetValue(99).ToString();
                    xtbRevierVon7.Text = _dr.GetValue(100).ToString();
                    xtbRevierBis7.Text = _dr.GetValue(101).ToString();
                    xtbRevierPreis7.Text = _dr.GetValue(102).ToString();
                    xtbRevierVon8.Text = _dr.GetValue(103).ToString();
                    xtbRevierBis8.Text = _dr.GetValue(104).ToString();
                    xtbRevierPreis8.Text = _dr.GetValue(105).ToString();
                    xtbRevierVon9.Text = _dr.GetValue(106).ToString();
                    xtbRevierBis9.Text = _dr.GetValue(107).ToString();
                    xtbRevierPreis9.Text = _dr.GetValue(108).ToString();
                    // Discount tier n is reader index 108+n, with one scalar subquery per
                    // kabdrasql line number.
                    xtbRabatt1.Text = _dr.GetValue(109).ToString();
                    xtbRabatt2.Text = _dr.GetValue(110).ToString();
                    xtbRabatt3.Text = _dr.GetValue(111).ToString();
                    xtbRabatt4.Text = _dr.GetValue(112).ToString();
                    // Indexes 113 to 116 are the four flags named directly in the SQL text and not
                    // taken from sSpaltennamen, so their order is fixed by that literal text.
                    ucbProtInvKetteBeiUmsatz0.Checked = _dr.GetBoolean(113);
                    ucbRgAendernFrueherZA.Checked = _dr.GetBoolean(114);
                    ucbZeiterfassung.Checked = _dr.GetBoolean(115);
                    ucbUebungBondruck.Checked = _dr.GetBoolean(116);
                }
                // The reader is closed before the label and formatting helpers run. If a read
                // fails, the finally block below closes it.
                _dr.Close();
                lblBediener_Text();
                XTextBox_alle_formatieren();
            }
            catch (PsqlException PsqlE)
            {
                // Pervasive errors get their own message. Neither handler rethrows, so after a
                // failure the form shows whatever was filled up to that point, and the label and
                // formatting helpers are skipped.
                formKABDSQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.BDSQL, PsqlE, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.BDSQL, ex, MessageBoxButtons.OK);
            }
            finally
            {
                // Closes the reader only if it was opened and is still open, which covers an
                // exception inside the read loop. On success it was already closed above.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }
    }
}
