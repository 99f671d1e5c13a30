/*
 * Edits and saves the settings of one workstation, keyed by sWSNR. The constructor wires the
 * shared command to the connection and builds the form. Load then fills the selection lists from
 * SQL queries, fills the fields and hides the parent form. Saving reads the fapreise record by
 * that key and inserts it when it is missing. It copies each control into its field and adds the
 * transfer fields when that page is built, then writes rows 1 to 9 of fapreisex the same way. The
 * query lists share cmd, _da and _ds, so each list must be read before the next query replaces the
 * "liste" table.
 */
using System;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

using BtLib;
using kahelp;
using kalog;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using Pervasive.Data.SqlClient;
using Exception = System.Exception;

namespace KAFAEAPSQL
{
    /// <summary>
    /// Einstellungen Arbeitsplatz: die Einstellungen dieses Arbeitsplatzes (fapreise mit den Zeilen
    /// 1 bis 9 in fapreisex) und seiner Übertragung (fapwsn/fapwsx, derselbe Satz); Speichern
    /// schreibt sie zurück.
    /// </summary>
    public partial class formKAFAEAPSQL : Form
    {
        /// <summary>
        /// Hidden once the fields are filled on Load, and used as the reference for restoring this
        /// window's state, location and size.
        /// </summary>
        public Form _formParent;
        /// <summary>
        /// Every Liste_fuellen call reuses this command and replaces its text and parameters; its
        /// connection is set only once, in the constructor.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        /// <summary>
        /// Holds one table, "liste", at a time, so rows read from it stay valid only until the next
        /// Liste_fuellen call.
        /// </summary>
        private DataSet _ds;
        private kahelp.clsKahelp help;
        /// <summary>
        /// Key part for fapreise, fapreisex, fapwsn and fapwsx alike; all reads and writes in this
        /// form use the same workstation number.
        /// </summary>
        private string sWSNR;

        // Seiten, die ihre Felder erst füllen, wenn sie aufgebaut sind
        private bool bInitializedPreise = false;
        private bool bInitializedSchnittstellen = false;
        /// <summary>
        /// Guards every read and write of the transfer controls through ctrlTr; the constructor
        /// sets it, so in the shown code it is true from then on.
        /// </summary>
        private bool bInitializedTransfer = false;
        private bool bInitializedCOM = false;
        // Steuerelemente der Seite Übertragung, nach Namen gesucht
        private Control.ControlCollection ctrlTr;

        // Lizenzen (famodullizenzen)
        private bool bFunkKreditkarte;
        private bool bTouchBelegungProBetrieb;

        // Drucker je Zeile 1 bis 9 (fapreisex)
        private object[,] oArrayDruckerSeiteneinzug = new object[9, 2];
        /// <summary>
        /// The first dimension of these arrays is 9, matching rows 1 to 9 as indexes 0 to 8.
        /// </summary>
        private string[,] sArrayDruckerAliase = new string[9, 2];
        private object[,] oArrayDruckerErsatz = new object[9, 3];
        private string[,] sArrayDruckerIP = new string[9, 2];
        private string sDruckerUmlOffline;
        private bool bErsatzdruckerMeldung;
        private string[] sArrayErlRaumNr;
        private string[] sArrayErlTiGr;

        // Übertragung (fapwsn)
        private bool bTransWallaMinikonzentrator, bTransWallaEuromaster, bTransWallaWVS, bTransGruberVMPS;
        private bool bTransE8DebitNichtAendern, bTransE8DebitPlus1, bTransE8SchnittstUmsch, bTransE8Tisch, bTransE8_ISB, bTransE8_TischFreigabe, bTransE8_MT_Protokoll;
        private bool bTransE9DebitMinus1, bTrans_E8_E9_KreditKellner, bTrans_E8_E9_KreditMenge, bTrans_E8_GeraeteNrSenden, bTransE9Checksumme;
        private bool bTransDin66019PreisUebernahme, bTransSchankDebitGesamtLog, bTouchbelegungAktualisieren;
        private int iTransWallaArtikelNrAdd, iTransE8AusgangVon, iTransE8AusgangBis, iTransE9DebitMinus1vonArt, iTransE9DebitMinus1bisArt;
        private int iTransTBT_Schanknummern, iTransTBT_Din66019_SchankNrNichtAdd, iTransDin66019KassenMasterNr, iTransDin66019AnzZapfkoepfe;
        private int iTransDin66019AnzBonterminals, iTransDin66019AnzBediener, iTransDin66019AnzNachkomma;

        /// <summary>
        /// Übertragungsarten in der Reihenfolge ihres Codes in faptransfer (0 keine).
        /// </summary>
        private static readonly string[] sTransferArten = { "rbTransKein", "rbTransWalla", "rbTransTBTalt", "rbTransTBT", "rbTransDIN66019", "rbTransE8",
            "rbTransE9", "rbTransGruber", "rbTransNoris", "rbTransHartek1", "rbTransHartek2Alt", "rbTransHartek2", "rbTransElresta", "rbTransNewsElectronic",
            "rbTransAddimat", "rbTransMelitta", "rbTransDemo", "rbTransFidelio", "rbTransFilial", "rbTransChipEinl", "rbTransEKarte", "rbTransBondruckKDisp",
            "rbTransEnomatic", "rbTransHartek3" };

        /// <summary>
        /// The connection only reaches the form through cmd, and every selection list is queried
        /// through it.
        /// </summary>
        public formKAFAEAPSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
        {
            // Verbindung mit Datenbank übergeben (Auswahllisten)
            cmd = new PsqlCommand();
            cmd.Connection = con;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            help = kahelp;
            sWSNR = WSNR;
            _formParent = formParent;

            // Must run before ctrlTr is taken from the tab page, because the page and its controls
            // exist only afterwards.
            InitializeComponent();

            // Die Seite Übertragung ist mit der Maske aufgebaut
            ctrlTr = ultraTabPageControlTransfer.Controls;
            bInitializedTransfer = true;

            help.SetWindowStateLocationSize(true, _formParent, this);
        }

        private void formKAFAEAPSQL_Load(object sender, EventArgs e)
        {
            help.SplashScreenShow(Location, Size);
            // Auswahllisten_fuellen shows its own database errors and returns normally, so
            // Felder_fuellen still runs when a list could not be loaded.
            Auswahllisten_fuellen(false);
            Felder_fuellen();
            // The parent form stays hidden while this form is open.
            _formParent.Hide();
            help.SplashScreenClose();
        }

        /// <summary>
        /// Füllt die Auswahllisten aus Betrieben, Bedienern, Lagern, Karten, Räumen und Tischgruppen;
        /// NurLager: nur die Lagerlisten (nach dem Anlegen eines Lagers).
        /// </summary>
        private void Auswahllisten_fuellen(bool NurLager)
        {
            try
            {
                // Passing null as Leer gives this list no "keine" entry, unlike the recipe store
                // list below, which gets one with value 0.
                Liste_fuellen(uceDivLager, null, "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr");
                Liste_fuellen(uceDivLagerRezeptur, 0, "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr");
                // After a store has been created only the two store lists are refreshed; the other
                // lists and the list views keep their items.
                if (NurLager) return;

                // Leer matches the key column's type: 0 for numeric numbers, string.Empty for
                // short codes, so the "keine" entry has a value of the same type as the real
                // entries.
                Liste_fuellen(uceDivBetriebe, 0, "SELECT besqlnr, RTRIM(besqlbez) FROM kabesql ORDER BY besqlnr");
                Liste_fuellen(uceDivBed, string.Empty, "SELECT RTRIM(bdsqlkurz), RTRIM(bdsqlname) FROM " + help.DB_NameEX_BD + "kabdsql ORDER BY bdsqlkurz");
                Liste_fuellen(uceDivKarte, string.Empty, "SELECT RTRIM(kakurz), RTRIM(kabez) FROM " + help.DB_NameEX_AR + "kakasql ORDER BY kakurz");
                Liste_fuellen(uceDivKarteMenu, string.Empty, "SELECT RTRIM(kakurz), RTRIM(kabez) FROM " + help.DB_NameEX_AR + "kakasql ORDER BY kakurz");
                Liste_fuellen(uceDivKarteLager, string.Empty, "SELECT RTRIM(kakurz), RTRIM(kabez) FROM " + help.DB_NameEX_AR + "kakasql WHERE kalagerkarte <> 0 ORDER BY kakurz");
                Liste_fuellen(uComboEditorTischRaeume, 0, "SELECT Raumnummer, RTRIM(Raumbezeichnung) FROM katpsqlraum ORDER BY Raumnummer");

                // This reuses the room rows that the previous call left in "liste"; another
                // Liste_fuellen call before this loop would replace them with other rows.
                ulvTischRaeume.Items.Clear();
                foreach (DataRow dr in _ds.Tables["liste"].Rows)
                    ulvTischRaeume.Items.Add(dr[0].ToString(), dr[0] + " " + dr[1]);
                // With uce null, the query only fills "liste", which the loop below turns into
                // list view items keyed by group number.
                Liste_fuellen(null, null, "SELECT tgnr, RTRIM(tgbez) FROM katgsql ORDER BY tgnr");
                ulvTischTiGruppen.Items.Clear();
                foreach (DataRow dr in _ds.Tables["liste"].Rows)
                    ulvTischTiGruppen.Items.Add(dr[0].ToString(), dr[0] + " " + dr[1]);

                // Schnittstellen COM1 bis COM9, 0 keine
                foreach (UltraComboEditor uce in new UltraComboEditor[] { ucbDivOM_COM, uceTransCom })
                {
                    // Each editor ends up with ten entries: value 0 shown as "keine", and values 1
                    // to 9 shown as COM1 to COM9.
                    uce.Items.Clear();
                    uce.Items.Add(0, "keine");
                    for (int i = 1; i <= 9; i++) uce.Items.Add(i, "COM" + i);
                }
            }
            catch (PsqlException psqlEx)
            {
                // Errors are logged under fapreise whichever list failed, and the lists filled
                // before the failure keep their items.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.fapreise, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.fapreise, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Liest Nummer und Bezeichnung in die Tabelle "liste" und, wenn uce gesetzt ist, in dessen
        /// Einträge; Leer (nicht null) wird als erster Eintrag "keine" vorangestellt.
        /// </summary>
        private void Liste_fuellen(UltraComboEditor uce, object Leer, string SQL)
        {
            cmd.CommandText = SQL;
            cmd.Parameters.Clear();
            _da.SelectCommand = cmd;
            // The table is removed as well as cleared, so Fill builds it again from this query's
            // columns and dr[0] and dr[1] are that query's number and description.
            _ds.Clear();
            if (_ds.Tables.Contains("liste")) _ds.Tables.Remove("liste");
            _da.Fill(_ds, "liste");
            if (uce == null) return;

            uce.Items.Clear();
            if (Leer != null) uce.Items.Add(Leer, "keine");
            foreach (DataRow dr in _ds.Tables["liste"].Rows)
                uce.Items.Add(dr[0], dr[0] + " " + dr[1]);
        }

        // Die Seiten Preise, Schnittstellen und COM und die Formular- und Betriebszuordnung stehen nicht
        // im Repository; ihre Felder kommen mit den Seiten.
        private void Initialize_oJagArrayForm() { }
        private void uComboEditorDivBetriebe_BetrZuordnung() { }
        private void Felder_fuellen_Formulare() { }
        private void Felder_fuellen_Preise() { }
        private void Felder_fuellen_Schnittstellen(bool RecordLesen) { }
        private void Felder_fuellen_COM() { }

        /// <summary>
        /// Formatiert alle XTextBoxen der Maske nach ihrem InsertMode.
        /// </summary>
        private void XTextBox_alle_formatieren()
        {
            XTextBox_formatieren(this.Controls);
        }

        private void XTextBox_formatieren(Control.ControlCollection controls)
        {
            foreach (Control c in controls)
            {
                // The method recurses into every control's children, so boxes inside group boxes
                // and tab pages are formatted too.
                if (c is XTextBox.XTextBox) ((XTextBox.XTextBox)c).FormateXTextBox();
                XTextBox_formatieren(c.Controls);
            }
        }

        private void uBtnSpeichern_Click(object sender, EventArgs e)
        {
            // The form closes only when the save succeeded; after an error has been shown it stays
            // open with the user's entries.
            if (Felder_speichern()) Close();
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Schreibt die Felder in den Satz dieses Arbeitsplatzes (fapreise, mit der Übertragung) und in
        /// seine Zeilen 1 bis 9 (fapreisex); ein fehlender Satz wird angelegt.
        /// </summary>
        private bool Felder_speichern()
        {
            try
            {
                // The record buffer is held by help, not by this form; the key is set first so
                // that Read finds this workstation's record.
                Record rec = help.BtrvRec[clsKahelp.Table.fapreise];
                rec["fapwsnr"] = sWSNR;
                // Any nonzero status from the keyed read is taken as "no record yet", and the
                // write at the end then inserts instead of updating.
                bool bNeu = rec.Read(Operation.EqualKey) != 0;
                if (bNeu)
                {
                    // Clearing removes whatever the failed read left in the buffer; the key must
                    // be set again because ClearData also cleared it.
                    rec.ClearData();
                    rec["fapwsnr"] = sWSNR;
                }

                // Arguments come in pairs of control and field name; Felder_schreiben converts
                // each control by its type and by the type of the field.
                Felder_schreiben(rec, tbWS_Name, "fapbez", ucbDivOM_COM, "fapomcom", xtbDivOM_IniNr, "fapgalvoniainix", xtbDivOM_Code, "fapombdcodestellenx",
                    ucbDivOM_RgAnzVor, "fapomrgvorza", ucbDivOM_RgAnzNach, "fapomrgnachza", ucbDivOM_RgFormMerken, "fapom_rgform_merken", ucbDivOM_RgAnzeigen, "fap_os_rgbutton",
                    ucbDiv_Bonierzeilen, "fapomsammelnnachbon", ucbDiv_SammelnArtikelPreis0loeschen, "fapsammelnpreis0loe", ucbDiv_SammelnBeilPreis0loeschen, "fapsammelnbeilpr0loe",
                    ucbDiv_KarteMerken, "fapletztekartemerken", ucbDiv_Lock, "faplock", ucbDivVollbild, "fapvollbild", uceDivBetriebe, "fapbenr",
                    ucbDivGrafikKraeftigeFarben, "fapkraeftigefarben", ucbDivGrafikButtonsOhneFarbverlauf, "fapschnellearbuttons", ucbDivSB_Loesung, "fapsb",
                    ucbDivBonZeilenGross, "fapbonierungengross", ucbDivRabatt, "faprabattproartikel", ucbDivRgDruckVerpfl, "faprgpflicht", ucbDivRgDruckKein, "faprgohneausdruck",
                    ucbDivRgDruckFrage, "faprgfragen", ucbDivRgDruckFrageDuplikat, "fap_rg_frageduplikat", ucbDivRgReKorrStornoRg, "faprekorrstornorg",
                    ucbDivRgProArtikel, "faprgproartikel", ucbDivHauptmaske, "faphauptmaske", ucbDivProgstartBonier, "fapautoboniermaske", uceDivBed, "fapautobd",
                    ucbDivAltTab, "fapalttab", ucbDivBonSortButtonGang, "fapshowbuttongang", ucbDivBonSofortVerb, "fapsofortbon", ucbDivRetrUeberspr, "fapretrueberspringen",
                    xtbBedButtons, "fapbdbuttons", ucbBedButtonsAbmelden, "fapbdbuttonsrgabmeld", uceDivLagerRezeptur, "faprezeptnr", uceDivKarte, "fapkarte",
                    uceDivKarteMenu, "fapkartemb", uceDivKarteLager, "fapkartela", ucbDivTiGrStatistik, "faptigrstatistik", ucbPLZ, "fapeingabeplz",
                    ucbDivLogBonier, "faplogboniersystem", ucbDivBedAbrPW2, "fapbdabrmitcode", ucbMixAndMatch, "fapmixandmatch", xtbMixAndMatchVariante, "fapmixandmatchnr",
                    ucbZimmerbuchen, "fapzimmerbuchen", ucbAltersabfrage, "fapaltersabfrage", ucbQuickScan, "fapquickscan", ucbTischZiPlan, "faptiplanzi",
                    xtbTischVorgabe, "fapvorgabetinr", uComboEditorTischRaeume, "fapvorgaberaumnr", ucbTischEingUeberspr, "faptinrueberspringen",
                    ucbTischGleichZimmer, "faptischgleichzimmer", ucbTischZuordnTiZi, "fapautotizizuordnung", ucbTischZuordnZiTi, "fapautozitizuordnung",
                    ucbTischGleichZimmerTischeingabe, "faptischeingabe", xtbTischFarbAend, "faptischtimeoutfarbe", xtbTischVerlassenMin, "fapexit1min",
                    ucbTischAutomLoeschen, "fapautoloetisch", xtbTischBedAbmeldenMin, "fapexitbdmanuellmin", ucbFormZwRgMgKZ, "fapmengenkzzw",
                    ucbFormKommAufBon, "fapreportkommentardr", ucbFormBonStErl, "fapbonsteuerung", ucbFormBonStErlNurChef, "fapbonsteuerungchef",
                    ucbFormKDispNurGang1sofort, "fapkdispgang1sofort", ucbFormTgBez, "faptgbezaufreport", ucbFormA4, "fapausgabea4", tbFormPfadCrw, "fappfadcrw");

                // Felder, deren Code sich aus mehreren Steuerelementen ergibt (wie in Felder_fuellen)
                rec["fapwsart"] = rbDivKassenplatz.Checked ? 1 : rbDivOM.Checked ? 2 : rbDivPocketPC.Checked ? 3 : rbDivLiveMonitor.Checked ? 5 : rbDivSPh.Checked ? 6 : 0;
                rec["fapomart"] = rbDivOM_DonMax.Checked ? 1 : rbDivOM_Sol.Checked ? 2 : 0;
                // If both boxes are checked, sorting by name (2) takes precedence over sorting by
                // room (1).
                rec["fapombudispsort"] = ucbDivOM_ZI_SortName.Checked ? 2 : ucbDivOM_ZI_SortZI.Checked ? 1 : 0;
                // The default password is stored only while its box is checked; a blank text gives
                // 0 through Zahl.
                rec["fappasswvorgabe"] = ucbDivPwVorg.Checked ? Zahl(xtbDivPwVorg.Text) : 0;
                rec["fapzurueckzu"] = rbDivNachBonTischEing.Checked ? 1 : 0;
                rec["fapbonsort"] = rbDivBonSortKZ.Checked ? 1 : 0;
                rec["faprgsort"] = rbDivRgSortWG.Checked ? 2 : rbDivRgSortKZ.Checked ? 1 : 0;
                // A store number is written only when that option is selected and a store is
                // chosen; otherwise the field becomes an empty string.
                rec["faplanrx"] = rbDivLagerNr.Checked && uceDivLager.Value != null ? uceDivLager.Value.ToString() : string.Empty;
                // Bit values that add up: 1 for shutdown, 2 for restart, and 3 when both boxes are
                // checked.
                rec["fapshutdown"] = (ucbShutdown.Checked ? 1 : 0) + (ucbShutdownRestart.Checked ? 2 : 0);
                rec["faptiplan"] = rbTischPlan.Checked ? 1 : 0;
                // An empty string comes back both when every room is checked and when none is.
                rec["faperlaubteraumnrn"] = Erlaubte(ulvTischRaeume);
                rec["faperlaubtetigr"] = Erlaubte(ulvTischTiGruppen);
                // The date is stored as the six-digit number of its yyMMdd text; an empty editor
                // stores 0.
                rec["fapcopydatumkasseoff"] = udtFormLetzteOfflKop.Value == null ? 0 : Convert.ToInt32(udtFormLetzteOfflKop.DateTime.ToString("yyMMdd"));

                if (bInitializedTransfer)
                {
                    int iTransfer = 0;
                    // The index of the checked option is its code, and the last checked one wins;
                    // rbTransE8 sits at index 5 and stores 5, which is case 5 when the page is
                    // filled. With nothing checked the code stays 0.
                    for (int i = 0; i < sTransferArten.Length; i++)
                        if (((RadioButton)ctrlTr["uGroupBoxTransTrans"].Controls[sTransferArten[i]]).Checked) iTransfer = i;
                    rec["faptransfer"] = iTransfer;
                    Felder_schreiben(rec, uceTransCom, "faptransfercom", tbTransIP, "faptransferip", xtbTransIP_Timeout, "faptransferiptimeout",
                        ucbTransZiAktual, "fapziaktualisieren", ucbTransTouchAktual, "faptouchaktual", ucbTransFilialTCPIP, "fapfilialverwtcp",
                        xtbTransSchanktisch, "fapschanktisch", ucbTransSchanktischBedAdd, "fapschanktischaddbd", ucbTransSchanktischRgDruck, "fapschanktinr_rg",
                        ucbTransBdAnmErl, "fapschankbdan", ucbTransBdAbmErl, "fapschankbdab", xtbTransPause, "faptransferpause",
                        xtbTransArtikelNrRgDruck, "fapschankarnrrg", ucbTransMinimieren, "faptransferminimize", ucbTransSchankkreditUmleiten, "fapsckreditumleiten",
                        xtbTransSchankkreditUmleiten, "fapsckreditbedkurz", ucbTransKreditHoechsteNr, "fapkredithoechstenr", ucbTransKredit, "fapkredit",
                        ucbTransStarten, "faptransferstart", ucbTransPruefen, "faptransferpruefen");
                }
                // The main record is written before its rows, so an exception in the row loop
                // leaves this record already saved.
                rec.Write(bNeu ? Operation.Insert : Operation.Update);

                // Zeilen 1 bis 9: dieselben Felder wie in Felder_fuellen
                Record recX = help.BtrvRec[clsKahelp.Table.fapreisex];
                for (int i = 1; i <= 9; i++)
                {
                    recX["fapxwsnr"] = sWSNR;
                    recX["fapxzeilennr"] = i;
                    bool bNeuX = recX.Read(Operation.EqualKey) != 0;
                    if (bNeuX)
                    {
                        recX.ClearData();
                        recX["fapxwsnr"] = sWSNR;
                        recX["fapxzeilennr"] = i;
                    }
                    // Row 1 carries the booking limit and the first parking printer, row 2 the
                    // second printer, rows 1 to 4 the table exceptions, and every row one set of
                    // receipt control fields.
                    if (i == 1)
                        Felder_schreiben(recX, xtbBonierLimitKZ, "fapxarkz", xtbBonierLimitMenge, "fapxarmenge", xtbBonierLimitTischVon, "fapxarkzausnahmetiv",
                            xtbBonierLimitTischBis, "fapxarkzausnahmetib", tbFormBonsParken1, "fapxparkendrucker", tbFormBonsParkenBez1, "fapxparkendruckerbez");
                    if (i == 2)
                        Felder_schreiben(recX, tbFormBonsParken2, "fapxparkendrucker", tbFormBonsParkenBez2, "fapxparkendruckerbez");
                    if (i <= 4)
                        Felder_schreiben(recX, ultraTabPageControlTisch.Controls["xtbTischAusnahmeVon" + i], "fapxtiausnahmev",
                            ultraTabPageControlTisch.Controls["xtbTischAusnahmeBis" + i], "fapxtiausnahmeb");
                    // Control names carry the row number as a suffix, so row 3 writes from
                    // tbFormBonSt_3, tbFormBonStTiGr_3, tbFormBonStLa_3 and tbFormBonStSc_3.
                    Felder_schreiben(recX, uGroupBoxBonSt.Controls["tbFormBonSt_" + i], "fapxbonstbez", uGroupBoxBonSt.Controls["tbFormBonStTiGr_" + i], "fapxbonsttgnr",
                        uGroupBoxBonSt.Controls["tbFormBonStLa_" + i], "fapxbonstlanr", uGroupBoxBonSt.Controls["tbFormBonStSc_" + i], "fapxbonstkredit");
                    if (bInitializedTransfer)
                    {
                        // Same row rules as on the transfer page: the start entry only in row 1,
                        // check entries in rows 1 to 3, and both credit entries in rows 1 to 4.
                        if (i == 1) Felder_schreiben(recX, ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransStarten"], "fapxstarttrans");
                        if (i <= 3) Felder_schreiben(recX, ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransPruefen_" + i], "fapxwsnrprueftrans");
                        if (i <= 4) Felder_schreiben(recX, ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit_" + i], "fapxwsnrkredit",
                            ctrlTr["uGroupBoxTransKasse"].Controls["xtbTransKredit2_" + i], "fapxwsnrkredit2");
                    }
                    // Each row is inserted or updated on its own, depending on whether its keyed
                    // read found it.
                    recX.Write(bNeuX ? Operation.Insert : Operation.Update);
                }
                return true;
            }
            catch (BtLib.Exception bex)
            {
                // After either error message the method falls through to return false, so the form
                // stays open.
                help.log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.fapreise, bex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.fapreise, ex, MessageBoxButtons.OK);
            }
            return false;
        }

        /// <summary>
        /// Schreibt Paare aus Steuerelement und Feld in den Satz: ein Kontrollkästchen als 1/0, eine
        /// Auswahl als ihren Wert, ein Textfeld als Text oder, bei einem Zahlenfeld, als Zahl.
        /// </summary>
        private void Felder_schreiben(Record rec, params object[] SteuerelementFeld)
        {
            // The loop steps by two, reading a control at i and the field name for it at i + 1.
            for (int i = 0; i < SteuerelementFeld.Length; i += 2)
            {
                string sFeld = (string)SteuerelementFeld[i + 1];
                // The type of the value the field currently holds decides whether text or a number
                // is written.
                bool bText = rec[sFeld] is string;
                if (SteuerelementFeld[i] is UltraCheckEditor) rec[sFeld] = ((UltraCheckEditor)SteuerelementFeld[i]).Checked ? 1 : 0;
                else if (SteuerelementFeld[i] is UltraComboEditor) rec[sFeld] = ((UltraComboEditor)SteuerelementFeld[i]).Value ?? (bText ? string.Empty : 0);
                else rec[sFeld] = bText ? ((Control)SteuerelementFeld[i]).Text : Zahl(((Control)SteuerelementFeld[i]).Text);
            }
        }

        private static long Zahl(string Text)
        {
            // A blank text gives 0. Otherwise the text is parsed in the current culture, with
            // group separators allowed, and rounded to the nearest whole number with halves going
            // to the even one: with a decimal comma "2,5" gives 2 and "3,5" gives 4. Text that
            // does not parse throws, and the caller's catch reports it.
            return Text.Trim() == string.Empty ? 0 : Convert.ToInt64(decimal.Parse(Text, NumberStyles.Number));
        }

        /// <summary>
        /// Die angekreuzten Schlüssel durch '/' getrennt; leer, wenn alle angekreuzt sind (alle erlaubt).
        /// </summary>
        private static string Erlaubte(UltraListView ulv)
        {
            // Keys are joined with "/" as they are found, so with items 1, 2 and 3 and only 1 and
            // 3 checked the result is "1/3".
            string sListe = string.Empty;
            bool bAlle = true;
            foreach (UltraListViewItem item in ulv.Items)
            {
                if (item.CheckState == CheckState.Checked) sListe += (sListe == string.Empty ? string.Empty : "/") + item.Key;
                else bAlle = false;
            }
            // An empty list also returns an empty string, because bAlle stays true when there is
            // no item.
            return bAlle ? string.Empty : sListe;
        }
    }
}
