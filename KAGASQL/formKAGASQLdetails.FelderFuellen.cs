/*
 * Loads one guest master record, keyed by its short name, into the detail form's controls, and
 * handles the motive list, the postcode lookup, card reading and the short-name check.
 * Felder_fuellen first confirms the record through the Btrieve record buffer and then counts its
 * motives, because that count decides how many columns and parameters the main Pervasive SQL query
 * gets. It then reads that query's row into the controls and finally calls
 * XTextBox_alle_formatieren. The command cmd, the reader _dr and the string sSQL are form fields
 * reused by each query, so each step sets CommandText and clears Parameters before executing. The
 * list view handlers share the counter iULVcount, which ulvMotive_Leave resets.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinEditors;
using kalog;

namespace KAGASQL
{
    public partial class formKAGASQLdetails : Form
    {
        // Stammdaten der ausgewählten Kurzbezeichnung in den Eingabefeldern anzeigen
        private void Felder_fuellen(string Kurzbezeichnung)
        {
            // The Btrieve lookup takes its key from the field sKurzbez, while the SQL queries
            // below use the Kurzbezeichnung parameter; a GetEqual status other than 0 means no row
            // with that key was found.
            try
            {
                // Prüfen, ob Datensatz noch vorhanden ist
                formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.kagasql]["gasqlkurz"] =
                    sKurzbez;

                if (!(formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.kagasql].Read(
                    BtLib.Operation.BtrvGetEqual) == 0))
                {
                    // Wenn nicht, Fehlermeldung und zurück
                    formKAGASQL.help.log.Show_MessageBox(
                        clsKalog.enumTabellen.Kagasql,
                        "Datensatz ist nicht mehr vorhanden!",
                        MessageBoxButtons.OK);

                    // When the record is missing, the form is switched via SetToStatusNeu(false)
                    // and bRefresh is set on formKAGASQL; returning here leaves the controls
                    // unfilled.
                    SetToStatusNeu(false);

                    formKAGASQL.bRefresh = true;

                    return;
                }
            }
            catch (BtLib.Exception btrieveException)
            {
                // Both catch blocks report and return, so no SQL query runs when the existence
                // check itself fails.
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(
                    clsKalog.enumTabellen.Kagasql,
                    btrieveException,
                    MessageBoxButtons.OK);
                return;
            }
            catch (System.Exception Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(
                    clsKalog.enumTabellen.Kagasql,
                    Exc,
                    MessageBoxButtons.OK);
                return;
            }

            // Stays 0 when the count query fails or yields no row; the main query then gets no
            // motive columns and only 11 parameters.
            int iMotivAnzahl = 0;

            // Motive zählen
            sSQL = "SELECT COUNT(gamosqlmotiv) FROM kagamosql" + " " +
                "WHERE gamosqlkurz = ?";

            try
            {
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value =
                    Kurzbezeichnung;

                _dr = cmd.ExecuteReader();
                _dr.Read();

                // Read() has already been called, so HasRows guards GetInt32 against an empty
                // result and iMotivAnzahl keeps 0 in that case.
                if (_dr.HasRows)
                {
                    iMotivAnzahl = _dr.GetInt32(0);
                }

                // The reader is closed before the main query reuses _dr and cmd; errors from the
                // count query are only shown, and filling continues with a count of 0.
                _dr.Close();
            }
            catch (PsqlException Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_PSQLException(
                    clsKalog.enumTabellen.Kagasql, Exc,
                    MessageBoxButtons.OK);
            }
            catch (System.Exception Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(
                    clsKalog.enumTabellen.Kagasql,
                    Exc, MessageBoxButtons.OK);
            }

            sSQL = "SELECT RTRIM(kagasql." + this.sSpaltennamen[0, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[1, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[2, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[3, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[4, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[5, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[7, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[9, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[10, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[11, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[12, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[13, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[14, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[15, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[16, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[17, 0] + "), " +
                "RTRIM(" + this.sSpaltennamen[18, 0] + "), " +
                this.sSpaltennamen[20, 0] + ", " +
                "CAST(" + this.sSpaltennamen[22, 0] + " AS BIGINT), " +
                "gasqlverrechnet, " +
                "(SELECT SUM(ketisqlsutisch) FROM kaketisql "+
                    "WHERE ketisqltinr = kagasql.gasqltinrka "+
                    "AND ketisqlke <> '10'), "+
                "(SELECT SUM(ketisqlsutisch) FROM kaketisql "+
                    "WHERE ketisqltinr = kagasql.gasqltinrka "+
                    "AND ketisqlke = '10'), "+
                "RTRIM(" + this.sSpaltennamen[24, 0] + "), " +
                this.sSpaltennamen[25, 0] + ", " +
                this.sSpaltennamen[26, 0] + ", " +
                this.sSpaltennamen[27, 0] + ", " +
                this.sSpaltennamen[28, 0] + ", " +
                this.sSpaltennamen[29, 0] + ", " +
                "CAST(" + this.sSpaltennamen[30, 0] + " AS INTEGER), " +
                "CAST(" + this.sSpaltennamen[31, 0] + " AS BIT), " +
                "CAST(" + this.sSpaltennamen[32, 0] + " AS BIT), " +
                this.sSpaltennamen[33, 0] + ", " +
                this.sSpaltennamen[34, 0] + ", " +
                "CAST((SELECT kagarasql.garasqlrabwg FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 1) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrab FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 1) AS INTEGER), "+
                "CAST((SELECT kagarasql.garasqlrabwg FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 2) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrab FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 2) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrabwg FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 3) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrab FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 3) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrabwg FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 4) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrab FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 4) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrabwg FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 5) AS INTEGER), " +
                "CAST((SELECT kagarasql.garasqlrab FROM kagarasql " +
                "WHERE kagarasql.garasqlkurz = ? AND " +
                "kagarasql.garasqlzeilennr = 5) AS INTEGER), " +
                "ISNULL(kagabemsql.gabemsqlbemerkung, ''), " +
                "gasqlgeburtsdatum, ";

            // SQL-Anweisung um Motive erweitern
            for (int i = 0; i < iMotivAnzahl; i++)
            {
                // Each pass adds one column returning the (i+1)th motive in the order the server
                // returns them: the inner TOP i lists the first i motives and NOT IN excludes
                // them. For i = 0 nothing is excluded and the first motive comes back; for i = 2
                // the first two are skipped and the third is returned. Each column uses two ?
                // parameters.
                sSQL += "(SELECT TOP 1 RTRIM(gamosqlmotiv) FROM kagamosql" + " " +
                    "WHERE gamosqlkurz = ? AND gamosqlmotiv NOT IN (" +
                    "SELECT TOP " + i.ToString() +
                    " gamosqlmotiv FROM kagamosql" + " " +
                    "WHERE kagamosql.gamosqlkurz = ?)), ";
            }

            // Every appended piece ends in ", ", so this strips the trailing comma and space
            // before FROM; with zero motives it removes the one after gasqlgeburtsdatum.
            sSQL = sSQL.Remove(sSQL.Length - 2);

            // The LEFT JOIN keeps the guest row when no kagabemsql remark exists, and ISNULL in
            // the column list turns that missing remark into an empty string.
            sSQL += " FROM kagasql LEFT JOIN kagabemsql ON " +
                "gasqlkurz = gabemsqlkurz " +
                "WHERE gasqlkurz = ?";

            try
            {
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();

                // Variable Parameter halten
                for (int i = 0; i < 11 + iMotivAnzahl * 2; i++)
                {
                    // Placeholders are positional: 10 in the discount subqueries, 2 per motive
                    // column and 1 in the final WHERE, so 11 + 2n parameters are needed; with 3
                    // motives that is 17. All carry the same short name, so only their names
                    // differ.
                    cmd.Parameters.Add("KurzBez" + i.ToString(),
                        PsqlDbType.Char).Value = Kurzbezeichnung;
                }

                _dr = cmd.ExecuteReader();

                // The WHERE on gasqlkurz targets a single guest; every row returned writes into
                // the same controls.
                while (_dr.Read())
                {
                    xtbKurzbez.Text = _dr.GetString(0);

                    // Salutation items are matched by the text of their DataValue; if none
                    // matches, the combo keeps whatever it showed before.
                    foreach(ValueListItem item in uComboEditorAnrede.Items)
                    {
                        if(item.DataValue.ToString() == _dr.GetString(1))
                        {
                            uComboEditorAnrede.SelectedItem = item;
                            break;
                        }
                    }

                    foreach(ValueListItem item in uComboEditorTitel.Items)
                    {
                        // Items without a DataValue are skipped because calling ToString on null
                        // would throw.
                        if(item.DataValue == null)
                            continue;

                        if(item.DataValue.ToString() == _dr.GetString(2))
                        {
                            uComboEditorTitel.SelectedItem = item;
                            break;
                        }
                    }

                    tbNachname.Text = _dr.GetString(3);
                    tbVorname.Text = _dr.GetString(4);

                    // Name unter Grid anzeigen
                    lblGast.Text = xtbKurzbez.Text + " - " + tbVorname.Text;

                    // Builds "KB - Vorname Nachname"; with an empty first name the separating
                    // space is left out, giving "KB - Nachname".
                    if (tbVorname.Text != string.Empty)
                        lblGast.Text += " ";

                    lblGast.Text += tbNachname.Text;

                    tbName2.Text = _dr.GetString(5);
                    tbAdresse.Text = _dr.GetString(6);
                    tbPostfach.Text = _dr.GetString(7);

                    foreach(ValueListItem item in uComboEditorStaat.Items)
                    {
                        // The country combo is matched on the item's display text, not on
                        // DataValue as with salutation and title.
                        if(item.ToString() == _dr.GetString(8))
                        {
                            uComboEditorStaat.SelectedItem = item;
                            break;
                        }
                    }

                    xtbPLZ.Text = _dr.GetString(9);
                    tbOrt.Text = _dr.GetString(10);
                    tbTelefon.Text = _dr.GetString(11);
                    tbFax.Text = _dr.GetString(12);
                    tbEmail.Text = _dr.GetString(13);
                    tbKundenNr.Text = _dr.GetString(14);
                    tbUID.Text = _dr.GetString(15);
                    tbBemerkung.Text = _dr.GetString(16);

                    // NULL numeric columns are shown as "0" rather than as an empty field.
                    if (_dr.IsDBNull(17))
                        xtbKonto.Text = "0";
                    else
                        xtbKonto.Text = _dr.GetValue(17).ToString();

                    if (_dr.IsDBNull(18))
                    {
                        xtbSammeltisch.Text = "0";
                    }
                    else
                    {
                        xtbSammeltisch.Text = _dr.GetValue(18).ToString();
                        // decSammeltisch is only updated when column 18 has a value; for NULL it
                        // keeps its previous value while the text box shows "0".
                        decSammeltisch =
                            Convert.ToDecimal(_dr.GetValue(18));
                    }

                    // NULL amounts appear as 0.00; other amounts get two decimals and group
                    // separators of the current culture, e.g. 1234.5 becomes 1,234.50 with English
                    // separators.
                    if (_dr.IsDBNull(19))
                        ulblBisherVerrechnet.Text = string.Format(
                            "{0:0.00}", 0);
                    else
                        ulblBisherVerrechnet.Text = string.Format(
                            "{0:#,##0.00}",
                            _dr.GetValue(19));

                    if (_dr.IsDBNull(20))
                        ulblSaldoTisch.Text = string.Format(
                            "{0:0.00}", 0);
                    else
                        ulblSaldoTisch.Text = string.Format(
                            "{0:#,##0.00}", _dr.GetValue(20));

                    if (_dr.IsDBNull(21))
                        ulblSaldoSammeltisch.Text = string.Format(
                            "{0:0.00}", 0);
                    else
                        ulblSaldoSammeltisch.Text = string.Format(
                            "{0:#,##0.00}",
                            _dr.GetValue(21));

                    tbChipNr.Text = _dr.GetString(22);

                    if (_dr.IsDBNull(23))
                        xtbChipAuf.Text = "0";
                    else
                        xtbChipAuf.Text = _dr.GetValue(23).ToString();

                    if (_dr.IsDBNull(24))
                        xtbChipAb.Text = "0";
                    else
                        xtbChipAb.Text = _dr.GetValue(24).ToString();

                    if (_dr.IsDBNull(25))
                        xtbPreisebene.Text = "0";
                    else
                        xtbPreisebene.Text = _dr.GetValue(25).ToString();

                    if (_dr.IsDBNull(26))
                        xtbMwStEbene.Text = "0";
                    else
                        xtbMwStEbene.Text = _dr.GetValue(26).ToString();

                    if (_dr.IsDBNull(27))
                        xtbRabBetrag.Text = "0";
                    else
                        xtbRabBetrag.Text = _dr.GetValue(27).ToString();

                    if (_dr.IsDBNull(28))
                        xtbRabStandard.Text = "0";
                    else
                        xtbRabStandard.Text = _dr.GetValue(28).ToString();

                    // The casts to BIT in the query (columns 29 and 30) let GetBoolean read these
                    // flags directly.
                    ucbStammgast.Checked = _dr.GetBoolean(29);
                    ucbGesperrt.Checked = _dr.GetBoolean(30);

                    if (_dr.IsDBNull(31))
                        xtbAkontoAb.Text = "0";
                    else
                        xtbAkontoAb.Text = _dr.GetValue(31).ToString();

                    if (_dr.IsDBNull(32))
                        xtbAkontoRahmen.Text = "0";
                    else
                        xtbAkontoRahmen.Text = _dr.GetValue(32).ToString();

                    // The goods group value is put straight into the combo; if the editor ends up
                    // without a value, entry 0 is selected, and the paired discount shows "0" for
                    // NULL.
                    uComboEditorWG1.Value = _dr.GetValue(33);
                    if (uComboEditorWG1.Value == null)
                        uComboEditorWG1.SelectedIndex = 0;

                    if (_dr.IsDBNull(34))
                        xtbRab1.Text = "0";
                    else
                        xtbRab1.Text = _dr.GetValue(34).ToString();

                    uComboEditorWG2.Value = _dr.GetValue(35);
                    if (uComboEditorWG2.Value == null)
                        uComboEditorWG2.SelectedIndex = 0;

                    if (_dr.IsDBNull(36))
                        xtbRab2.Text = "0";
                    else
                        xtbRab2.Text = _dr.GetValue(36).ToString();

                    uComboEditorWG3.Value = _dr.GetValue(37);
                    if (uComboEditorWG3.Value == null)
                        uComboEditorWG3.SelectedIndex = 0;

                    if (_dr.IsDBNull(38))
                        xtbRab3.Text = "0";
                    else
                        xtbRab3.Text = _dr.GetValue(38).ToString();

                    uComboEditorWG4.Value = _dr.GetValue(39);
                    if (uComboEditorWG4.Value == null)
                        uComboEditorWG4.SelectedIndex = 0;

                    if (_dr.IsDBNull(40))
                        xtbRab4.Text = "0";
                    else
                        xtbRab4.Text = _dr.GetValue(40).ToString();

                    uComboEditorWG5.Value = _dr.GetValue(41);
                    if (uComboEditorWG5.Value == null)
                        uComboEditorWG5.SelectedIndex = 0;

                    if (_dr.IsDBNull(42))
                        xtbRab5.Text = "0";
                    else
                        xtbRab5.Text = _dr.GetValue(42).ToString();

                    // Column 43 comes through ISNULL, so it holds at least an empty string.
                    ultraTextEditor1.Text = _dr.GetString(43);

                    // The birth date is read as a yyyyMMdd number: 19850312 becomes 12 March 1985,
                    // while 0 or any negative value clears the date editor; ParseExact with a null
                    // provider uses the current culture.
                    if (Convert.ToInt32(_dr.GetValue(44)) > 0)
                        udtGebDatum.DateTime =
                            DateTime.ParseExact(_dr.GetValue(44).ToString(),
                            "yyyyMMdd", null);
                    else
                        udtGebDatum.Value = null;

                    // All motives are unchecked first so checks from a previously shown guest do
                    // not remain.
                    ulvMotive.Items.SetCheckState(CheckState.Unchecked);

                    for (int i = 0; i < iMotivAnzahl; i++)
                    {
                        try
                        {
                            // List items are looked up by key using the motive text; a failure for
                            // one motive is ignored so the remaining motives are still checked.
                            ulvMotive.Items[_dr.GetValue(45 + i).ToString()].
                                CheckState = CheckState.Checked;
                        }
                        catch { }
                    }
                }
            }
            catch (PsqlException Exc)
            {
                // Errors in the main query are only shown; controls filled before the error keep
                // their new values.
                formKAGASQL.help.log.Show_MessageBox_PSQLException(
                    clsKalog.enumTabellen.Kagasql, Exc,
                    MessageBoxButtons.OK);
            }
            catch (System.Exception Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(
                    clsKalog.enumTabellen.Kagasql,
                    Exc, MessageBoxButtons.OK);
            }
            finally
            {
                // Runs after success or failure: closes the reader so cmd can be reused and
                // formats the XTextBoxes.
                _dr.Close();
                XTextBox_alle_formatieren();
            }
        }

        // Durch alle Controls gehen und XTextboxen formatieren
        private void XTextBox_alle_formatieren()
        {
            // XTextBoxes are reached only on a tab page, or inside a group box on a tab page, of a
            // tab control placed directly on the form; boxes at any other depth are not formatted.
            foreach(Control control in Controls)
            {
                if(control is Infragistics.Win.UltraWinTabControl.UltraTabControl)
                {
                    foreach(Control control2 in control.Controls)
                    {
                        if(control2 is Infragistics.Win.UltraWinTabControl.UltraTabPageControl)
                        {
                            foreach(Control control3 in control2.Controls)
                            {
                                if(control3 is Infragistics.Win.Misc.UltraGroupBox)
                                {
                                    foreach(Control control4 in control3.Controls)
                                    {
                                        if(control4 is XTextBox.XTextBox)
                                        {
                                            (control4 as XTextBox.XTextBox).FormateXTextBox();
                                        }
                                    }
                                }
                                else
                                {
                                    if(control3 is XTextBox.XTextBox)
                                    {
                                        (control3 as XTextBox.XTextBox).FormateXTextBox();
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        // Motiv anklicken und abhaken
        private void ulvMotive_ItemActivating(
            object sender,
            Infragistics.Win.UltraWinListView.ItemActivatingEventArgs e)
        {
            // Double Activating abfangen
            if (iULVcount > 0)
            {
                // While iULVcount is 0 the activation is only counted; every later one toggles the
                // item's check state. After leaving and re-entering the list, the first activation
                // changes nothing and the second flips the item.
                if(e.Item.CheckState == CheckState.Checked)
                    e.Item.CheckState = CheckState.Unchecked;
                else
                    e.Item.CheckState = CheckState.Checked;
            }

            iULVcount++;
            // Cancelling suppresses the list view's own activation, so only the toggle above
            // changes the item.
            e.Cancel = true;
        }

        /// <summary>
        /// Resetting to 0 makes the first activation after the list is entered again be swallowed
        /// once more.
        /// </summary>
        private void ulvMotive_Leave(object sender, EventArgs e)
        {
            // Double Activating zurücksetzen
            iULVcount = 0;
        }

        // Kurzbezeichnung überprüfen
        private void KurzBez_pruefen()
        {
            string sKurzBez;

            // The check runs only while a new record is being created and a short name has been
            // entered.
            if (bNeuanlage == false) return;
            if (xtbKurzbez.Text == string.Empty) return;

            sKurzBez = xtbKurzbez.Text;

            // Prüfen, ob Kurzbezeichung bereits vergeben ist
            try
            {
                formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.kagasql]["gasqlkurz"] =
                    sKurzBez;

                // Status 0 from GetEqual means a record with this key already exists; any other
                // status is taken as a free short name and nothing happens.
                int iStatus = formKAGASQL.help.BtrvRec[
                            kahelp.clsKahelp.Table.kagasql].Read(
                            BtLib.Operation.BtrvGetEqual);

                if (iStatus == 0)
                {
                    // Fehlermeldung
                    formKAGASQL.help.log.Show_MessageBox(
                        clsKalog.enumTabellen.Kagasql,
                        "Kurzbezeichnung " + sKurzBez +
                        " ist bereits vergeben!",
                        MessageBoxButtons.OK);

                    // The taken short name is cleared and focus returned so another one can be
                    // typed.
                    xtbKurzbez.Text = string.Empty;
                    xtbKurzbez.Focus();
                }
            }
            catch (BtLib.Exception Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(
                    clsKalog.enumTabellen.Kagasql, Exc,
                    MessageBoxButtons.OK);
            }
            catch (System.Exception Exc)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(
                    clsKalog.enumTabellen.Kagasql, Exc,
                    MessageBoxButtons.OK);
            }
        }

        // Postleitzahl/Ort auswählen
        private void btnOrt_Click(object sender, EventArgs e)
        {
            // The handler also serves text boxes; the exact type check (GetType, so other TextBox
            // subclasses do not match) opens the dialog from a text box only while PLZ or Ort is
            // empty, whereas a button click always opens it.
            if (sender.GetType() == typeof(TextBox) ||
                sender.GetType() == typeof(XTextBox.XTextBox))
            {
                if (xtbPLZ.Text != string.Empty &&
                    tbOrt.Text != string.Empty)
                {
                    return;
                }
            }

            string strStaat = string.Empty;
            if (uComboEditorStaat.SelectedItem != null)
            {
                strStaat = uComboEditorStaat.SelectedItem.ToString();
            }

            string strPLZ = xtbPLZ.Text;
            string strOrt = tbOrt.Text;

            // The current country, postcode and place are passed in as starting values for the
            // lookup.
            formKAGASQLauswahlOrt f = new formKAGASQLauswahlOrt(_form,
                strStaat, strPLZ, strOrt);
            f.ShowDialog();

            // Nothing changes unless a place was picked in the dialog.
            if (f.bOrtAusgewaehlt == false) return;

            // The country is matched by display text; with no match the combo keeps its selection,
            // but PLZ and Ort are still overwritten.
            foreach(ValueListItem item in uComboEditorStaat.Items)
            {
                if(item.ToString() == f.sStaat)
                {
                    uComboEditorStaat.SelectedItem = item;
                    break;
                }
            }

            xtbPLZ.Text = f.sPLZ;
            tbOrt.Text = f.sOrt;
        }

        private void btnOrdercard_Click(object sender, EventArgs e)
        {
            // Ordercard lesen
            _form.formOrdercard =
                new Ordercard.frmOrdercard(
                    _form.iOrdercardCOM.ToString(),
                    _form.iOrdercardBaud);
            // The reader form gets the COM port number as a string and the baud rate from _form;
            // only OK copies the read card ID into the chip number, and the reference is dropped
            // afterwards either way.
            if (_form.formOrdercard.ShowDialog() == DialogResult.OK)
            {
                tbChipNr.Text = _form.formOrdercard.OrderCardIDNum.ToString();
            }

            _form.formOrdercard = null;
        }

        private void btnChipdetails_Click(object sender, EventArgs e)
        {
            // The chip form is placed over this form at the same position and size.
            _form._formKacd.Location = this.Location;
            _form._formKacd.Size = this.Size;

            try
            {
                // An empty chip number is passed as 0; a non-numeric one makes long.Parse throw,
                // and the catch also takes any exception from form_show, showing the same message
                // and returning before the resize.
                _form._formKacd.form_show(KACDSQL.formKACDSQL.AufrufAus.FormKAGASQL,
                    tbChipNr.Text == string.Empty ? 0 : long.Parse(tbChipNr.Text));
            }
            catch
            {
                formKAGASQL.help.log.Show_MessageBox(
                    clsKalog.enumTabellen.Kagasql, 
                    "ChipNr muss numerisch sein", 
                    MessageBoxButtons.OK);

                tbChipNr.Focus();

                return;
            }

            this.Resize_Nach_ShowDialog(_form._formKacd);

            // A chip number above 0 from the chip form is used only if ChipNrBereitsVergeben
            // reports it as free; otherwise the field is cleared.
            if (_form._formKacd.ChipNr > 0)
            {
                if (ChipNrBereitsVergeben(_form._formKacd.ChipNr))
                    tbChipNr.Text = string.Empty;
                else 
                    tbChipNr.Text = _form._formKacd.ChipNr.ToString();

                tbChipNr.Focus();
            }
        }
    }
}
