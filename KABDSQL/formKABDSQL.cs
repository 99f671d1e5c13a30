/*
 * Lists the operator records of kabdsql in an UltraGrid, with their discount tiers from kabdrasql
 * and up to nine territories from kabdtisql. The user can filter, sort and hide columns, save and
 * load named filters, edit, copy, create and delete records, and export or print the list. The
 * constructor stores the connection and paths. Load then fills sSpaltennamen, runs
 * ultraGrid1_refresh, applies the filter marked as standard and activates the row whose Code1 or
 * Code2 matches the code given to form_show. One PsqlCommand and one DataSet serve every query.
 * Grid column indexes follow the SELECT order, and the report width table depends on them. Closing
 * clears filters and hidden columns and writes the check file when data changed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.SupportDialogs.FilterUIProvider;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinGrid.DocumentExport;
using Infragistics.Win.UltraWinGrid.ExcelExport;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinProgressBar;
using Pervasive.Data.SqlClient;

namespace KABDSQL
{
    public partial class formKABDSQL : Form
    {
        /// <summary>
        /// Public and static, so it holds the connection of the most recently constructed instance.
        /// Both cmd and the delete transaction use it.
        /// </summary>
        public static PsqlConnection _con;
        /// <summary>
        /// Set up in the constructor to label the copy button.
        /// </summary>
        ToolTip tooltipKopieren = new ToolTip();
        /// <summary>
        /// Read right after the details form returns. When it is true, Bearbeiten and uBtnNeu
        /// reload the grid and set it back to false. Nothing in this class sets it to true.
        /// </summary>
        public static bool bRefresh = false;
        /// <summary>
        /// Holds the key of a newly created record. After the reload, uBtnNeu activates the row
        /// whose cell 0 equals it and empties it once found. If no row matches, the value stays for
        /// the next search.
        /// </summary>
        public static string sNewRow = string.Empty;
        /// <summary>
        /// There are 87 rows but only 0 to 81 are filled. This is not the grid column count, which
        /// includes the extra query columns.
        /// </summary>
        public static string[,] sSpaltennamen = new string[87, 2];
        /// <summary>
        /// Number of grid columns after the last successful bind, which is 115 for the current
        /// SELECT. Filter arrays and the column chooser are sized by it, and both address columns 0
        /// to iColumnCount - 1.
        /// </summary>
        public static int iColumnCount = 0;
        /// <summary>
        /// Counts retries after a NullReferenceException in ultraGrid1_refresh. It goes back to 0
        /// on success and after the fifth retry.
        /// </summary>
        private int iCountRefresh = 0;

        // Culture Info
        public static string sDecSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        /// <summary>
        /// Like sDecSep, this is read from the current thread's culture once, when the class is
        /// first used. A later culture change is not picked up.
        /// </summary>
        public static string sGroupSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;

        /// <summary>
        /// Holds the text of whichever query ran last. Every method that queries assigns it before
        /// setting cmd.CommandText.
        /// </summary>
        string sSQL = null;
        /// <summary>
        /// One command serves every query and delete in this form. Each use sets CommandText and
        /// clears Parameters first, so a parameter added for one statement never carries into the
        /// next.
        /// </summary>
        public PsqlCommand cmd;
        /// <summary>
        /// Receives cmd as SelectCommand on each refresh, so it always runs the latest grid query.
        /// </summary>
        public PsqlDataAdapter _da;
        /// <summary>
        /// Created once. Each refresh clears it and refills its kabdsql table, which is the grid's
        /// data source.
        /// </summary>
        private DataSet _ds;
        /// <summary>
        /// Shared reader field. Every path that opens it closes it before cmd runs the next
        /// statement.
        /// </summary>
        PsqlDataReader _dr;

        /// <summary>
        /// The source of sReportPath. Because it is public and static, the last constructed
        /// instance sets it for all.
        /// </summary>
        public static string sDataPath;
        /// <summary>
        /// Folder holding the .mrt templates. The standard view appends DA4_Bediener.mrt or
        /// DBO_Bediener.mrt to it.
        /// </summary>
        private string sReportPath;
        public static string sPRSTART;
        /// <summary>
        /// Report of the current print run. The standard view loads a new report from a template.
        /// The selected-columns view points this field at the embedded Report1 and rebuilds its
        /// bands.
        /// </summary>
        private Stimulsoft.Report.StiReport rpt;
        /// <summary>
        /// Recreated on each print run. It receives the rows still visible after filtering, in the
        /// column layout of the chosen view.
        /// </summary>
        private DataTable tblDaten;
        /// <summary>
        /// Recreated on each print run with a single row: record count, sort text, filter text and
        /// licence name.
        /// </summary>
        private DataTable tblStatischeFelder;
        /// <summary>
        /// Read only in Load. When it is true, the form closes there right after the splash screen
        /// has been shown.
        /// </summary>
        private bool bExit = false;

        public static string sMyWSNR;
        /// <summary>
        /// Copied from help.FaName on each print run and printed as Lizenzname.
        /// </summary>
        private string sFaName;
        /// <summary>
        /// Copied from help.AusgabeA4 on each print run. It picks the DA4 or DBO template, allows
        /// the selected-columns view only when true, and decides whether printing keeps the printer
        /// dialog.
        /// </summary>
        private bool bAusgabe_A4;
        /// <summary>
        /// Sort text printed as Sortierung. InitializeLayout sets the default, and AfterSortChange
        /// updates it.
        /// </summary>
        private string sSortedBy = string.Empty;
        /// <summary>
        /// Shared helper for the splash screen, window placement, locks, messages and the check
        /// file. It is static, so it is set by the last constructed instance.
        /// </summary>
        public static kahelp.clsKahelp help;
        /// <summary>
        /// Holds the answer of the last Yes/No message box.
        /// </summary>
        private DialogResult result;
        /// <summary>
        /// Created on the first edit or new record and then kept, so later calls reuse the same
        /// details form.
        /// </summary>
        private formKABDSQLdetails formDetails = null;
        /// <summary>
        /// Set whenever an edit, copy, new record or delete leads to a reload. FormClosing then
        /// writes the check file.
        /// </summary>
        private bool bWriteCheckfile = false;
        /// <summary>
        /// Positions the splash screen in the constructor and is hidden once this form is shown.
        /// </summary>
        public Form _formParent;
        /// <summary>
        /// Both flags are set from the constructor arguments, and the short constructor passes true
        /// for each.
        /// </summary>
        public bool bAuswertungenNeu = false;
        public bool bLagerNeu = false;
        /// <summary>
        /// Code passed to form_show. Load activates the first row whose Code1 or Code2 equals it.
        /// An empty value means no row is picked.
        /// </summary>
        private string sCode = string.Empty;

        // Aufruf aus clsSqlHandler.ShowBediener: DorraVo legt die Filter der neuen Auswertungen an
        // (zenlaviofilter, kaweivsqlfilter), aus denen die Protokoll- und Inventurkette gewählt wird.
        public formKABDSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
            : this(con, DataPath, PRSTART, kahelp, WSNR, formParent, true, true)
        {
        }

        /// <summary>
        /// Stores the connection, paths and helper, shows the splash screen over the parent, and
        /// only then builds the controls. formParent and kahelp must not be null, since both are
        /// used before InitializeComponent.
        /// </summary>
        public formKABDSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool AuswertungenNeu, bool LagerNeu)
        {
            bAuswertungenNeu = AuswertungenNeu;
            bLagerNeu = LagerNeu;

            // Verbindung mit Datenbank übergeben
            _con = con;
            // The command is bound to the shared connection once. Later queries only change its
            // text and parameters.
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            // The adapter and DataSet are created here and reused by every refresh rather than
            // built per query.
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            sDataPath = DataPath;
            // The report folder sits next to the last "PSQL" segment of the data path. For
            // example, "D:\X\PSQL\Daten" becomes "D:\X\Reports\". A path without "PSQL" makes
            // Remove(-1) throw here.
            sReportPath = sDataPath.Remove(sDataPath.ToUpper().LastIndexOf("PSQL")) + "Reports\\";
            sPRSTART = PRSTART;
            help = kahelp;
            sMyWSNR = WSNR;
            _formParent = formParent;
            // The splash screen is shown here over the parent and again in Load over this form.
            // formKABDSQL_Shown or an error during loading closes it.
            help.SplashScreenShow(_formParent.Location, _formParent.Size);

            help.SetWindowStateLocationSize(true, _formParent, this);

            InitializeComponent();

            // Uses the same grey as the column chooser and the custom filter dialog, so those
            // dialogs match the menu bar.
            menuStrip1.BackColor = Color.FromArgb(231, 235, 239);
            tooltipKopieren.SetToolTip(btnKopieren, "Bediener kopieren");
        }

        /// <summary>
        /// Aufruf aus clsSqlHandler.ShowBediener. Code ist ein Bediener-Code (Code1 oder Code2, die
        /// das Speichern der Details eindeutig hält): die Liste steht nach dem Laden auf diesem Bediener.
        /// </summary>
        public DialogResult form_show(string Code)
        {
            // Stored before ShowDialog because Load, which runs inside ShowDialog, reads it to
            // pick the starting row.
            sCode = Code;
            // Returns whatever DialogResult the form closes with.
            return ShowDialog();
        }
        
        private void formKABDSQL_Load(object sender, EventArgs e)
        {
            // Shown again with this form's own bounds, which are set by now. formKABDSQL_Shown
            // closes it once the form is visible.
            help.SplashScreenShow(Location, Size);

            // bExit is never set to true in this class, so the form only ever closes here if that
            // flag is changed elsewhere.
            if (bExit == true) 
            {
                // Closes the splash screen before the form closes during Load.
                help.SplashScreenClose();
                this.Close();
            }
            else
            {
                

                // Spalten bdsqlkurz setzen
                sSpaltennamen_fuellen();
                
                // The grid must be bound before the standard filter is applied. Filter_laden sizes
                // its array with iColumnCount and looks columns up by key.
                ultraGrid1_refresh();
                // Preselects the first output item, the standard report.
                ulvAusgabe.Items[0].Activate();

                // Filter laden
                try
                {
                    // 0 means no standard filter, and Filter_laden is called only for a positive
                    // ID.
                    int iFilterID = 0;

                    
                    // Only the first row is read. If several filters are marked standard, the one
                    // the database returns first is used.
                    sSQL = "SELECT filterID FROM kabdsqlfilter WHERE standard = 1";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    _dr = cmd.ExecuteReader();
                    // With no standard filter, Read finds no row and GetInt32 throws. The empty
                    // catch below then keeps iFilterID at 0.
                    _dr.Read();
                    
                    // Erforderlichen Wert auslesen
                    try { iFilterID = _dr.GetInt32(0); } catch { }
                    // Closed before Filter_laden runs its own queries on the same command.
                    _dr.Close();

                    if (iFilterID > 0) Filter_laden(iFilterID);
                                        
                }
                catch (PsqlException ex)
                {
                    // The splash screen is closed first, so the message box appears without it.
                    // The row for the form_show code is still searched afterwards.
                    help.SplashScreenClose();
                    help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    help.SplashScreenClose();
                    help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                }

                // Bediener des Codes aus form_show aktivieren
                foreach (UltraGridRow row in ultraGrid1.Rows)
                    if (!string.IsNullOrEmpty(sCode) && (row.Cells["Code1"].Value.ToString() == sCode || row.Cells["Code2"].Value.ToString() == sCode)) { row.Activate(); break; }
            }
        }

        /// <summary>
        /// Runs once the form is first displayed. The parent is hidden only now, so it stays
        /// visible until this form has taken its place.
        /// </summary>
        private void formKABDSQL_Shown(object sender, EventArgs e)
        {
            _formParent.Hide();
            help.SplashScreenClose();
        }
        
        /// <summary>
        /// Fills the lookup of [i, 0] SQL column or expression and [i, 1] alias, which is also the
        /// grid column key. ultraGrid1_refresh builds its SELECT from these entries by index, so
        /// changing an index here changes which column lands where.
        /// </summary>
        private void sSpaltennamen_fuellen()
        {
            // Kurzbez becomes grid column 0. Its cell value is the record key for edit, copy,
            // delete and the lock checks.
            sSpaltennamen[0, 0] = "bdsqlkurz";
            sSpaltennamen[0, 1] = "Kurzbez";

            sSpaltennamen[1, 0] = "bdsqlname";
            sSpaltennamen[1, 1] = "Name";

            sSpaltennamen[2, 0] = "bdsqlcode";
            // The aliases Code1 and Code2 are the cell keys that Load searches for the code from
            // form_show. Renaming either alias stops that lookup from matching.
            sSpaltennamen[2, 1] = "Code1";

            sSpaltennamen[3, 0] = "bdsqlcode2";
            sSpaltennamen[3, 1] = "Code2";

            sSpaltennamen[4, 0] = "bdsqlcommis";
            sSpaltennamen[4, 1] = "Commis";
            
            sSpaltennamen[5, 0] = "bdsqlzinr";
            sSpaltennamen[5, 1] = "ZimmerNr";

            sSpaltennamen[6, 0] = "bdsqlabgerechnet";
            sSpaltennamen[6, 1] = "Abgerechnet";

            sSpaltennamen[7, 0] = "bdsqlerlaubtewsnr";
            sSpaltennamen[7, 1] = "ErlaubteWSNR";

            sSpaltennamen[8, 0] = "bdsqlmwstre";
            sSpaltennamen[8, 1] = "MwSt_Rg";

            sSpaltennamen[9, 0] = "bdsqlbestand";
            sSpaltennamen[9, 1] = "LagerNr";

            sSpaltennamen[10, 0] = "bdsqlfassungaufla0";
            sSpaltennamen[10, 1] = "FassungAufHL";
            
            sSpaltennamen[11, 0] = "bdsqllabestnichtaend";
            sSpaltennamen[11, 1] = "LagerNichtÄndern";

            sSpaltennamen[12, 0] = "bdsqlumbulavorgabe";
            sSpaltennamen[12, 1] = "LagerUmbuVorgabe";

            sSpaltennamen[13, 0] = "bdsqlumbulavorgabev";
            sSpaltennamen[13, 1] = "LagerUmbuVorgabeVon";

            sSpaltennamen[14, 0] = "bdsqlumbulavorgaben";
            sSpaltennamen[14, 1] = "LagerUmbuVorgabeNach";

            sSpaltennamen[15, 0] = "bdsqlsond";
            // This alias is written inside single quotes, unlike all the others.
            sSpaltennamen[15, 1] = "'BedienerFür'";

            sSpaltennamen[16, 0] = "bdsqlbs";
            sSpaltennamen[16, 1] = "KontoBespr";

            sSpaltennamen[17, 0] = "bdsqlpe";
            sSpaltennamen[17, 1] = "KontoPers";
            
            sSpaltennamen[18, 0] = "bdsqlev";
            sSpaltennamen[18, 1] = "KontoEigenverbr";

            sSpaltennamen[19, 0] = "bdsqlku";
            sSpaltennamen[19, 1] = "KontoKüche";

            sSpaltennamen[20, 0] = "bdsqlai";
            sSpaltennamen[20, 1] = "KontoAllIncl";

            sSpaltennamen[21, 0] = "bdsqlbr";
            sSpaltennamen[21, 1] = "KontoBruch";

            sSpaltennamen[22, 0] = "bdsqlsc";
            sSpaltennamen[22, 1] = "KontoSchwund";

            sSpaltennamen[23, 0] = "bdsqlvw";
            sSpaltennamen[23, 1] = "KontoVerdWaren";

            sSpaltennamen[24, 0] = "bdsqlbedentgelt";
            sSpaltennamen[24, 1] = "BedEntgelt";

            sSpaltennamen[25, 0] = "bdsqlvorgabetinr";
            sSpaltennamen[25, 1] = "Tischvorgabe";

            sSpaltennamen[26, 0] = "bdsqlpersonalnr";
            sSpaltennamen[26, 1] = "PersonalNr";

            sSpaltennamen[27, 0] = "bdsqlladenr";
            sSpaltennamen[27, 1] = "LadeNr";

            sSpaltennamen[28, 0] = "bdsqlminus";
            sSpaltennamen[28, 1] = "Minusmenge";

            sSpaltennamen[29, 0] = "bdsqlrabattart";
            sSpaltennamen[29, 1] = "RabattArt";

            sSpaltennamen[30, 0] = "bdsqlprotkette";
            // Both chains are selected with RTRIM, so trailing blanks of the stored text do not
            // reach the grid.
            sSpaltennamen[30, 1] = "Protokollkette";

            sSpaltennamen[31, 0] = "bdsqlinventurkette";
            sSpaltennamen[31, 1] = "Inventurkette";

            sSpaltennamen[32, 0] = "bdsqltiverschieben";
            sSpaltennamen[32, 1] = "TischVerschieben";

            sSpaltennamen[33, 0] = "bdsqltigestaltung";
            sSpaltennamen[33, 1] = "Tischgestaltung";

            sSpaltennamen[34, 0] = "bdsqlraumgestaltung";
            sSpaltennamen[34, 1] = "Raumgestaltung";

            sSpaltennamen[35, 0] = "bdsqlvorgaberaumnr";
            sSpaltennamen[35, 1] = "VorgabeRaumNr";

            // bdsqlmitzistarten und bdsqlmitbeltistarten sind in bdtiplanstartmodus aufgegangen
            // (DorraVo benennt die erste um; 3 = mit belegten Tischen starten)
            sSpaltennamen[36, 0] = "(CASE bdtiplanstartmodus WHEN 1 THEN 1 ELSE 0 END)";
            sSpaltennamen[36, 1] = "MitZimmerStarten";

            sSpaltennamen[37, 0] = "bdsqlstammgaanzeigen";
            sSpaltennamen[37, 1] = "StammgAnzeigen";

            sSpaltennamen[38, 0] = "bdsqlautotizuordnung";
            sSpaltennamen[38, 1] = "ZugZimmerAnzeigen";

            // This entry yields 1 for mode 3 and entry 36 yields 1 for mode 1. Mode 1 therefore
            // gives MitZimmerStarten 1 and MitBelTischeStarten 0, mode 3 gives the reverse, and
            // any other mode gives 0 in both.
            sSpaltennamen[39, 0] = "(CASE bdtiplanstartmodus WHEN 3 THEN 1 ELSE 0 END)";
            sSpaltennamen[39, 1] = "MitBelTischeStarten";

            sSpaltennamen[40, 0] = "bdsqlscreenshot";
            sSpaltennamen[40, 1] = "TischplanDrucken";

            sSpaltennamen[41, 0] = "bdsqltireservierung";
            sSpaltennamen[41, 1] = "Tischreservierung";

            sSpaltennamen[42, 0] = "bdsqlrekorraendheute";
            sSpaltennamen[42, 1] = "RgÄndernAktuell";

            sSpaltennamen[43, 0] = "bdsqlrekorransfrueh";
            sSpaltennamen[43, 1] = "RgAusgabeFrüher";

            sSpaltennamen[44, 0] = "bdsqlrekorransheute";
            sSpaltennamen[44, 1] = "RgAusgabeAktuell";
            
            sSpaltennamen[45, 0] = "bdsqlrekorrrgstorno";
            sSpaltennamen[45, 1] = "RgStorno";

            sSpaltennamen[46, 0] = "bdsqlsperrestoumbu";
            sSpaltennamen[46, 1] = "RgStornoUmbuSperren";

            sSpaltennamen[47, 0] = "bdsqlumbuti";
            sSpaltennamen[47, 1] = "TischUmbuchen";

            sSpaltennamen[48, 0] = "bdsqlumbutimitbon";
            sSpaltennamen[48, 1] = "TischUmbuchenBon";

            sSpaltennamen[49, 0] = "bdsqlumbuzi";
            sSpaltennamen[49, 1] = "ZimmerBuchen";

            sSpaltennamen[50, 0] = "bdsqlumbuaufsati";
            sSpaltennamen[50, 1] = "SammeltischBuchen";

            sSpaltennamen[51, 0] = "bdsqltiuebergabe";
            sSpaltennamen[51, 1] = "Tischübergabe";

            sSpaltennamen[52, 0] = "bdsqltiuebernahme";
            sSpaltennamen[52, 1] = "Tischübernahme";

            sSpaltennamen[53, 0] = "bdsqlfassung";
            sSpaltennamen[53, 1] = "Fassung";

            sSpaltennamen[54, 0] = "bdsqlwareneingang";
            sSpaltennamen[54, 1] = "Wareneingang";

            sSpaltennamen[55, 0] = "bdsqlumbulager";
            sSpaltennamen[55, 1] = "LagerUmbuchen";

            sSpaltennamen[56, 0] = "bdsqlrechnung";
            sSpaltennamen[56, 1] = "Rechnung";

            sSpaltennamen[57, 0] = "bdsqlzwrechnung";
            sSpaltennamen[57, 1] = "Zwischenrechnung";
            
            sSpaltennamen[58, 0] = "bdsqlabrsatisch";
            sSpaltennamen[58, 1] = "SammeltischAbrechnen";

            sSpaltennamen[59, 0] = "bdsqlzwbonsb";
            sSpaltennamen[59, 1] = "SBmitZwBon";

            sSpaltennamen[60, 0] = "bdsqlmaison";
            sSpaltennamen[60, 1] = "Maison";

            sSpaltennamen[61, 0] = "bdsqlnureigeneti";
            sSpaltennamen[61, 1] = "NurEigeneTische";

            sSpaltennamen[62, 0] = "bdsqlalletiabrechnen";
            sSpaltennamen[62, 1] = "AlleTischeAbrechnen";

            sSpaltennamen[63, 0] = "bdsqlkartenwechsel";
            sSpaltennamen[63, 1] = "Kartenwechsel";

            sSpaltennamen[64, 0] = "bdsqlsofortkorr";
            sSpaltennamen[64, 1] = "Sofortkorrektur";

            sSpaltennamen[65, 0] = "bdsqlbelegtetidruck";
            sSpaltennamen[65, 1] = "BedAbrBelTischeDrucken";

            sSpaltennamen[66, 0] = "bdsqlkartei";
            sSpaltennamen[66, 1] = "Kartei";

            sSpaltennamen[67, 0] = "bdsqladruebersicht";
            sSpaltennamen[67, 1] = "AdresseingabeÜbersicht";

            sSpaltennamen[68, 0] = "bdsqlumsatzabfrage";
            sSpaltennamen[68, 1] = "Umsatzabfrage";

            sSpaltennamen[69, 0] = "bdsqlanzahlung";
            sSpaltennamen[69, 1] = "Anzahlung";

            sSpaltennamen[70, 0] = "bdsqlmenuebestuebern";
            sSpaltennamen[70, 1] = "Menübestellung";

            sSpaltennamen[71, 0] = "bdsqlccjourn";
            sSpaltennamen[71, 1] = "TermJournDrucken";

            sSpaltennamen[72, 0] = "bdsqlpgm";
            sSpaltennamen[72, 1] = "PGM";

            sSpaltennamen[73, 0] = "bdsqlpreisaenderung";
            sSpaltennamen[73, 1] = "Preisänderung";

            sSpaltennamen[74, 0] = "bdsqlschankanabmeld";
            sSpaltennamen[74, 1] = "Schank";

            sSpaltennamen[75, 0] = "bdsqlschanktimode";
            sSpaltennamen[75, 1] = "SchankTischmodus";

            sSpaltennamen[76, 0] = "bdsqlchipauf";
            sSpaltennamen[76, 1] = "ChipAufwerten";

            sSpaltennamen[77, 0] = "bdsqlchiploe";
            sSpaltennamen[77, 1] = "ChipLöschen";

            sSpaltennamen[78, 0] = "bdsqlchipdat";
            sSpaltennamen[78, 1] = "ChipÄndern";

            sSpaltennamen[79, 0] = "bdsqlistbestand";
            sSpaltennamen[79, 1] = "IstbestandEingeben";

            sSpaltennamen[80, 0] = "bdsqlkurzschank";
            sSpaltennamen[80, 1] = "ZugAufSchankbed";
            
            sSpaltennamen[81, 0] = "bdsqlkarte";
            sSpaltennamen[81, 1] = "Kartenzuordnung";
        }

        /// <summary>
        /// Captures sort, filter conditions, logical operators and hidden state of every grid
        /// column into one array and hands it to the filter dialog. Afterwards it loads whatever
        /// filter that dialog selected.
        /// </summary>
        private void filtereinstellungenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // aktuelle Sortierung auslesen
            string sSorted = string.Empty;
            try
            {
                // When no column is sorted, SortedColumns[0] throws and the sort stays empty, so
                // the filter is saved without a sort.
                sSorted = ultraGrid1.DisplayLayout.Bands[0].SortedColumns[0].Key + "\r\n" + ultraGrid1.DisplayLayout.Bands[0].SortedColumns[0].SortIndicator.ToString();
            }
            catch { }
            
            // aktuelle Filtriereinstellungen auslesen
            string sColOperators = string.Empty;
            string sCompareValues = string.Empty;

            // The filter table has one row per grid column, indexed by column index. Column 0
            // holds the key, column 1 the operators, column 2 the logical operator, column 3 the
            // compare values and column 4 the hidden flag. iColumnCount must already be set by
            // ultraGrid1_refresh.
            object[,] pFilter = new object[iColumnCount, 5];
            // Array rows are addressed by col.Index, so each column lands in its own row whatever
            // its display position.
            foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
            {
                // Spaltennamen
                pFilter[col.Index, 0] = col.Key;
                
                // Spalte ausgeblendet
                pFilter[col.Index, 4] = col.Hidden;

                // Conditions are read from the band's column filters, while the logical operator
                // below is taken from the row collection's filters.
                if (ultraGrid1.DisplayLayout.Bands[0].ColumnFilters[col.Index].FilterConditions.Count > 0)
                {
                    foreach (FilterCondition condition in ultraGrid1.DisplayLayout.Bands[0].ColumnFilters[col.Index].FilterConditions)
                    {
                        // Several conditions of one column are joined with newlines. Filter_laden
                        // splits them on "\r\n", so they are joined with "\r\n" on every system.
                        sColOperators = sColOperators + condition.ComparisionOperator.ToString() + "\r\n";
                        sCompareValues = sCompareValues + condition.CompareValue.ToString() + "\r\n";
                    }
                    // The trailing newline is cut so that operators and values split back into
                    // equal-length lists.
                    pFilter[col.Index, 1] = sColOperators.Remove(sColOperators.LastIndexOf("\r\n"));
                    // Stored as the enum's text, for example "And" or "Or". Filter_laden compares
                    // it in upper case.
                    pFilter[col.Index, 2] = ultraGrid1.Rows.ColumnFilters[col.Index].LogicalOperator.ToString();
                    pFilter[col.Index, 3] = sCompareValues.Remove(sCompareValues.LastIndexOf("\r\n"));

                    // Longer values are refused so that the saved filter does not exceed 500
                    // characters per field. The check runs before the buffers are reset, so
                    // returning here abandons the dialog entirely.
                    if (pFilter[col.Index, 1].ToString().Length > 500 || pFilter[col.Index, 3].ToString().Length > 500)
                    {
                        // Names the first column that is too long. Nothing is saved and the filter
                        // dialog is not opened.
                        help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Spalte '" + col.Key + "':\nZu viele oder zu lange Filterkriterien!", MessageBoxButtons.OK);
                        return;
                    }

                    // Reset after each filtered column, so the next column's conditions start from
                    // empty buffers.
                    sColOperators = string.Empty;
                    sCompareValues = string.Empty;
                }
                else
                {
                    // Empty strings mark a column without conditions. Filter_laden then applies
                    // only its hidden flag.
                    pFilter[col.Index, 1] = string.Empty;
                    pFilter[col.Index, 2] = string.Empty;
                    pFilter[col.Index, 3] = string.Empty;

                    sColOperators = string.Empty;
                    sCompareValues = string.Empty;
                }
            }

            // Filtereinstellungen Dialog
            formKABDSQLfilter fFilter = new formKABDSQLfilter(this, sSorted, pFilter);
            // The dialog is modal, so iFilterLadenID is read only after it has closed.
            fFilter.ShowDialog();

            // The dialog hands back a filter ID to apply. Zero means none was chosen.
            if (fFilter.iFilterLadenID != 0) Filter_laden(fFilter.iFilterLadenID);
        }

        // Gespeicherten Filter laden
        private void Filter_laden(int filterID)
        {
            // ID 0 ends here without touching the grid.
            if (filterID == 0) return;

            // gespeicherte Filtereinstellungen laden
            string sFilterName = string.Empty;
            int iRowCount = 0;
            string sSortOperator = string.Empty;
            string[] sSort;
            string sSortColumn = string.Empty;
            string sSortIndicator;
            object[,] pFilter;

            sSortIndicator = string.Empty;
            // Sized by the grid first, then replaced below by an array sized by the number of
            // saved rows.
            pFilter = new object[iColumnCount, 5];

            try
            {
                // The count of rows for this filterID sizes the array read next, one row per saved
                // column.
                sSQL = "SELECT filterName, colSort, COUNT (filterID) FROM kabdsqlfilter WHERE filterID = " + filterID + " GROUP BY filterName, colSort";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                // A filterID without rows leaves HasRows false, and the method returns with the
                // grid unchanged.
                _dr.Read();

                if (_dr.HasRows)
                {
                    // Erforderlichen Wert auslesen
                    sFilterName = _dr.GetValue(0).ToString();

                    // A NULL or empty colSort keeps the grid's current sort.
                    if (!_dr.IsDBNull(1) && _dr.GetValue(1).ToString() != string.Empty)
                    {
                        sSortOperator = _dr.GetValue(1).ToString();
                        // colSort holds "key\r\nindicator", the form written by
                        // filtereinstellungenToolStripMenuItem_Click.
                        sSort = sSortOperator.Split(new String[] { "\r\n" }, StringSplitOptions.None);
                        // For "Name\r\nDescending" this gives column Name and indicator
                        // Descending. A colSort without the separator has no second part, and the
                        // exception goes to the generic handler at the end before anything is
                        // applied.
                        sSortColumn = sSort[0];
                        sSortIndicator = sSort[1];
                    }

                    // Zeilenanzahl auslesen
                    iRowCount = Convert.ToInt32(_dr.GetValue(2));
                }
                else
                {
                    _dr.Close();
                    return;
                }
                _dr.Close();
                
                // Filtereinstellungen nach Anzahl Zeilen redimensionieren
                pFilter = new object[iRowCount, 5];

                // Returns one row per saved column in database order, and x counts them into the
                // array.
                sSQL = "SELECT colName, colOperator, colLogicaloperator, colValue, colHidden FROM kabdsqlfilter WHERE filterID = " + filterID;
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();

                int x = 0;

                while (_dr.Read())
                {
                    pFilter[x, 0] = _dr.GetValue(0).ToString();

                    // A column saved without conditions leaves entries 1 to 3 null, which the null
                    // check further down skips.
                    if (!_dr.IsDBNull(1) && _dr.GetValue(1).ToString() != string.Empty)
                    {
                        // Erforderliche Werte auslesen
                        pFilter[x, 1] = _dr.GetValue(1).ToString();
                        pFilter[x, 2] = _dr.GetValue(2).ToString();
                        pFilter[x, 3] = _dr.GetValue(3).ToString();
                    }

                    // Kept as text. Convert.ToBoolean later accepts "True" or "False" in any
                    // letter case.
                    pFilter[x, 4] = _dr.GetValue(4).ToString();
                    x++;
                }
                _dr.Close();

                // Grid Sortierung setzen
                try
                {
                    // The indicator is compared with the enum's ToString text,
                    // "Ascending"/"Descending". An unknown column key throws and is ignored,
                    // leaving the current sort.
                    if (sSortIndicator == "Ascending")
                    {
                        ultraGrid1.DisplayLayout.Bands[0].Columns[sSortColumn].SortIndicator = SortIndicator.Ascending;
                    }
                    if (sSortIndicator == "Descending")
                    {
                        ultraGrid1.DisplayLayout.Bands[0].Columns[sSortColumn].SortIndicator = SortIndicator.Descending;
                    }
                }
                catch { }
                

                // Gestzte Filter löschen
                ultraGrid1.Rows.ColumnFilters.ClearAllFilters();


                // Grid Filtereinstellungen setzen
                for (int i = 0; i < pFilter.GetLength(0); i++)
                {
                    // Each saved column has its own try, so one bad entry shows its message and
                    // the rest are still applied.
                    try
                    {
                        string sColumnName = pFilter[i, 0].ToString();
                        // Saved columns are matched by key, not index, so a filter saved before a
                        // column was added still lands on the right columns. Keys no longer in the
                        // grid are skipped.
                        foreach (UltraGridColumn column in ultraGrid1.DisplayLayout.Bands[0].Columns)
                        {
                            if (column.Key == sColumnName)
                            {

                                // The hidden flag is applied whether or not the column has
                                // conditions.
                                column.Hidden = Convert.ToBoolean(pFilter[i, 4]);

                                if (pFilter[i, 1] != null && pFilter[i, 1].ToString() != string.Empty)
                                {
                                    string sColOperator = pFilter[i, 1].ToString();
                                    string[] sOpSplit = sColOperator.Split(new String[] { "\r\n" }, StringSplitOptions.None);

                                    
                                    // A value that is neither AND nor OR leaves the column's
                                    // logical operator as it was.
                                    if (pFilter[i, 2].ToString().ToUpper() == "AND")
                                    {
                                        ultraGrid1.Rows.ColumnFilters[column.Index].LogicalOperator = FilterLogicalOperator.And;
                                    }
                                    if (pFilter[i, 2].ToString().ToUpper() == "OR")
                                    {
                                        ultraGrid1.Rows.ColumnFilters[column.Index].LogicalOperator = FilterLogicalOperator.Or;
                                    }

                                    string sCompareValue = pFilter[i, 3].ToString();
                                    // Values are split on the same "\r\n" separator as the
                                    // operators.
                                    string[] sCompareSplit = sCompareValue.Split(new String[] { "\r\n" }, StringSplitOptions.None);

                                    // Operator text is mapped back to FilterComparisionOperator by
                                    // name. The compare value with the same position is paired
                                    // with it, so both lists must have equal length.
                                    for (int iOp = 0; iOp < sOpSplit.GetLength(0); iOp++)
                                    {
                                        // An operator text that matches no enum name adds no
                                        // condition, and its compare value is dropped with it.
                                        foreach (FilterComparisionOperator subEnum in Enum.GetValues(typeof(FilterComparisionOperator)))
                                        {
                                            if (sOpSplit[iOp] == subEnum.ToString())
                                            {
                                                // The compare value is added as the saved string,
                                                // for example Equals with "Bar".
                                                ultraGrid1.Rows.ColumnFilters[column.Index].FilterConditions.Add(subEnum, sCompareSplit[iOp]);
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Only the first column with this key is handled, and the search
                                // stops there.
                                break;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Shows a plain MessageBox with the exception text, unlike the logged
                        // messages elsewhere.
                        MessageBox.Show(ex.Message);
                    }            
                }
                // Filterzeile aktivieren zur besseren Darstellung der gesetzten Filter
                ultraGrid1.Rows.FilterRow.Activate();
                

                // Gespeicherte Filtereinstellung im Label anzeigen
                lblFilter.Text = "Gesetzter Filter: " + sFilterName;

                // Counts the rows that the newly applied filters leave.
                lblDatensaetze_refresh();
            }
            catch (PsqlException ex)
            {
                // Database errors can arise only in the two reads, before any sort or filter is
                // applied, so the grid keeps its state.
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
            }
        }

        // Daten holen und im UltraGrid darstellen
        private void ultraGrid1_refresh()
        {
            // Columns 0 to 81 of sSpaltennamen are inserted by index, and index 6 is skipped. The
            // output order fixes the grid column indexes that the print-width table and
            // iIndexListe depend on.
            sSQL = "SELECT "
                + "RTRIM(kabdsql." + sSpaltennamen[0, 0] + ") AS " + sSpaltennamen[0, 1] + ", "
                + "RTRIM(" + sSpaltennamen[1, 0] + ") AS " + sSpaltennamen[1, 1] + ", "
                + "RTRIM(" + sSpaltennamen[2, 0] + ") AS " + sSpaltennamen[2, 1] + ", "
                + "RTRIM(" + sSpaltennamen[3, 0] + ") AS " + sSpaltennamen[3, 1] + ", "
                + "RTRIM(" + sSpaltennamen[4, 0] + ") AS " + sSpaltennamen[4, 1] + ", "

                + sSpaltennamen[5, 0] + " AS " + sSpaltennamen[5, 1] + ", "
                + "RTRIM(" + sSpaltennamen[7, 0] + ") AS " + sSpaltennamen[7, 1] + ", "
                + "CAST(" + sSpaltennamen[8, 0] + " AS BIT) AS " + sSpaltennamen[8, 1] + ", "
                + "" + sSpaltennamen[9, 0] + " AS " + sSpaltennamen[9, 1] + ", "
                + "CAST(" + sSpaltennamen[10, 0] + " AS BIT) AS " + sSpaltennamen[10, 1] + ", "

                + "CAST(" + sSpaltennamen[11, 0] + " AS BIT) AS " + sSpaltennamen[11, 1] + ", "
                + "CAST(" + sSpaltennamen[12, 0] + " AS BIT) AS " + sSpaltennamen[12, 1] + ", "
                + "" + sSpaltennamen[13, 0] + " AS " + sSpaltennamen[13, 1] + ", "
                + "" + sSpaltennamen[14, 0] + " AS " + sSpaltennamen[14, 1] + ", "

                + "(CASE (RTRIM(UPPER(" + sSpaltennamen[15, 0] + "))) "
                + "WHEN 'A' THEN 'Alles' "
                + "WHEN 'U' THEN 'Übung' "
                + "WHEN 'B' THEN 'Besprechung' "
                + "WHEN 'P' THEN 'Personal' "
                + "WHEN 'E' THEN 'Eigenverbrauch' "
                + "WHEN 'K' THEN 'Küche' "
                + "WHEN 'I' THEN 'All inclusive' "
                + "WHEN 'F' THEN 'Fassung' "
                + "WHEN 'S' THEN 'Schank' "
                + "ELSE '' END) AS " + sSpaltennamen[15, 1] + ", "

                + "CAST(" + sSpaltennamen[16, 0] + " AS BIT) AS " + sSpaltennamen[16, 1] + ", "
                + "CAST(" + sSpaltennamen[17, 0] + " AS BIT) AS " + sSpaltennamen[17, 1] + ", "
                + "CAST(" + sSpaltennamen[18, 0] + " AS BIT) AS " + sSpaltennamen[18, 1] + ", "
                + "CAST(" + sSpaltennamen[19, 0] + " AS BIT) AS " + sSpaltennamen[19, 1] + ", "

                + "CAST(" + sSpaltennamen[20, 0] + " AS BIT) AS " + sSpaltennamen[20, 1] + ", "
                + "CAST(" + sSpaltennamen[21, 0] + " AS BIT) AS " + sSpaltennamen[21, 1] + ", "
                + "CAST(" + sSpaltennamen[22, 0] + " AS BIT) AS " + sSpaltennamen[22, 1] + ", "
                + "CAST(" + sSpaltennamen[23, 0] + " AS BIT) AS " + sSpaltennamen[23, 1] + ", "

                + "" + sSpaltennamen[24, 0] + " AS " + sSpaltennamen[24, 1] + ", "

                + "CAST(" + sSpaltennamen[25, 0] + " AS BIGINT) AS " + sSpaltennamen[25, 1] + ", "

                + "" + sSpaltennamen[26, 0] + " AS " + sSpaltennamen[26, 1] + ", "
                + "" + sSpaltennamen[27, 0] + " AS " + sSpaltennamen[27, 1] + ", "

                + "(CASE " + sSpaltennamen[28, 0] + " "
                + "WHEN 0 THEN 'Minusm. sperren' "
                + "WHEN 1 THEN 'Minusm. erlauben' "
                + "WHEN 2 THEN 'Nur vorh. Positionen stornieren' "
                + "ELSE '' END) AS " + sSpaltennamen[28, 1] + ", "
                + "(CASE " + sSpaltennamen[29, 0] + " "
                + "WHEN 0 THEN 'Rabatt sperren' "
                + "WHEN 1 THEN 'belieb. Rabatt' "
                + "WHEN 2 THEN 'Rabattstaffel' "
                + "ELSE '' END) AS " + sSpaltennamen[29, 1] + ", "
                + "(SELECT bdrasqlRabattStaffel AS Rabattstaffel_1 FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 1), "
                + "(SELECT bdrasqlRabattStaffel AS Rabattstaffel_2 FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 2), "
                + "(SELECT bdrasqlRabattStaffel AS Rabattstaffel_3 FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 3), "
                + "(SELECT bdrasqlRabattStaffel AS Rabattstaffel_4 FROM kabdrasql WHERE kabdrasql.bdrasqlkurz = kabdsql.bdsqlkurz AND bdrasqlZeilenNr = 4), "

                + "RTRIM(" + sSpaltennamen[30, 0] + ") AS " + sSpaltennamen[30, 1] + ", "
                + "RTRIM(" + sSpaltennamen[31, 0] + ") AS " + sSpaltennamen[31, 1] + ", "

                + "CAST(bdsqlketteumsatz0 AS BIT) AS ProtInvKetteTrotzUmsatz0, "
                + "CAST(" + sSpaltennamen[32, 0] + " AS BIT) AS " + sSpaltennamen[32, 1] + ", "
                + "CAST(" + sSpaltennamen[33, 0] + " AS BIT) AS " + sSpaltennamen[33, 1] + ", "
                + "CAST(" + sSpaltennamen[34, 0] + " AS BIT) AS " + sSpaltennamen[34, 1] + ", "
                + "" + sSpaltennamen[35, 0] + " AS " + sSpaltennamen[35, 1] + ", "
                + "CAST(" + sSpaltennamen[36, 0] + " AS BIT) AS " + sSpaltennamen[36, 1] + ", "
                + "CAST(" + sSpaltennamen[37, 0] + " AS BIT) AS " + sSpaltennamen[37, 1] + ", "
                + "CAST(" + sSpaltennamen[38, 0] + " AS BIT) AS " + sSpaltennamen[38, 1] + ", "
                + "CAST(" + sSpaltennamen[39, 0] + " AS BIT) AS " + sSpaltennamen[39, 1] + ", "
                + "CAST(" + sSpaltennamen[40, 0] + " AS BIT) AS " + sSpaltennamen[40, 1] + ", "

                + "CAST(" + sSpaltennamen[41, 0] + " AS BIT) AS " + sSpaltennamen[41, 1] + ", "
                + "CAST(bdsqlrekorraendernza AS BIT) AS RgÄndernFrüher, "
                + "CAST(" + sSpaltennamen[42, 0] + " AS BIT) AS " + sSpaltennamen[42, 1] + ", "
                + "CAST(" + sSpaltennamen[43, 0] + " AS BIT) AS " + sSpaltennamen[43, 1] + ", "
                + "CAST(" + sSpaltennamen[44, 0] + " AS BIT) AS " + sSpaltennamen[44, 1] + ", "
                + "CAST(" + sSpaltennamen[45, 0] + " AS BIT) AS " + sSpaltennamen[45, 1] + ", "
                + "CAST(" + sSpaltennamen[46, 0] + " AS BIT) AS " + sSpaltennamen[46, 1] + ", "

                + "CAST(" + sSpaltennamen[47, 0] + " AS BIT) AS " + sSpaltennamen[47, 1] + ", "
                + "CAST(" + sSpaltennamen[48, 0] + " AS BIT) AS " + sSpaltennamen[48, 1] + ", "
                + "CAST(" + sSpaltennamen[49, 0] + " AS BIT) AS " + sSpaltennamen[49, 1] + ", "
                + "CAST(" + sSpaltennamen[50, 0] + " AS BIT) AS " + sSpaltennamen[50, 1] + ", "

                + "CAST(" + sSpaltennamen[51, 0] + " AS BIT) AS " + sSpaltennamen[51, 1] + ", "
                + "CAST(" + sSpaltennamen[52, 0] + " AS BIT) AS " + sSpaltennamen[52, 1] + ", "
                + "CAST(" + sSpaltennamen[53, 0] + " AS BIT) AS " + sSpaltennamen[53, 1] + ", "
                + "CAST(" + sSpaltennamen[54, 0] + " AS BIT) AS " + sSpaltennamen[54, 1] + ", "

                + "CAST(" + sSpaltennamen[55, 0] + " AS BIT) AS " + sSpaltennamen[55, 1] + ", "
                + "CAST(" + sSpaltennamen[56, 0] + " AS BIT) AS " + sSpaltennamen[56, 1] + ", "
                + "CAST(" + sSpaltennamen[57, 0] + " AS BIT) AS " + sSpaltennamen[57, 1] + ", "
                + "CAST(" + sSpaltennamen[58, 0] + " AS BIT) AS " + sSpaltennamen[58, 1] + ", "
                + "CAST(" + sSpaltennamen[59, 0] + " AS BIT) AS " + sSpaltennamen[59, 1] + ", "
                + "CAST(" + sSpaltennamen[60, 0] + " AS BIT) AS " + sSpaltennamen[60, 1] + ", "
                + "CAST(" + sSpaltennamen[61, 0] + " AS BIT) AS " + sSpaltennamen[61, 1] + ", "
                + "CAST(" + sSpaltennamen[62, 0] + " AS BIT) AS " + sSpaltennamen[62, 1] + ", "
                + "CAST(" + sSpaltennamen[63, 0] + " AS BIT) AS " + sSpaltennamen[63, 1] + ", "
                + "CAST(" + sSpaltennamen[64, 0] + " AS BIT) AS " + sSpaltennamen[64, 1] + ", "
                + "CAST(" + sSpaltennamen[65, 0] + " AS BIT) AS " + sSpaltennamen[65, 1] + ", "
                + "CAST(" + sSpaltennamen[66, 0] + " AS BIT) AS " + sSpaltennamen[66, 1] + ", "
                + "CAST(" + sSpaltennamen[67, 0] + " AS BIT) AS " + sSpaltennamen[67, 1] + ", "
                + "CAST(" + sSpaltennamen[68, 0] + " AS BIT) AS " + sSpaltennamen[68, 1] + ", "
                + "CAST(" + sSpaltennamen[69, 0] + " AS BIT) AS " + sSpaltennamen[69, 1] + ", "
                + "CAST(" + sSpaltennamen[70, 0] + " AS BIT) AS " + sSpaltennamen[70, 1] + ", "
                + "CAST(" + sSpaltennamen[71, 0] + " AS BIT) AS " + sSpaltennamen[71, 1] + ", "
                + "CAST(" + sSpaltennamen[72, 0] + " AS BIT) AS " + sSpaltennamen[72, 1] + ", "
                + "CAST(" + sSpaltennamen[73, 0] + " AS BIT) AS " + sSpaltennamen[73, 1] + ", "
                + "CAST(" + sSpaltennamen[74, 0] + " AS BIT) AS " + sSpaltennamen[74, 1] + ", "
                + "(CASE " + sSpaltennamen[75, 0] + " "
                + "WHEN 0 THEN 'ohne Tisch' "
                + "WHEN 1 THEN 'freie Tischwahl' "
                + "WHEN 2 THEN 'Tischzwang' "
                + "ELSE '' END) AS " + sSpaltennamen[75, 1] + ", "
                + "CAST(" + sSpaltennamen[76, 0] + " AS BIT) AS " + sSpaltennamen[76, 1] + ", "
                + "CAST(" + sSpaltennamen[77, 0] + " AS BIT) AS " + sSpaltennamen[77, 1] + ", "
                + "CAST(" + sSpaltennamen[78, 0] + " AS BIT) AS " + sSpaltennamen[78, 1] + ", "
                + "CAST(" + sSpaltennamen[79, 0] + " AS BIT) AS " + sSpaltennamen[79, 1] + ", "
                + "RTRIM(" + sSpaltennamen[80, 0] + ") AS " + sSpaltennamen[80, 1] + ", "
                + "RTRIM(" + sSpaltennamen[81, 0] + ") AS " + sSpaltennamen[81, 1]
                + ", bdheutebarkassiert AS HeuteBarKassiert, "
                
                +"(SELECT bdtisqltischvon AS Revier1von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1),"
                + "(SELECT bdtisqltischbis AS Revier1bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1),"
                + "(SELECT bdtisqlpreisebene AS Revier1Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 1),"
                + "(SELECT bdtisqltischvon AS Revier2von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2),"
                + "(SELECT bdtisqltischbis AS Revier2bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2),"
                + "(SELECT bdtisqlpreisebene AS Revier2Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 2),"
                + "(SELECT bdtisqltischvon AS Revier3von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3),"
                + "(SELECT bdtisqltischbis AS Revier3bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3),"
                + "(SELECT bdtisqlpreisebene AS Revier3Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 3),"
                + "(SELECT bdtisqltischvon AS Revier4von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4),"
                + "(SELECT bdtisqltischbis AS Revier4bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4),"
                + "(SELECT bdtisqlpreisebene AS Revier4Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 4),"
                + "(SELECT bdtisqltischvon AS Revier5von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5),"
                + "(SELECT bdtisqltischbis AS Revier5bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5),"
                + "(SELECT bdtisqlpreisebene AS Revier5Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 5),"
                + "(SELECT bdtisqltischvon AS Revier6von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6),"
                + "(SELECT bdtisqltischbis AS Revier6bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6),"
                + "(SELECT bdtisqlpreisebene AS Revier6Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 6),"
                + "(SELECT bdtisqltischvon AS Revier7von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7),"
                + "(SELECT bdtisqltischbis AS Revier7bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7),"
                + "(SELECT bdtisqlpreisebene AS Revier7Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 7),"
                + "(SELECT bdtisqltischvon AS Revier8von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8),"
                + "(SELECT bdtisqltischbis AS Revier8bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8),"
                + "(SELECT bdtisqlpreisebene AS Revier8Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 8),"
                + "(SELECT bdtisqltischvon AS Revier9von FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9),"
                + "(SELECT bdtisqltischbis AS Revier9bis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9),"
                + "(SELECT bdtisqlpreisebene AS Revier9Preis FROM kabdtisql WHERE kabdtisql.bdtisqlkurz = kabdsql.bdsqlkurz AND bdtisqlzeilennr = 9)"
                
                + " FROM kabdsql ORDER BY bdsqlkurz";
            // The outer try exists only for the finally. Garbage collection then runs after every
            // refresh, whether it succeeds, fails or retries.
            try
            {
                try
                {
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    _da.SelectCommand = cmd;
                    // The table is cleared and refilled under the same name, so the grid rebinds
                    // to a fresh row set on every refresh.
                    _ds.Clear();
                    // The table is named kabdsql, the name the grid binds to in the next line.
                    _da.Fill(_ds, "kabdsql");
                    ultraGrid1.DataSource = _ds.Tables["kabdsql"];

                    // Only Name gets a fixed width here, and it is reapplied after each bind.
                    ultraGrid1.DisplayLayout.Bands[0].Columns["Name"].Width = 200;

                    // Spaltenspezifische Einstellungen
                    foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
                    {
                        // Boolean columns filter through a drop-down list with Equals next to the
                        // operand, so the user picks true or false instead of typing.
                        if (col.DataType == typeof(bool))
                        {
                            col.FilterOperatorDefaultValue = FilterOperatorDefaultValue.Equals;
                            col.FilterOperatorLocation = FilterOperatorLocation.WithOperand;
                            col.FilterOperandStyle = FilterOperandStyle.DropDownList;
                        }
                        else
                        {
                            // Kurzbez defaults to "greater or equal" so that typing a code starts
                            // the list at that code. Other text columns default to Contains.
                            if (col.Key == "Kurzbez") col.FilterOperatorDefaultValue = FilterOperatorDefaultValue.GreaterThanOrEqualTo;
                            else col.FilterOperatorDefaultValue = FilterOperatorDefaultValue.Contains;
                        }
                        // int columns are right-aligned here too, while the report's right
                        // alignment further down covers only decimal and long.
                        if (col.DataType == typeof(decimal) || col.DataType == typeof(int) || col.DataType == typeof(long))
                        {
                            col.CellAppearance.TextHAlign = HAlign.Right;
                        }
                    } 
                    
                    // iColumnCount is read only after binding. The filter dialog and the column
                    // chooser size their arrays with it, so it is 0 until the first successful
                    // refresh.
                    iColumnCount = ultraGrid1.DisplayLayout.Bands[0].Columns.Count;

                    lblDatensaetze_refresh();
                    // The retry counter is reset on success so that later refreshes again get the
                    // full 5 retries.
                    iCountRefresh = 0;
                }
                catch (NullReferenceException)
                {
                    // After a NullReferenceException the whole load is retried up to 5 more times,
                    // then it gives up silently with the grid as it was.
                    if (iCountRefresh < 5)
                    {
                        // The retry calls ultraGrid1_refresh from inside its own catch. Five
                        // failures in a row therefore nest five extra calls before the counter
                        // resets.
                        iCountRefresh++;
                        ultraGrid1_refresh();
                    }
                    else
                    {
                        iCountRefresh = 0;
                        return;
                    }
                }
                catch (PsqlException ex)
                {
                    // Any other error closes the splash screen and shows the logged message
                    // without a retry.
                    help.SplashScreenClose();
                    help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    help.SplashScreenClose();
                    help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                }
            }
            finally
            {
                GC.Collect();
                GC.WaitForPendingFinalizers();
            }
        }

        /// <summary>
        /// Shows how many rows pass the current filters, for example "Anzahl Datensätze: 12" when
        /// 12 of 40 remain. The same text is printed as the record count in reports.
        /// </summary>
        private void lblDatensaetze_refresh()
        {
            lblDatensaetze.Text = "Anzahl Datensätze: " + ultraGrid1.Rows.FilteredInRowCount.ToString();

        }

        /// <summary>
        /// With no active row, ActiveRow is null and the empty catch ends the click without a
        /// message. The filter row, index -1, gets the prompt instead.
        /// </summary>
        private void ubtnBearbeiten_Click(object sender, EventArgs e)
        {
            try
            {
                if (ultraGrid1.ActiveRow.Index >= 0)                
                    Bearbeiten(ultraGrid1.ActiveRow.Index);                
                else                
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);                    
            }
            catch { }
        }
        
        /// <summary>
        /// Locks the record and opens the shared details form for it. After a saved change, it
        /// reloads the grid and returns to the same row position.
        /// </summary>
        private void Bearbeiten(int RowIndex)
        {
            // The row is found again after the reload by position, not by key.
            int iRowIndex = RowIndex;
            // The key is read from cell 0 (Kurzbez) and is also the key for the record lock.
            string sRowKey = ultraGrid1.Rows[RowIndex].Cells[0].Value.ToString();

            // Check Sperre auf kabdsql
            if (help.kalock.Try_insert_lock(sRowKey, kalock.clsKalock.enumTabellen.KABDSQL, true) == false) return;

            // Details-Dialog öffnen
            if (formDetails == null) formDetails = new formKABDSQLdetails(this);

            help.SetWindowStateLocationSize(true, this, formDetails);
            
            // bRefresh is checked as soon as this call returns.
            formDetails.form_show(sRowKey);

            // bRefresh is a static flag set outside this method. It is reset here so that the next
            // edit starts out false.
            if (bRefresh == true)
            {
                // Any saved change marks the check file to be written when the form closes.
                bWriteCheckfile = true;
                ultraGrid1_refresh();

                // The index may no longer exist after the reload. In that case the empty catch
                // leaves no row activated.
                try { ultraGrid1.Rows[iRowIndex].Activate(); }
                catch { }
                
                bRefresh = false;
            }

        }

        /// <summary>
        /// Opens the copy dialog for the active row's key. It reloads when that dialog reports a
        /// change through its own bRefresh field, not the static one.
        /// </summary>
        private void btnKopieren_Click(object sender, EventArgs e)
        {
            try
            {
                // The filter row has index -1 and gets the prompt. A null ActiveRow ends in the
                // empty catch without one.
                if (ultraGrid1.ActiveRow.Index < 0)
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                    return;
                }

                formKABDSQLkopieren fKopieren = new formKABDSQLkopieren(this, ultraGrid1.ActiveRow.Cells[0].Value.ToString());
                fKopieren.ShowDialog();

                if (fKopieren.bRefresh == true)
                {
                    bWriteCheckfile = true;
                    ultraGrid1_refresh();
                }
            }
            catch { }
        }

        /// <summary>
        /// Opens the details form with an empty key. After a save, the grid is reloaded and the new
        /// record named by sNewRow is activated.
        /// </summary>
        private void uBtnNeu_Click(object sender, EventArgs e)
        {
            // Details-Dialog öffnen
            if (formDetails == null) formDetails = new formKABDSQLdetails(this);

            help.SetWindowStateLocationSize(true, this, formDetails);

            formDetails.form_show(string.Empty);

            if (bRefresh == true)
            {
                bWriteCheckfile = true;
                ultraGrid1_refresh();

                // Searches all rows in grid order for the new key, and the first match wins.
                for (int i = 0; i < ultraGrid1.Rows.Count; i++)
                {
                    // sNewRow, set by the details form, holds the key of the newly created
                    // operator. The matching row is activated after the reload.
                    if (ultraGrid1.Rows[i].Cells[0].Value.ToString() == sNewRow)
                    {
                        ultraGrid1.Rows[i].Activate();
                        sNewRow = string.Empty;
                        break;
                    }
                }

                bRefresh = false;
            }
        }

        /// <summary>
        /// Asks for confirmation, then deletes the operator and its rows in kabdtisql and
        /// kabdrasql. Afterwards it reloads the grid and activates the nearest visible row above.
        /// </summary>
        private void uBtnLoeschen_Click(object sender, EventArgs e)
        {
            int iRowIndex;
            try
            {
                // A null ActiveRow throws here and is answered with the prompt. The filter row,
                // index -1, returns silently.
                iRowIndex = ultraGrid1.ActiveRow.Index;
                if (iRowIndex < 0) return;
            }
            catch
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return;
            }

            string sRowKey = ultraGrid1.Rows[iRowIndex].Cells[0].Value.ToString();
            string sName = ultraGrid1.Rows[iRowIndex].Cells[1].Value.ToString();

            // Prüfen ob Datensatz mit Sperre ausgestattet
            if (help.kalock.Check_lock_exists(sRowKey, kalock.clsKalock.enumTabellen.KABDSQL, kalock.clsKalock.enumShowMessage.MessageBoxPopup) == true) return;

            // The prompt shows key and name in quotes, for example "01: Bar" löschen?.
            result = help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "\"" + sRowKey + ": " + sName + "\" löschen?", MessageBoxButtons.YesNo);

            // Any answer other than No proceeds to the delete.
            if (result == DialogResult.No) return;

            // All three deletes share one transaction, so the operator, its territories and its
            // discount tiers are removed together or, on error, rolled back together.
            PsqlTransaction _trans = _con.BeginTransaction();
            try
            {
                // The ? marks a positional parameter. Each statement clears and re-adds its single
                // parameter before running.
                sSQL = "DELETE kabdsql WHERE bdsqlkurz = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                // The key is passed as Char and comes from the RTRIMmed Kurzbez cell.
                cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value = sRowKey;
                cmd.ExecuteNonQuery();
                
                sSQL = "DELETE kabdtisql WHERE bdtisqlkurz = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value = sRowKey;
                cmd.ExecuteNonQuery();
                
                sSQL = "DELETE kabdrasql WHERE bdrasqlkurz = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("KurzBez", PsqlDbType.Char).Value = sRowKey;
                cmd.ExecuteNonQuery();

                // Reached only when all three deletes have run without an exception.
                _trans.Commit();
            }
            catch (PsqlException ex)
            {
                // The error is shown before the rollback, and a failing rollback is ignored.
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                try { _trans.Rollback(); }
                catch { }
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                try { _trans.Rollback(); }
                catch { }
            }
            
            // The grid is reloaded even after a failed delete, so it always shows the database
            // state.
            bWriteCheckfile = true;
            ultraGrid1_refresh();
            
            try
            {
                if (iRowIndex > 0)
                {
                    // After deleting, the nearest row above that is still visible is activated.
                    // Deleting the first row activates nothing.
                    for (int i = iRowIndex - 1; i >= 0; i--)
                    {
                        // Walks upward from the old position and stops at the first row that is
                        // not hidden.
                        if (!ultraGrid1.Rows[i].HiddenResolved)
                        {
                            ultraGrid1.Rows[i].Activate();
                            break;
                        }
                    }
                }
            }
            catch { }
        }
        
        /// <summary>
        /// Exports the grid to Excel or PDF through the save dialog, or builds a Stimulsoft report
        /// from the filtered rows and then shows or prints it.
        /// </summary>
        private void uBtnAusgabe_Click(object sender, EventArgs e)
        {
            // Items 2 and 3 are Excel and PDF. Items 0 and 1 are the standard and selected-column
            // report, matching the item order in the designer.
            if (ulvAusgabe.SelectedItems == null) ulvAusgabe.Focus();
            else
            {
                // Starts as the report folder. Excel and PDF replace it with the chosen file,
                // while the standard report appends a template name.
                string sDatei = sReportPath;

                if (ulvAusgabe.ActiveItem.Index == 2)
                {
                    // Excel-Export
                    try
                    {
                        // The save dialog is shared by both exports, so every property is set
                        // again each time.
                        saveFileDialog1.Title = "Excel-Export";
                        saveFileDialog1.InitialDirectory = Environment.CurrentDirectory;
                        saveFileDialog1.FileName = "Bediener";
                        saveFileDialog1.DefaultExt = "xls";
                        saveFileDialog1.AddExtension = true;
                        saveFileDialog1.Filter = "Excel Arbeitsmappe 97-2003 (*.xls)|*.xls";
                        // Cancelling ends the click without exporting.
                        if (saveFileDialog1.ShowDialog() == DialogResult.OK)
                            sDatei = saveFileDialog1.FileName;
                        else
                            return;

                        ultraGridExcelExporter1.Export(ultraGrid1, sDatei);

                        result = help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Export OK: " + sDatei + "\nDatei öffnen?", MessageBoxButtons.YesNo);
                        if (result == DialogResult.Yes)
                        {
                            try
                            {
                                System.Diagnostics.Process onlineHelp = new  System.Diagnostics.Process();
                                // An absolute path from the save dialog makes Combine return it
                                // unchanged.
                                onlineHelp.StartInfo.FileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), sDatei);
                                // The file itself is started as the process, which relies on shell
                                // execution to open it with the program associated with its
                                // extension.
                                onlineHelp.Start();
                            }
                            catch (Exception ex)
                            {
                                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                            }
                        }
                        
                    }
                    catch (Exception ex)
                    {
                        help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                    }
                }
                else if (ulvAusgabe.ActiveItem.Index == 3)
                {
                    // PDF-Export
                    try
                    {
                        // Follows the same steps as the Excel branch, with a .pdf filter and the
                        // document exporter.
                        saveFileDialog1.Title = "PDF-Export";
                        saveFileDialog1.InitialDirectory = Environment.CurrentDirectory;
                        saveFileDialog1.FileName = "Bediener";
                        saveFileDialog1.DefaultExt = "pdf";
                        saveFileDialog1.AddExtension = true;
                        saveFileDialog1.Filter = "PDF (*pdf)|*.pdf";
                        if (saveFileDialog1.ShowDialog() == DialogResult.OK)
                            sDatei = saveFileDialog1.FileName;
                        else
                            return;

                        ultraGridDocumentExporter1.Export(ultraGrid1, sDatei, GridExportFileFormat.PDF);

                        result = help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Export OK: " + sDatei + "\nDatei öffnen?", MessageBoxButtons.YesNo);
                        if (result == DialogResult.Yes)
                        {
                            try
                            {
                                System.Diagnostics.Process onlineHelp = new System.Diagnostics.Process();
                                onlineHelp.StartInfo.FileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), sDatei);
                                onlineHelp.Start();
                            }
                            catch (Exception ex)
                            {
                                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                    }
                }
                else
                {
                    // Stimulsoft
                    rpt = new Stimulsoft.Report.StiReport();

                    // Named kabdsql like the report's data source, which the selected-columns
                    // branch addresses by that name.
                    tblDaten = new DataTable("kabdsql");
                    tblStatischeFelder = new DataTable("StatischeFelder");

                    // Stays null in the standard view. Only the selected-columns view fills and
                    // reads it.
                    List<int> iIndexListe = null;
                    sFaName = help.FaName;
                    bAusgabe_A4 = help.AusgabeA4;

                    // itmp counts the rows copied so far, and together with iRowCount it gives the
                    // progress percentage.
                    int itmp = 0;
                    // FilteredInRowCount is the number of rows the copy loop will take. When it is
                    // 0, no row is copied and the percentage is never computed.
                    int iRowCount = ultraGrid1.Rows.FilteredInRowCount;
                    int height = 0;
                    // The next threshold at which the progress display is updated. It rises by 10
                    // after each update.
                    int progress = 10;
                    string sStatusText = "Lese Daten... ";

                    lblAusgabe.Text = sStatusText;
                    ultraProgressBar1.Visible = true;

                    // The standard view prints every grid column through a template loaded from
                    // disk.
                    if (ulvAusgabe.ActiveItem.Index == 0)
                    {
                        // Standardansicht
                        
                        // Ausgabedatei
                        if (bAusgabe_A4) sDatei += "DA4_Bediener.mrt";
                        else sDatei += "DBO_Bediener.mrt";

                        // Prüfen ob Ausgabedatei vorhanden
                        if (File.Exists(sDatei) == false)
                        {
                            // If the template is missing, the run shows a message, resets the
                            // progress display and produces no report.
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Datei nicht vorhanden: " + sDatei, MessageBoxButtons.OK);
                            Ausgabe_Status_Reset();
                            return;
                        }

                        rpt.Load(sDatei);

                        // Bediener-Daten-Tabelle Spalten anlegen
                        for (int i = 0; i < ultraGrid1.DisplayLayout.Bands[0].Columns.Count; i++)
                        {
                            // Every grid column, hidden or not, is added in index order, so each
                            // row array below matches the table columns by position.
                            tblDaten.Columns.Add(ultraGrid1.DisplayLayout.Bands[0].Columns[i].Key, ultraGrid1.DisplayLayout.Bands[0].Columns[i].DataType);
                        }
                    }
                    else if (ulvAusgabe.ActiveItem.Index == 1)
                    {
                        // Ausgewählte Spalten
                        
                        // Ausgabedatei
                        if (bAusgabe_A4 == false)
                        {
                            // This view runs only with A4 output. Otherwise the run ends with a
                            // message.
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Ausgabe nur auf A4 möglich.\nAktion abgebrochen.", MessageBoxButtons.OK);
                            Ausgabe_Status_Reset();
                            return;
                        }

                        // This variant reuses the designer-embedded Report1 and edits its bands in
                        // place, while the standard variant loads an .mrt file from disk. The
                        // bands and data source columns are cleared first, so a second run does
                        // not stack the components of the first run.
                        rpt = Report1;

                        // These four template bands must exist under exactly these names in the
                        // embedded report. The instances created with new are replaced immediately
                        // by the lookup.
                        Stimulsoft.Report.Components.StiReportTitleBand fReportTitle1Band = new Stimulsoft.Report.Components.StiReportTitleBand();
                        fReportTitle1Band = (Stimulsoft.Report.Components.StiReportTitleBand)rpt.Pages[0].Components["ReportTitleBand1"];

                        Stimulsoft.Report.Components.StiReportTitleBand fReportTitle2Band = new Stimulsoft.Report.Components.StiReportTitleBand();
                        fReportTitle2Band = (Stimulsoft.Report.Components.StiReportTitleBand)rpt.Pages[0].Components["ReportTitleBand2"];

                        Stimulsoft.Report.Components.StiHeaderBand fHeaderBand1 = new Stimulsoft.Report.Components.StiHeaderBand();
                        fHeaderBand1 = (Stimulsoft.Report.Components.StiHeaderBand)rpt.Pages[0].Components["HeaderBand1"];

                        Stimulsoft.Report.Components.StiHeaderBand fHeaderBand2 = new Stimulsoft.Report.Components.StiHeaderBand();
                        fHeaderBand2 = (Stimulsoft.Report.Components.StiHeaderBand)rpt.Pages[0].Components["HeaderBand2"];

                        Stimulsoft.Report.Components.StiDataBand fDataBand = new Stimulsoft.Report.Components.StiDataBand();
                        fDataBand = (Stimulsoft.Report.Components.StiDataBand)rpt.Pages[0].Components["DataBand"];

                        Stimulsoft.Report.Components.StiPageFooterBand fPageFooterBand = new Stimulsoft.Report.Components.StiPageFooterBand();
                        fPageFooterBand = (Stimulsoft.Report.Components.StiPageFooterBand)rpt.Pages[0].Components["PageFooterBand"];

                        // Only the column header band and the data band are emptied. The title
                        // bands, HeaderBand2 and the footer keep their designed content and are
                        // only resized below.
                        fHeaderBand1.Components.Clear();
                        fDataBand.Components.Clear();

                        rpt.DataSources["kabdsql"].Columns.Clear();

                        // The rendered state is reset because Report1 is the same object on every
                        // run and may still hold pages from an earlier render.
                        rpt.ResetRenderedState();


                        iIndexListe = new List<int>();

                        // Visible columns are collected in grid index order, not display order.
                        // Each one gets a table column, a data source column, a header text and a
                        // cell.
                        for (int i = 0; i < ultraGrid1.DisplayLayout.Bands[0].Columns.Count; i++)
                        {
                            if (ultraGrid1.DisplayLayout.Bands[0].Columns[i].Hidden == false)
                            {
                                // sortierte Spalten in Liste speichern
                                string sKey = ultraGrid1.DisplayLayout.Bands[0].Columns[i].Key;
                                string sFormat;
                                // Only HeuteBarKassiert gets a two-decimal, group-separated
                                // format. Every other column is bound raw by its key.
                                if (sKey == "HeuteBarKassiert") sFormat = "{Format(\"{0:#,0.00}\", kabdsql." + sKey + ")}";
                                else sFormat = "{kabdsql." + sKey + "}";

                                Type dType = ultraGrid1.DisplayLayout.Bands[0].Columns[i].DataType;
                                // iIndexListe maps report position to grid index. It is [0, 1, 5]
                                // when only Kurzbez, Name and ZimmerNr are visible.
                                iIndexListe.Add(i);

                                // DataTable-Spalten anlegen
                                tblDaten.Columns.Add(sKey, dType);
                                
                                // Stimulsoft DataBand Spalten anlegen
                                rpt.DataSources["kabdsql"].Columns.Add(sKey, sKey, dType);

                                // Textfelder-Spaltennamen anlegen
                                Stimulsoft.Report.Components.StiText fTitle = new Stimulsoft.Report.Components.StiText();
                                fTitle.Name = "hd" + sKey;
                                // The header text is the column key itself, such as KontoKüche.
                                fTitle.Text = sKey;
                                fTitle.Top = 0.0;
                                fTitle.Height = 0.5;
                                fTitle.VertAlignment = Stimulsoft.Base.Drawing.StiVertAlignment.Center;
                                fTitle.TextBrush = new Stimulsoft.Base.Drawing.StiSolidBrush(Color.DarkBlue);
                                fTitle.Font = new System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold);
                                fHeaderBand1.Components.Add(fTitle);

                                if (dType == typeof(bool))
                                {
                                    fTitle.HorAlignment = Stimulsoft.Base.Drawing.StiTextHorAlignment.Center;

                                    // Datenzeilen als Checkbox anlegen

                                    Stimulsoft.Report.Components.StiCheckBox fText = new Stimulsoft.Report.Components.StiCheckBox();
                                    fText.Name = "dt" + sKey;
                                    // The checked state comes from the bound column, for example
                                    // {kabdsql.Maison}.
                                    fText.Checked = new Stimulsoft.Report.Components.StiCheckedExpression(sFormat);
                                    // Top 0.05 with height 0.4 leaves 0.05 below as well, which
                                    // centres the box vertically in a 0.5 cm row.
                                    fText.Top = 0.05;
                                    fText.Width = 0.4;
                                    fText.Height = 0.4;
                                    fText.Border.Side = Stimulsoft.Base.Drawing.StiBorderSides.All;
                                    fText.ContourColor = System.Drawing.Color.LimeGreen;

                                    fDataBand.Components.Add(fText);
                                }
                                else
                                {
                                    // Datenzeilen anlegen
                                    Stimulsoft.Report.Components.StiText fText = new Stimulsoft.Report.Components.StiText();
                                    fText.Name = "dt" + sKey;
                                    // Plain columns print their value as bound, for example
                                    // {kabdsql.Name}. HeuteBarKassiert prints with a group
                                    // separator and two decimals.
                                    fText.Text = sFormat;
                                    fText.Top = 0.0;
                                    fText.Height = 0.5;
                                    fText.VertAlignment = Stimulsoft.Base.Drawing.StiVertAlignment.Center;
                                    fText.Font = new System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Regular);
                                    fDataBand.Components.Add(fText);

                                    if (dType == typeof(decimal) || dType == typeof(long))
                                    {
                                        fText.HorAlignment = Stimulsoft.Base.Drawing.StiTextHorAlignment.Right;
                                        // HideZeros leaves numeric cells blank when the value is
                                        // 0.
                                        fText.HideZeros = true;
                                    }
                                }
                            }
                        }

                        // When every column is hidden there is nothing to lay out, so the run ends
                        // before any width or page work.
                        if (iIndexListe.Count == 0)
                        {
                            Ausgabe_Status_Reset();
                            return;
                        }

                        // Spaltenbreiten definieren
                        double[] fSpaltenbreite = new double[ultraGrid1.DisplayLayout.Bands[0].Columns.Count];

                        // Widths are in centimetres, the unit the report uses. Kurzbez 1.5 plus
                        // Name 4 puts the next column at Left = 5.5.
                        fSpaltenbreite[0] = 1.5;    // Kurzbez
                        fSpaltenbreite[1] = 4;      // Name
                        fSpaltenbreite[2] = 2.4;    // Code1
                        fSpaltenbreite[3] = 2.4;    // Code2
                        fSpaltenbreite[4] = 1.6;    // Commis

                        // Up to ZimmerNr the index equals the sSpaltennamen index. From
                        // ErlaubteWSNR on it is one lower, because sSpaltennamen entry 6 is not
                        // selected.
                        fSpaltenbreite[5] = 2;      // ZimmerNr
                        fSpaltenbreite[6] = 3;      // ErlaubteWSNR
                        fSpaltenbreite[7] = 2;      // MwSt_Rg
                        fSpaltenbreite[8] = 1.5;    // LagerNr
                        fSpaltenbreite[9] = 2.5;      // FassungAufHL
                        fSpaltenbreite[10] = 3.2;      // LagerNichtÄndern
                        fSpaltenbreite[11] = 3.5;      // LagerUmbuVorgabe
                        fSpaltenbreite[12] = 4;      // LagerUmbuVorgabeVon
                        fSpaltenbreite[13] = 4.1;      // LagerUmbuVorgabeNach
                        fSpaltenbreite[14] = 2.5;      // BedienerFür

                        fSpaltenbreite[15] = 2;      // KontoBespr
                        fSpaltenbreite[16] = 2;      // KontoPers
                        fSpaltenbreite[17] = 3;      // KontoEigenverbr
                        fSpaltenbreite[18] = 2.2;      // KontoKüche
                        fSpaltenbreite[19] = 2.2;      // KontoAllIncl

                        fSpaltenbreite[20] = 2.2;      // KontoBruch
                        fSpaltenbreite[21] = 2.7;      // KontoSchwund
                        fSpaltenbreite[22] = 3;      // KontoVerdWaren
                        fSpaltenbreite[23] = 2;      // BedEntgelt
                        fSpaltenbreite[24] = 2.5;      // Tischvorgabe

                        fSpaltenbreite[25] = 2;      // PersonalNr
                        fSpaltenbreite[26] = 1.5;      // LadeNr
                        fSpaltenbreite[27] = 4.3;      // Minusmenge
                        fSpaltenbreite[28] = 2.5;      // RabattArt
                        // Indexes 29 to 32 are the four discount-tier subqueries placed after
                        // RabattArt. After them, sSpaltennamen 30 and 31 land at 33 and 34.
                        fSpaltenbreite[29] = 2.6;      // Rabattstaffel 1

                        fSpaltenbreite[30] = 2.6;      // Rabattstaffel 2
                        fSpaltenbreite[31] = 2.6;      // Rabattstaffel 3
                        fSpaltenbreite[32] = 2.6;      // Rabattstaffel 4

                        fSpaltenbreite[33] = 3;      // Protokollkette
                        fSpaltenbreite[34] = 3;      // Inventurkette
                        // Index 35 comes from bdsqlketteumsatz0, which is written straight into
                        // the query. From TischVerschieben on, the offset to sSpaltennamen becomes
                        // +4.
                        fSpaltenbreite[35] = 4.5;      // ProtInvKetteTrotzUmsatz0
                        
                        fSpaltenbreite[36] = 3;      // TischVerschieben
                        fSpaltenbreite[37] = 2.7;      // Tischgestaltung
                        fSpaltenbreite[38] = 3.3;      // Raumgestaltung
                        fSpaltenbreite[39] = 3;      // VorgabeRaumNr
                        fSpaltenbreite[40] = 3;      // MitZimmerStarten
                        fSpaltenbreite[41] = 3.2;      // StammgAnzeigen
                        fSpaltenbreite[42] = 3.5;      // ZugZimmerAnzeigen
                        fSpaltenbreite[43] = 3.5;      // MitBelTischeStarten
                        fSpaltenbreite[44] = 3;      // TischplanDrucken
                        fSpaltenbreite[45] = 3;      // Tischreservierung
                        // RgÄndernFrüher at 46 is another inline column. From RgÄndernAktuell,
                        // sSpaltennamen 42, the offset becomes +5.
                        fSpaltenbreite[46] = 3;      // RgÄndernFrüher
                        fSpaltenbreite[47] = 3;      // RgÄndernAktuell
                        fSpaltenbreite[48] = 3.2;      // RgAusgabeFrüher
                        fSpaltenbreite[49] = 3;      // RgAusgabeAktuell
                        fSpaltenbreite[50] = 1.9;      // RgStorno
                        fSpaltenbreite[51] = 4;      // RgStornoUmbuSperren
                        
                        fSpaltenbreite[52] = 3;      // TischUmbuchen
                        fSpaltenbreite[53] = 3.5;      // TischUmbuchenBon
                        fSpaltenbreite[54] = 3;      // ZimmerBuchen
                        fSpaltenbreite[55] = 3.3;      // SammeltischBuchen
                        fSpaltenbreite[56] = 2.8;      // Tischübergabe
                        fSpaltenbreite[57] = 3;      // Tischübernahme
                        
                        fSpaltenbreite[58] = 1.8;      // Fassung
                        fSpaltenbreite[59] = 2.5;      // Wareneingang
                        fSpaltenbreite[60] = 3;      // LagerUmbuchen
                        fSpaltenbreite[61] = 2;      // Rechnung
                        fSpaltenbreite[62] = 3.3;      // Zwischenrechnung
                        fSpaltenbreite[63] = 4.2;      // SammeltischAbrechnen
                        fSpaltenbreite[64] = 2.3;      // SBmitZwBon
                        
                        fSpaltenbreite[65] = 1.5;      // Maison
                        fSpaltenbreite[66] = 3;      // NurEigeneTische
                        fSpaltenbreite[67] = 3.7;      // AlleTischeAbrechnen
                        fSpaltenbreite[68] = 2.6;      // Kartenwechsel
                        fSpaltenbreite[69] = 2.8;      // Sofortkorrektur
                        fSpaltenbreite[70] = 4.3;      // BedAbrBelTischeDrucken
                        fSpaltenbreite[71] = 1.3;      // Kartei
                        fSpaltenbreite[72] = 4.2;      // AdresseingabeÜbersicht
                        fSpaltenbreite[73] = 2.7;      // Umsatzabfrage
                        fSpaltenbreite[74] = 2;      // Anzahlung
                        fSpaltenbreite[75] = 2.8;      // Menübestellung
                        fSpaltenbreite[76] = 3.3;      // TermJournDrucken
                        fSpaltenbreite[77] = 1.0;      // PGM
                        fSpaltenbreite[78] = 2.5;      // Preisänderung
                        fSpaltenbreite[79] = 1.5;      // Schank
                        fSpaltenbreite[80] = 3.5;      // SchankTischmodus
                        fSpaltenbreite[81] = 2.7;      // ChipAufwerten
                        fSpaltenbreite[82] = 2.5;      // ChipLöschen
                        fSpaltenbreite[83] = 2.3;      // ChipÄndern
                        fSpaltenbreite[84] = 3.5;      // IstbestandEingeben
                        fSpaltenbreite[85] = 3.3;      // ZugAufSchankbed
                        // Kartenzuordnung, sSpaltennamen 81, ends the named columns at index 86.
                        fSpaltenbreite[86] = 3;      // Kartenzuordnung

                        // HeuteBarKassiert sits at grid index 87, one past the Kartenzuordnung
                        // column, because the query adds it right after the 82 named columns plus
                        // the four discount-tier subqueries and the two extra flag columns. The
                        // nine territory triples that follow fill indexes 88 to 114.
                        fSpaltenbreite[87] = 3;      // HeuteBarKassiert

                        fSpaltenbreite[88] = 2.1;   // Revier1von
                        fSpaltenbreite[89] = 2.1;   // Revier1bis
                        fSpaltenbreite[90] = 2.3;   // Revier1Preis

                        fSpaltenbreite[91] = 2.1;   // Revier2von
                        fSpaltenbreite[92] = 2.1;   // Revier2bis
                        fSpaltenbreite[93] = 2.3;   // Revier2Preis

                        fSpaltenbreite[94] = 2.1;   // Revier3von
                        fSpaltenbreite[95] = 2.1;   // Revier3bis
                        fSpaltenbreite[96] = 2.3;   // Revier3Preis

                        fSpaltenbreite[97] = 2.1;   // Revier4von
                        fSpaltenbreite[98] = 2.1;   // Revier4bis
                        fSpaltenbreite[99] = 2.3;   // Revier4Preis

                        fSpaltenbreite[100] = 2.1;   // Revier5von
                        fSpaltenbreite[101] = 2.1;   // Revier5bis
                        fSpaltenbreite[102] = 2.3;   // Revier5Preis
                        fSpaltenbreite[103] = 2.1;   // Revier6von
                        fSpaltenbreite[104] = 2.1;   // Revier6bis
                        fSpaltenbreite[105] = 2.3;   // Revier6Preis
                        fSpaltenbreite[106] = 2.1;   // Revier7von
                        fSpaltenbreite[107] = 2.1;   // Revier7bis
                        fSpaltenbreite[108] = 2.3;   // Revier7Preis
                        fSpaltenbreite[109] = 2.1;   // Revier8von
                        fSpaltenbreite[110] = 2.1;   // Revier8bis
                        fSpaltenbreite[111] = 2.3;   // Revier8Preis
                        fSpaltenbreite[112] = 2.1;   // Revier9von
                        fSpaltenbreite[113] = 2.1;   // Revier9bis
                        // Any column added to or moved in the SELECT shifts the indexes after it,
                        // so this table has to follow the query.
                        fSpaltenbreite[114] = 2.3;   // Revier9Preis

                        // Columns are laid side by side from the left edge, and the running total
                        // is the printed width. For example, Kurzbez (1.5), Name (4) and Code1
                        // (2.4) end at 7.9, which fits portrait.
                        double iLeftPointer = 0;
                        // Only visible columns are placed, in iIndexListe order, so hidden columns
                        // take no width.
                        for (int i = 0; i < iIndexListe.Count; i++)
                        {
                            Type dType = ultraGrid1.DisplayLayout.Bands[0].Columns[iIndexListe[i]].DataType;
                            string sKey = ultraGrid1.DisplayLayout.Bands[0].Columns[iIndexListe[i]].Key;

                            // Header and data components are found by the "hd"/"dt" prefix plus
                            // the column key given when they were created above. Renaming either
                            // prefix means changing both places.
                            fHeaderBand1.Components["hd" + sKey].Left = iLeftPointer;
                            // The header cell always gets the full column width. The data cell's
                            // width depends on its type.
                            fHeaderBand1.Components["hd" + sKey].Width = fSpaltenbreite[iIndexListe[i]];

                            if (dType == typeof(bool))
                            {
                                // A checkbox is 0.4 cm wide and is centred in its column. In a 3
                                // cm column starting at 10, it sits at 10 + (3 - 0.4) / 2 = 11.3.
                                fDataBand.Components["dt" + sKey].Left = iLeftPointer + ((fSpaltenbreite[iIndexListe[i]] - 0.4) / 2);
                            }
                            else
                            {
                                fDataBand.Components["dt" + sKey].Left = iLeftPointer;
                                if (dType == typeof(decimal) || dType == typeof(long))
                                {
                                    // Right-aligned numbers are drawn 0.4 cm narrower than their
                                    // column, which leaves a gap before the next column's text.
                                    fDataBand.Components["dt" + sKey].Width = fSpaltenbreite[iIndexListe[i]] - 0.4;
                                }
                                else
                                {
                                    fDataBand.Components["dt" + sKey].Width = fSpaltenbreite[iIndexListe[i]];
                                }
                            }

                            iLeftPointer = iLeftPointer + fSpaltenbreite[iIndexListe[i]];
                        }

                        // A total up to 19 cm prints portrait and a total up to 27.7 cm prints
                        // landscape. Anything wider is refused below, so the checks go from the
                        // narrowest case to the widest.
                        double cDocWidth = 19;
                        double cDocWidthMax = 27.7;

                        // For example, a total of 15.2 cm prints portrait and 24.6 cm prints
                        // landscape.
                        if (iLeftPointer <= cDocWidth)
                        {
                            rpt.Pages[0].Orientation = Stimulsoft.Report.Components.StiPageOrientation.Portrait;

                            // The title lines span the page width and Datum is right-aligned to
                            // it. A Datum field 3 cm wide gets Left 19 - 3 = 16.
                            fReportTitle1Band.Components["Linie1"].Width = cDocWidth;
                            fReportTitle1Band.Components["Datum"].Left = cDocWidth - fReportTitle1Band.Components["Datum"].Width;
                            fReportTitle2Band.Components["Linie2"].Width = cDocWidth;
                            fHeaderBand2.Components["Linie3"].Width = cDocWidth;

                            fPageFooterBand.Components["Linie4"].Width = cDocWidth;
                            fPageFooterBand.Components["Seite"].Left = cDocWidth - fPageFooterBand.Components["Seite"].Width;
                        }

                        if ((iLeftPointer > cDocWidth) && (iLeftPointer <= cDocWidthMax))
                        {
                            // Makes the same adjustments as for portrait, using 27.7 cm.
                            rpt.Pages[0].Orientation = Stimulsoft.Report.Components.StiPageOrientation.Landscape;

                            fReportTitle1Band.Components["Linie1"].Width = cDocWidthMax;
                            fReportTitle1Band.Components["Datum"].Left = cDocWidthMax - fReportTitle1Band.Components["Datum"].Width;
                            fReportTitle2Band.Components["Linie2"].Width = cDocWidthMax;
                            fHeaderBand2.Components["Linie3"].Width = cDocWidthMax;

                            fPageFooterBand.Components["Linie4"].Width = cDocWidthMax;
                            fPageFooterBand.Components["Seite"].Left = cDocWidthMax - fPageFooterBand.Components["Seite"].Width;
                        }

                        // At this point the bands have already been changed, but nothing has been
                        // rendered or printed.
                        if (iLeftPointer > cDocWidthMax)
                        {
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bediener, "Die Breite der ausgewählten Spalten übersteigt den Druckbereich.\nAktion abgebrochen.", MessageBoxButtons.OK);
                            Ausgabe_Status_Reset();
                            return;
                        }
                    }

                    // Only rows still visible after filtering are copied. RowFilterAction is
                    // AppearancesOnly, so filtered-out rows stay in Rows and must be skipped
                    // through HiddenResolved.
                    for (int i = 0; i < ultraGrid1.Rows.Count; i++)
                    {
                        if (!ultraGrid1.Rows[i].HiddenResolved)
                        {
                            // The selected-columns view copies only the cells listed in
                            // iIndexListe. The standard view copies every cell.
                            if (ulvAusgabe.ActiveItem.Index == 1)
                            {
                                // The values are taken in iIndexListe order, which is also the
                                // order the tblDaten columns were added in, so each value lines up
                                // with its own column.
                                object[] args = new object[iIndexListe.Count];
                                for (int x = 0; x < iIndexListe.Count; x++)
                                {
                                    args[x] = ultraGrid1.Rows[i].Cells[iIndexListe[x]].Value;
                                }
                                tblDaten.Rows.Add(args);
                            }
                            else
                            {
                                object[] args = new object[ultraGrid1.DisplayLayout.Bands[0].Columns.Count];
                                for (int x = 0; x < ultraGrid1.DisplayLayout.Bands[0].Columns.Count; x++)
                                {
                                    args[x] = ultraGrid1.Rows[i].Cells[x].Value;
                                }

                                tblDaten.Rows.Add(args);
                            }

                            itmp++;
                            // Progress is redrawn only in 10 % steps to limit DoEvents calls. With
                            // 250 visible rows, row 25 reaches 10 % and the next update comes at
                            // row 50.
                            height = Convert.ToInt32(((double)itmp / iRowCount) * 100);
                            // With 7 visible rows, row 1 gives 14, shows 14 % and raises the
                            // threshold to 20. Row 2 gives 29 and raises it to 30. Small lists
                            // therefore update on every row.
                            if (height >= progress)
                            {
                                lblAusgabe.Text = sStatusText + height.ToString() + "%";
                                ultraProgressBar1.Value = height;
                                progress = progress + 10;
                                // DoEvents lets the label and progress bar repaint while the loop
                                // still holds the UI thread.
                                Application.DoEvents();
                            }
                        }
                    }

                    // These four columns form the single data row registered as StatischeFelder.
                    tblStatischeFelder.Columns.Add("Anzahl_Datensätze", typeof(string));
                    tblStatischeFelder.Columns.Add("Sortierung", typeof(string));
                    tblStatischeFelder.Columns.Add("Filter", typeof(string));
                    tblStatischeFelder.Columns.Add("Lizenzname", typeof(string));
                    
                    // Collects one line per filtered column, separated by \n.
                    string sFilter = string.Empty;
                    for (int i = 0; i < ultraGrid1.DisplayLayout.Bands[0].Columns.Count; i++)
                    {
                        string sFilterText = string.Empty;
                        string sLogicalOperator = string.Empty;

                        if (ultraGrid1.DisplayLayout.Bands[0].ColumnFilters[i].FilterConditions.Count > 0)
                        {
                            foreach (FilterCondition condition in ultraGrid1.DisplayLayout.Bands[0].ColumnFilters[i].FilterConditions)
                            {
                                // The condition text is shown with brackets and quotes that are
                                // stripped one at a time. If a condition string lacks any of these
                                // characters, IndexOf returns -1 and Remove throws.
                                string sConditionName = condition.ToString();
                                                                
                                // öffnende eckige Klammer entfernen
                                sConditionName = sConditionName.Remove(sConditionName.IndexOf('['), 1);
                                // schließende eckige Klammer entfernen
                                sConditionName = sConditionName.Remove(sConditionName.IndexOf(']'), 1);
                                // erstes Hochkomma entfernen
                                sConditionName = sConditionName.Remove(sConditionName.IndexOf('\''), 1);
                                // letztes Hochkomma entfernen
                                sConditionName = sConditionName.Remove(sConditionName.LastIndexOf('\''), 1);

                                if (ultraGrid1.DisplayLayout.Bands[0].Columns[i].DataType == typeof(bool))
                                {
                                    // Boolean conditions show Wahr/Falsch instead of the
                                    // True/False of the condition text.
                                    sConditionName = sConditionName.Replace("True", "Wahr");
                                    sConditionName = sConditionName.Replace("False", "Falsch");
                                    
                                }

                                // The operator is taken from the row collection's filter for this
                                // column, and it is the same for every condition of that column.
                                if (ultraGrid1.Rows.ColumnFilters[i].LogicalOperator == FilterLogicalOperator.And)
                                {
                                    sLogicalOperator = " UND ";
                                }
                                else
                                {
                                    sLogicalOperator = " ODER ";
                                }
                                sFilterText = sFilterText + sConditionName + sLogicalOperator;
                            }
                            // Every condition appends the operator, so the last, dangling " UND
                            // "/" ODER " is cut off. All conditions of a column share one
                            // operator, so LastIndexOf hits the trailing one.
                            sFilterText = sFilterText.Remove(sFilterText.LastIndexOf(sLogicalOperator));

                            sFilter = sFilter + sFilterText + "\n";
                        }
                    }
                    // Column order must match the four columns above: record count, sort text,
                    // filter text and licence name.
                    tblStatischeFelder.Rows.Add(lblDatensaetze.Text, sSortedBy, sFilter, sFaName);

                    lblAusgabe.Text = "Bericht wird erstellt...";
                    Application.DoEvents();
                    
                    // Stimulsoft
                    try
                    {
                        // Both tables are registered on every run, the data rows and the single
                        // static row, before rendering.
                        rpt.RegData(tblDaten);
                        rpt.RegData(tblStatischeFelder);
                        rpt.Render(false);

                    }
                    catch (Exception ex)
                    {
                        // A failed render only shows the message. The code still goes on to show
                        // or print the report.
                        help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                    }                    

                    // The screen option opens the viewer. Otherwise the report goes to the
                    // printer.
                    if (rbAusgabeBildschirm.Checked)
                    {
                        try
                        {
                            // A failing localisation load is ignored, so the viewer still opens in
                            // its default language.
                            Stimulsoft.Report.StiConfig.LoadLocalization("Localization\\de.xml");
                        }
                        catch { }
                        rpt.Show();
                    }
                    else
                    {
                        if (bAusgabe_A4)
                        {
                            rpt.Print();
                        }
                        else
                        {
                            // Only non-A4 output prints without the printer dialog. A4 printing
                            // keeps the report's own dialog setting.
                            rpt.PrinterSettings.ShowDialog = false;
                            rpt.Print();
                        }
                    }

                    // Clears the status label and hides the progress bar once the output has been
                    // handed over.
                    Ausgabe_Status_Reset();
                }
                
            }
        }
        
        /// <summary>
        /// Called by every exit of the report branch once the progress bar is visible, and again at
        /// its end.
        /// </summary>
        private void Ausgabe_Status_Reset()
        {
            lblAusgabe.Text = string.Empty;
            ultraProgressBar1.Value = 0;
            ultraProgressBar1.Visible = false;
        }

        /// <summary>
        /// Removes filters, unhides columns, empties the DataSet and writes the check file if data
        /// changed. Any exception is swallowed, so closing is never blocked.
        /// </summary>
        private void formKABDSQL_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                //Filter löschen
                ultraGrid1.Rows.ColumnFilters.ClearAllFilters();

                foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
                {
                    col.Hidden = false;
                }

                _ds.Clear();

                // The check file is written only when an edit, copy, new record or delete
                // refreshed the data during this session.
                if (bWriteCheckfile == true) help.Write_Checkfile(kahelp.clsKahelp.CheckfileModus.Original);

                GC.Collect();
                GC.WaitForPendingFinalizers();
            }
            catch { }
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Sets the default sort text and translates the built-in strings of the grid and its
        /// filter menu into German.
        /// </summary>
        private void ultraGrid1_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // The default text matches the query's ORDER BY bdsqlkurz, which applies until the
            // user sorts by clicking a header.
            sSortedBy = "Sortierung: Kurzbez aufsteigend";

            // Deutsche Übersetzungen
            ResourceCustomizer ultraGridResourceCustomizer = Infragistics.Win.UltraWinGrid.Resources.Customizer;
            // Resources.Customizer is reached through the type, so these strings affect every
            // UltraGrid in the process, not only this one.
            ultraGridResourceCustomizer.SetCustomizedString("ColumnChooserButtonToolTip", "Spalten-Auswahl");
            ultraGridResourceCustomizer.SetCustomizedString("FilterClearButtonToolTip_FilterCell", "Filter-Kriterium löschen für \"{0}\"");
            ultraGridResourceCustomizer.SetCustomizedString("FilterClearButtonToolTip_RowSelector", "Alle Filter-Kriterien löschen");
            ultraGridResourceCustomizer.SetCustomizedString("GroupByButtonToolTip", "Sortierung umkehren");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDown_Operator_Contains", "Enthält");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDown_Operator_StartsWith", "Beginnt mit");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDownEquals", "Gleich");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDownLessThanOrEqualTo", "Kleiner gleich");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDownGreaterThanOrEqualTo", "Größer gleich");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDownAllItem", "ALLE");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterDropDownCustomItem", "Erweiterter Filter");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterLogicalOperator_And", "UND");
            ultraGridResourceCustomizer.SetCustomizedString("RowFilterLogicalOperator_Or", "ODER");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogTitle", "Erweiterter Filter");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogApplyLabelText", "{0} der folgenden Bedingungen muss zutreffen:");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogAllComboItem", "JEDE");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogAnyComboItem", "EINE");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogConditionAddButtonText", "Neu");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogConditionDeleteButtonText", "Löschen");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogOkButtonNoFiltersText", "keine Filter");
            ultraGridResourceCustomizer.SetCustomizedString("FilterDialogCancelButtonText", "Abbrechen");

            // weitere Übersetzungen
            ResourceCustomizer ultraGridFilterProviderResourceCustomizer = Infragistics.Win.SupportDialogs.Resources.Customizer;
            // The same process-wide effect holds for these filter UI provider strings.
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("FilterUIProvider_Menu_ClearFilter", "Filter löschen");
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("FilterUIProvider_Menu_NumberFilters", "Numerische Filter");
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("FilterUIProvider_Menu_TextFilters", "Text Filter");
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("FilterUIProvider_CancelButton", "Abbrechen");
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("UltraGridFilterUIProvider_BetweenOperand", "Von-Bis");
            ultraGridFilterProviderResourceCustomizer.SetCustomizedString("UltraGridFilterUIProvider_CustomFilter", "Erweiterter Filter");

        }

        /// <summary>
        /// Gives the custom filter dialog the same grey as the menu bar.
        /// </summary>
        private void ultraGrid1_BeforeCustomRowFilterDialog(object sender, BeforeCustomRowFilterDialogEventArgs e)
        {
            e.CustomRowFiltersDialog.BackColor = Color.FromArgb(231, 235, 239);
        }

        private void ultraGridFilterUIProvider1_AfterMenuPopulate(object sender, AfterMenuPopulateEventArgs e)
        {
            // In den Menüs "Number Filters" und "Text Filters" nur "Between" und "Custom Filter" behalten
            foreach (FilterTool tool in e.MenuItems)
            {
                if (tool is FilterMenuTool)
                {
                    FilterMenuTool menuTool = (FilterMenuTool)tool;

                    // The ids are compared as exact text, and any other submenu is left untouched.
                    if ((menuTool.Id == "Number Filters") || (menuTool.Id == "Text Filters"))
                    for (int i = menuTool.Tools.Count - 1; i >= 0; i--)
                    {
                        // The loop runs backwards because items are removed while iterating. Only
                        // "Between" and "Custom Filter" stay in the number and text filter menus.
                        if ((menuTool.Tools[i].Id != "Between") && (menuTool.Tools[i].Id != "Custom Filter"))
                        {
                            menuTool.Tools.Remove(menuTool.Tools[i]);
                        }
                    }
                }
            }
        }

        private void ultraGrid1_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            // Index -1, the filter row, is ignored, and data rows go to Bearbeiten.
            if (e.Row.Index >= 0) Bearbeiten(e.Row.Index);
        }

        /// <summary>
        /// Enter edits the active row, Down in the filter row jumps into the data, and Delete runs
        /// the delete button. Any exception, such as a null ActiveRow, is swallowed.
        /// </summary>
        private void ultraGrid1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Key codes 13, 40 and 46 are Enter, Down arrow and Delete. ActiveRow index -1
                // means the filter row is active.
                if (e.KeyValue == (int)Keys.Enter && ultraGrid1.ActiveRow != null) // Enter gedrückt
                {
                    // Reuses the double-click handler. The dummy sender is not read there, and
                    // that handler's own index check drops the filter row.
                    ultraGrid1_DoubleClickRow(new object(), new DoubleClickRowEventArgs(ultraGrid1.ActiveRow, RowArea.DataArea));
                }
                // VisibleRowCount > 1 ensures there is a data row below the filter row to jump to.
                if (e.KeyValue == (int)Keys.Down && ultraGrid1.ActiveRow.Index == -1 && ultraGrid1.Rows.VisibleRowCount > 1) // Filterzeile und Pfeil abwärts gedrückt
                {
                    // Down from the filter row jumps to the first data row. Visible row 0 is the
                    // filter row itself.
                    ultraGrid1.DisplayLayout.RowScrollRegions[0].VisibleRows[1].Row.Activate();
                    // Handled stops the grid from also processing the key and moving the
                    // selection.
                    e.Handled = true;
                }
                if (e.KeyValue == (int)Keys.Delete && ultraGrid1.ActiveRow.Index > -1) // Löschen gedrückt
                {
                    // Takes the same path as the button, including the lock check and the
                    // confirmation.
                    uBtnLoeschen_Click(uBtnLoeschen, new EventArgs());
                }
            }
            catch { }
        }

        private void ultraGrid1_AfterRowFilterChanged(object sender, AfterRowFilterChangedEventArgs e)
        {
            // Any change to the filters means the loaded saved filter no longer describes the
            // grid, so its name is cleared.
            lblDatensaetze_refresh();
            lblFilter.Text = string.Empty;
        }        

        private void ultraGrid1_AfterSortChange(object sender, BandEventArgs e)
        {
            string sSortIndicator = string.Empty;
            string sColumn = string.Empty;
            
            // Only the first sorted column is reported. HeaderClickAction is SortSingle, so there
            // is one at most.
            UltraGridColumn col = e.Band.SortedColumns[0];
            // Sorting Name descending, for example, gives "Sortierung: Name absteigend", which
            // later appears in reports.
            sColumn = col.Key;

            if (col.SortIndicator == SortIndicator.Ascending)
            {
                sSortIndicator = "aufsteigend";
            }
            if (col.SortIndicator == SortIndicator.Descending)
            {
                sSortIndicator = "absteigend";
            }
            
            sSortedBy = "Sortierung: " + sColumn + " " + sSortIndicator;
        }

        private void ultraGrid1_BeforeColumnChooserDisplayed(object sender, BeforeColumnChooserDisplayedEventArgs e)
        {
            // The grid's own chooser is cancelled and replaced by formColumnChooser.
            e.Cancel = true;

            // With the current SELECT this is 115, one row per grid column in index order.
            int pBuffer = iColumnCount;
            object[,] pGridVisible = new object[pBuffer, 2];

            for (int i = 0; i <= pBuffer - 1; i++)
            {
                pGridVisible[i, 0] = ultraGrid1.DisplayLayout.Bands[0].Columns[i].Key;
                // The chooser reads [i, 1] as the hidden flag and ticks every column that is not
                // hidden.
                pGridVisible[i, 1] = ultraGrid1.DisplayLayout.Bands[0].Columns[i].Hidden;
            }

            // The chooser gets this form and shows or hides ultraGrid1 columns directly on each
            // tick change.
            formColumnChooser fColumn = new formColumnChooser(pGridVisible, this);
            // The height is about 19 px per column plus 90. With 115 columns that is 2275 px, so
            // it is limited to screen height minus 100.
            int newHeight = 90 + (iColumnCount * 19);

            // For example, on a 1080 px screen 1080 - 2275 is below 100, so the height becomes
            // 980.
            if (Screen.PrimaryScreen.Bounds.Height - newHeight < 100)
            {
                newHeight = Screen.PrimaryScreen.Bounds.Height - 100;
            }

            fColumn.Height = newHeight;
            // The dialog is modal, and column changes are already applied while it is open.
            fColumn.ShowDialog();
        }

        private void ultraGrid1_AfterColPosChanged(object sender, AfterColPosChangedEventArgs e)
        {
            if (e.PosChanged == PosChanged.Swapped)
            {
                // Column moving and swapping are disabled in the designer, so this only runs if
                // that setting changes.
                ultraGrid1.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.None, true);
            }
        }
    }
}
