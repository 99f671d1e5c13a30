/*
 * Saves the waiter form of formKABDSQLdetails after a chain of checks that all run inside the save
 * button handler. The handler first checks the short name, the name and the codes. It then guards
 * changes to 'works for' and to the training-waiter option against flags on formKABDSQL.help, asks
 * kabdsql whether either code already belongs to another short name, and requires all nine area
 * ranges to run upwards. Only then does it open a transaction on the connection of the shared
 * command cmd and write the main kabdsql row, the nine area rows of kabdtisql and the four
 * discount rows of kabdrasql. The form fields cmd, sSQL, _dr, sKurzbez, bNeuanlage, sCommis and
 * sBedienerFuer carry state between these steps and across saves, and bNeuanlage chooses between
 * INSERT and UPDATE. After a save without statement errors a save image flashes briefly, a new
 * record switches the form to editing, and formKABDSQL.bRefresh is set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Threading;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using Pervasive.Data.SqlClient;
using XTextBox;

namespace KABDSQL
{
    public partial class formKABDSQLdetails : Form
    {
        #region Events
        /// <summary>
        /// Save handler. Checks run in a fixed order: short name, name, at least one code, then the
        /// 'works for' change, then the training-waiter switch, then duplicate codes, then the nine
        /// area ranges. Each failed check selects the first tab or focuses a field and stops, so
        /// nothing reaches the database until every check has passed.
        /// </summary>
        private void uBtnSpeichern_Click(object sender, EventArgs e)
        {
            // Assigned only inside the two refusal branches of the training-waiter check. It
            // starts as "Umstellung ", gets "auf " or "von " depending on nUmstellung, and then
            // one of two endings. For nUmstellung 2 with bookings today, the text becomes
            // "Umstellung von 'Bediener für Übung' nicht möglich." followed by the bookings line.
            string sUmstellung;

            // Holds a provider exception before it is passed to Show_MessageBox_PSQLException. The
            // duplicate-code catches and the commit catch assign it. The catches inside the
            // transaction pass their own exception variables directly instead.
            PsqlException PSQLex;
            // Plays the same role for exceptions of any other type. It is set in the
            // duplicate-code catches and the commit catch and passed to Show_MessageBox_Exception.
            Exception ex;

            // An empty or blank short name is cleared and focused. Nothing is saved.
            if (xtbKurzbez.Text.Trim() == string.Empty)
            {
                // Selecting the first tab page puts the field that is about to be focused on the
                // visible page. Every early stop for the short name, the name, code 1 and 'works
                // for' repeats this step, so the user lands on the field in question whichever tab
                // was open.
                ultraTabPageControl1.Tab.Selected = true;
                // The box is set to an empty string rather than left with spaces, so the user sees
                // an empty field and can type without deleting whitespace first.
                xtbKurzbez.Text = string.Empty;
                xtbKurzbez.Focus();
            }
            else
            {
                // sKurzbez holds the untrimmed short name. The duplicate-code queries and the
                // WHERE clauses of all later statements use it.
                sKurzbez = xtbKurzbez.Text;

                // The name is checked only once the short name is present. A name of spaces counts
                // as missing and is cleared. A name with real characters is later stored exactly
                // as typed, including leading or trailing spaces, because the saved value is never
                // trimmed.
                if (tbName.Text.Trim() == string.Empty)
                {
                    // Same clear-and-focus steps as for the short name. At this point sKurzbez has
                    // already been set from the box, even though the save stops here.
                    ultraTabPageControl1.Tab.Selected = true;
                    tbName.Text = string.Empty;
                    tbName.Focus();
                }
                else
                {
                    // Blank codes are reduced to an empty string, so whitespace is neither stored
                    // nor used in the duplicate-code check.
                    if (tbCode1.Text.Trim() == string.Empty)
                        tbCode1.Text = string.Empty;

                    // After these two assignments an empty code box holds exactly string.Empty.
                    // The duplicate queries below test the text with != string.Empty rather than
                    // with Trim, so this step keeps a code made of spaces out of those queries.
                    // Non-blank codes keep their surrounding spaces as typed.
                    if (tbCode2.Text.Trim() == string.Empty)
                        tbCode2.Text = string.Empty;

                    // At least one of the two codes is required.
                    if (tbCode1.Text.Trim() == string.Empty && tbCode2.Text.Trim() == string.Empty)
                    {
                        // When both codes are empty, focus always goes to code 1, although filling
                        // only code 2 would also pass the check.
                        ultraTabPageControl1.Tab.Selected = true;
                        tbCode1.Focus();
                    }
                    else
                    {
                        // 'Works for' may only change while
                        // formKABDSQL.help.TischeAbgerechnetAusserSammelt is true. The message
                        // says that all tables except collective tables must then be settled.
                        // sCommis holds the value the comparison uses.
                        if (xtbCommis.Text != sCommis && !formKABDSQL.help.TischeAbgerechnetAusserSammelt)
                        {
                            // sCommis is compared as an exact string, so a change of letter case
                            // or an added space also counts as a change and is blocked while the
                            // flag is false. The first tab is selected before the message so that
                            // the field is on the visible page when focus returns to it.
                            ultraTabPageControl1.Tab.Selected = true;
                            formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Um die Einstellung 'arbeitet für' ändern zu können, \nmüssen alle Tische abgerechnet sein.\n(Gilt nicht für Sammeltische)", MessageBoxButtons.OK);
                            // Focus followed by SelectAll puts the whole current text under the
                            // cursor, so typing replaces it at once. Unlike the training-waiter
                            // option below, the entry is not reset to its stored value here.
                            xtbCommis.Focus();
                            xtbCommis.SelectAll();
                        }
                        else
                        {

                            // nUmstellung is 1 when switching to training waiter ("U") and 2 when
                            // switching away from it. It stays 0 when nothing changes, and then
                            // neither check below runs.
                            int nUmstellung = 0;

                            // The option value is upper-cased before the comparison, so "u" and
                            // "U" both count as training waiter, while sBedienerFuer is compared
                            // as it stands. A stored value other than "U" with the option now at
                            // "U" gives nUmstellung 1.
                            if (uOptionSetBedienerFuer.Value.ToString().ToUpper() == "U" && sBedienerFuer != "U")
                                nUmstellung = 1;
                            // This is the reverse case. The two conditions exclude each other,
                            // because the upper-cased option either equals "U" or it does not, so
                            // at most one of the two assignments runs.
                            if (uOptionSetBedienerFuer.Value.ToString().ToUpper() != "U" && sBedienerFuer == "U")
                                nUmstellung = 2;

                            // The order of the two flags matters inside this block.
                            // HeuteBereitsBoniert is tested first, so when both flags would forbid
                            // the switch, the user sees the bookings message and not the
                            // open-tables message.
                            if (nUmstellung > 0)
                            {
                                // A switch in either direction is refused once something has been
                                // ordered today. The option is reset to its stored value and the
                                // handler returns.
                                if (formKABDSQL.help.HeuteBereitsBoniert)
                                {
                                    // Selecting the first tab keeps the option set in view while
                                    // the message is shown and its value is reset.
                                    ultraTabPageControl1.Tab.Selected = true;
                                    sUmstellung = "Umstellung ";
                                    // nUmstellung is either 1 or 2 inside this block, so exactly
                                    // one of the two fragments is appended.
                                    if (nUmstellung == 1)
                                        sUmstellung += "auf ";
                                    if (nUmstellung == 2)
                                        sUmstellung += "von ";
                                    sUmstellung += "'Bediener für Übung' nicht möglich.\nEs wurde heute bereits boniert.";
                                    formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, sUmstellung, MessageBoxButtons.OK);
                                    // Only the option goes back to its stored value. Every other
                                    // field the user changed keeps its new text but is not saved,
                                    // because the return comes before any write.
                                    uOptionSetBedienerFuer.Value = sBedienerFuer;
                                    return;
                                }

                                // The branch is entered when TischeAbgerechnetAusserSammelt is
                                // true. There a switch to "U" only shows the warning that the
                                // training waiter also appears in the tax office output, and the
                                // save continues. When it is false, the switch is refused with the
                                // "tables already open" message.
                                if (formKABDSQL.help.TischeAbgerechnetAusserSammelt)
                                {
                                    // A switch away from training waiter (nUmstellung 2) passes
                                    // this branch without a message. Only a switch to it shows the
                                    // tax office warning, after which the handler continues with
                                    // the duplicate-code checks.
                                    if (nUmstellung == 1)
                                    {
                                        // The message offers only OK and its result is not read,
                                        // so the warning cannot cancel the save.
                                        formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "ACHTUNG: Der Übungsbediener wird bei der Finanzamtausgabe auch angeführt!", MessageBoxButtons.OK);
                                    }
                                }
                                else
                                {
                                    // Uses the same message assembly as the bookings case but ends
                                    // with the open-tables text. This refusal is reached only when
                                    // nothing has been booked today and
                                    // TischeAbgerechnetAusserSammelt is false.
                                    ultraTabPageControl1.Tab.Selected = true;
                                    sUmstellung = "Umstellung ";
                                    if (nUmstellung == 1)
                                        sUmstellung += "auf ";
                                    if (nUmstellung == 2)
                                        sUmstellung += "von ";
                                    sUmstellung += "'Bediener für Übung' nicht möglich.\nEs sind heute bereits Tische geöffnet.\n(gilt nicht für Sammeltische)";
                                    formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, sUmstellung, MessageBoxButtons.OK);
                                    // Resetting the option here too means that a refused switch
                                    // never leaves the form showing a value that differs from the
                                    // stored one.
                                    uOptionSetBedienerFuer.Value = sBedienerFuer;
                                    return;
                                }
                            }

                            #region check code auf duplicates

                            //*** Wenn nach Code überprüft wird, dann nach Datacard-Code UND Betriebscode überprüfen
                            //sonst entsteht bei chipkartenlosen Abrechnungen das Problem, dass falls ein Servicebediener ohne Betriebscode (zB "servbed01") der Code des anderen Betriebes (zB 99017771) gebraucht wird

                            if (tbCode1.Text != string.Empty)
                            {
                                // bdsqlkurz != ? leaves out the row being saved, so keeping an
                                // unchanged code on an existing waiter does not count as a
                                // duplicate. The OR tests the code against both code columns of
                                // every other row, so a value may not be anyone else's code 1 or
                                // code 2. For a new waiter the typed short name is bound, so a row
                                // already stored under that name falls outside this check and
                                // surfaces later as -4994 from the INSERT.
                                sSQL = "SELECT " +
                                            "bdsqlkurz " +
                                        "FROM " +
                                            "kabdsql " +
                                        "WHERE " +
                                            "bdsqlkurz != ? " +
                                            "AND (bdsqlcode = ? OR bdsqlcode2 = ?) " +
                                        "ORDER BY " +
                                            "bdsqlkurz";

                                // Any exception while preparing or running the query ends the save
                                // here. No transaction exists yet, so there is nothing to roll
                                // back.
                                try
                                {
                                    // cmd and sSQL are form fields shared by every later
                                    // statement, so each step sets CommandText and clears the
                                    // parameters before adding its own.
                                    cmd.CommandText = sSQL;
                                    cmd.Parameters.Clear();
                                    // The three parameters fill the three ? markers in the order
                                    // they are added: short name, then the code for bdsqlcode,
                                    // then the same code again for bdsqlcode2. Each marker needs
                                    // its own parameter even when the value repeats.
                                    cmd.Parameters.Add("bdsqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                    cmd.Parameters.Add("bdsqlcode", PsqlDbType.Char).Value = tbCode1.Text;
                                    cmd.Parameters.Add("bdsqlcode2", PsqlDbType.Char).Value = tbCode1.Text;

                                    // The reader is stored in the form field _dr. It is closed on
                                    // both the match path and the no-match path before cmd runs
                                    // its next statement.
                                    _dr = cmd.ExecuteReader();
                                    // Read moves to the first match, if there is one. HasRows then
                                    // decides, and GetString(0) names the first waiter in short
                                    // name order that already uses the code.
                                    _dr.Read();

                                    if (_dr.HasRows)
                                    {
                                        // The message names the other waiter and the rejected
                                        // code. For example, code '1234' already held by short
                                        // name 'B01' gives "Code wurde mehrfach vergeben: Bediener
                                        // B01 Code '1234'". GetString(0) is called before Close,
                                        // while the current row can still be read.
                                        formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Code wurde mehrfach vergeben: " + "Bediener " + _dr.GetString(0) + " Code '" + tbCode1.Text + "'", MessageBoxButtons.OK);
                                        _dr.Close();
                                        ultraTabPageControl1.Tab.Selected = true;
                                        tbCode1.Focus();
                                        return;
                                    }

                                    // With no match the reader is closed, and control falls
                                    // through to the code 2 check, or to the area checks when code
                                    // 2 is empty.
                                    _dr.Close();
                                }
                                catch (PsqlException psqlex)
                                {
                                    // A provider error is shown through the PSQL-specific log
                                    // helper. The return ends the handler, so a check that fails
                                    // to run counts as not passed and nothing is written.
                                    PSQLex = psqlex;
                                    formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex, MessageBoxButtons.OK);
                                    return;
                                }
                                catch (Exception exx)
                                {
                                    // Exceptions of other types go through the general helper and
                                    // also stop the save.
                                    ex = exx;
                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                                    return;
                                }
                            }


                            // Same check for code 2. Unlike the code 1 branch, a duplicate here
                            // does not select the first tab.
                            if (tbCode2.Text != string.Empty)
                            {
                                // Same query text as for code 1. It is rebuilt because sSQL and
                                // cmd are reused, and only the bound code differs.
                                sSQL = "SELECT " +
                                            "bdsqlkurz " +
                                        "FROM " +
                                            "kabdsql " +
                                        "WHERE " +
                                            "bdsqlkurz != ? " +
                                            "AND (bdsqlcode = ? OR bdsqlcode2 = ?) " +
                                        "ORDER BY " +
                                            "bdsqlkurz";
                                try
                                {
                                    cmd.CommandText = sSQL;
                                    cmd.Parameters.Clear();
                                    cmd.Parameters.Add("bdsqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                    // Code 2 is bound to both code markers, so it is compared with
                                    // the code 1 and code 2 columns of all other rows, just as
                                    // code 1 was.
                                    cmd.Parameters.Add("bdsqlcode", PsqlDbType.Char).Value = tbCode2.Text;
                                    cmd.Parameters.Add("bdsqlcode2", PsqlDbType.Char).Value = tbCode2.Text;
                                    _dr = cmd.ExecuteReader();
                                    _dr.Read();

                                    if (_dr.HasRows)
                                    {
                                        formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Code wurde mehrfach vergeben: " + "Bediener " + _dr.GetString(0) + " Code '" + tbCode2.Text + "'", MessageBoxButtons.OK);
                                        _dr.Close();
                                        tbCode2.Focus();
                                        return;
                                    }

                                    _dr.Close();
                                }
                                catch (PsqlException psqlex)
                                {
                                    PSQLex = psqlex;
                                    formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex, MessageBoxButtons.OK);
                                    return;
                                }
                                catch (Exception exx)
                                {
                                    ex = exx;
                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                                    return;
                                }
                            }
                            #endregion

                            #region check revier-Werte
                            // Each area needs 'from' less than or equal to 'to'. The first
                            // reversed pair, checked in order 1 to 9, has its 'from' reset to 0
                            // and gets focus, and the save stops. double.Parse throws on empty or
                            // non-numeric text.
                            if (double.Parse(xtbRevierVon1.Text) > double.Parse(xtbRevierBis1.Text))
                            {
                                // The pair is compared as numbers, so "10" against "9" counts as
                                // reversed even though it would sort first as text. Only the
                                // 'from' box changes. With 'from' 12 and 'to' 5 it becomes "0",
                                // and since 0 <= 5 the pair passes on the next click unless the
                                // user edits it again.
                                xtbRevierVon1.Text = "0";
                                xtbRevierVon1.Focus();
                            }
                            else
                            {
                                // Each further pair is reached only when all earlier pairs are in
                                // order. At most one pair is reset per click, so the user works
                                // through reversed pairs one save at a time.
                                if (double.Parse(xtbRevierVon2.Text) > double.Parse(xtbRevierBis2.Text))
                                {
                                    xtbRevierVon2.Text = "0";
                                    xtbRevierVon2.Focus();
                                }
                                else
                                {
                                    if (double.Parse(xtbRevierVon3.Text) > double.Parse(xtbRevierBis3.Text))
                                    {
                                        xtbRevierVon3.Text = "0";
                                        xtbRevierVon3.Focus();
                                    }
                                    else
                                    {
                                        if (double.Parse(xtbRevierVon4.Text) > double.Parse(xtbRevierBis4.Text))
                                        {
                                            xtbRevierVon4.Text = "0";
                                            xtbRevierVon4.Focus();
                                        }
                                        else
                                        {
                                            if (double.Parse(xtbRevierVon5.Text) > double.Parse(xtbRevierBis5.Text))
                                            {
                                                xtbRevierVon5.Text = "0";
                                                xtbRevierVon5.Focus();
                                            }
                                            else
                                            {
                                                if (double.Parse(xtbRevierVon6.Text) > double.Parse(xtbRevierBis6.Text))
                                                {
                                                    xtbRevierVon6.Text = "0";
                                                    xtbRevierVon6.Focus();
                                                }
                                                else
                                                {
                                                    if (double.Parse(xtbRevierVon7.Text) > double.Parse(xtbRevierBis7.Text))
                                                    {
                                                        xtbRevierVon7.Text = "0";
                                                        xtbRevierVon7.Focus();
                                                    }
                                                    else
                                                    {
                                                        if (double.Parse(xtbRevierVon8.Text) > double.Parse(xtbRevierBis8.Text))
                                                        {
                                                            xtbRevierVon8.Text = "0";
                                                            xtbRevierVon8.Focus();
                                                        }
                                                        else
                                                        {
                                                            // Pair 9 is the last check. Only its else branch
                                                            // leads into the transaction, so writing starts only
                                                            // when all nine pairs are in order.
                                                            if (double.Parse(xtbRevierVon9.Text) > double.Parse(xtbRevierBis9.Text))
                                                            {
                                                                xtbRevierVon9.Text = "0";
                                                                xtbRevierVon9.Focus();
                                                            }
                                                            else
                                                            {
                                                                bool bErrors = true;
                                                                // All writes to kabdsql, kabdtisql and kabdrasql run
                                                                // between this BeginTransaction and the Commit
                                                                // further down, so the profile, its areas and its
                                                                // discount steps are meant to be stored together.
                                                                // bErrors starts true and any failed statement sets
                                                                // it to false. Only while it stays true are the save
                                                                // indicator and the follow-up state changes run.
                                                                PsqlTransaction PSQLtr = cmd.Connection.BeginTransaction();
                                                                // This outer try catches what the per-statement
                                                                // handlers do not: parse errors from the text boxes,
                                                                // a missing combo selection, or a control that is
                                                                // not found by name. Its catch rolls back and
                                                                // returns before the commit. Exceptions from the
                                                                // statements themselves are caught where they run
                                                                // and only clear bErrors.
                                                                try
                                                                {

                                                                #region INSERT, UPDATE auf kabdsql
                                                                // bNeuanlage decides which statement is prepared and
                                                                // also where the short name sits in the parameter
                                                                // sequence.
                                                                if (bNeuanlage)
                                                                {
                                                                    // The insert column list adds bdsqlkurz and
                                                                    // bdsqlabgerechnet, which the UPDATE never sets, and
                                                                    // ends with the filler column whose name is looked
                                                                    // up in formKABDSQL.help.BtrvFiller for kabdsql. The
                                                                    // list has 87 named columns plus that filler, which
                                                                    // gives the 88 used below.
                                                                    sSQL = "INSERT INTO kabdsql" +
                                                                            " (bdsqlkurz, bdsqlname, bdsqlcode, bdsqlcode2, bdsqlcommis, bdsqlzinr, bdsqlabgerechnet, bdsqlerlaubtewsnr, bdsqlmwstre," +
                                                                            " bdsqlpocketpcwsnr, bdsqlbestand, bdsqlfassungaufla0, bdsqllabestnichtaend, bdsqlumbulavorgabe, bdsqlumbulavorgabev, bdsqlumbulavorgaben," +
                                                                            " bdsqlsond, bdsqlbs, bdsqlpe, bdsqlev, bdsqlku, bdsqlai, bdsqlbr, bdsqlsc, bdsqlvw, bdsqlbedentgelt, bdsqlvorgabetinr, bdsqlpersonalnr, bdsqlladenr," +
                                                                            " bdsqlminus, bdsqlrabattart, bdsqlprotkette, bdsqlinventurkette," +
                                                                            " bdsqlketteumsatz0, bdsqltiverschieben, bdsqltigestaltung, bdsqlraumgestaltung," +
                                                                            " bdsqlvorgaberaumnr, bdtiplanstartmodus, bdsqlstammgaanzeigen, bdsqlautotizuordnung," +
                                                                            " bdsqlscreenshot, bdsqltireservierung," +
                                                                            " bdsqlrekorraendernza, bdsqlrekorraendheute, bdsqlrekorransfrueh, bdsqlrekorransheute," +
                                                                            " bdsqlrekorrrgstorno, bdsqlsperrestoumbu, bdsqlumbuti, bdsqlumbutimitbon, bdsqlumbuzi," +
                                                                            " bdsqlumbuaufsati, bdsqltiuebergabe, bdsqltiuebernahme, bdsqlfassung, bdsqlwareneingang," +
                                                                            " bdsqlumbulager, bdsqlrechnung, bdsqlzwrechnung, bdsqlabrsatisch, bdsqlzwbonsb, bdsqlmaison," +
                                                                            " bdsqlnureigeneti, bdsqlalletiabrechnen, bdsqlkartenwechsel, bdsqlsofortkorr, bdsqlbelegtetidruck," +
                                                                            " bdsqlkartei, bdsqladruebersicht, bdsqlumsatzabfrage, bdsqlanzahlung," +
                                                                            " bdsqlmenuebestuebern, bdsqlccjourn, bdsqlpgm, bdsqlpreisaenderung, bdsqlschankanabmeld, bdsqlschanktimode," +
                                                                            " bdsqlchipauf, bdsqlchiploe, bdsqlchipdat," +
                                                                            " bdsqlistbestand, bdsqlkurzschank, bdsqlkarte, bdheutebarkassiert, bdzeiterfassung, bduebungbondruck, " + formKABDSQL.help.BtrvFiller[kahelp.clsKahelp.Table.kabdsql] + " ) VALUES (";

                                                                    // The INSERT needs exactly 88 placeholders, one for
                                                                    // each listed column including the filler column.
                                                                    // The parameters added below must match that count
                                                                    // and order. Adding or removing a column means
                                                                    // changing this number, the column list and the
                                                                    // parameter sequence together.
                                                                    for (int i = 0; i < 88; i++)
                                                                        sSQL += "?, ";
                                                                    // Removes the trailing ", " left by the loop, so the
                                                                    // statement ends with "?" before the closing
                                                                    // bracket.
                                                                    sSQL = sSQL.Remove(sSQL.Length - 2);
                                                                    // After Remove the text ends in "?, ?", and this
                                                                    // bracket closes the VALUES list.
                                                                    sSQL += ")";

                                                                    // Clear removes the three parameters left over from
                                                                    // the code 2 check, or from the code 1 check when
                                                                    // code 2 was empty.
                                                                    cmd.CommandText = sSQL;
                                                                    cmd.Parameters.Clear();
                                                                    // For a new record the short name is the first
                                                                    // positional parameter. For an update the short name
                                                                    // is bound last, for the WHERE clause. Everything
                                                                    // added after this point must keep the column order
                                                                    // of both statements.
                                                                    cmd.Parameters.Add("Kurzbez", PsqlDbType.Char).Value = xtbKurzbez.Text;
                                                                }
                                                                else
                                                                {
                                                                    // The SET list has the 85 columns that both
                                                                    // statements share, in the same order as the
                                                                    // parameters added below. bdsqlkurz appears only in
                                                                    // WHERE, and bdsqlabgerechnet does not appear, so an
                                                                    // update leaves its stored value unchanged.
                                                                    sSQL = "UPDATE kabdsql SET" +
                                                                            " bdsqlname = ?, bdsqlcode = ?, bdsqlcode2 = ?, bdsqlcommis = ?, bdsqlzinr = ?, bdsqlerlaubtewsnr = ?, bdsqlmwstre = ?," +
                                                                            " bdsqlpocketpcwsnr = ?, bdsqlbestand = ?, bdsqlfassungaufla0 = ?, bdsqllabestnichtaend = ?, bdsqlumbulavorgabe = ?, bdsqlumbulavorgabev = ?, bdsqlumbulavorgaben = ?," +
                                                                            " bdsqlsond = ?, bdsqlbs = ?, bdsqlpe = ?, bdsqlev = ?, bdsqlku = ?, bdsqlai = ?, bdsqlbr = ?, bdsqlsc = ?, bdsqlvw = ?, bdsqlbedentgelt = ?, bdsqlvorgabetinr = ?, bdsqlpersonalnr = ?, bdsqlladenr = ?," +
                                                                            " bdsqlminus = ?, bdsqlrabattart = ?, bdsqlprotkette = ?, bdsqlinventurkette = ?," +
                                                                            " bdsqlketteumsatz0 = ?, bdsqltiverschieben = ?, bdsqltigestaltung = ?, bdsqlraumgestaltung = ?," +
                                                                            " bdsqlvorgaberaumnr = ?, bdtiplanstartmodus = ?, bdsqlstammgaanzeigen = ?, bdsqlautotizuordnung = ?," +
                                                                            " bdsqlscreenshot = ?, bdsqltireservierung = ?," +
                                                                            " bdsqlrekorraendernza = ?, bdsqlrekorraendheute = ?, bdsqlrekorransfrueh = ?, bdsqlrekorransheute = ?," +
                                                                            " bdsqlrekorrrgstorno = ?, bdsqlsperrestoumbu = ?, bdsqlumbuti = ?, bdsqlumbutimitbon = ?, bdsqlumbuzi = ?," +
                                                                            " bdsqlumbuaufsati = ?, bdsqltiuebergabe = ?, bdsqltiuebernahme = ?, bdsqlfassung = ?, bdsqlwareneingang = ?," +
                                                                            " bdsqlumbulager = ?, bdsqlrechnung = ?, bdsqlzwrechnung = ?, bdsqlabrsatisch = ?, bdsqlzwbonsb = ?, bdsqlmaison = ?," +
                                                                            " bdsqlnureigeneti = ?, bdsqlalletiabrechnen = ?, bdsqlkartenwechsel = ?, bdsqlsofortkorr = ?, bdsqlbelegtetidruck = ?," +
                                                                            " bdsqlkartei = ?, bdsqladruebersicht = ?, bdsqlumsatzabfrage = ?, bdsqlanzahlung = ?," +
                                                                            " bdsqlmenuebestuebern = ?, bdsqlccjourn = ?, bdsqlpgm = ?, bdsqlpreisaenderung = ?, bdsqlschankanabmeld = ?, bdsqlschanktimode = ?," +
                                                                            " bdsqlchipauf = ?, bdsqlchiploe = ?, bdsqlchipdat = ?," +
                                                                            " bdsqlistbestand = ?, bdsqlkurzschank = ?, bdsqlkarte = ?, bdheutebarkassiert = ?, bdzeiterfassung = ?, bduebungbondruck = ?" +
                                                                            " WHERE bdsqlkurz = ?";

                                                                    cmd.CommandText = sSQL;
                                                                    // The UPDATE adds nothing before the shared block,
                                                                    // so Name fills the first marker, bdsqlname.
                                                                    cmd.Parameters.Clear();
                                                                }

                                                                #region READ/WRITE parameters

                                                                // From here on, 85 values are added in one sequence
                                                                // for both statements. The INSERT adds the short
                                                                // name before them, abgerechnet right after ZimmerNr
                                                                // and the filler at the end, for 88 in total. The
                                                                // UPDATE adds only the WHERE short name at the end,
                                                                // for 86 in total.
                                                                cmd.Parameters.Add("Name", PsqlDbType.Char, 60).Value = tbName.Text;
                                                                cmd.Parameters.Add("Code1", PsqlDbType.Char, 20).Value = tbCode1.Text;
                                                                cmd.Parameters.Add("Code2", PsqlDbType.Char, 20).Value = tbCode2.Text;
                                                                cmd.Parameters.Add("Commis", PsqlDbType.Char).Value = xtbCommis.Text;
                                                                // decimal.Parse throws on empty or non-numeric room
                                                                // text. That exception reaches the outer catch,
                                                                // which rolls back the transaction before any
                                                                // statement has run.
                                                                cmd.Parameters.Add("ZimmerNr", PsqlDbType.Decimal).Value = decimal.Parse(xtbZimmerNr.Text);
                                                                // Only the INSERT lists bdsqlabgerechnet, so this
                                                                // parameter is added only for a new record. Adding
                                                                // it on update would shift every later value by one
                                                                // position.
                                                                if (bNeuanlage)
                                                                    cmd.Parameters.Add("bdsqlabgerechnet", PsqlDbType.Decimal).Value = 1;

                                                                string sWSNR = string.Empty;
                                                                // Item 0 is skipped in this list and in the lists
                                                                // below. If every workstation item from index 1 on
                                                                // is checked, sWSNR stays empty. Only when at least
                                                                // one item is unchecked are the checked keys joined
                                                                // with "/". For example, keys 2 and 5 checked with 3
                                                                // unchecked give "2/5".
                                                                foreach (UltraListViewItem ulvi in ulvWS.Items)
                                                                {
                                                                    // Item 0 of the list is never written. The outer
                                                                    // loop only looks for the first unchecked item, and
                                                                    // the inner loop then walks the whole list again to
                                                                    // collect the checked keys.
                                                                    if (ulvi.Index > 0)
                                                                    {
                                                                        if (ulvi.CheckState == CheckState.Unchecked)
                                                                        {
                                                                            foreach (UltraListViewItem ulvii in ulvWS.Items)
                                                                            {
                                                                                if (ulvii.Index > 0)
                                                                                {
                                                                                    if (ulvii.CheckState == CheckState.Checked)
                                                                                    {
                                                                                        // Each key is followed by "/", and the last one is
                                                                                        // cut off below. If every item after index 0 is
                                                                                        // unchecked, nothing is added and sWSNR stays empty,
                                                                                        // the same value that results when all of them are
                                                                                        // checked.
                                                                                        sWSNR += ulvii.Key + "/";
                                                                                    }
                                                                                }
                                                                            }
                                                                            if (sWSNR.Length > 0)
                                                                                sWSNR = sWSNR.Substring(0, sWSNR.Length - 1);
                                                                            // The list is built once, at the first unchecked
                                                                            // item, so the outer loop ends here.
                                                                            break;
                                                                        }
                                                                    }
                                                                }

                                                                // The joined workstation list is bound to
                                                                // bdsqlerlaubtewsnr with a declared size of 64.
                                                                cmd.Parameters.Add("ErlaubteWSNR", PsqlDbType.Char, 64).Value = sWSNR;
                                                                // Convert.ToInt32 of a bool gives 1 for checked and
                                                                // 0 for unchecked. Every checkbox flag below is
                                                                // stored as this decimal 0 or 1.
                                                                cmd.Parameters.Add("MwStRechnung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbMwStRechnung.Checked);
                                                                // bdsqlpocketpcwsnr always receives an empty string,
                                                                // so an update also overwrites whatever the column
                                                                // held before.
                                                                cmd.Parameters.Add("bdsqlpocketpcwsnr", PsqlDbType.Char).Value = string.Empty;
                                                                // The store number comes from the DataValue of the
                                                                // selected combo item. With no item selected,
                                                                // SelectedItem is null, and the resulting exception
                                                                // is handled by the outer catch, which rolls back.
                                                                cmd.Parameters.Add("LagerNr", PsqlDbType.Decimal).Value = Convert.ToInt32(uComboEditorLager.SelectedItem.DataValue);
                                                                cmd.Parameters.Add("FassungAufLager0", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbFassungAufHL.Checked);
                                                                // FassungAufLager0 and LagerNichtVerändern fill
                                                                // bdsqlfassungaufla0 and bdsqllabestnichtaend, in
                                                                // that order.
                                                                cmd.Parameters.Add("LagerNichtVerändern", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbLagerNichtVeraendern.Checked);
                                                                cmd.Parameters.Add("LagerUmbuchenVorgabe", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbLagerUmbuchenVorgabe.Checked);
                                                                // int.Parse requires whole numbers in both transfer
                                                                // boxes. Empty text throws and ends in the outer
                                                                // catch.
                                                                cmd.Parameters.Add("LagerUmbuchenVon", PsqlDbType.Decimal).Value = int.Parse(xtbLagerUmbuchenVon.Text);
                                                                cmd.Parameters.Add("LagerUmbuchenNach", PsqlDbType.Decimal).Value = int.Parse(xtbLagerUmbuchenNach.Text);
                                                                // This writes CheckedItem.DataValue, while the
                                                                // training-waiter check above compares Value in
                                                                // upper case. sBedienerFuer is refreshed from Value
                                                                // after a successful save.
                                                                cmd.Parameters.Add("BedienerFür", PsqlDbType.Char, 1).Value = uOptionSetBedienerFuer.CheckedItem.DataValue.ToString();
                                                                // The eight Konto flags fill bdsqlbs to bdsqlvw in
                                                                // the listed order, right after BedienerFür has
                                                                // filled bdsqlsond.
                                                                cmd.Parameters.Add("KontoBS", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoBS.Checked);
                                                                cmd.Parameters.Add("KontoPE", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoPE.Checked);
                                                                cmd.Parameters.Add("KontoEV", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoEV.Checked);
                                                                cmd.Parameters.Add("KontoKU", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoKU.Checked);
                                                                cmd.Parameters.Add("KontoAI", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoAI.Checked);
                                                                cmd.Parameters.Add("KontoBR", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoBR.Checked);
                                                                cmd.Parameters.Add("KontoSC", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoSC.Checked);
                                                                cmd.Parameters.Add("KontoVW", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKontoVW.Checked);
                                                                // Unlike the table number below, the fee goes
                                                                // straight into int.Parse, so a group separator in
                                                                // this box makes the parse fail.
                                                                cmd.Parameters.Add("BedEntgelt", PsqlDbType.Decimal).Value = int.Parse(xtbBedEntgelt.Text);
                                                                // The table number is typed with group separators,
                                                                // which are removed before parsing. For example,
                                                                // with "." as separator, "1.200" becomes 1200.
                                                                cmd.Parameters.Add("VoragbeTischNr", PsqlDbType.Decimal).Value = long.Parse(xtbTischvorgabe.Text.Replace(formKABDSQL.sGroupSep, ""));
                                                                // The personnel and drawer numbers go to
                                                                // bdsqlpersonalnr and bdsqlladenr, and both must be
                                                                // whole numbers.
                                                                cmd.Parameters.Add("PersonalNr", PsqlDbType.Decimal).Value = int.Parse(xtbPersonalNr.Text);
                                                                cmd.Parameters.Add("KassenladeNr", PsqlDbType.Decimal).Value = int.Parse(xtbKassenlade.Text);
                                                                // CheckedIndex stores the position of the chosen
                                                                // option, not its value, so reordering the option
                                                                // items changes what the stored numbers mean. The
                                                                // same holds for Rabattart.
                                                                cmd.Parameters.Add("Minusmenge", PsqlDbType.Decimal).Value = Convert.ToInt32(uOptionSetMinusmenge.CheckedIndex);
                                                                // Rabattart stores the checked position of
                                                                // uOptionSetRabatte in bdsqlrabattart. The discount
                                                                // steps themselves are written to kabdrasql later.
                                                                cmd.Parameters.Add("Rabattart", PsqlDbType.Decimal).Value = Convert.ToInt32(uOptionSetRabatte.CheckedIndex);

                                                                cmd.Parameters.Add("Protokollkette", PsqlDbType.Char, 64).Value = string.Empty;
                                                                // Checked keys after item 0 are appended to the
                                                                // parameter value with a trailing "/". The next step
                                                                // removes the last "/", so keys 1 and 4 give "1/4".
                                                                // No checked item leaves the value empty.
                                                                foreach (UltraListViewItem ulvi in ulvProtokoll.Items)
                                                                {
                                                                    if (ulvi.Index > 0)
                                                                    {
                                                                        if (ulvi.CheckState == CheckState.Checked)
                                                                        {
                                                                            // Adding a string to the object Value concatenates
                                                                            // text, because the initial value is a string.
                                                                            cmd.Parameters["Protokollkette"].Value += ulvi.Key + "/";
                                                                        }
                                                                    }
                                                                }
                                                                // Remove with Length - 1 cuts the final "/" only
                                                                // when at least one key was added. An empty chain is
                                                                // kept as it is.
                                                                if (cmd.Parameters["Protokollkette"].Value.ToString() != string.Empty)
                                                                    cmd.Parameters["Protokollkette"].Value = cmd.Parameters["Protokollkette"].Value.ToString().Remove(cmd.Parameters["Protokollkette"].Value.ToString().Length - 1);

                                                                cmd.Parameters.Add("Inventurkette", PsqlDbType.Char, 64).Value = string.Empty;
                                                                // Same joining as the log chain: checked keys from
                                                                // index 1 on, separated by "/", with the final "/"
                                                                // removed below.
                                                                foreach (UltraListViewItem ulvi in ulvInvListe.Items)
                                                                {
                                                                    if (ulvi.Index > 0)
                                                                    {
                                                                        if (ulvi.CheckState == CheckState.Checked)
                                                                        {
                                                                            cmd.Parameters["Inventurkette"].Value += ulvi.Key + "/";
                                                                        }
                                                                    }
                                                                }
                                                                // As with the log chain, the final "/" is removed
                                                                // only from a non-empty chain.
                                                                if (cmd.Parameters["Inventurkette"].Value.ToString() != string.Empty)
                                                                    cmd.Parameters["Inventurkette"].Value = cmd.Parameters["Inventurkette"].Value.ToString().Remove(cmd.Parameters["Inventurkette"].Value.ToString().Length - 1);


                                                                // This flag and the three that follow fill
                                                                // bdsqlketteumsatz0, bdsqltiverschieben,
                                                                // bdsqltigestaltung and bdsqlraumgestaltung in that
                                                                // order.
                                                                cmd.Parameters.Add("ProtokollketteTrotzUmsatz0", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbProtInvKetteBeiUmsatz0.Checked);
                                                                cmd.Parameters.Add("TischVerschieben", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischVerschieben.Checked);
                                                                cmd.Parameters.Add("Tischgestaltung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischgestaltung.Checked);
                                                                cmd.Parameters.Add("Raumgestaltung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRaumgestaltung.Checked);
                                                                // uceRaeume.Value is passed to bdsqlvorgaberaumnr as
                                                                // it is, without any conversion, so the provider
                                                                // receives whatever object the editor holds.
                                                                cmd.Parameters.Add("VorgabeRaumNr", PsqlDbType.Decimal).Value = uceRaeume.Value;
                                                                // Startmodus des Tischplans: 3 mit belegten Tischen, 1 mit Zimmer, sonst 0
                                                                cmd.Parameters.Add("Startmodus", PsqlDbType.Decimal).Value = ucbMitBelTiStarten.Checked ? 3 : Convert.ToInt32(ucbMitZiStarten.Checked);
                                                                // Parameter names do not have to match columns,
                                                                // because only the order counts. For instance,
                                                                // ZugeordneteZimmerAnzeigen goes to
                                                                // bdsqlautotizuordnung and TischplanDrucken goes to
                                                                // bdsqlscreenshot, since those are the next markers
                                                                // in both statements.
                                                                cmd.Parameters.Add("StammgästeAnzeigen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbStammgaeste.Checked);
                                                                cmd.Parameters.Add("ZugeordneteZimmerAnzeigen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbZimmerzuordnung.Checked);
                                                                cmd.Parameters.Add("TischplanDrucken", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischplanDrucken.Checked);
                                                                cmd.Parameters.Add("Tischreservierung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischreservierung.Checked);
                                                                // These six fill bdsqlrekorraendernza to
                                                                // bdsqlsperrestoumbu in order, so RgAusdruckFrueher
                                                                // and RgAusdruckAktuell land in bdsqlrekorransfrueh
                                                                // and bdsqlrekorransheute.
                                                                cmd.Parameters.Add("ReKorrAendernFrueherZA", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgAendernFrueherZA.Checked);
                                                                cmd.Parameters.Add("ReKorrAendernAktuell", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgAendernAktuell.Checked);
                                                                cmd.Parameters.Add("RgAusdruckFrueher", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgAusdruckFrueher.Checked);
                                                                cmd.Parameters.Add("RgAusdruckAktuell", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgAusdruckAktuell.Checked);
                                                                cmd.Parameters.Add("RgStornieren", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgStornieren.Checked);
                                                                cmd.Parameters.Add("ReKorrStornoSperren", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRgAendernStornoSperren.Checked);
                                                                // TischUmbuchen to SammeltischBuchen fill
                                                                // bdsqlumbuti, bdsqlumbutimitbon, bdsqlumbuzi and
                                                                // bdsqlumbuaufsati.
                                                                cmd.Parameters.Add("TischUmbuchen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischUmbuchen.Checked);
                                                                cmd.Parameters.Add("TischUmbuchenBon", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischUmbuchenBon.Checked);
                                                                cmd.Parameters.Add("ZimmerBuchen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbZimmerBuchen.Checked);
                                                                cmd.Parameters.Add("SammeltischBuchen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbSammeltischBuchen.Checked);
                                                                cmd.Parameters.Add("Tischuebergabe", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischuebergabe.Checked);
                                                                cmd.Parameters.Add("Tischuebernahme", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTischuebernahme.Checked);
                                                                // Fassung comes from ucbLagerfassung and fills
                                                                // bdsqlfassung. It is separate from FassungAufLager0
                                                                // earlier in the sequence.
                                                                cmd.Parameters.Add("Fassung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbLagerfassung.Checked);
                                                                cmd.Parameters.Add("Wareneingang", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbWareneingang.Checked);
                                                                cmd.Parameters.Add("LagerUmbuchen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbLagerUmbuchen.Checked);
                                                                // RgAbschliessen fills bdsqlrechnung and
                                                                // SammeltischAbrechnen fills bdsqlabrsatisch.
                                                                // Inserting a flag anywhere in this run shifts every
                                                                // later flag into the next column.
                                                                cmd.Parameters.Add("RgAbschliessen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbRechnung.Checked);
                                                                cmd.Parameters.Add("Zwischenrechnung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbZwischenrechnung.Checked);
                                                                cmd.Parameters.Add("SammeltischAbrechnen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbSammeltischAbrechnen.Checked);
                                                                cmd.Parameters.Add("SBmitZwischenbon", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbSB_ZW_Bon.Checked);
                                                                cmd.Parameters.Add("Maison", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbMaison.Checked);
                                                                cmd.Parameters.Add("NurEigeneTische", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbNurEigeneTische.Checked);
                                                                cmd.Parameters.Add("AlleTischeAbrechnen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbAlleTischeAbrechnen.Checked);
                                                                cmd.Parameters.Add("Kartenwechsel", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKartenwechsel.Checked);
                                                                cmd.Parameters.Add("Sofortkorrektur", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbSofortkorrektur.Checked);
                                                                // OffeneTischeDrucken is stored in
                                                                // bdsqlbelegtetidruck.
                                                                cmd.Parameters.Add("OffeneTischeDrucken", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbOffeneTischeDrucken.Checked);
                                                                cmd.Parameters.Add("Kartei", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbKartei.Checked);
                                                                cmd.Parameters.Add("AdresseingabeUebersicht", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbAdressUebersicht.Checked);
                                                                cmd.Parameters.Add("Umsatzabfrage", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbUmsatzabfrage.Checked);
                                                                cmd.Parameters.Add("Anzahlung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbAnzahlung.Checked);
                                                                // Menubestellung and Terminaljournal go to
                                                                // bdsqlmenuebestuebern and bdsqlccjourn.
                                                                cmd.Parameters.Add("Menubestellung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbMenubestellung.Checked);
                                                                cmd.Parameters.Add("Terminaljournal", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbTerminaljournal.Checked);
                                                                cmd.Parameters.Add("PGM", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbPGM.Checked);
                                                                cmd.Parameters.Add("Preisaenderung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbPreisaenderung.Checked);
                                                                // Schank fills bdsqlschankanabmeld, and the table
                                                                // mode that follows fills bdsqlschanktimode.
                                                                cmd.Parameters.Add("Schank", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbSchank.Checked);
                                                                // No selection in uceSchank gives a null value.
                                                                // Otherwise the stored value is the selected
                                                                // position, not the item value.
                                                                if(uceSchank.SelectedIndex < 0)
                                                                    cmd.Parameters.Add("SchankTischmodus", PsqlDbType.Decimal).Value = null;
                                                                else
                                                                    cmd.Parameters.Add("SchankTischmodus", PsqlDbType.Decimal).Value = Convert.ToInt32(uceSchank.SelectedIndex);
                                                                cmd.Parameters.Add("ChipAufwerten", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbChipAufwerten.Checked);
                                                                cmd.Parameters.Add("ChipLoeschen", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbChipLoeschen.Checked);
                                                                // ChipAendern takes its value from ucbChipNeu and is
                                                                // written to bdsqlchipdat.
                                                                cmd.Parameters.Add("ChipAendern", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbChipNeu.Checked);
                                                                cmd.Parameters.Add("Istbestand", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbIstbestand.Checked);
                                                                // The counter waiter text fills bdsqlkurzschank with
                                                                // a declared size of 2, and the card assignment that
                                                                // follows fills bdsqlkarte with size 4.
                                                                cmd.Parameters.Add("Schankbediener", PsqlDbType.Char, 2).Value = tbSchankbediener.Text;
                                                                // uceKarte.Value is turned into text with ToString.
                                                                // A null Value throws here, and the outer catch
                                                                // handles it.
                                                                cmd.Parameters.Add("Kartenzuordnung", PsqlDbType.Char, 4).Value = uceKarte.Value.ToString();
                                                                // The cash figure is parsed as double, not decimal,
                                                                // before it is bound to a decimal parameter.
                                                                cmd.Parameters.Add("bdheutebarkassiert", PsqlDbType.Decimal).Value = double.Parse(xtbBargeldBestand.Text);
                                                                // These two flags fill bdzeiterfassung and
                                                                // bduebungbondruck, the last shared columns before
                                                                // the statement-specific tail.
                                                                cmd.Parameters.Add("bdzeiterfassung", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbZeiterfassung.Checked);
                                                                cmd.Parameters.Add("bduebungbondruck", PsqlDbType.Decimal).Value = Convert.ToInt32(ucbUebungBondruck.Checked);
                                                                // The last positional value differs between the two
                                                                // statements. The INSERT ends with the filler
                                                                // column, and the UPDATE ends with the WHERE short
                                                                // name.
                                                                if (bNeuanlage)
                                                                    cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
                                                                else
                                                                    cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value = sKurzbez;
                                                                #endregion
                                                                try
                                                                {
                                                                    // The main statement has its own try, so a database
                                                                    // error is classified here rather than in the outer
                                                                    // catch.
                                                                    cmd.ExecuteNonQuery();
                                                                }
                                                                catch (PsqlException PSQLex1)
                                                                {
                                                                    // -4994 on the main INSERT is handled as "short name
                                                                    // already exists". The user is told, the short name
                                                                    // field is cleared and the transaction is rolled
                                                                    // back before returning. Any other error sets
                                                                    // bErrors to false, and the transaction is then
                                                                    // rolled back before returning.
                                                                    if (PSQLex1.Number == -4994)
                                                                    {
                                                                        // The branch does not test bNeuanlage, so the same
                                                                        // error number from the UPDATE is reported with this
                                                                        // message as well.
                                                                        formKABDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Bediener-Kurzbezeichnung bereits vergeben!", MessageBoxButtons.OK);
                                                                        // Only the text box is cleared. sKurzbez keeps the
                                                                        // old value until the next click, which reads the
                                                                        // box again at the start.
                                                                        xtbKurzbez.Text = string.Empty;
                                                                        xtbKurzbez.Focus();
                                                                        try
                                                                        {
                                                                            // Rollback errors are swallowed, so the message
                                                                            // already shown stays the one the user sees and the
                                                                            // return always runs.
                                                                            PSQLtr.Rollback();
                                                                        }
                                                                        catch { }
                                                                        return;
                                                                    }
                                                                    else
                                                                    {
                                                                        // bErrors becomes false, and the shared rollback
                                                                        // below handles the exit, so no area or discount
                                                                        // rows are written after a failed main statement.
                                                                        bErrors = false;
                                                                        formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex1, MessageBoxButtons.OK);
                                                                    }
                                                                }
                                                                catch (Exception ex1)
                                                                {
                                                                    // Non-provider errors from the statement are handled
                                                                    // like provider errors other than -4994.
                                                                    bErrors = false;
                                                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex1, MessageBoxButtons.OK);
                                                                }
                                                                // Both catch paths that cleared bErrors end here.
                                                                // After a successful statement bErrors is still
                                                                // true, and the area rows follow in the same
                                                                // transaction.
                                                                if (!bErrors)
                                                                {
                                                                    try
                                                                    {
                                                                        PSQLtr.Rollback();
                                                                    }
                                                                    catch { }
                                                                    return;
                                                                }
                                                                #endregion
                                                                #region INSERT, UPDATE auf kabdtisql
                                                                // Area rows 1 to 9 map to the controls
                                                                // xtbRevierVon/Bis/Preis plus the row number inside
                                                                // uGroupBoxRevier. A row with both bounds equal to 0
                                                                // is deleted. Any other row is inserted, and if the
                                                                // insert reports -4994 (an existing row), it is
                                                                // updated instead. The rows can therefore be saved
                                                                // the same way for new and existing waiters.
                                                                for (int i = 1; i <= 9; i++)
                                                                {
                                                                    // The boxes are found by name inside
                                                                    // uGroupBoxRevier, so for i = 3 the code reads
                                                                    // xtbRevierVon3 and xtbRevierBis3. Both must parse
                                                                    // to 0 for the delete. 'From' 0 with 'to' 20 inserts
                                                                    // or updates row 3. A name that is not found there
                                                                    // gives no control, and the resulting exception goes
                                                                    // to the outer catch.
                                                                    if (double.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierVon" + i.ToString()]).Text) == 0 && double.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierBis" + i.ToString()]).Text) == 0)
                                                                    {
                                                                        // The delete runs whether or not row i exists. The
                                                                        // number of affected rows is not read, so deleting a
                                                                        // row that is not there is not an error.
                                                                        sSQL = "DELETE kabdtisql WHERE bdtisqlkurz = ? AND bdtisqlzeilennr = ?";
                                                                        cmd.CommandText = sSQL;
                                                                        cmd.Parameters.Clear();
                                                                        cmd.Parameters.Add("bdtisqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                                                        cmd.Parameters.Add("bdtisqlzeilennr", PsqlDbType.Decimal).Value = i;
                                                                        try
                                                                        {
                                                                            cmd.ExecuteNonQuery();
                                                                        }
                                                                        catch (PsqlException PSQLex2)
                                                                        {
                                                                            // A failure here clears bErrors, but the loop goes
                                                                            // on with the next row and the discount loop still
                                                                            // runs, so later statements are still attempted
                                                                            // inside the same transaction.
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex2, MessageBoxButtons.OK);
                                                                        }
                                                                        catch (Exception ex2)
                                                                        {
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex2, MessageBoxButtons.OK);
                                                                        }
                                                                    }
                                                                    else
                                                                    {
                                                                        // The column list ends with the filler column name
                                                                        // from BtrvFiller, so the six placeholders match
                                                                        // five data columns plus the filler.
                                                                        sSQL = "INSERT INTO kabdtisql (bdtisqlkurz, bdtisqlzeilennr, bdtisqltischvon, bdtisqltischbis, bdtisqlpreisebene, " + formKABDSQL.help.BtrvFiller[kahelp.clsKahelp.Table.kabdtisql] + ") VALUES (?, ?, ?, ?, ?, ?) ";
                                                                        cmd.CommandText = sSQL;
                                                                        cmd.Parameters.Clear();
                                                                        // The short name is bound with size 8 in both
                                                                        // child-table inserts, while the deletes and updates
                                                                        // bind it without a size.
                                                                        cmd.Parameters.Add("bdtisqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
                                                                        // The row number i, from 1 to 9, is part of the key
                                                                        // used by the delete and the update. Here it is
                                                                        // passed as a decimal, and elsewhere as the int i.
                                                                        cmd.Parameters.Add("bdtisqlzeilennr", PsqlDbType.Decimal).Value = Convert.ToDecimal(i);
                                                                        cmd.Parameters.Add("bdtisqltischvon", PsqlDbType.Decimal).Value = double.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierVon" + i.ToString()]).Text);
                                                                        cmd.Parameters.Add("bdtisqltischbis", PsqlDbType.Decimal).Value = double.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierBis" + i.ToString()]).Text);
                                                                        // The price level comes from the box named
                                                                        // xtbRevierPreis plus the row number. It is not part
                                                                        // of the range check before the transaction.
                                                                        cmd.Parameters.Add("bdtisqlpreisebene", PsqlDbType.Decimal).Value = double.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierPreis" + i.ToString()]).Text);
                                                                        // The filler column always receives an empty string.
                                                                        cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
                                                                        try
                                                                        {
                                                                            cmd.ExecuteNonQuery();
                                                                        }
                                                                        catch (PsqlException PSQLex3)
                                                                        {
                                                                            // -4994 is the only error number that is turned into
                                                                            // an update. Any other provider error clears
                                                                            // bErrors, and the row is not written.
                                                                            if (PSQLex3.Number == -4994)
                                                                            {
                                                                                // The UPDATE binds the three values first and the
                                                                                // key last, matching the SET and WHERE order. Here
                                                                                // the values are parsed as decimal, while the INSERT
                                                                                // above uses double.
                                                                                sSQL = "UPDATE kabdtisql SET bdtisqltischvon = ?, bdtisqltischbis = ?, bdtisqlpreisebene = ? WHERE bdtisqlkurz = ? AND bdtisqlzeilennr = ?";
                                                                                cmd.CommandText = sSQL;
                                                                                cmd.Parameters.Clear();
                                                                                // The three values are parsed again from the same
                                                                                // boxes, this time as decimal.
                                                                                cmd.Parameters.Add("bdtisqltischvon", PsqlDbType.Decimal).Value = decimal.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierVon" + i.ToString()]).Text);
                                                                                cmd.Parameters.Add("bdtisqltischbis", PsqlDbType.Decimal).Value = decimal.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierBis" + i.ToString()]).Text);
                                                                                cmd.Parameters.Add("bdtisqlpreisebene", PsqlDbType.Decimal).Value = decimal.Parse(((XTextBox.XTextBox)uGroupBoxRevier.Controls["xtbRevierPreis" + i.ToString()]).Text);
                                                                                // The key parameters come after the three values
                                                                                // because the WHERE markers follow the SET markers.
                                                                                cmd.Parameters.Add("bdtisqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                                                                cmd.Parameters.Add("bdtisqlzeilennr", PsqlDbType.Decimal).Value = i;
                                                                                try
                                                                                {
                                                                                    cmd.ExecuteNonQuery();
                                                                                }
                                                                                catch (PsqlException PSQLex4)
                                                                                {
                                                                                    // A failed update clears bErrors, and the loop
                                                                                    // continues with the next row.
                                                                                    bErrors = false;
                                                                                    formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex4, MessageBoxButtons.OK);
                                                                                }
                                                                                catch (Exception ex4)
                                                                                {
                                                                                    bErrors = false;
                                                                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex4, MessageBoxButtons.OK);
                                                                                }
                                                                            }
                                                                            else
                                                                            {
                                                                                bErrors = false;
                                                                                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex3, MessageBoxButtons.OK);
                                                                            }
                                                                        }
                                                                        catch (Exception ex3)
                                                                        {
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex3, MessageBoxButtons.OK);
                                                                        }
                                                                    }
                                                                }
                                                                #endregion
                                                                #region INSERT, UPDATE auf kabdrasql
                                                                // Discount steps 1 to 4 come from xtbRabatt1 to
                                                                // xtbRabatt4. A value of 0 deletes that step's row.
                                                                // Any other value is inserted, or updated when the
                                                                // insert reports -4994. The 0 check uses int.Parse,
                                                                // so the text must be a whole number.
                                                                for (int i = 1; i <= 4; i++)
                                                                {
                                                                    // The step is found by name in uGroupBoxRabatte, so
                                                                    // for i = 2 the code reads xtbRabatt2. "0" deletes
                                                                    // row 2, while "5" inserts or updates row 2 with the
                                                                    // value 5. Text such as "2,5" fails int.Parse and is
                                                                    // rolled back through the outer catch.
                                                                    if (int.Parse(((XTextBox.XTextBox)uGroupBoxRabatte.Controls["xtbRabatt" + i.ToString()]).Text) == 0)
                                                                    {
                                                                        sSQL = "DELETE kabdrasql WHERE bdrasqlkurz = ? AND bdrasqlzeilennr = ?";
                                                                        cmd.CommandText = sSQL;
                                                                        cmd.Parameters.Clear();
                                                                        cmd.Parameters.Add("bdrasqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                                                        cmd.Parameters.Add("bdrasqlzeilennr", PsqlDbType.Decimal).Value = i;
                                                                        try
                                                                        {
                                                                            // As with the areas, deleting a discount row that
                                                                            // does not exist is not treated as an error.
                                                                            cmd.ExecuteNonQuery();
                                                                        }
                                                                        catch (PsqlException PSQLex2)
                                                                        {
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex2, MessageBoxButtons.OK);
                                                                        }
                                                                        catch (Exception ex2)
                                                                        {
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex2, MessageBoxButtons.OK);
                                                                        }
                                                                    }
                                                                    else
                                                                    {
                                                                        // Four placeholders: short name, row number,
                                                                        // discount step and the filler column named by
                                                                        // BtrvFiller.
                                                                        sSQL = "INSERT INTO kabdrasql (bdrasqlkurz, bdrasqlZeilenNr, bdrasqlRabattStaffel, " + formKABDSQL.help.BtrvFiller[kahelp.clsKahelp.Table.kabdrasql] + ") VALUES (?, ?, ?, ?) ";
                                                                        cmd.CommandText = sSQL;
                                                                        cmd.Parameters.Clear();
                                                                        cmd.Parameters.Add("bdrasqlkurz", PsqlDbType.Char, 8).Value = sKurzbez;
                                                                        cmd.Parameters.Add("bdrasqlZeilenNr", PsqlDbType.Decimal).Value = Convert.ToDecimal(i);
                                                                        // The value has already passed int.Parse above, so
                                                                        // decimal.Parse sees a whole number here.
                                                                        cmd.Parameters.Add("bdrasqlRabattStaffel", PsqlDbType.Decimal).Value = decimal.Parse(((XTextBox.XTextBox)uGroupBoxRabatte.Controls["xtbRabatt" + i.ToString()]).Text);
                                                                        cmd.Parameters.Add("Filler", PsqlDbType.Char).Value = string.Empty;
                                                                        try
                                                                        {
                                                                            cmd.ExecuteNonQuery();
                                                                        }
                                                                        catch (PsqlException PSQLex3)
                                                                        {
                                                                            if (PSQLex3.Number == -4994)
                                                                            {
                                                                                // Only the discount value is set. The short name and
                                                                                // row number identify the row and are bound after
                                                                                // the value, in WHERE order.
                                                                                sSQL = "UPDATE kabdrasql SET bdrasqlRabattStaffel = ? WHERE bdrasqlkurz = ? AND bdrasqlZeilenNr = ?";
                                                                                cmd.CommandText = sSQL;
                                                                                cmd.Parameters.Clear();
                                                                                cmd.Parameters.Add("bdrasqlRabattStaffel", PsqlDbType.Decimal).Value = decimal.Parse(((XTextBox.XTextBox)uGroupBoxRabatte.Controls["xtbRabatt" + i.ToString()]).Text);
                                                                                cmd.Parameters.Add("bdrasqlkurz", PsqlDbType.Char).Value = sKurzbez;
                                                                                cmd.Parameters.Add("bdrasqlzeilennr", PsqlDbType.Decimal).Value = i;
                                                                                try
                                                                                {
                                                                                    cmd.ExecuteNonQuery();
                                                                                }
                                                                                catch (PsqlException PSQLex4)
                                                                                {
                                                                                    bErrors = false;
                                                                                    formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex4, MessageBoxButtons.OK);
                                                                                }
                                                                                catch (Exception ex4)
                                                                                {
                                                                                    bErrors = false;
                                                                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex4, MessageBoxButtons.OK);
                                                                                }
                                                                            }
                                                                            else
                                                                            {
                                                                                bErrors = false;
                                                                                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex3, MessageBoxButtons.OK);
                                                                            }
                                                                        }
                                                                        catch (Exception ex3)
                                                                        {
                                                                            bErrors = false;
                                                                            formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex3, MessageBoxButtons.OK);
                                                                        }
                                                                    }
                                                                }
                                                                #endregion
                                                                }
                                                                catch (Exception exParse)
                                                                {
                                                                    // Reached for exceptions that escaped the
                                                                    // per-statement handlers, for example int.Parse on
                                                                    // an empty fee box or a missing combo selection. The
                                                                    // error is shown, the transaction is rolled back,
                                                                    // and the return skips the commit, the save image
                                                                    // and every state change.
                                                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, exParse, MessageBoxButtons.OK);
                                                                    try
                                                                    {
                                                                        // Rollback errors are ignored so that the return
                                                                        // always runs.
                                                                        PSQLtr.Rollback();
                                                                    }
                                                                    catch { }
                                                                    return;
                                                                }
                                                                try
                                                                {
                                                                    // The commit runs even when an earlier statement set
                                                                    // bErrors to false. A failed commit is reported and
                                                                    // followed by a rollback attempt, and an error
                                                                    // during that rollback is ignored. A failed commit
                                                                    // does not set bErrors to false.
                                                                    PSQLtr.Commit();
                                                                }
                                                                catch (PsqlException psqlex)
                                                                {
                                                                    PSQLex = psqlex;
                                                                    formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, PSQLex, MessageBoxButtons.OK);
                                                                    try
                                                                    {
                                                                        PSQLtr.Rollback();
                                                                    }
                                                                    catch { }
                                                                }
                                                                catch (Exception exx)
                                                                {
                                                                    ex = exx;
                                                                    formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                                                                    try
                                                                    {
                                                                        PSQLtr.Rollback();
                                                                    }
                                                                    catch { }
                                                                }
                                                                #region Post-INSERT, Post-UPDATE

                                                                // Shown only when no statement failed. The save
                                                                // image is centred on the form, then pushed back
                                                                // inside the primary screen on each side. For
                                                                // example, on a 1920-pixel-wide screen with a
                                                                // 100-pixel image whose screen X would be 1850, the
                                                                // image's left edge is moved to screen X 1820.
                                                                if (bErrors)
                                                                {
                                                                    // Centres the image in the form. With a form 800
                                                                    // wide and an image 100 wide, Left becomes 400 - 50
                                                                    // = 350.
                                                                    pictureBoxSave.Left = this.Width / 2 - pictureBoxSave.Width / 2;
                                                                    // Top is centred the same way, using the form
                                                                    // height.
                                                                    pictureBoxSave.Top = this.Height / 2 - pictureBoxSave.Height / 2;

                                                                    int iScreenW, iScreenH;

                                                                    // Only the primary screen's size is used for the
                                                                    // bounds checks, so the image is kept within the
                                                                    // primary screen's size even when the form is on
                                                                    // another monitor.
                                                                    iScreenW = Screen.PrimaryScreen.Bounds.Width;
                                                                    iScreenH = Screen.PrimaryScreen.Bounds.Height;

                                                                    if (PointToScreen(pictureBoxSave.Location).X + pictureBoxSave.Width > iScreenW)
                                                                    {
                                                                        pictureBoxSave.Left = this.PointToClient(new Point(iScreenW - pictureBoxSave.Width, 0)).X;
                                                                    }
                                                                    // A form that sits partly past the left edge can put
                                                                    // the image at a negative screen X. The image is
                                                                    // then moved so that its left edge is at screen X 0,
                                                                    // converted back to the form's client coordinates
                                                                    // with PointToClient.
                                                                    if (PointToScreen(pictureBoxSave.Location).X < 0)
                                                                    {
                                                                        pictureBoxSave.Left = this.PointToClient(new Point(0, 0)).X;
                                                                    }
                                                                    // The vertical checks mirror the horizontal ones. On
                                                                    // a 1080-pixel-high screen with a 100-pixel image
                                                                    // whose screen Y would be 1030, 1030 + 100 exceeds
                                                                    // 1080, so the top moves to screen Y 980.
                                                                    if (PointToScreen(pictureBoxSave.Location).Y + pictureBoxSave.Height > iScreenH)
                                                                    {
                                                                        pictureBoxSave.Top = this.PointToClient(new Point(0, iScreenH - pictureBoxSave.Height)).Y;
                                                                    }
                                                                    if (PointToScreen(pictureBoxSave.Location).Y < 0)
                                                                    {
                                                                        pictureBoxSave.Top = this.PointToClient(new Point(0, 0)).Y;
                                                                    }
                                                                    // BringToFront keeps the image above the tab control
                                                                    // and the other controls while it is visible.
                                                                    pictureBoxSave.Visible = true;
                                                                    pictureBoxSave.BringToFront();
                                                                    // DoEvents lets the image paint before the 100 ms
                                                                    // pause, and again after hiding it, because this
                                                                    // handler blocks the UI thread.
                                                                    Application.DoEvents();
                                                                    // Thread.Sleep(100) pauses the UI thread, which
                                                                    // keeps the image on screen for that time without
                                                                    // any timer.
                                                                    Thread.Sleep(100);
                                                                    pictureBoxSave.Visible = false;
                                                                    Application.DoEvents();

                                                                    // Only the first save of a new record takes this
                                                                    // branch. Later saves of the same record run with
                                                                    // bNeuanlage as the form's edit mode sets it.
                                                                    if (bNeuanlage)
                                                                    {
                                                                        // After the first save of a new waiter, the form
                                                                        // switches to edit mode for the same short name, so
                                                                        // that the next save runs the UPDATE branch.
                                                                        formKABDSQL.sNewRow = xtbKurzbez.Text;

                                                                        SetToStatusBearbeiten(xtbKurzbez.Text, false);

                                                                        lblBediener_Text();
                                                                    }
                                                                    // Tells the list form to reload, and stores the
                                                                    // saved 'works for' value so that the
                                                                    // training-waiter check compares against the stored
                                                                    // state next time.
                                                                    formKABDSQL.bRefresh = true;
                                                                    // Stored in upper case because the checks above
                                                                    // compare against "U" after ToUpper.
                                                                    sBedienerFuer = uOptionSetBedienerFuer.Value.ToString().ToUpper();
                                                                }
                                                                #endregion
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            #endregion
                        }
                    }
                }
            }
        }
        #endregion
    }
}
