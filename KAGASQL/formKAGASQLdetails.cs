/*
 * A detail dialog for one record of the kagasql table, opened by formKAGASQL through form_show. An
 * empty key opens it in new-entry mode; any other key opens it in edit mode. It borrows the
 * parent's database command, its column-name array and its save picture box, so it has no
 * connection of its own. Each call to form_show first fills the selection lists, then sets the
 * mode, then shows the window modally. Moving between modes locks and unlocks records through
 * kalock. In new-entry mode it also proposes a free Sammeltisch number by probing Btrieve records.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinListView;

using BtLib;
using Pervasive.Data.SqlClient;

using kahelp;
using kalock;
using kalog;
using KACDSQL;

namespace KAGASQL
{
    public partial class formKAGASQLdetails : Form
    {
        /// <summary>
        /// Key of the record on display; empty in new-entry mode. SetToStatusBearbeiten sets it,
        /// SetToStatusNeu clears it, and it is the key used for the kalock calls.
        /// </summary>
        private string sKurzbez = string.Empty;
        /// <summary>
        /// True while a new record is being entered, false while an existing one is edited.
        /// </summary>
        private bool bNeuanlage = false;
        private string sSQL;
        /// <summary>
        /// The same command object as the parent form's. Every query here overwrites its
        /// CommandText and clears its Parameters, so the parent must not rely on their previous
        /// values after this form has run a query.
        /// </summary>
        private PsqlCommand cmd;
        /// <summary>
        /// Each reader is closed before the next ExecuteReader on the shared command.
        /// </summary>
        private PsqlDataReader _dr;
        /// <summary>
        /// Status of the last Btrieve Read. In SammeltischVergeben a non-zero value means no record
        /// matched the key.
        /// </summary>
        private short retval;
        private int iULVcount = 0;
        private formKAGASQL _form;
        /// <summary>
        /// Refers to the array held in formKAGASQL's static field; it is not a copy.
        /// </summary>
        private string[,] sSpaltennamen;
        /// <summary>
        /// Reset to 0 whenever the form switches to new-entry mode.
        /// </summary>
        private decimal decSammeltisch = 0;
        private bool bAlreadyFocused;

        /// <summary>
        /// Taken from formKAGASQL's static field and placed on this form in form_show.
        /// </summary>
        private System.Windows.Forms.PictureBox pictureBoxSave = null;

        private Infragistics.Win.Misc.UltraButton ubtnVor;
        private Infragistics.Win.Misc.UltraButton ubtnZurueck;
        private Infragistics.Win.Misc.UltraButton uBtnSchliessen;
        private Infragistics.Win.Misc.UltraButton uBtnSpeichern;
        private Infragistics.Win.Misc.UltraLabel ultraLabel38;
        private Infragistics.Win.Misc.UltraButton ubtnNeu;
        private Infragistics.Win.UltraWinTabControl.UltraTabControl ultraTabControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel19;
        private XTextBox.XTextBox xtbKurzbez;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxVerrechnungsdaten;
        private Infragistics.Win.Misc.UltraLabel ulblSaldoSammeltisch;
        private Infragistics.Win.Misc.UltraLabel ulblSaldoTisch;
        private Infragistics.Win.Misc.UltraLabel ulblBisherVerrechnet;
        private XTextBox.XTextBox xtbSammeltisch;
        private Infragistics.Win.Misc.UltraLabel ulblChipSaldo;
        private XTextBox.XTextBox xtbChipAb;
        private XTextBox.XTextBox xtbChipAuf;
        private System.Windows.Forms.TextBox tbChipNr;
        private XTextBox.XTextBox xtbKonto;
        private Infragistics.Win.Misc.UltraLabel ultraLabel35;
        private Infragistics.Win.Misc.UltraLabel ultraLabel34;
        private Infragistics.Win.Misc.UltraLabel ultraLabel33;
        private Infragistics.Win.Misc.UltraLabel ultraLabel32;
        private Infragistics.Win.Misc.UltraLabel ultraLabel31;
        private Infragistics.Win.Misc.UltraLabel ultraLabel29;
        private Infragistics.Win.Misc.UltraLabel ultraLabel28;
        private Infragistics.Win.Misc.UltraLabel ultraLabel27;
        private Infragistics.Win.Misc.UltraLabel ultraLabel30;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxRabatt;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorWG1;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorWG5;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorWG4;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorWG3;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorWG2;
        private XTextBox.XTextBox xtbRab5;
        private XTextBox.XTextBox xtbRab4;
        private XTextBox.XTextBox xtbRab3;
        private XTextBox.XTextBox xtbRab2;
        private XTextBox.XTextBox xtbRab1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel22;
        private XTextBox.XTextBox xtbRabStandard;
        private Infragistics.Win.Misc.UltraLabel ultraLabel21;
        private XTextBox.XTextBox xtbRabBetrag;
        private Infragistics.Win.Misc.UltraLabel ultraLabel18;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorTitel;
        private System.Windows.Forms.TextBox tbOrt;
        private System.Windows.Forms.TextBox tbAdresse;
        private System.Windows.Forms.TextBox tbName2;
        private System.Windows.Forms.TextBox tbVorname;
        private Infragistics.Win.Misc.UltraLabel ultraLabel16;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxPreisebene;
        private XTextBox.XTextBox xtbMwStEbene;
        private XTextBox.XTextBox xtbPreisebene;
        private Infragistics.Win.Misc.UltraLabel ultraLabel13;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private Infragistics.Win.Misc.UltraLabel ultraLabel15;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorAnrede;
        private Infragistics.Win.Misc.UltraLabel ultraLabel12;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uComboEditorStaat;
        private Infragistics.Win.Misc.UltraLabel ultraLabel11;
        private Infragistics.Win.Misc.UltraLabel ultraLabel9;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbStammgast;
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbGesperrt;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private System.Windows.Forms.TextBox tbNachname;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private System.Windows.Forms.TextBox tbKundenNr;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxMotive;
        private Infragistics.Win.UltraWinListView.UltraListView ulvMotive;
        private Infragistics.Win.Misc.UltraLabel ultraLabel17;
        private System.Windows.Forms.TextBox tbTelefon;
        private System.Windows.Forms.TextBox tbBemerkung;
        private System.Windows.Forms.TextBox tbPostfach;
        private Infragistics.Win.Misc.UltraLabel ultraLabel8;
        private XTextBox.XTextBox xtbPLZ;
        private System.Windows.Forms.TextBox tbFax;
        private Infragistics.Win.Misc.UltraLabel ultraLabel14;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxAkontierung;
        private XTextBox.XTextBox xtbAkontoRahmen;
        private XTextBox.XTextBox xtbAkontoAb;
        private Infragistics.Win.Misc.UltraLabel ultraLabel36;
        private Infragistics.Win.Misc.UltraLabel ultraLabel37;
        private System.Windows.Forms.TextBox tbEmail;
        private System.Windows.Forms.TextBox tbUID;
        private Infragistics.Win.Misc.UltraLabel ultraLabel10;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor1;
        private Infragistics.Win.Misc.UltraLabel lblGast;
        private Infragistics.Win.Misc.UltraButton ubtnAusgabe;
        private Infragistics.Win.Misc.UltraGroupBox uGroupBoxAusgabe;
        private System.Windows.Forms.RadioButton rbAusgabeDrucker;
        private System.Windows.Forms.RadioButton rbAusgabeBildschirm;
        private System.Windows.Forms.Button btnOrt;
        private System.Windows.Forms.Button btnOrdercard;
        private System.Windows.Forms.Button btnChipdetails;
        private Infragistics.Win.Misc.UltraLabel ultraLabel20;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtGebDatum;
        private System.ComponentModel.IContainer components = null;

        #region Methods
        /// <summary>
        /// The command is taken from the parent before InitializeComponent, so it is already set
        /// when any later method runs a query.
        /// </summary>
        public formKAGASQLdetails(formKAGASQL form)
        {
            _form = form;
            cmd = _form.cmd;

            InitializeComponent();

            // Both values are static members of formKAGASQL, so all detail forms share them with
            // the parent.
            sSpaltennamen = formKAGASQL.sSpaltennamen;
            pictureBoxSave = formKAGASQL.pictureBoxSave;

            ToolTip tt = new ToolTip();
            tt.SetToolTip(btnOrt, "Orts-Übersicht");
        }

        private void formKAGASQLdetails_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Returns the result of ShowDialog and blocks until the window closes. The lists are
        /// filled first because SetToStatusNeu assigns the Staat combo a value that must already be
        /// among its items.
        /// </summary>
        public DialogResult form_show(string Kurzbezeichnung)
        {
            // Auswahllisten füllen
            Auswahllisten_fuellen();

            // Only string.Empty selects new-entry mode; a null key is not equal to it and takes
            // the edit branch.
            if (Kurzbezeichnung == string.Empty)
            { // Neuanlage
                // With ErsterAufruf true, no lock is deleted and the fields are not cleared,
                // because nothing has been shown yet.
                SetToStatusNeu(true);
                SammeltischVergeben();
            }
            else
            {
                // With ErsterAufruf true, no lock is inserted here; only later switches inside the
                // dialog call Try_insert_lock.
                SetToStatusBearbeiten(Kurzbezeichnung, true);
                // sKurzbez was set to Kurzbezeichnung by the previous call, so this loads the
                // requested record.
                Felder_fuellen(sKurzbez);
            }

            // Both buttons follow flags held on the parent form.
            btnOrdercard.Enabled = _form.bOrdercardAktiv;
            btnChipdetails.Enabled = _form.bOrdercardModul;

            this.rbAusgabeBildschirm.Checked = true;

            ultraTabPageControl1.Tab.Selected = true;  // letzte TabPage wird gemerkt!

            // A WinForms control can have only one parent, so adding the shared picture box here
            // takes it off any form that held it before.
            this.Controls.Add(this.pictureBoxSave);

            return ShowDialog();
        }

        /// <summary>
        /// Runs once the dialog is first displayed. From here on the parent stays hidden while this
        /// form is open.
        /// </summary>
        private void formKAGASQLdetails_Shown(object sender, EventArgs e)
        {
            // Changing FormBorderStyle can change the window's outer size, so the size is saved
            // first and restored afterwards.
            Size s = Size;
            // When called from the Boniersystem, the window has no border; otherwise it is
            // resizable.
            FormBorderStyle = _form.bAufrufAusBoniersystem ? FormBorderStyle.None : FormBorderStyle.Sizable;
            Size = s;
            _form.Hide();
            xtbKurzbez.Focus();
        }

        /// <summary>
        /// Switches to new-entry mode. When called again from inside the dialog (ErsterAufruf
        /// false), it releases the lock on the current record before sKurzbez is cleared. That
        /// order matters: after the reset, the old key is no longer known.
        /// </summary>
        private void SetToStatusNeu(bool ErsterAufruf)
        {
            if (!ErsterAufruf)
            {
                formKAGASQL.help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen.kagasql);
                Felder_leeren();
            }

            // Navigation, new and output controls are hidden because no stored record is on
            // display.
            bNeuanlage = true;
            sKurzbez = string.Empty;
            decSammeltisch = 0;

            this.Text = "Gästekartei - Neu";
            xtbKurzbez.Enabled = true;
            ubtnNeu.Visible = false;
            ubtnZurueck.Visible = false;
            ubtnVor.Visible = false;
            ubtnAusgabe.Visible = false;
            uGroupBoxAusgabe.Visible = false;

            // Requires the Staat combo to have been filled by Auswahllisten_fuellen.
            uComboEditorStaat.Value = formKAGASQL.help.Staat_Vorgabe;
            // Null leaves the birth date editor empty instead of showing a date.
            udtGebDatum.Value = null;

            XTextBox_alle_formatieren();
            xtbKurzbez.Focus();
        }

        /// <summary>
        /// Switches to edit mode. sKurzbez is set first because the lock call and Felder_fuellen
        /// both use it. The key box is disabled so the key of an existing record cannot be changed.
        /// </summary>
        private void SetToStatusBearbeiten(string Kurzbezeichnung, bool ErsterAufruf)
        {
            sKurzbez = Kurzbezeichnung;
            if (!ErsterAufruf)
                formKAGASQL.help.kalock.Try_insert_lock(sKurzbez, clsKalock.enumTabellen.kagasql, true);

            bNeuanlage = false;

            this.Text = "Gästekartei - Bearbeiten";
            xtbKurzbez.Enabled = false;
            ubtnNeu.Visible = true;
            ubtnZurueck.Visible = true;
            ubtnVor.Visible = true;
            ubtnAusgabe.Visible = true;
            uGroupBoxAusgabe.Visible = true;

            // Called last, after sKurzbez is set, so the forward/back buttons reflect the record
            // now shown.
            Button_Vor_Zurueck_enabled();
        }

        /// <summary>
        /// Proposes the first unused Sammeltisch number. Starting at SammeltischAb, it reads index
        /// 1 with gasqlke fixed at 10 and gasqltinrka set to each candidate, and it stops at the
        /// first non-zero status. Numbers 900 to 999 are never proposed. Example: with
        /// SammeltischAb 898, where 898 and 899 exist, the loop tests 898, 899, then 1000; if 1000
        /// is not found, xtbSammeltisch shows 1000. If SammeltischAb is above 9998, the loop does
        /// not run and the box is left unchanged.
        /// </summary>
        private void SammeltischVergeben()
        {
            try
            {
                // Index 1 must be selected before the key fields are filled, or the read would use
                // the primary index.
                formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.sql_eg].IndexNumber = 1;  // Zugriff erfolgt über Index: gasqlke
                formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.sql_eg]["gasqlke"] = 10;

                for (int i = formKAGASQL.help.SammeltischAb; i <= 9998; i++)
                {
                    if ((i < 900) || (i >= 1000))    // Bereich 900-999 für Auto-Sammeltisch vorbehalten
                    {
                        formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.sql_eg]["gasqltinrka"] = i;
                        retval = formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.sql_eg].Read(BtLib.Operation.Equal);
                        if (retval != 0)
                        {
                            xtbSammeltisch.Text = i.ToString();
                            xtbSammeltisch.FormateXTextBox();
                            break;
                        }

                        // Reached only when 9998 itself exists, so the message appears once, after
                        // every allowed number has been tried.
                        if (i == 9998)
                            formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.kagasql, "Keine weiteren Sammeltischnummern verfügbar!", MessageBoxButtons.OK);
                    }
                }
            }
            catch (BtLib.Exception btrieveException)
            {
                formKAGASQL.help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kagasql, btrieveException, MessageBoxButtons.OK);
            }
            catch (System.Exception exception)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kagasql, exception, MessageBoxButtons.OK);
            }
            finally
            {
                // In finally, so the table returns to the primary index even after an exception,
                // for later code that reads by primary key.
                formKAGASQL.help.BtrvRec[kahelp.clsKahelp.Table.sql_eg].IndexNumber = 0;  // Zugriff erfolgt über Index: primaer
            }
        }

        /// <summary>
        /// Loads Anrede, Titel, Staat, Motive and the five WG combos from their lookup tables
        /// through the shared command. Anrede, Titel and the WG combos get an empty first entry,
        /// which is then selected, so having no value is a valid choice. A failure in the outer try
        /// stops every list after the one that failed.
        /// </summary>
        private void Auswahllisten_fuellen()
        {
            try
            {
                uComboEditorAnrede.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorAnrede.Items.Add(string.Empty, string.Empty);
                sSQL = "SELECT RTRIM(anredeID), RTRIM(briefkopf) FROM kagasqlanreden ORDER BY briefkopf";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // The value is the ID; the display text is "ID | briefkopf", sorted by
                    // briefkopf.
                    this.uComboEditorAnrede.Items.Add(_dr.GetString(0), _dr.GetString(0) + " | " + _dr.GetString(1));
                }
                _dr.Close();
                uComboEditorAnrede.SelectedIndex = 0;

                uComboEditorTitel.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorTitel.Items.Add(string.Empty, string.Empty);
                sSQL = "SELECT RTRIM(titelID), RTRIM(briefkopf) FROM kagasqltitel ORDER BY briefkopf";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    this.uComboEditorTitel.Items.Add(_dr.GetString(0), _dr.GetString(0) + " | " + _dr.GetString(1));
                }
                _dr.Close();
                uComboEditorTitel.SelectedIndex = 0;

                // There is no empty entry and no preselection here; the value is set by
                // SetToStatusNeu or by loading a record.
                sSQL = "SELECT RTRIM(staatID) FROM kagasqlstaaten";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    this.uComboEditorStaat.Items.Add(_dr.GetString(0));
                }
                _dr.Close();

                sSQL = "SELECT RTRIM(motivID), RTRIM(motiv) FROM kagasqlmotive ORDER BY motiv";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // Each item uses motivID as its key and motiv as its value, ordered by motiv.
                    ulvMotive.Items.Add(_dr.GetString(0), _dr.GetValue(1));
                }
                _dr.Close();

                // WG-Auswahllisten füllen aktuelle Saison
                uComboEditorWG1.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorWG2.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorWG3.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorWG4.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                uComboEditorWG5.ValueList.DisplayStyle = Infragistics.Win.ValueListDisplayStyle.DisplayTextAndPicture;
                // Key 0 stands for "no WG" and shows as empty text.
                uComboEditorWG1.Items.Add(0, string.Empty);
                uComboEditorWG2.Items.Add(0, string.Empty);
                uComboEditorWG3.Items.Add(0, string.Empty);
                uComboEditorWG4.Items.Add(0, string.Empty);
                uComboEditorWG5.Items.Add(0, string.Empty);

                // A separate try, so a failure reading the WG table still lets the lists loaded
                // above stay and the five combos fall back to their empty entry below.
                try
                {
                    // The table name is prefixed with DB_NameEX_AR, so this table is read through
                    // that prefix rather than directly by name.
                    sSQL = "SELECT wgnr, RTRIM(wgbez) FROM " + formKAGASQL.help.DB_NameEX_AR + "kawgsql ORDER BY wgnr";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    _dr = cmd.ExecuteReader();
                    while (_dr.Read())
                    {
                        // Each row is added to all five combos, with wgnr as the value and "wgnr |
                        // wgbez" as the display text.
                        this.uComboEditorWG1.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " | " + _dr.GetValue(1));
                        this.uComboEditorWG2.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " | " + _dr.GetValue(1));
                        this.uComboEditorWG3.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " | " + _dr.GetValue(1));
                        this.uComboEditorWG4.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " | " + _dr.GetValue(1));
                        this.uComboEditorWG5.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " | " + _dr.GetValue(1));
                    }
                    _dr.Close();
                }
                catch (PsqlException e)
                {
                    formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kagasql, e, MessageBoxButtons.OK);
                }
                catch (System.Exception e)
                {
                    formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kagasql, e, MessageBoxButtons.OK);
                }

                // Index 0 is the empty entry added above, so this works even if the WG query
                // failed.
                uComboEditorWG1.SelectedIndex = 0;
                uComboEditorWG2.SelectedIndex = 0;
                uComboEditorWG3.SelectedIndex = 0;
                uComboEditorWG4.SelectedIndex = 0;
                uComboEditorWG5.SelectedIndex = 0;
            }
            catch (PsqlException e)
            {
                formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kagasql, e, MessageBoxButtons.OK);
            }
            catch (System.Exception e)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kagasql, e, MessageBoxButtons.OK);
            }
        }
        #endregion
    }
}
