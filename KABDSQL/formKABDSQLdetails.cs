/*
 * A modal dialog for viewing and editing one record of the kassenbedsql table, opened from a
 * parent formKABDSQL whose command, data adapter and column-name array it reuses. form_show
 * selects the first tab and fills the selection lists. With an empty key it then prepares a blank
 * new record; otherwise it switches to edit mode and loads the record before showing the dialog.
 * SetToStatusNeu and SetToStatusBearbeiten switch between the two modes, keeping sKurzbez and
 * bNeuanlage in step. A switch to new mode releases the lock on the old key, and a later switch to
 * edit mode requests one. After each switch to edit mode, the previous and next buttons are
 * enabled by checking whether the current key is the table's first or last record.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BtLib;
using kahelp;
using kalog;
using kalock;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using XTextBox;
using Infragistics.Shared;
using Pervasive.Data.SqlClient;

namespace KABDSQL {
    public partial class formKABDSQLdetails : Form {
        /// <summary>
        /// Key (bdsqlkurz) of the record being edited. It is empty while a new record is being
        /// created, set by SetToStatusBearbeiten, cleared by SetToStatusNeu, and compared with the
        /// first and last records in Button_Vor_Zurueck_enabled.
        /// </summary>
        private String sKurzbez = String.Empty;
        private String sSQL;
        /// <summary>
        /// True in new-record mode and false in edit mode; only the two SetToStatus methods change
        /// it.
        /// </summary>
        private bool bNeuanlage = false;
        private String sBedienerFuer = String.Empty;
        private String sCommis = String.Empty;
        /// <summary>
        /// Hidden 128x128 picture holding the save image, built in the constructor and added to
        /// this form's controls.
        /// </summary>
        private PictureBox pictureBoxSave = null;

        /// <summary>
        /// cmd and _da are not created here: the constructor copies the parent form's instances, so
        /// both forms share them.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private PsqlDataReader _dr;

        private short retval;
        private formKABDSQL _form;
        /// <summary>
        /// Refers to the parent class's static column-name array rather than to a copy.
        /// </summary>
        private string[,] sSpaltennamen;
        private bool bAlreadyFocused = false;

        private UltraListView ulvProtokoll;
        private UltraListView ulvInvListe;
        private UltraListView ulvWS;
        private int iULVcount;

        private UltraButton ubtnVor;
        private UltraButton ubtnZurueck;
        private UltraButton uBtnSchliessen;
        private UltraButton uBtnSpeichern;
        private UltraComboEditor uComboEditorLager;
        private UltraGroupBox uGroupBoxRevier;
        private XTextBox.XTextBox xtbRevierVon1;
        private UltraCheckEditor ucbLagerfassung;
        private UltraLabel ultraLabel4;
        private TextBox tbName;
        private UltraLabel ultraLabel1;
        private UltraLabel ultraLabel38;
        private UltraTabControl ultraTabControl1;
        private UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private UltraTabPageControl ultraTabPageControl2;
        private UltraTabPageControl ultraTabPageControl1;
        private XTextBox.XTextBox xtbTischvorgabe;
        private UltraLabel ultraLabel9;
        private XTextBox.XTextBox xtbBedEntgelt;
        private XTextBox.XTextBox xtbZimmerNr;
        private UltraLabel ultraLabel8;
        private UltraLabel ultraLabel7;
        private UltraLabel ultraLabel5;
        private TextBox tbCode2;
        private TextBox tbCode1;
        private UltraLabel ultraLabel2;
        private UltraLabel ultraLabel27;
        private XTextBox.XTextBox xtbRevierPreis9;
        private UltraLabel ultraLabel28;
        private XTextBox.XTextBox xtbRevierBis9;
        private XTextBox.XTextBox xtbRevierVon9;
        private UltraLabel ultraLabel25;
        private XTextBox.XTextBox xtbRevierPreis8;
        private UltraLabel ultraLabel26;
        private XTextBox.XTextBox xtbRevierBis8;
        private XTextBox.XTextBox xtbRevierVon8;
        private UltraLabel ultraLabel23;
        private XTextBox.XTextBox xtbRevierPreis7;
        private UltraLabel ultraLabel24;
        private XTextBox.XTextBox xtbRevierBis7;
        private XTextBox.XTextBox xtbRevierVon7;
        private UltraLabel ultraLabel21;
        private XTextBox.XTextBox xtbRevierPreis6;
        private UltraLabel ultraLabel22;
        private XTextBox.XTextBox xtbRevierBis6;
        private XTextBox.XTextBox xtbRevierVon6;
        private UltraLabel ultraLabel20;
        private XTextBox.XTextBox xtbRevierPreis5;
        private UltraLabel ultraLabel19;
        private XTextBox.XTextBox xtbRevierPreis4;
        private UltraLabel ultraLabel18;
        private XTextBox.XTextBox xtbRevierPreis3;
        private UltraLabel ultraLabel17;
        private XTextBox.XTextBox xtbRevierPreis2;
        private UltraLabel ultraLabel16;
        private XTextBox.XTextBox xtbRevierPreis1;
        private UltraLabel ultraLabel15;
        private UltraLabel ultraLabel14;
        private UltraLabel ultraLabel12;
        private UltraLabel ultraLabel11;
        private UltraLabel ultraLabel10;
        private XTextBox.XTextBox xtbRevierBis5;
        private XTextBox.XTextBox xtbRevierBis4;
        private XTextBox.XTextBox xtbRevierBis3;
        private XTextBox.XTextBox xtbRevierBis2;
        private XTextBox.XTextBox xtbRevierBis1;
        private XTextBox.XTextBox xtbRevierVon5;
        private XTextBox.XTextBox xtbRevierVon4;
        private XTextBox.XTextBox xtbRevierVon3;
        private XTextBox.XTextBox xtbRevierVon2;
        private UltraGroupBox uGroupBoxBedienerFuer;
        private UltraGroupBox uGroupBoxBerechtigungen;
        private XTextBox.XTextBox xtbKassenlade;
        private UltraLabel ultraLabel13;
        private UltraOptionSet uOptionSetMinusmenge;
        private UltraLabel ultraLabel6;
        private UltraOptionSet uOptionSetBedienerFuer;
        private UltraCheckEditor ucbTischuebernahme;
        private UltraCheckEditor ucbTischUmbuchenBon;
        private UltraCheckEditor ucbTischUmbuchen;
        private UltraCheckEditor ucbPGM;
        private UltraCheckEditor ucbKartei;
        private UltraCheckEditor ucbMwStRechnung;
        private UltraCheckEditor ucbZwischenrechnung;
        private UltraCheckEditor ucbZimmerBuchen;
        private UltraCheckEditor ucbRgStornieren;
        private UltraCheckEditor ucbRgAendernStornoSperren;
        private UltraCheckEditor ucbTischuebergabe;
        private UltraCheckEditor ucbRechnung;
        private UltraCheckEditor ucbRgAendernAktuell;
        private UltraCheckEditor ucbRgAusdruckAktuell;
        private UltraCheckEditor ucbRgAusdruckFrueher;
        private UltraCheckEditor ucbPreisaenderung;
        private UltraCheckEditor ucbSchank;
        private UltraGroupBox uGroupBoxRabatte;
        private XTextBox.XTextBox xtbRabatt2;
        private XTextBox.XTextBox xtbRabatt1;
        private UltraOptionSet uOptionSetRabatte;
        private UltraGroupBox uGroupBoxChip;
        private UltraCheckEditor ucbChipNeu;
        private UltraCheckEditor ucbChipLoeschen;
        private UltraCheckEditor ucbChipAufwerten;
        private UltraGroupBox uGroupBoxSchankbediener;
        private TextBox tbSchankbediener;
        private UltraLabel ultraLabel29;
        private XTextBox.XTextBox xtbRabatt4;
        private XTextBox.XTextBox xtbRabatt3;
        private UltraGroupBox uGroupBoxLager;
        private UltraLabel ultraLabel31;
        private XTextBox.XTextBox xtbLagerUmbuchenNach;
        private XTextBox.XTextBox xtbLagerUmbuchenVon;
        private UltraLabel ultraLabel30;
        private UltraCheckEditor ucbLagerUmbuchenVorgabe;
        private UltraCheckEditor ucbLagerUmbuchen;
        private UltraCheckEditor ucbLagerNichtVeraendern;
        private UltraGroupBox uGroupBoxDiverses;
        private UltraCheckEditor ucbSofortkorrektur;
        private UltraCheckEditor ucbKartenwechsel;
        private UltraCheckEditor ucbTerminaljournal;
        private UltraCheckEditor ucbFassungAufHL;
        private UltraLabel ultraLabel33;
        private UltraLabel ultraLabel32;
        private XTextBox.XTextBox xtbPersonalNr;
        private UltraCheckEditor ucbZimmerzuordnung;
        private UltraCheckEditor ucbMaison;
        private UltraCheckEditor ucbNurEigeneTische;
        private UltraCheckEditor ucbAnzahlung;
        private UltraCheckEditor ucbSammeltischBuchen;
        private UltraCheckEditor ucbUmsatzabfrage;
        private UltraCheckEditor ucbAlleTischeAbrechnen;
        private UltraCheckEditor ucbSammeltischAbrechnen;
        private UltraCheckEditor ucbAdressUebersicht;
        private UltraCheckEditor ucbOffeneTischeDrucken;
        private UltraCheckEditor ucbIstbestand;
        private UltraCheckEditor ucbSB_ZW_Bon;
        private UltraCheckEditor ucbMenubestellung;
        private UltraCheckEditor ucbWareneingang;
        private UltraGroupBox uGroupBoxTischplan;
        private UltraCheckEditor ucbStammgaeste;
        private UltraCheckEditor ucbMitBelTiStarten;
        private UltraCheckEditor ucbMitZiStarten;
        private UltraCheckEditor ucbTischplanDrucken;
        private UltraLabel ultraLabel36;
        private UltraCheckEditor ucbRaumgestaltung;
        private UltraCheckEditor ucbTischgestaltung;
        private UltraCheckEditor ucbTischVerschieben;
        private UltraLabel ultraLabel35;
        private UltraLabel ultraLabel34;
        private UltraComboEditor uceSchank;
        private UltraCheckEditor ucbTischreservierung;
        private UltraLabel lblBediener;
        private UltraButton ubtnNeu;
        private UltraLabel ultraLabel3;
        private XTextBox.XTextBox xtbBargeldBestand;
        private UltraGroupBox uGroupBoxIK;
        private UltraCheckEditor ucbKontoVW;
        private UltraCheckEditor ucbKontoBR;
        private UltraCheckEditor ucbKontoSC;
        private UltraCheckEditor ucbKontoBS;
        private UltraCheckEditor ucbKontoPE;
        private UltraCheckEditor ucbKontoAI;
        private UltraCheckEditor ucbKontoEV;
        private UltraCheckEditor ucbKontoKU;
        private UltraCheckEditor ucbKontoAlleKeines;
        private XTextBox.XTextBox xtbCommis;
        private XTextBox.XTextBox xtbKurzbez;
        private UltraCheckEditor ucbProtInvKetteBeiUmsatz0;
        private UltraComboEditor uceKarte;
        private UltraDropDownButton uDropDownBtnInvListe;
        private UltraDropDownButton uDropDownBtnProtokoll;
        private UltraPopupControlContainer upccProtokoll;
        private UltraPopupControlContainer upccInvListe;
        private UltraDropDownButton uDropDownBtnWS;
        private UltraPopupControlContainer upccWS;
        private UltraCheckEditor ucbRgAendernFrueherZA;
        private UltraLabel ultraLabel37;
        private UltraComboEditor uceRaeume;
        private UltraCheckEditor ucbZeiterfassung;
        private UltraCheckEditor ucbUebungBondruck;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Takes cmd and _da from the parent before InitializeComponent runs, so the parent must
        /// already have them set. The hidden save picture is added only after the designer controls
        /// exist.
        /// </summary>
        public formKABDSQLdetails(formKABDSQL form) {
            _form = form;
            cmd = _form.cmd;
            _da = _form._da;
            InitializeComponent();
            sSpaltennamen = formKABDSQL.sSpaltennamen;
            pictureBoxSave = new PictureBox();
            pictureBoxSave.Visible = false;
            pictureBoxSave.Name = "pictureBoxSave";
            pictureBoxSave.Image = KABDSQL.Properties.Resources.save;
            pictureBoxSave.Size = new Size(128, 128);
            this.Controls.Add(pictureBoxSave);
        }

        private void formKABDSQLdetails_Load(object sender, EventArgs e) {
        }

        /// <summary>
        /// Prepares the dialog for a new record (empty key) or for the given key, then shows it
        /// modally and returns the DialogResult. A null key is not equal to String.Empty, so it
        /// takes the edit branch.
        /// </summary>
        public DialogResult form_show(String Kurzbezeichnung) {
            ultraTabControl1.Tabs[0].Selected = true;
            Auswahllisten_fuellen();
            if (Kurzbezeichnung == String.Empty) {
                // ErsterAufruf is true, so no lock is deleted and no fields are cleared, because
                // nothing has been loaded yet. The three option sets then get their new-record
                // defaults: indexes 0, 1 and 0.
                SetToStatusNeu(true);
                uOptionSetBedienerFuer.CheckedIndex = 0;
                uOptionSetMinusmenge.CheckedIndex = 1;
                uOptionSetRabatte.CheckedIndex = 0;
            } else {
                // Must run before Felder_fuellen because it is what assigns sKurzbez, the value
                // passed on the next line. With ErsterAufruf true, no lock is requested here.
                SetToStatusBearbeiten(Kurzbezeichnung, true);
                Felder_fuellen(sKurzbez);
                lblBediener_Text();
            }
            return ShowDialog();
        }

        /// <summary>
        /// Hides the parent once this dialog is on screen, so only the details form is visible. In
        /// edit mode the key box is disabled, so it cannot take the focus requested here.
        /// </summary>
        private void formKABDSQLdetails_Shown(object sender, EventArgs e) {
            _form.Hide();
            xtbKurzbez.Focus();
        }

        /// <summary>
        /// Switches the dialog to new-record mode. When called after a record was shown
        /// (ErsterAufruf false), it first deletes the lock held on the old sKurzbez and clears the
        /// fields. This must happen before sKurzbez is reset to empty, or the lock would be looked
        /// up under an empty key.
        /// </summary>
        private void SetToStatusNeu(bool ErsterAufruf) {
            if (!ErsterAufruf) {
                formKABDSQL.help.kalock.Delete_lock(sKurzbez, kalock.clsKalock.enumTabellen.kassenbedsql);
                Felder_leeren();
            }
            bNeuanlage = true;
            sKurzbez = String.Empty;
            this.Text = "Bediener - Neu";
            xtbKurzbez.Enabled = true;
            // In new mode there is no current record to step from, so the New, previous and next
            // buttons are hidden.
            ubtnNeu.Visible = false;
            ubtnZurueck.Visible = false;
            ubtnVor.Visible = false;
            XTextBox_alle_formatieren();
            
            // Resets the three drop-down lists for a new record: protocol and inventory entries
            // are unchecked and all WS entries are checked. Each ClosedUp handler is then called
            // directly with fresh EventArgs, so whatever it derives from the check states is
            // applied without the user opening the drop-down.
            ulvProtokoll.Items.SetCheckState(CheckState.Unchecked);
            ulvInvListe.Items.SetCheckState(CheckState.Unchecked);
            ulvWS.Items.SetCheckState(CheckState.Checked);
            uDropDownBtnProtokoll_ClosedUp(uDropDownBtnProtokoll, new EventArgs());
            uDropDownBtnInvListe_ClosedUp(uDropDownBtnInvListe, new EventArgs());
            uDropDownBtnWS_ClosedUp(uDropDownBtnWS, new EventArgs());
            xtbKurzbez.Focus();
        }

        /// <summary>
        /// Switches to edit mode for the given key. A lock on the record is requested only on later
        /// calls (ErsterAufruf false), for example when stepping between records.
        /// </summary>
        private void SetToStatusBearbeiten(String Kurzbezeichnung, bool ErsterAufruf) {
            sKurzbez = Kurzbezeichnung;
            if (!ErsterAufruf) formKABDSQL.help.kalock.Try_insert_lock(sKurzbez, kalock.clsKalock.enumTabellen.kassenbedsql, true);
            bNeuanlage = false;
            this.Text = "Bediener - Bearbeiten";
            ubtnNeu.Visible = true;
            xtbKurzbez.Enabled = false;
            ubtnZurueck.Visible = true;
            ubtnVor.Visible = true;
            // Called last because it compares against sKurzbez, which this method assigned above.
            Button_Vor_Zurueck_enabled();
        }

        /// <summary>
        /// Reads the table's first and last records and compares their bdsqlkurz with sKurzbez. The
        /// back button is disabled only at the first record and the forward button only at the
        /// last. For example, with keys A, B and C: A disables back, C disables forward, and B
        /// enables both. With a single record, both are disabled. The shared record buffer is left
        /// positioned on the last record.
        /// </summary>
        private void Button_Vor_Zurueck_enabled() {
            try {
                // GetFirst moves to the first record in the table's current key order; its fields
                // are then read from the same BtrvRec entry.
                formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.kassenbedsql_].Read(BtLib.Operation.GetFirst);
                if (sKurzbez == formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.kassenbedsql_]["bdsqlkurz"].ToString())
                    ubtnZurueck.Enabled = false;
                else
                    ubtnZurueck.Enabled = true;
                formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.kassenbedsql_].Read(BtLib.Operation.GetLast);
                if (sKurzbez == formKABDSQL.help.BtrvRec[kahelp.clsKahelp.Table.kassenbedsql_]["bdsqlkurz"].ToString())
                    ubtnVor.Enabled = false;
                else
                    ubtnVor.Enabled = true;
            } catch (BtLib.Exception exc) {
                formKABDSQL.help.log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.kassenbedsql_, exc, MessageBoxButtons.OK);
            } catch (System.Exception exc) {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.kassenbedsql_, exc, MessageBoxButtons.OK);
            }
        }
    }
}
