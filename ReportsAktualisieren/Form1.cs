/*
 * Walks the WS-plus-digits subfolders beside the program folder and reloads each .mrt report in
 * them with a dictionary file from WS\DCT, then saves it back. The dictionary is chosen by the
 * report's first data source or by its file name. The constructor fixes the base folder and, when
 * no GUI is wanted, runs the whole update at once. ReportsAktualisieren collects the folders, can
 * copy BedAbr.MRT from WS into each, updates the reports while counting them, and shows a summary.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Stimulsoft.Report;

namespace ReportsAktualisieren
{
    public partial class Form1 : Form
    {
        List<string> sDirList = null;
        /// <summary>
        /// iFileCount counts updated reports, iFileTotalCount updated plus failed ones, iDirCount
        /// folders with at least one update, and iBedAbrCount successful copies.
        /// </summary>
        int iDirCount = 0, iFileCount = 0, iFileTotalCount = 0, iBedAbrCount = 0;
        string sCurrentDir = null, sPathDCT = null;
        bool bShowGUI = false;

        public Form1(bool ShowGUI)
        {
            bShowGUI = ShowGUI;
            InitializeComponent();
            lblBedAbr.Text = String.Empty;
            sCurrentDir = Directory.GetCurrentDirectory();
            // A start folder ending in \wkcsetup, in any case, is replaced by its parent, e.g.
            // C:\App\WKCSetup becomes C:\App.
            if (sCurrentDir.ToLower().EndsWith("\\wkcsetup"))
                sCurrentDir = sCurrentDir.Remove(sCurrentDir.LastIndexOf("\\"));
            sPathDCT = sCurrentDir + "\\WS\\DCT\\";

            // Without a GUI the whole run happens here, before the form is shown.
            if (!bShowGUI)
                btnStarten_Click(btnStarten, new EventArgs());
        }

        private void btnStarten_Click(object sender, EventArgs e)
        {
            this.ReportsAktualisieren();
        }

        public void ReportsAktualisieren()
        {
            sDirList = new List<string>();
            // The button serves as both start and close: after a GUI run its text is OK, so the
            // next click reaches the final else branch and closes the form.
            if (btnStarten.Text == "Starten")
            {
                // Only BonRg.dct is checked up front; a missing BedAbr.dct or WarenEing.dct shows
                // up later as a per-file error.
                if (!File.Exists(sPathDCT + "BonRg.dct"))
                    MessageBox.Show("Datei nicht vorhanden: " + sPathDCT + "BonRg.dct");
                else
                {
                    StiReport report = new StiReport();

                    foreach (string sDir in Directory.GetDirectories(sCurrentDir))
                    {
                        // The last path segment is uppercased; it must be exactly five characters,
                        // start with WS and have a rest that parses as Int32. WS001 qualifies,
                        // while WSABC fails the parse and is skipped silently.
                        string sAktDir = sDir.ToUpper().Substring(sDir.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                        if (sAktDir.StartsWith("WS") && sAktDir.Length == 5)
                        {
                            try
                            {
                                Int32.Parse(sAktDir.Substring(2));
                                sDirList.Add(sCurrentDir + "\\" + sAktDir);
                            }
                            catch { }
                        }
                    }

                    for (int i = 0; i < sDirList.Count; i++)
                    {
                        if (cbBedAbr.Checked)
                        {
                            try
                            {
                                // The copy overwrites any existing file and happens before that
                                // folder's reports are processed, so the copied BedAbr.MRT is
                                // updated in the loop below.
                                if (File.Exists(sCurrentDir + "\\WS\\BedAbr.MRT"))
                                {
                                    File.Copy(sCurrentDir + "\\WS\\BedAbr.MRT", sDirList[i] + "\\BedAbr.MRT", true);
                                    iBedAbrCount++;
                                }
                            }
                            catch(Exception ex)
                            {
                                MessageBox.Show("Fehler beim Kopieren von 'BedAbr.MRT' von " + sCurrentDir + "\\WS nach " + sDirList[i] + " \n" + ex.Message);
                            }
                        }

                        bool bFileUpdated = false;

                        foreach (string sFile in Directory.GetFiles(sDirList[i]))
                        {
                            if (sFile.ToLower().EndsWith(".mrt"))
                            {
                                lblAktualisieren.Text = sFile.Substring(sCurrentDir.Length + 1);
                                // Lets the label repaint while the loop blocks the UI thread.
                                Application.DoEvents();
                                try
                                {
                                    report.Load(sFile);
                                    // The checks run in order, so a bedabr.mrt whose first data
                                    // source is BonRg gets BonRg.dct.
                                    if (report.DataSources[0].Name.ToLower() == "bonrg")
                                    {
                                        report.Dictionary.Load(sPathDCT + "BonRg.dct");
                                        report.Save(sFile);
                                        iFileCount++;
                                        iFileTotalCount++;
                                        bFileUpdated = true;
                                    }
                                    else if (sFile.Substring(sFile.LastIndexOf(Path.DirectorySeparatorChar)+1).ToLower() == "bedabr.mrt")
                                    {
                                        report.Dictionary.Load(sPathDCT + "BedAbr.dct");
                                        report.Save(sFile);
                                        iFileCount++;
                                        iFileTotalCount++;
                                        bFileUpdated = true;
                                    }
                                    else if (report.DataSources[0].Name.ToLower() == "wareneing")
                                    {
                                        report.Dictionary.Load(sPathDCT + "WarenEing.dct");
                                        report.Save(sFile);
                                        iFileCount++;
                                        iFileTotalCount++;
                                        bFileUpdated = true;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show("Fehler beim Aktualisieren von " + sFile + "\n" + ex.Message);
                                    // Failed reports count toward the total but not toward the
                                    // updated files. Reports that load but match no branch count
                                    // toward neither.
                                    iFileTotalCount++;
                                }
                            }
                        }

                        if (bFileUpdated)
                            iDirCount++;
                    }

                    lblAktualisieren.Text = iFileCount.ToString() + " von " + iFileTotalCount.ToString() + " Report-Dateien in " + iDirCount.ToString() + " Verzeichnissen aktualisiert";
                    if (cbBedAbr.Checked)
                        lblBedAbr.Text = "BedAbr.MRT in " + iBedAbrCount + " von " + sDirList.Count + " Verzeichnissen kopiert";

                    // With a GUI the summary stays visible and the button turns into OK; otherwise
                    // the form closes straight away.
                    if (bShowGUI)
                        btnStarten.Text = "OK";
                    else
                        this.Close();
                }
            }
            else
                this.Close();
        }
    }
}
