using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Pelrivex.Kasse.Display.Classes;
using Pelrivex.Kasse.Display.ControlsBon;

namespace Pelrivex.Kasse.Display.Forms
{
    /// <summary>
    /// Hauptfenster des Küchen-/Bardisplays: übernimmt die Bondateien der Kassen in BONDISPLAY und
    /// zeigt die offenen Bons des Displays (Variablen.Kennzeichen) als Kacheln.
    /// </summary>
    public partial class FrmDisplayBons : Form
    {
        private BonDisplayEinst _einst = null;
        private GetDisplayBonsPvsw _getbons = null;
        private InsertUpdateDisplayBonsPvsw _insertBons = null;
        private DateTime _letzteAnzeige = DateTime.MinValue;

        public FrmDisplayBons()
        {
            InitializeComponent();
        }

        private void FrmDisplayBons_Load(object sender, EventArgs e)
        {
            try
            {
                //Datenbank aus der PARAM.INI im Arbeitsverzeichnis
                clsReadIniParam param = new clsReadIniParam(Environment.CurrentDirectory + @"\PARAM.INI");
                if (!string.IsNullOrEmpty(param.SqlServer))
                    DisplayConnectionPvsw.sServer = param.SqlServer.Trim();
                if (!string.IsNullOrEmpty(param.SqlDatenbank))
                    DisplayConnectionPvsw.sDatabase = param.SqlDatenbank;

                //Die Bondateien der Kassen, Error.log und die Meldungen liegen im Arbeitsverzeichnis (relativ:
                //CheckBonFile setzt den ganzen Pfad der Bondatei beim Umbenennen in Großbuchstaben)
                Variablen.PfadKdisp = ".";

                //Display ist aktiv, solange die Datei offen ist; Program schliesst und löscht sie am Ende
                Variablen.ActiveFilename = Variablen.PfadKdisp + @"\KDISP" + Variablen.Kennzeichen + ".AKT";
                Variablen.KdispActive = new StreamWriter(Variablen.ActiveFilename, false);
                Variablen.KdispActive.WriteLine(DateTime.Now.ToString());
                Variablen.KdispActive.Flush();

                DisplayStarten();
            }
            catch (Exception ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "FrmDisplayBons_Load");
                MessageBox.Show("Das Display konnte nicht gestartet werden: " + ex.Message);
                //erst nach dem Laden schliessen
                this.BeginInvoke(new MethodInvoker(this.Close));
            }
        }

        /// <summary>
        /// Einstellungen lesen, neue Bons übernehmen, Bons anzeigen und die Aktualisierung starten
        /// </summary>
        internal void DisplayStarten()
        {
            Variablen.DicPrintMenge = new Dictionary<string, cColorAmount>();
            _einst = new GetEinstellungenPVSW().BonDisplayEinstellungen;
            Variablen.Messagepath = _einst.MessagePath;
            _getbons = new GetDisplayBonsPvsw();
            _insertBons = new InsertUpdateDisplayBonsPvsw();

            lblDisplay.Text = "Display " + Variablen.Kennzeichen;
            lvKumuliert.Font = _einst.DispFont;
            lvFertig.Font = _einst.DispFont;

            NeueBonsEinlesen();
            BonsAnzeigen();
            tmRefresh.Interval = Variablen.BonTimeout;
            tmRefresh.Start();
        }

        /// <summary>
        /// Bondateien aller Kassen für dieses Display in BONDISPLAY übernehmen
        /// </summary>
        /// <returns>Anzahl der übernommenen Artikel</returns>
        internal int NeueBonsEinlesen()
        {
            int neu = 0;
            new CheckBonFile().CheckFile("*");

            foreach (string zeile in Variablen.BonList)
            {
                if (zeile.Trim().Length == 0)
                    continue;

                BonDisplayData data = new BonDisplayData(zeile);
                //Zeile war nicht lesbar (BonDisplayData hat den Fehler gemeldet): nicht übernehmen
                if (data.ID == null)
                {
                    ClsWriteLog.WriteLogFile("Zeile nicht übernommen: " + zeile, "NeueBonsEinlesen");
                    continue;
                }
                _insertBons.InsertBon(data);
                neu++;
            }

            if (neu > 0 && _einst.Signalbeibon)
                System.Media.SystemSounds.Beep.Play();

            return neu;
        }

        /// <summary>
        /// Eine Kachel je offenem Bon; Bons, deren Artikel alle fertig sind, gehen ins Archiv
        /// </summary>
        internal void BonsAnzeigen()
        {
            List<Control> alteKacheln = new List<Control>();
            foreach (Control ctrl in flpBons.Controls)
                alteKacheln.Add(ctrl);

            flpBons.SuspendLayout();
            flpBons.Controls.Clear();
            foreach (Control ctrl in alteKacheln)
                ctrl.Dispose();

            Dictionary<decimal, BonCtrl2> kacheln = new Dictionary<decimal, BonCtrl2>();
            foreach (BonDisplayData data in _getbons.GetOpenBons(false, true, false))
            {
                BonCtrl2 bon;
                if (!kacheln.TryGetValue(data.BonNr, out bon))
                {
                    bon = new BonCtrl2(data, _einst, _getbons, _insertBons, false);
                    bon.KasseDisplayBonsReady += new KasseDisplayEventHandler(BonCtrl_KasseDisplayBonsReady);
                    bon.KasseDispDeleteGesBon += new KasseDisplayEventHandler(BonCtrl_KasseDispDeleteGesBon);
                    bon.KasseDisplayRefresh += new KasseDisplayEventHandler(BonCtrl_KasseDisplayRefresh);
                    bon.KasseDispDoubleClick += new KasseDisplayEventHandler(BonCtrl_KasseDispDoubleClick);
                    kacheln.Add(data.BonNr, bon);
                }
                bon.AddControl(data.IsGrafBeilage ? EnumControls.PictureBox : EnumControls.Label, data);
            }

            foreach (BonCtrl2 bon in kacheln.Values)
            {
                bon.CheckIfAllReady();
                if (bon.DeleteThisBon)
                {
                    BonLoeschen(bon.BonList);
                    bon.Dispose();
                }
                else
                    flpBons.Controls.Add(bon);
            }
            flpBons.ResumeLayout();

            if (lvKumuliert.Visible)
                KumuliertAnzeigen();
            if (lvFertig.Visible)
                FertigeBonsAnzeigen();

            _letzteAnzeige = DateTime.Now;
        }

        /// <summary>
        /// Artikel vom Display ins Archiv (fertige Bons)
        /// </summary>
        private void BonLoeschen(List<BonDisplayData> bons)
        {
            foreach (BonDisplayData data in bons)
            {
                _insertBons.DeleteBon(data);
                Variablen.DicPrintMenge.Remove(data.ID);
            }
        }

        private void KumuliertAnzeigen()
        {
            lvKumuliert.Items.Clear();
            foreach (BonDisplayArtikelKumuliert artikel in _getbons.GetOpenBonsArtikelKumuliert())
            {
                ListViewItem lvw = new ListViewItem(artikel.Menge.ToString());
                lvw.SubItems.Add(artikel.Artielbez);
                lvKumuliert.Items.Add(lvw);
            }
        }

        private void FertigeBonsAnzeigen()
        {
            lvFertig.Items.Clear();
            foreach (BonDisplayData data in _getbons.GetOpenBonsArchiv())
            {
                ListViewItem lvw = new ListViewItem(data.DatumVon.ToShortTimeString());
                lvw.SubItems.Add(data.sTischOhneKomma);
                lvw.SubItems.Add(data.BonNr.ToString());
                lvw.SubItems.Add(data.Menge.ToString());
                lvw.SubItems.Add(data.ArBez);
                lvw.SubItems.Add(data.DatumBis.ToShortTimeString());
                lvw.Tag = data;
                lvFertig.Items.Add(lvw);
            }
        }

        /// <summary>
        /// Fertig einer Kachel: die ausgewählten Artikel (mit ihrer Teilmenge) oder der ganze Bon
        /// </summary>
        internal void BonCtrl_KasseDisplayBonsReady(object o, KasseDisplayEvents e)
        {
            foreach (BonDisplayData data in e.bonItemsList)
            {
                //Kommentarartikel bleibt stehen, solange seine Bonsorte nicht ganz fertig ist
                if (data.Status == "F" || data.DoNotDeleteBon)
                    continue;

                int menge = data.GetRestMenge();
                if (data.PrintMenge > 0 && data.PrintMenge < menge)
                    menge = data.PrintMenge;
                _insertBons.UpdateBonStatus(data, menge);
                Variablen.DicPrintMenge.Remove(data.ID);

                //mit dem Artikel sind auch seine Beilagen fertig
                if (data.GetRestMenge() == 0)
                    foreach (BonDisplayData beilage in _getbons.GetOpenBeilBonsID(data))
                        _insertBons.UpdateBonStatus(beilage, beilage.GetRestMenge());
            }

            if (_einst.Autmessagesend && e.bonItemsList.Count > 0)
            {
                BonDisplayData data = e.bonItemsList[0];
                WriteMessageFile.WriteMessageToFile("Tisch " + data.sTischOhneKomma + " Bon " + data.BonNr + ": fertig", data.KellnerKurz);
            }

            BonsAnzeigen();
        }

        /// <summary>
        /// Bon löschen einer Kachel: der ganze Bon geht ins Archiv
        /// </summary>
        internal void BonCtrl_KasseDispDeleteGesBon(object o, KasseDisplayEvents e)
        {
            BonLoeschen(e.bonItemsList);
            BonsAnzeigen();
        }

        /// <summary>
        /// nach der Zuweisung einer Bonnummer
        /// </summary>
        private void BonCtrl_KasseDisplayRefresh(object o, KasseDisplayEvents e)
        {
            BonsAnzeigen();
        }

        /// <summary>
        /// Klick auf ein Beilagenbild: dieser Artikel ist fertig
        /// </summary>
        private void BonCtrl_KasseDispDoubleClick(object o, KasseDisplayEvents e)
        {
            BonCtrl_KasseDisplayBonsReady(o, new KasseDisplayEvents(new List<BonDisplayData> { e.bonData }));
        }

        private void tmRefresh_Tick(object sender, EventArgs e)
        {
            tmRefresh.Stop();
            try
            {
                //neue Bons sofort anzeigen, sonst jede Minute (Farbe der wartenden Bons)
                if (NeueBonsEinlesen() > 0 || DateTime.Now - _letzteAnzeige > TimeSpan.FromMinutes(1))
                    BonsAnzeigen();
            }
            catch (Exception ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "tmRefresh_Tick");
            }
            finally
            {
                tmRefresh.Start();
            }
        }

        private void btnFertigeBons_Click(object sender, EventArgs e)
        {
            lvFertig.Visible = !lvFertig.Visible;
            flpBons.Visible = !lvFertig.Visible;
            btnFertigeBons.Text = lvFertig.Visible ? "Offene Bons" : "Fertige Bons";
            if (lvFertig.Visible)
                FertigeBonsAnzeigen();
        }

        private void btnKumuliert_Click(object sender, EventArgs e)
        {
            lvKumuliert.Visible = !lvKumuliert.Visible;
            if (lvKumuliert.Visible)
                KumuliertAnzeigen();
        }

        private void btnBeenden_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void FrmDisplayBons_FormClosing(object sender, FormClosingEventArgs e)
        {
            tmRefresh.Stop();
        }
    }
}
