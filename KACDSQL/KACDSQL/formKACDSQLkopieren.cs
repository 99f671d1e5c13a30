/*
 * Copies one chip's Chipdetail record, together with its Chipdetailar work records, onto every
 * chip number in a range the user enters. The OK handler checks the range, rereads the source,
 * locks it, and then handles each target number in turn. For each target it rereads the source
 * into the shared formKACDSQL.help buffer, resets some fields, and inserts the record. A target
 * that already exists is counted as skipped and gets no work rows. The text box handlers select
 * the whole entry on keyboard focus, on the first click and on PageUp/PageDown.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

using BtLib;
using kahelp;

namespace KACDSQL
{
    public partial class formKACDSQLkopieren : Form
    {
        private string sSQL;
        private PsqlCommand cmd;
        private PsqlDataReader _dr;
        /// <summary>
        /// Source chip number, fixed by the constructor and used for every reread, lock and unlock.
        /// </summary>
        private long i64ChipNr = 0;
        /// <summary>
        /// Set by keyboard entry or the first mouse-up so later clicks keep the caret; cleared on
        /// Leave.
        /// </summary>
        private bool bAlreadyFocused = false;

        /// <summary>
        /// Set true when the source record is gone and after a copy run, for the caller to read.
        /// </summary>
        public bool bRefresh = false;


        /// <summary>
        /// Takes the parent form's command object and the source chip number, which also goes into
        /// the heading label.
        /// </summary>
        public formKACDSQLkopieren(formKACDSQL _form, long ChipNr)
        {
            cmd = _form.cmd;
            i64ChipNr = ChipNr;
            InitializeComponent();
            ulblKopieren.Text = "Chip " + ChipNr.ToString() + " kopieren auf:";
        }

        private void formKACDSQLkopieren_Load(object sender, EventArgs e)
        {
            XTextBox_alle_formatieren();
        }

        /// <summary>
        /// Walks only the form's direct Controls, so it reaches both chip boxes, which sit directly
        /// on the form.
        /// </summary>
        private void XTextBox_alle_formatieren()
        {
            foreach (Control control in Controls)
            {
                if (control is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)control).FormateXTextBox();
                }
            }
        }

        /// <summary>
        /// Group separators are stripped before long.Parse, so "1.000" with "." as separator parses
        /// as 1000.
        /// </summary>
        private void ubtnOK_Click(object sender, EventArgs e)
        {
            // von-Chip leer?
            if (long.Parse(xtbChipVon.Text.Replace(formKACDSQL.sGroupSep, "")) == 0)
            {
                xtbChipVon.Focus();
                return;
            }
            // bis-Chip vor-Chip?
            if (long.Parse(xtbChipBis.Text.Replace(formKACDSQL.sGroupSep, "")) < long.Parse(xtbChipVon.Text.Replace(formKACDSQL.sGroupSep, "")))
            {
                xtbChipBis.Focus();
                return;
            }

            //Chip einlesen
            formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdnr"] = i64ChipNr;
            // Any non-zero status counts as "record gone": the form shows a message, sets bRefresh
            // and closes without copying.
            if (formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail].Read(BtLib.Operation.GetEqual) != 0)
            {
                formKACDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Kassendaten, "Datensatz ist nicht mehr vorhanden!", MessageBoxButtons.OK);
                this.bRefresh = true;
                this.Close();
                return;
            }

            //Chip locken
            if (!formKACDSQL.help.kalock.Try_insert_lock(i64ChipNr.ToString(),
                kalock.clsKalock.enumTabellen.Chipdetail, true))
                return;

            // kopieren
            long iAnzZuKopieren = long.Parse(xtbChipBis.Text.Replace(formKACDSQL.sGroupSep, "")) - long.Parse(xtbChipVon.Text.Replace(formKACDSQL.sGroupSep, "")) + 1;
            // With From 100 and To 104, the count to copy is 104 - 100 + 1 = 5.
            long iAnzKopiert = 0;
            long iAnzGeskippt = 0;

            // The threshold starts at one Step (5 percent) and rises by Step each time it is
            // reached. With 40 chips, the second chip reaches 5 percent and advances the bar once.
            // DoEvents lets it repaint during the loop.
            int iProgBarStep = ultraProgressBar1.Step;
            int iProzAbgearbeitet = 0;
            ultraProgressBar1.Visible = true;

            // The upper bound is parsed again from the text box on every pass.
            for (long i64Chip = long.Parse(xtbChipVon.Text.Replace(formKACDSQL.sGroupSep, "")); i64Chip <= long.Parse(xtbChipBis.Text.Replace(formKACDSQL.sGroupSep, "")); i64Chip++)
            {
                try
                {
                    // Chip einlesen
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdnr"] = i64ChipNr;
                    // The shared buffer still holds the previous target's changes, so the source
                    // is read again before each copy; the read status is not checked.
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail].Read(BtLib.Operation.GetEqual);
                    // neuen chip schreiben
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdnr"] = i64Chip;
                    // The copy starts with balance and last consumption credit at zero and the
                    // marketing export flag at 1.
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdsaldo"] = 0;
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdexportmarketing"] = 1;
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail]["cdletztekonsumguth"] = 0;

                    Int16 iRes = formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetail].Write(BtLib.Operation.Insert);
                    // This counter is raised before the status check, so skipped targets also move
                    // the progress bar.
                    iAnzKopiert++;
                    iProzAbgearbeitet = Convert.ToInt32(((double)iAnzKopiert / iAnzZuKopieren) * 100);
                    if (iProzAbgearbeitet >= iProgBarStep)
                    {
                        ultraProgressBar1.PerformStep();
                        iProgBarStep = iProgBarStep + ultraProgressBar1.Step;
                        Application.DoEvents();
                    }

                    // wenn satz schon vorhanden, dann skip und weitermachen
                    if (iRes != 0)
                    {
                        // Any non-zero insert status is treated as "already exists"; no work rows
                        // are copied for that target.
                        iAnzGeskippt++;
                        continue;
                    }

                    // arbeitsdaten lesen
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"] = i64ChipNr;
                    formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarzeilennr"] = 1;
                    iRes = formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar].Read(BtLib.Operation.GetGreaterOrEqual);
                    while (iRes == 0
                        && Convert.ToInt64(formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"]) == i64ChipNr)
                    {
                        // arbeitsdaten schreiben
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"] = i64Chip;
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar].Write(BtLib.Operation.Insert);
                        // nächsten arbeitsdatensatz des quell-chips lesen
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"] = i64ChipNr;
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarzeilennr"] = Convert.ToInt32(formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarzeilennr"]) + 1;
                        iRes = formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar].Read(BtLib.Operation.GetGreaterOrEqual);
                    }

                    // arbeitsdatensätze 1 bis 5 kopieren, soweit vorhanden
                    for (int i = 1; i <= 5; i++)
                    {
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"] = i64ChipNr;
                        formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarzeilennr"] = i;

                        iRes = formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar].Read(BtLib.Operation.GetEqual);
                        if (iRes == 0)
                        {
                            formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar]["cdarnr"] = i64Chip;
                            formKACDSQL.help.BtrvRec[kahelp.clsKahelp.Table.Chipdetailar].Write(BtLib.Operation.Insert);
                        }
                    }


                }
                catch (BtLib.Exception btEx)
                {
                    // Errors are shown per chip and the loop moves on to the next number.
                    formKACDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Kassendaten, btEx, MessageBoxButtons.OK);
                }
                catch (System.Exception ex)
                {
                    formKACDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Kassendaten, ex, MessageBoxButtons.OK);
                }
            }

            // eigenen Chip unlocken
            formKACDSQL.help.kalock.Delete_lock(i64ChipNr.ToString(), kalock.clsKalock.enumTabellen.Chipdetail);
            this.bRefresh = true;

            ultraProgressBar1.Value = ultraProgressBar1.Maximum;

            // With 5 requested and 2 skipped, the message reads "3 Datensätze eingefügt", then "2
            // Datensätze übersprungen (bereits vorhanden)".
            long iEingefuegt = iAnzZuKopieren - iAnzGeskippt;
            string sMessage = string.Empty;
            if (iEingefuegt == 1)
                sMessage = iEingefuegt.ToString() + " Datensatz eingefügt";
            else
                sMessage = iEingefuegt.ToString() + " Datensätze eingefügt";
            if (iAnzGeskippt == 1)
                sMessage = sMessage + "\n" + iAnzGeskippt.ToString() + " Datensatz übersprungen (bereits vorhanden)";
            if (iAnzGeskippt > 1)
                sMessage = sMessage + "\n" + iAnzGeskippt.ToString() + " Datensätze übersprungen (bereits vorhanden)";
            formKACDSQL.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Kassendaten, sMessage, MessageBoxButtons.OK);

            ultraProgressBar1.Value = 0;
            ultraProgressBar1.Visible = false;
        }

        /// <summary>
        /// Enter formats both boxes before running the OK handler, the same path as a button click.
        /// </summary>
        private void tb_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == (int)Keys.Enter)
            {
                this.XTextBox_alle_formatieren();
                ubtnOK_Click(new object(), new EventArgs());
            }
        }

        private void textBox_Leave(object sender, EventArgs e)
        {
            bAlreadyFocused = false;
        }

        /// <summary>
        /// No mouse button is down, so focus came from the keyboard and the whole text is selected.
        /// </summary>
        private void textBox_Enter(object sender, EventArgs e)
        {
            //if we got focus because user clicked, do nothing
            if(Form.MouseButtons == MouseButtons.None)
            {
                ((TextBox)sender).SelectAll();
                bAlreadyFocused = true;
            }
        }

        private void textBox_MouseUp(object sender, MouseEventArgs e)
        {
            // On the first mouse-up after a click, all text is selected unless the user already
            // dragged a selection.
            if (!bAlreadyFocused && ((TextBox)sender).SelectionLength == 0)
            {
                bAlreadyFocused = true;
                ((TextBox)sender).SelectAll();
            }
        }

        private void textBox_KeyUp(object sender, KeyEventArgs e)
        {
            // In the Keys enum this range covers only PageUp and PageDown.
            if ((e.KeyValue >= (int)Keys.PageUp) && (e.KeyValue <= (int)Keys.PageDown))
            {
                ((TextBox)sender).SelectAll();
            }
        }
    }
}
