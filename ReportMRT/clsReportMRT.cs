/*
 * Queues and produces report output from a Stimulsoft template and a CSV data file for one
 * workstation number. Ausgabe either renders at once (text export for "a", interactive preview for
 * "b") or, for a print "d" or a PDF export "e", copies the data file to a time-stamped snapshot
 * and appends a row to the tblPrint queue. A background thread started by the constructor runs
 * Drucken, which takes the head row, renders it, prints or exports it, appends a record to a
 * per-workstation log, and then removes the row and its snapshot. Loaded templates are cached in
 * five index-aligned lists that are read and written only under a lock on sListReports, so the
 * caller and the thread never render at the same time. PrintJobsDone lets callers wait until the
 * queue has drained.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace ReportMRT
{
    public class clsReportMRT
    {
        /// <summary>
        /// Workstation number, embedded in every data, snapshot and log file name under C:\elvorix;
        /// for example, "01" gives MRT01.BEW.
        /// </summary>
        string sWSNR;
        string sWorkingDir;

     

        /// <summary>
        /// True only when the queue table is empty and no Ausgabe call is in progress; a queued row
        /// stays pending until Drucken has finished all its copies.
        /// </summary>
        public bool PrintJobsDone
        {
            get{ if (tblPrint.Rows.Count == 0 && !bPrintJobInWork) return true; else return false;}
        }

        
        /// <summary>
        /// Template currently being worked on; Ausgabe and Drucken both point it at an entry of
        /// rptListReports under the sListReports lock before using it.
        /// </summary>
        Stimulsoft.Report.StiReport rpt; //zentrale Stelle für Printer-zeugs

        /// <summary>
        /// Receives error messages, such as a missing report file, exceptions and write failures,
        /// tagged with the MRT table and, where known, the cash date.
        /// </summary>
        kalog.clsKalog log;

      


        Stimulsoft.Report.Dictionary.StiCsvSource csv = new Stimulsoft.Report.Dictionary.StiCsvSource();
        /// <summary>
        /// Cache key list; an index here selects the matching entry in each of the following four
        /// lists, so entries are always appended to all five together and never removed.
        /// </summary>
        List<string> sListReports = new List<string>();     //Listing der Rechnungsnamen (FileName)
        List<string> sListDrucker = new List<string>();     //Listing der verfügbaren Drucker
        List<Stimulsoft.Report.StiReport> rptListReports = new List<Stimulsoft.Report.StiReport>();     //Listing der StiReport mit je FileName
        List<DateTime> dtListReports = new List<DateTime>();     //Liste der Datenänderungszeitpunkt je Rechnung
        /// <summary>
        /// Left margin of page 1 as read when the template was first loaded; offsets are always
        /// applied relative to this value, never on top of each other.
        /// </summary>
        List<double> dblListSeiteneinzugOrig = new List<double>();     //Liste der Randeinzugs-Originalwerte
        /// <summary>
        /// Last offset applied per template, starting at 0; a zero offset on first use leaves the
        /// template margin untouched, and an unchanged offset skips setting the margin again.
        /// </summary>
        List<double> dblListSeiteneinzugLetzter = new List<double>();     //Liste der Randeinzugs-letzten verwendeten Werte


        

        System.Threading.Thread printThread;
        /// <summary>
        /// Print queue with one row per "d" or "e" request, processed by Drucken in insertion
        /// order; rows are added and removed only while holding a lock on the table itself.
        /// </summary>
        System.Data.DataTable tblPrint;
        string sDatasourceAlt = string.Empty;
        string sDatasourceNeu = string.Empty;
        /// <summary>
        /// Stamp of the last snapshot, kept so the next "d" or "e" call can wait until the stamp
        /// changes and never reuses a snapshot file name.
        /// </summary>
        string sDateTimeNow = string.Empty;
        /// <summary>
        /// Raised for the whole of an Ausgabe call, so PrintJobsDone does not report completion
        /// while a request is still being queued.
        /// </summary>
        bool bPrintJobInWork = false;

        /// <summary>
        /// Replacement table for data files with DS_Index 1. Column 0 holds the text to find and
        /// column 1 its replacement, applied row by row.
        /// </summary>
        string[,] sArraySonderzeichen;


        System.IO.StreamWriter sw;
        /// <summary>
        /// Per-job record log; Drucken rotates it to -1 and -2 files once it grows past 50 MB.
        /// </summary>
        string sLogFile;
        /// <summary>
        /// Passed to TrimStart to drop leading zeros from document and article numbers; for
        /// example, "000123" becomes "123".
        /// </summary>
        char[] chArrayNull;

        string sDecSep;

        /// <summary>
        /// Text export options, created on the first "a" call and reused by later ones.
        /// </summary>
        Stimulsoft.Report.Export.StiTxtExportSettings _StiTxtExportSettings = null;

        public clsReportMRT(string WSNR, string WorkingDir)
        {
            sWSNR = WSNR;
            sWorkingDir = WorkingDir;

            log= new kalog.clsKalog(WSNR, WorkingDir); //nach Ausgabe 28.09.16 der Logging-Klasse

            sLogFile = @"C:\elvorix\MRT" + sWSNR + ".LOG";

            chArrayNull = new char[] { '0' };

            sDecSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;

            

            sArraySonderzeichen = new string[3, 2];
            sArraySonderzeichen[0, 0] = "ÿ"; sArraySonderzeichen[0, 1] = Environment.NewLine; //02.11.16 für Fiskaly: Bons immer mit NewLine!
            sArraySonderzeichen[1, 0] = "Ž"; sArraySonderzeichen[1, 1] = "Ä";
            sArraySonderzeichen[2, 0] = "\u0081" ; sArraySonderzeichen[2, 1] = "ü";

           
            





            // Printer names are captured only here; a printer installed after construction is not
            // in sListDrucker and cannot be selected by name in Ausgabe.
            foreach(string Drucker in System.Drawing.Printing.PrinterSettings.InstalledPrinters)
            {
                sListDrucker.Add(Drucker);
            }
            
            

            
            //Tabelle für Druckqueue mit eigenem Thread verarbeiten:
            tblPrint = new System.Data.DataTable();
            // Column order matters: Ausgabe fills rows by position with Rows.Add, so its values
            // must follow this sequence.
            tblPrint.Columns.Add("rpt", typeof(string));            //FileName des zu druckenden Reports (neue Version 26.11.15: FileName, word 10 Zeichen
            tblPrint.Columns.Add("printset", typeof(System.Drawing.Printing.PrinterSettings));   //Printer
            tblPrint.Columns.Add("Anzahl", typeof(int));            //Anzahl der Ausdrucke
            tblPrint.Columns.Add("DS_Index", typeof(int));          //Index aus Tabelle für Datasource-Link
            tblPrint.Columns.Add("DS_Path", typeof(string));        //Quelldatei für Datasource
            tblPrint.Columns.Add("Kassendatum", typeof(string));    //Kassendatum des Rechnungslaufes (YYMMdd)
            tblPrint.Columns.Add("Seiteneinzug", typeof(double));   //Seiteneinzug in cm
            tblPrint.Columns.Add("ExportPDF", typeof(bool));        //TRUE/FALSE
            tblPrint.Columns.Add("ExportPDF_FileName", typeof(string)); //Wenn gedruckt werden soll, dann oben TRUE setzen und FileName verwenden
            // The worker is a background thread, so it does not keep the process alive; it starts
            // polling at once, which is why tblPrint must be built before this point.
            printThread = new System.Threading.Thread(Drucken);
            printThread.IsBackground = true; 
            printThread.Start();


        }

       

        /// <summary>
        /// Produces output for one template according to AusgabeArt. "d" queues a print, "e" queues
        /// a PDF export to FileName, "a" renders at once and writes a text export to FileName, and
        /// "b" opens an interactive preview; any other value does nothing and still returns 0.
        /// Returns 0 on success, 1 if the template file does not exist, 2 if no printer name
        /// results, and 3 after a logged exception. The offset is given in millimetres and divided
        /// by 10 before it is added to the first page's left margin.
        /// </summary>
        public int Ausgabe
            (
            string ReportName,
            int Anzahl,
            string AusgabeArt,
            string FileName,
            string Druckername,
            int Datasource,
            string KassendatumYYMMDD,
            int SeiteneinzugPlusMinusMillimeter
            )
        {

            // Upper-casing makes the cache key independent of the caller's spelling, so "a.mrt"
            // and "A.MRT" share one cached template.
            ReportName = ReportName.ToUpper();



            bPrintJobInWork = true;

            // This check runs before any case, so even an unknown AusgabeArt with a missing file
            // returns 1.
            if (!System.IO.File.Exists(ReportName))
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT, "Datei nicht vorhanden: '" + ReportName + "'", kalog.clsKalog.enumLogModus.no_echo, KassendatumYYMMDD);
                bPrintJobInWork = false;
                return 1;
            }
            

            try
            {
                switch (AusgabeArt.ToLower())
                {
                    // "e" and "d" share one path; the only difference is the ExportPDF flag stored
                    // in the row.
                    case "e":
                    case "d":
                        System.Drawing.Printing.PrinterSettings printset = new System.Drawing.Printing.PrinterSettings();
                        // Live data file written by the caller; its contents at this moment become
                        // the job's data.
                        sDatasourceAlt = @"C:\elvorix\MRT" + sWSNR + ".BEW";
                        // An unknown or empty name leaves whatever printer name a new
                        // PrinterSettings starts with; the call returns 2 only if that name is
                        // empty.
                        if (!string.IsNullOrEmpty(Druckername) && sListDrucker.Contains(Druckername)) printset.PrinterName = Druckername;
                        if (string.IsNullOrEmpty(printset.PrinterName))
                        {
                            bPrintJobInWork = false;
                            return 2;
                        }
                        //26.11.15: da Datei nach jedem Ausdruck sofort gelöscht wird, kann hier ohne weiteres auch mehr als eine Datei gleichzeitig vorhanden sein

                        while (sDateTimeNow == DateTime.Now.ToString("ddMMyyyyHHmmssfff"))
                        {
                            //abwarten
                        }




                        // The empty loop above spins until the millisecond stamp differs from the
                        // previous one, so two calls within the same millisecond still get
                        // distinct snapshot names.
                        sDateTimeNow = DateTime.Now.ToString("ddMMyyyyHHmmssfff");

                        // Position 12 is just after "C:\elvorix\", so the stamp precedes "MRT".
                        // For example, WSNR "01" gives C:\elvorix\02112016143005123MRT01.BEW.
                        // Each queued job gets its own snapshot of the data file, so the caller
                        // may rewrite the .BEW right away.
                        sDatasourceNeu = sDatasourceAlt.Insert(12,sDateTimeNow);

                        // Overwriting is allowed; Drucken deletes the snapshot when the job ends,
                        // whether it succeeded or failed.
                        System.IO.File.Copy(sDatasourceAlt, sDatasourceNeu, true);
                        // Values follow the column order. For example, 5 mm is stored as 0.5, and
                        // the ExportPDF flag is true only for "e".
                        lock (tblPrint) tblPrint.Rows.Add(ReportName, printset, Anzahl, Datasource, sDatasourceNeu, KassendatumYYMMDD, (double)SeiteneinzugPlusMinusMillimeter / 10, AusgabeArt.ToLower() == "e", FileName);

                        bPrintJobInWork = false;
                        break;

                    // Synchronous text output. It holds the cache lock so the worker cannot render
                    // the shared template meanwhile, and it reads the live data file rather than a
                    // snapshot.
                    case "a":
                        lock (sListReports)
                        {
                        int iIndex = 0;
                        double dblSeiteneinzug = (double)SeiteneinzugPlusMinusMillimeter / 10;
                        
                        // Cache lookup: on a hit, the template is reloaded only when the file's
                        // last write time differs from the stored one; on a miss, it is loaded and
                        // one entry is appended to each of the five parallel lists.
                        if (sListReports.Contains(ReportName))
                        {
                            iIndex = sListReports.IndexOf(ReportName);
                            rpt = rptListReports[iIndex];

                            if (System.IO.File.GetLastWriteTime(ReportName) != dtListReports[iIndex])
                            {
                                rpt.Load(ReportName);
                                dtListReports[iIndex] = System.IO.File.GetLastWriteTime(ReportName);
                            }
                        }
                        else
                        {
                            rpt = new Stimulsoft.Report.StiReport();
                            rpt.Load(ReportName);
                            sListReports.Add(ReportName);
                            rptListReports.Add(rpt);
                            dtListReports.Add(System.IO.File.GetLastWriteTime(ReportName));
                            // Margin of the first page before any offset, kept as the base for all
                            // later offsets.
                            dblListSeiteneinzugOrig.Add(rpt.Pages[0].Margins.Left);
                            dblListSeiteneinzugLetzter.Add(0);
                            iIndex = sListReports.IndexOf(ReportName);
                        }
                        //wenn gleich wie letzter Seiteneinzug, dann nicht setzen
                        if (dblSeiteneinzug != dblListSeiteneinzugLetzter[iIndex])
                        {
                            dblListSeiteneinzugLetzter[iIndex] = dblSeiteneinzug;
                            // Errors from setting the margin are swallowed; the new offset has
                            // already been recorded at that point.
                            try
                            {
                                rpt.Pages[0].Margins.Left = (dblListSeiteneinzugOrig[iIndex] + dblSeiteneinzug < 0) ? 0 : dblListSeiteneinzugOrig[iIndex] + dblSeiteneinzug;
                            }
                            catch
                            {
                            }
                        }

                        // The template must contain a CSV data source named BonRg; if it is
                        // missing or of another type, these lines throw and the call returns 3.
                        csv = (Stimulsoft.Report.Dictionary.StiCsvSource)rpt.DataSources["BonRg"];
                        csv.Path = @"C:\elvorix\MRT" + sWSNR + ".BEW";
                        // Code page 1252 (Windows Latin-1) is used to read the CSV file.
                        csv.CodePage = 1252; //Import MRT!



                        // As with "d", an empty resulting printer name returns 2 before anything
                        // is rendered or exported.
                        System.Drawing.Printing.PrinterSettings printset1 = new System.Drawing.Printing.PrinterSettings();
                        
                        if (!string.IsNullOrEmpty(Druckername) && sListDrucker.Contains(Druckername)) printset1.PrinterName = Druckername;
                        if (string.IsNullOrEmpty(printset1.PrinterName))
                        {
                            bPrintJobInWork = false;
                            return 2;
                        }
                        
                        rpt.PrinterSettings.ShowDialog = false;
                        rpt.Render(false);
                        // The text export keeps blank lines, draws no borders and writes no
                        // page-feed code.
                        if (_StiTxtExportSettings == null)
                        {
                            _StiTxtExportSettings = new Stimulsoft.Report.Export.StiTxtExportSettings();
                            _StiTxtExportSettings.KillSpaceLines = false;
                            _StiTxtExportSettings.DrawBorder = false;
                            _StiTxtExportSettings.PutFeedPageCode = false;
                        }
                        rpt.ExportDocument(Stimulsoft.Report.StiExportFormat.Text, FileName, _StiTxtExportSettings);
                        }
                        break;

                    // Interactive preview, with the same cache, margin and data-source handling as
                    // "a"; the selected printer is handed to the report's own print dialog.
                    case "b":
                        lock (sListReports)
                        {
                        int iIndex2 = 0;
                        double dblSeiteneinzug2 = (double)SeiteneinzugPlusMinusMillimeter / 10;

                        if (sListReports.Contains(ReportName))
                        {
                            iIndex2 = sListReports.IndexOf(ReportName);
                            rpt = rptListReports[iIndex2];

                            if (System.IO.File.GetLastWriteTime(ReportName) != dtListReports[iIndex2])
                            {
                                rpt.Load(ReportName);
                                dtListReports[iIndex2] = System.IO.File.GetLastWriteTime(ReportName);
                            }
                        }
                        else
                        {
                            rpt = new Stimulsoft.Report.StiReport();
                            rpt.Load(ReportName);
                            sListReports.Add(ReportName);
                            rptListReports.Add(rpt);
                            dtListReports.Add(System.IO.File.GetLastWriteTime(ReportName));
                            dblListSeiteneinzugOrig.Add(rpt.Pages[0].Margins.Left);
                            dblListSeiteneinzugLetzter.Add(0);
                            iIndex2 = sListReports.IndexOf(ReportName);
                        }
                        //wenn gleich wie letzter Seiteneinzug, dann nicht setzen
                        if (dblSeiteneinzug2 != dblListSeiteneinzugLetzter[iIndex2])
                        {
                            dblListSeiteneinzugLetzter[iIndex2] = dblSeiteneinzug2;
                            try
                            {
                                rpt.Pages[0].Margins.Left = (dblListSeiteneinzugOrig[iIndex2] + dblSeiteneinzug2 < 0) ? 0 : dblListSeiteneinzugOrig[iIndex2] + dblSeiteneinzug2;
                            }
                            catch
                            {
                            }
                        }

                        csv = (Stimulsoft.Report.Dictionary.StiCsvSource)rpt.DataSources["BonRg"];

                        //13.12.13
                        csv.Path = @"C:\elvorix\MRT" + sWSNR + ".BEW";
                        csv.CodePage = 1252; //Import MRT!


                        
                        System.Drawing.Printing.PrinterSettings printset2 = new System.Drawing.Printing.PrinterSettings();
                        
                        if (!string.IsNullOrEmpty(Druckername) && sListDrucker.Contains(Druckername)) printset2.PrinterName = Druckername;
                        if (string.IsNullOrEmpty(printset2.PrinterName))
                        {
                            bPrintJobInWork = false;
                            return 2;
                        }

                        // The print dialog is enabled, so printing from the preview window asks
                        // the user first.
                        rpt.PrinterSettings.ShowDialog = true;     
                        //stimulsoft ab 2015 v2015.2.0
                        rpt.PrinterSettings.PrinterName = printset2.PrinterName;
                        //27.07.15 Stimulsoft-Version 2015.2 alte Version bei vorherigem Einzug Fehlermeldung: 
                        //      Der eingegebene Ser. Port:... ist falsch (= alte Versions-Einstellungen von Druck)
                        rpt.Render(false);



                        try
                        {
                            // A missing or unreadable localization file is ignored, and the
                            // preview opens with the library's default texts.
                            Stimulsoft.Report.StiConfig.LoadLocalization(@"Localization\de.xml");
                        }
                        catch
                        {

                        }
                        rpt.Show();
                        }
                        break;

                    default:
                        break;

                }


                // Unknown AusgabeArt values also reach this point and therefore return 0.
                bPrintJobInWork = false;
                return 0;


            }
            catch(Exception e)
            {
                // Only the message is logged; the flag is reset and 3 is returned below.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT, e.Message, kalog.clsKalog.enumLogModus.no_echo,KassendatumYYMMDD);
            }

            bPrintJobInWork = false;
            return 3;

        }//Ausgabe













        #region PDF-Export mit Stimulsoft

        /// <summary>
        /// Gestartet als Thread im Konstruktor
        /// </summary>
        void Drucken()
        {
            string sFile;//Report-Inhalte:
            int iAnzahl = 0;
            int i;

            string sDataSourceName = string.Empty;
            string sDatasourceOrig = string.Empty;
            string sDatasourceNew = string.Empty;
            string sKassendatumYYMMdd = string.Empty;

            double dblSeiteneinzug = 0;
            int iIndex = 0;


            bool bExportPDF = false;
            System.Data.DataTable tblJob;
            
            // Endless polling loop. It sleeps 100 ms while the queue is empty and otherwise
            // handles only the head row. The finally block always deletes that row, and because a
            // row still in the Added state is removed from the collection outright, the next job
            // moves to index 0 and a failing job is dropped instead of blocking the queue.
            while(true)
            {
                if(tblPrint.Rows.Count==0)
                {
                    System.Threading.Thread.Sleep(100);
                }
                else
                {
                    try
                    {

                        
                        lock (tblPrint)
                        {
                            // The head row is copied into a one-row clone under the lock, so its
                            // fields can be read while Ausgabe appends rows; the original row
                            // stays in place until the finally block.
                            tblJob = tblPrint.Clone();
                            tblJob.ImportRow(tblPrint.Rows[0]);
                        }
                        bExportPDF = (bool)tblJob.Rows[0]["ExportPDF"];
                        sFile = tblJob.Rows[0]["rpt"].ToString();
                        sKassendatumYYMMdd = tblJob.Rows[0]["Kassendatum"].ToString();
                        
                        // A PDF export ignores the requested offset and uses 0, which leaves the
                        // template's own margin.
                        dblSeiteneinzug = (bExportPDF) ? 0 : System.Convert.ToDouble(tblJob.Rows[0]["Seiteneinzug"]);
                        // The whole job, from cache lookup to the last copy, runs under this lock,
                        // so an "a" or "b" call waits until the job is finished.
                        lock (sListReports)
                        {

                        //wenn nicht drucken, sondern PDF-Export, dann Normalausdruck (nicht Bondrucker)!


                        if (sListReports.Contains(sFile))
                        {
                            iIndex = sListReports.IndexOf(sFile);
                            rpt = rptListReports[iIndex];

                            if (System.IO.File.GetLastWriteTime(sFile) != dtListReports[iIndex])
                            {
                                rpt.Load(sFile);
                                dtListReports[iIndex] = System.IO.File.GetLastWriteTime(sFile);
                            }
                        }
                        else
                        {
                            rpt = new Stimulsoft.Report.StiReport();
                            rpt.Load(sFile);
                            sListReports.Add(sFile);
                            rptListReports.Add(rpt);
                            dtListReports.Add(System.IO.File.GetLastWriteTime(sFile));
                            dblListSeiteneinzugOrig.Add(rpt.Pages[0].Margins.Left);
                            dblListSeiteneinzugLetzter.Add(0);
                            // Count - 1 equals IndexOf here, since the name was just appended and
                            // was not present before.
                            iIndex = sListReports.Count - 1;
                        }



                        // A PDF is written once regardless of Anzahl; a print goes out Anzahl
                        // times, and 0 or less prints nothing.
                        iAnzahl = (bExportPDF) ? 1 : (int)tblJob.Rows[0]["Anzahl"];

                        i = (int)tblJob.Rows[0]["DS_Index"];
                        sDataSourceName = "BonRg";
                        sDatasourceOrig = tblJob.Rows[0]["DS_Path"].ToString();
                        // The snapshot is copied again to one fixed working file per workstation,
                        // so the template's data source path stays the same from job to job and
                        // the snapshot itself is not changed.
                        sDatasourceNew = @"C:\elvorix\MRT" + sWSNR + "x.BEW";
                        System.IO.File.Copy(sDatasourceOrig, sDatasourceNew, true);
                        //03.05.16: Umstellung Bon auf Encoding 1252 (davor 8560):
                        if ((int)tblJob.Rows[0]["DS_Index"] == 1)
                        {
                            string sZeile = string.Empty; ;
                            // For DS_Index 1, the whole file is read as code page 1252, each table
                            // entry is replaced in turn, and the text is written back in the same
                            // code page.
                            sZeile = System.IO.File.ReadAllText(sDatasourceNew, Encoding.GetEncoding(1252));
                            for (int n = 0; n < sArraySonderzeichen.GetLength(0); n++)
                            {
                                sZeile = sZeile.Replace(sArraySonderzeichen[n, 0], sArraySonderzeichen[n, 1]);
                            }

                            System.IO.File.WriteAllText(sDatasourceNew, sZeile, Encoding.GetEncoding(1252)); //02.11.16 da nicht erkannt wird, wenn letzte Zeile ohne V-NewLine
                        }



                        // This check must run before the stored offset is updated below; the
                        // rendered state is reset when the data path or the offset differs from
                        // the previous job for this template.
                        if (((Stimulsoft.Report.Dictionary.StiCsvSource)rpt.DataSources[sDataSourceName]).Path != sDatasourceNew || dblSeiteneinzug != dblListSeiteneinzugLetzter[iIndex])
                        {
                            rpt.ResetRenderedState();
                        }
                        ((Stimulsoft.Report.Dictionary.StiCsvSource)rpt.DataSources[sDataSourceName]).Path = sDatasourceNew;
                        //13.12.13: Import für MRT-CVS *beförderreiss*:
                        ((Stimulsoft.Report.Dictionary.StiCsvSource)rpt.DataSources[sDataSourceName]).CodePage = 1252;
                        





                        //wenn gleich wie letzter Seiteneinzug, dann nicht setzen
                        if (dblSeiteneinzug != dblListSeiteneinzugLetzter[iIndex])
                        {
                            // Same clamping as in Ausgabe: the original margin plus the offset,
                            // never below 0.
                            dblListSeiteneinzugLetzter[iIndex] = dblSeiteneinzug;
                            try
                            {
                                rpt.Pages[0].Margins.Left = (dblListSeiteneinzugOrig[iIndex] + dblSeiteneinzug < 0) ? 0 : dblListSeiteneinzugOrig[iIndex] + dblSeiteneinzug;
                            }
                            catch
                            {
                            }

                        }
                            
                        // No dialog is shown, since printing happens unattended on this thread.
                        rpt.PrinterSettings.ShowDialog = false;


                        rpt.Render(false);    //Siehe oben: sonst wird Datei-1 zu spät geladen. Sprich: EINMAL die Daten importieren

                        // One iteration per copy; each copy is also logged separately below.
                        for (int x = 0; x < iAnzahl; x++)
                        {
                            if(bExportPDF)
                            {
                                try
                                {
                                    // The target directory is the path up to the last backslash,
                                    // created if absent; for example, C:\out\a.pdf gives C:\out.
                                    if(!System.IO.Directory.Exists(tblJob.Rows[0]["ExportPDF_FileName"].ToString().Remove(tblJob.Rows[0]["ExportPDF_FileName"].ToString().LastIndexOf("\\"))))
                                    {
                                        System.IO.Directory.CreateDirectory(tblJob.Rows[0]["ExportPDF_FileName"].ToString().Remove(tblJob.Rows[0]["ExportPDF_FileName"].ToString().LastIndexOf("\\")));
                                    }
                                    rpt.ExportDocument(Stimulsoft.Report.StiExportFormat.Pdf, tblJob.Rows[0]["ExportPDF_FileName"].ToString());
                                }catch(Exception Ex)
                                {
                                    // PDF errors are logged here, and the iteration goes on to
                                    // write the job record.
                                    log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT, "Fehler bei Export PDF (" + tblJob.Rows[0]["ExportPDF_FileName"] + "): \n" + Ex.Message, kalog.clsKalog.enumLogModus.no_echo,sKassendatumYYMMdd);
                                }
                            }else{
                                //nun in Tabelle:
                                rpt.Print(false, (System.Drawing.Printing.PrinterSettings)tblJob.Rows[0]["printset"]);
                            }



                            // Writing the record has its own try block, so a failure there never
                            // stops the copy loop or the queue.
                            try
                            {
                                string sLog;
                                // Record format: time, then printer or PDF path, then template
                                // name, then either Bon-Nr with the article list or Rg-Nr.
                                sLog = DateTime.Now.ToString("dd.MM.yyyy, HH:mm:ss") + ": ";
                                if (bExportPDF) sLog = sLog + "Export PDF: " + tblJob.Rows[0]["ExportPDF_FileName"]+ "; "; else sLog = sLog + "Drucker: " + ((System.Drawing.Printing.PrinterSettings)tblJob.Rows[0]["printset"]).PrinterName + "; ";
                                sLog = sLog + "Report: " + sFile + "; ";
                                
                                //Artikelbezeichnung
                                if (string.IsNullOrEmpty(rpt.CompiledReport.DataSources["BonRg"].Rows[0]["Zahlungsaufstellung_Zahlungsart_1"].ToString().Trim()))
                                {   //dann Bon:
                                    // An empty Zahlungsaufstellung_Zahlungsart_1 in the first data
                                    // row selects the Bon format; otherwise only Rechnungsnummer
                                    // is logged.
                                    sLog = sLog + "Bon-Nr: " + rpt.CompiledReport.DataSources["BonRg"].Rows[0]["Bonnummer"].ToString().TrimStart(chArrayNull) + "; ";
                                    sLog = sLog + "Artikel: ";
                                    // Each data row adds "quantity x " when MengeString is not
                                    // blank, then the article number without leading zeros and the
                                    // trimmed designation; for example, "2 x 15 Tee, ".
                                    for (int w=0; w < rpt.CompiledReport.DataSources["BonRg"].Rows.Count; w++) {
                                        if (!string.IsNullOrEmpty(rpt.CompiledReport.DataSources["BonRg"].Rows[w]["MengeString"].ToString().Trim())) sLog = sLog + rpt.CompiledReport.DataSources["BonRg"].Rows[w]["MengeString"] + " x ";
                                            sLog = sLog + rpt.CompiledReport.DataSources["BonRg"].Rows[w]["ArtikelNummer"].ToString().TrimStart(chArrayNull) + " "
                                                + rpt.CompiledReport.DataSources["BonRg"].Rows[w]["ArtikelBezeichnung"].ToString().Trim() + ", ";
                                    }
                                    // Drops the trailing ", " left by the last row.
                                    sLog = sLog.Remove(sLog.Length - 2);
                                }
                                else
                                {
                                    sLog = sLog + "Rg-Nr: " + rpt.CompiledReport.DataSources["BonRg"].Rows[0]["Rechnungsnummer"].ToString().TrimStart(chArrayNull);
                                }





                                //Log in Datei schreiben
                                if (System.IO.File.Exists(sLogFile))
                                {
                                    System.IO.FileInfo fiLog = new System.IO.FileInfo(sLogFile);
                                    // Past 52428800 bytes, -2 is deleted, -1 becomes -2 and the
                                    // current file becomes -1, so at most three files exist and
                                    // the next write starts a fresh file.
                                    if (fiLog.Length > 52428800) //50 MB
                                    {
                                        if (System.IO.File.Exists(@"c:\elvorix\MRT" + sWSNR + "-2.log")) System.IO.File.Delete(@"c:\elvorix\MRT" + sWSNR + "-2.log");
                                        if (System.IO.File.Exists(@"c:\elvorix\MRT" + sWSNR + "-1.log")) System.IO.File.Move(@"c:\elvorix\MRT" + sWSNR + "-1.log", @"c:\elvorix\MRT" + sWSNR + "-2.log");
                                        System.IO.File.Move(@"c:\elvorix\MRT" + sWSNR + ".log", @"c:\elvorix\MRT" + sWSNR + "-1.log");
                                    }
                                }
                                // Up to 100 attempts without delay; the loop ends at the first
                                // successful write, and only a failure on the last attempt is
                                // logged.
                                for (int k = 0; k < 100; k++)
                                {
                                    try
                                    {
                                        sw = new System.IO.StreamWriter(sLogFile, true, Encoding.GetEncoding(1252));
                                        sw.WriteLine(sLog);
                                        sw.Close();
                                        break;
                                    }
                                    catch (Exception Exx)
                                    {
                                        if (k == 99)
                                        {
                                            log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT,"Schreibfehler " + sLogFile + " \n" + Exx.Message, kalog.clsKalog.enumLogModus.no_echo);
                                        }
                                    }
                                }
                            }catch(Exception Ex)
                            {
                                // Errors while building the record, such as a missing column or an
                                // empty data source, are logged here.
                                log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT, "Schreibfehler " + sLogFile + " \n" + Ex.Message, kalog.clsKalog.enumLogModus.no_echo);
                            }



                        }

                        }
                    }
                    catch(Exception Ex)
                    {
                        // Any other job failure is logged with the job's cash date; the finally
                        // block still removes the job.
                        log.Logfiles_write(kalog.clsKalog.enumTabellen.MRT,"Fehler bei Druck: " + Ex.Message, kalog.clsKalog.enumLogModus.no_echo,sKassendatumYYMMdd);
                    }
                    finally
                    {
                        //Datei löschen
                        lock (tblPrint) tblPrint.Rows[0].Delete();
                        // The job's snapshot is deleted when the job ends; the fixed working copy
                        // x.BEW is kept and overwritten by the next job.
                        if (!string.IsNullOrEmpty(sDatasourceOrig)) System.IO.File.Delete(sDatasourceOrig);
                    }
                }
            }
        }

        #endregion

    }
}
