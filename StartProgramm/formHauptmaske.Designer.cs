namespace StartProgramm
{
    partial class formHauptmaske
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        private void InitializeComponent()
        {
            this.ubtnEinstAllg = new Infragistics.Win.Misc.UltraButton();
            this.ubtnBelegnummern = new Infragistics.Win.Misc.UltraButton();
            this.ubtnPasswoerter = new Infragistics.Win.Misc.UltraButton();
            this.ubtnSteuertabelle = new Infragistics.Win.Misc.UltraButton();
            this.ubtnWaehrungen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnEinstArbPlatz = new Infragistics.Win.Misc.UltraButton();
            this.ubtnArtikel = new Infragistics.Win.Misc.UltraButton();
            this.ubtnWarengruppen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnWarenhauptgruppen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnBediener = new Infragistics.Win.Misc.UltraButton();
            this.ubtnBetriebe = new Infragistics.Win.Misc.UltraButton();
            this.ubtnChipdetails = new Infragistics.Win.Misc.UltraButton();
            this.ubtnChipgruppen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnGaestekartei = new Infragistics.Win.Misc.UltraButton();
            this.ubtnKarten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnInterneKonten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLager = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLieferanten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnTischgruppen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnZahlungsarten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnGutscheine = new Infragistics.Win.Misc.UltraButton();
            this.ubtnKassabuch = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswProtokoll = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswArtikelstatistik = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswWarengruppenstatistik = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswTischgruppenstatistik = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswZahlungsaufstellung = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswArbeitszeitauswertung = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswSteuerauswertung = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswBedienerabrechnung = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswTagesabschluss = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAuswMonatsAuswertungen = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerBestellungWareneingang = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerInventurlisteDifferenzenliste = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerKorrBestandAbspeichernDiffKorr = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerWareneingang = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerDifferenzenliste = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerDiffKorr = new Infragistics.Win.Misc.UltraButton();
            this.ubtnLagerBestellvorschlag = new Infragistics.Win.Misc.UltraButton();
            this.ubtnTischplan = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // ubtnEinstAllg
            // 
            this.ubtnEinstAllg.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnEinstAllg.Location = new System.Drawing.Point(10, 10);
            this.ubtnEinstAllg.Name = "ubtnEinstAllg";
            this.ubtnEinstAllg.Size = new System.Drawing.Size(300, 40);
            this.ubtnEinstAllg.TabIndex = 0;
            this.ubtnEinstAllg.Text = "Einstellungen allgemein";
            this.ubtnEinstAllg.Click += new System.EventHandler(this.ubtnEinstAllg_Click);
            // 
            // ubtnBelegnummern
            // 
            this.ubtnBelegnummern.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnBelegnummern.Location = new System.Drawing.Point(320, 10);
            this.ubtnBelegnummern.Name = "ubtnBelegnummern";
            this.ubtnBelegnummern.Size = new System.Drawing.Size(300, 40);
            this.ubtnBelegnummern.TabIndex = 1;
            this.ubtnBelegnummern.Text = "Belegnummern";
            this.ubtnBelegnummern.Click += new System.EventHandler(this.ubtnBelegnummern_Click);
            // 
            // ubtnPasswoerter
            // 
            this.ubtnPasswoerter.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnPasswoerter.Location = new System.Drawing.Point(630, 10);
            this.ubtnPasswoerter.Name = "ubtnPasswoerter";
            this.ubtnPasswoerter.Size = new System.Drawing.Size(300, 40);
            this.ubtnPasswoerter.TabIndex = 2;
            this.ubtnPasswoerter.Text = "Passwörter";
            this.ubtnPasswoerter.Click += new System.EventHandler(this.ubtnPasswoerter_Click);
            // 
            // ubtnSteuertabelle
            // 
            this.ubtnSteuertabelle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnSteuertabelle.Location = new System.Drawing.Point(10, 60);
            this.ubtnSteuertabelle.Name = "ubtnSteuertabelle";
            this.ubtnSteuertabelle.Size = new System.Drawing.Size(300, 40);
            this.ubtnSteuertabelle.TabIndex = 3;
            this.ubtnSteuertabelle.Text = "Steuertabelle";
            this.ubtnSteuertabelle.Click += new System.EventHandler(this.ubtnSteuertabelle_Click);
            // 
            // ubtnWaehrungen
            // 
            this.ubtnWaehrungen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnWaehrungen.Location = new System.Drawing.Point(320, 60);
            this.ubtnWaehrungen.Name = "ubtnWaehrungen";
            this.ubtnWaehrungen.Size = new System.Drawing.Size(300, 40);
            this.ubtnWaehrungen.TabIndex = 4;
            this.ubtnWaehrungen.Text = "Währungen";
            this.ubtnWaehrungen.Click += new System.EventHandler(this.ubtnWaehrungen_Click);
            // 
            // ubtnEinstArbPlatz
            // 
            this.ubtnEinstArbPlatz.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnEinstArbPlatz.Location = new System.Drawing.Point(630, 60);
            this.ubtnEinstArbPlatz.Name = "ubtnEinstArbPlatz";
            this.ubtnEinstArbPlatz.Size = new System.Drawing.Size(300, 40);
            this.ubtnEinstArbPlatz.TabIndex = 5;
            this.ubtnEinstArbPlatz.Text = "Einstellungen Arbeitsplatz";
            this.ubtnEinstArbPlatz.Click += new System.EventHandler(this.ubtnEinstArbPlatz_Click);
            // 
            // ubtnArtikel
            // 
            this.ubtnArtikel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnArtikel.Location = new System.Drawing.Point(10, 110);
            this.ubtnArtikel.Name = "ubtnArtikel";
            this.ubtnArtikel.Size = new System.Drawing.Size(300, 40);
            this.ubtnArtikel.TabIndex = 6;
            this.ubtnArtikel.Text = "Artikel";
            this.ubtnArtikel.Click += new System.EventHandler(this.ubtnArtikel_Click);
            // 
            // ubtnWarengruppen
            // 
            this.ubtnWarengruppen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnWarengruppen.Location = new System.Drawing.Point(320, 110);
            this.ubtnWarengruppen.Name = "ubtnWarengruppen";
            this.ubtnWarengruppen.Size = new System.Drawing.Size(300, 40);
            this.ubtnWarengruppen.TabIndex = 7;
            this.ubtnWarengruppen.Text = "Warengruppen";
            this.ubtnWarengruppen.Click += new System.EventHandler(this.ubtnWarengruppen_Click);
            // 
            // ubtnWarenhauptgruppen
            // 
            this.ubtnWarenhauptgruppen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnWarenhauptgruppen.Location = new System.Drawing.Point(630, 110);
            this.ubtnWarenhauptgruppen.Name = "ubtnWarenhauptgruppen";
            this.ubtnWarenhauptgruppen.Size = new System.Drawing.Size(300, 40);
            this.ubtnWarenhauptgruppen.TabIndex = 8;
            this.ubtnWarenhauptgruppen.Text = "Warenhauptgruppen";
            this.ubtnWarenhauptgruppen.Click += new System.EventHandler(this.ubtnWarenhauptgruppen_Click);
            // 
            // ubtnBediener
            // 
            this.ubtnBediener.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnBediener.Location = new System.Drawing.Point(10, 160);
            this.ubtnBediener.Name = "ubtnBediener";
            this.ubtnBediener.Size = new System.Drawing.Size(300, 40);
            this.ubtnBediener.TabIndex = 9;
            this.ubtnBediener.Text = "Bediener";
            this.ubtnBediener.Click += new System.EventHandler(this.ubtnBediener_Click);
            // 
            // ubtnBetriebe
            // 
            this.ubtnBetriebe.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnBetriebe.Location = new System.Drawing.Point(320, 160);
            this.ubtnBetriebe.Name = "ubtnBetriebe";
            this.ubtnBetriebe.Size = new System.Drawing.Size(300, 40);
            this.ubtnBetriebe.TabIndex = 10;
            this.ubtnBetriebe.Text = "Betriebe";
            this.ubtnBetriebe.Click += new System.EventHandler(this.ubtnBetriebe_Click);
            // 
            // ubtnChipdetails
            // 
            this.ubtnChipdetails.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnChipdetails.Location = new System.Drawing.Point(630, 160);
            this.ubtnChipdetails.Name = "ubtnChipdetails";
            this.ubtnChipdetails.Size = new System.Drawing.Size(300, 40);
            this.ubtnChipdetails.TabIndex = 11;
            this.ubtnChipdetails.Text = "Chipdetails";
            this.ubtnChipdetails.Click += new System.EventHandler(this.ubtnChipdetails_Click);
            // 
            // ubtnChipgruppen
            // 
            this.ubtnChipgruppen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnChipgruppen.Location = new System.Drawing.Point(10, 210);
            this.ubtnChipgruppen.Name = "ubtnChipgruppen";
            this.ubtnChipgruppen.Size = new System.Drawing.Size(300, 40);
            this.ubtnChipgruppen.TabIndex = 12;
            this.ubtnChipgruppen.Text = "Chipgruppen";
            this.ubtnChipgruppen.Click += new System.EventHandler(this.ubtnChipgruppen_Click);
            // 
            // ubtnGaestekartei
            // 
            this.ubtnGaestekartei.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnGaestekartei.Location = new System.Drawing.Point(320, 210);
            this.ubtnGaestekartei.Name = "ubtnGaestekartei";
            this.ubtnGaestekartei.Size = new System.Drawing.Size(300, 40);
            this.ubtnGaestekartei.TabIndex = 13;
            this.ubtnGaestekartei.Text = "Gästekartei";
            this.ubtnGaestekartei.Click += new System.EventHandler(this.ubtnGaestekartei_Click);
            // 
            // ubtnKarten
            // 
            this.ubtnKarten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKarten.Location = new System.Drawing.Point(630, 210);
            this.ubtnKarten.Name = "ubtnKarten";
            this.ubtnKarten.Size = new System.Drawing.Size(300, 40);
            this.ubtnKarten.TabIndex = 14;
            this.ubtnKarten.Text = "Karten";
            this.ubtnKarten.Click += new System.EventHandler(this.ubtnKarten_Click);
            // 
            // ubtnInterneKonten
            // 
            this.ubtnInterneKonten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnInterneKonten.Location = new System.Drawing.Point(10, 260);
            this.ubtnInterneKonten.Name = "ubtnInterneKonten";
            this.ubtnInterneKonten.Size = new System.Drawing.Size(300, 40);
            this.ubtnInterneKonten.TabIndex = 15;
            this.ubtnInterneKonten.Text = "Interne Konten";
            this.ubtnInterneKonten.Click += new System.EventHandler(this.ubtnInterneKonten_Click);
            // 
            // ubtnLager
            // 
            this.ubtnLager.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLager.Location = new System.Drawing.Point(320, 260);
            this.ubtnLager.Name = "ubtnLager";
            this.ubtnLager.Size = new System.Drawing.Size(300, 40);
            this.ubtnLager.TabIndex = 16;
            this.ubtnLager.Text = "Lager";
            this.ubtnLager.Click += new System.EventHandler(this.ubtnLager_Click);
            // 
            // ubtnLieferanten
            // 
            this.ubtnLieferanten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLieferanten.Location = new System.Drawing.Point(630, 260);
            this.ubtnLieferanten.Name = "ubtnLieferanten";
            this.ubtnLieferanten.Size = new System.Drawing.Size(300, 40);
            this.ubtnLieferanten.TabIndex = 17;
            this.ubtnLieferanten.Text = "Lieferanten";
            this.ubtnLieferanten.Click += new System.EventHandler(this.ubtnLieferanten_Click);
            // 
            // ubtnTischgruppen
            // 
            this.ubtnTischgruppen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnTischgruppen.Location = new System.Drawing.Point(10, 310);
            this.ubtnTischgruppen.Name = "ubtnTischgruppen";
            this.ubtnTischgruppen.Size = new System.Drawing.Size(300, 40);
            this.ubtnTischgruppen.TabIndex = 18;
            this.ubtnTischgruppen.Text = "Tischgruppen";
            this.ubtnTischgruppen.Click += new System.EventHandler(this.ubtnTischgruppen_Click);
            // 
            // ubtnZahlungsarten
            // 
            this.ubtnZahlungsarten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnZahlungsarten.Location = new System.Drawing.Point(320, 310);
            this.ubtnZahlungsarten.Name = "ubtnZahlungsarten";
            this.ubtnZahlungsarten.Size = new System.Drawing.Size(300, 40);
            this.ubtnZahlungsarten.TabIndex = 19;
            this.ubtnZahlungsarten.Text = "Zahlungsarten";
            this.ubtnZahlungsarten.Click += new System.EventHandler(this.ubtnZahlungsarten_Click);
            // 
            // ubtnGutscheine
            // 
            this.ubtnGutscheine.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnGutscheine.Location = new System.Drawing.Point(630, 310);
            this.ubtnGutscheine.Name = "ubtnGutscheine";
            this.ubtnGutscheine.Size = new System.Drawing.Size(300, 40);
            this.ubtnGutscheine.TabIndex = 20;
            this.ubtnGutscheine.Text = "Gutscheine";
            this.ubtnGutscheine.Click += new System.EventHandler(this.ubtnGutscheine_Click);
            // 
            // ubtnKassabuch
            // 
            this.ubtnKassabuch.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnKassabuch.Location = new System.Drawing.Point(10, 360);
            this.ubtnKassabuch.Name = "ubtnKassabuch";
            this.ubtnKassabuch.Size = new System.Drawing.Size(300, 40);
            this.ubtnKassabuch.TabIndex = 21;
            this.ubtnKassabuch.Text = "Kassabuch";
            this.ubtnKassabuch.Click += new System.EventHandler(this.ubtnKassabuch_Click);
            // 
            // ubtnAuswProtokoll
            // 
            this.ubtnAuswProtokoll.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswProtokoll.Location = new System.Drawing.Point(320, 360);
            this.ubtnAuswProtokoll.Name = "ubtnAuswProtokoll";
            this.ubtnAuswProtokoll.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswProtokoll.TabIndex = 22;
            this.ubtnAuswProtokoll.Text = "Protokoll";
            this.ubtnAuswProtokoll.Click += new System.EventHandler(this.ubtnAuswProtokoll_Click);
            // 
            // ubtnAuswArtikelstatistik
            // 
            this.ubtnAuswArtikelstatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswArtikelstatistik.Location = new System.Drawing.Point(630, 360);
            this.ubtnAuswArtikelstatistik.Name = "ubtnAuswArtikelstatistik";
            this.ubtnAuswArtikelstatistik.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswArtikelstatistik.TabIndex = 23;
            this.ubtnAuswArtikelstatistik.Text = "Artikelstatistik";
            this.ubtnAuswArtikelstatistik.Click += new System.EventHandler(this.ubtnAuswArtikelstatistik_Click);
            // 
            // ubtnAuswWarengruppenstatistik
            // 
            this.ubtnAuswWarengruppenstatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswWarengruppenstatistik.Location = new System.Drawing.Point(10, 410);
            this.ubtnAuswWarengruppenstatistik.Name = "ubtnAuswWarengruppenstatistik";
            this.ubtnAuswWarengruppenstatistik.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswWarengruppenstatistik.TabIndex = 24;
            this.ubtnAuswWarengruppenstatistik.Text = "Warengruppenstatistik";
            this.ubtnAuswWarengruppenstatistik.Click += new System.EventHandler(this.ubtnAuswWarengruppenstatistik_Click);
            // 
            // ubtnAuswTischgruppenstatistik
            // 
            this.ubtnAuswTischgruppenstatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswTischgruppenstatistik.Location = new System.Drawing.Point(320, 410);
            this.ubtnAuswTischgruppenstatistik.Name = "ubtnAuswTischgruppenstatistik";
            this.ubtnAuswTischgruppenstatistik.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswTischgruppenstatistik.TabIndex = 25;
            this.ubtnAuswTischgruppenstatistik.Text = "Tischgruppenstatistik";
            this.ubtnAuswTischgruppenstatistik.Click += new System.EventHandler(this.ubtnAuswTischgruppenstatistik_Click);
            // 
            // ubtnAuswZahlungsaufstellung
            // 
            this.ubtnAuswZahlungsaufstellung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswZahlungsaufstellung.Location = new System.Drawing.Point(630, 410);
            this.ubtnAuswZahlungsaufstellung.Name = "ubtnAuswZahlungsaufstellung";
            this.ubtnAuswZahlungsaufstellung.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswZahlungsaufstellung.TabIndex = 26;
            this.ubtnAuswZahlungsaufstellung.Text = "Zahlungsaufstellung";
            this.ubtnAuswZahlungsaufstellung.Click += new System.EventHandler(this.ubtnAuswZahlungsaufstellung_Click);
            // 
            // ubtnAuswArbeitszeitauswertung
            // 
            this.ubtnAuswArbeitszeitauswertung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswArbeitszeitauswertung.Location = new System.Drawing.Point(10, 460);
            this.ubtnAuswArbeitszeitauswertung.Name = "ubtnAuswArbeitszeitauswertung";
            this.ubtnAuswArbeitszeitauswertung.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswArbeitszeitauswertung.TabIndex = 27;
            this.ubtnAuswArbeitszeitauswertung.Text = "Arbeitszeitauswertung";
            this.ubtnAuswArbeitszeitauswertung.Click += new System.EventHandler(this.ubtnAuswArbeitszeitauswertung_Click);
            // 
            // ubtnAuswSteuerauswertung
            // 
            this.ubtnAuswSteuerauswertung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswSteuerauswertung.Location = new System.Drawing.Point(320, 460);
            this.ubtnAuswSteuerauswertung.Name = "ubtnAuswSteuerauswertung";
            this.ubtnAuswSteuerauswertung.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswSteuerauswertung.TabIndex = 28;
            this.ubtnAuswSteuerauswertung.Text = "Steuerauswertung";
            this.ubtnAuswSteuerauswertung.Click += new System.EventHandler(this.ubtnAuswSteuerauswertung_Click);
            // 
            // ubtnAuswBedienerabrechnung
            // 
            this.ubtnAuswBedienerabrechnung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswBedienerabrechnung.Location = new System.Drawing.Point(630, 460);
            this.ubtnAuswBedienerabrechnung.Name = "ubtnAuswBedienerabrechnung";
            this.ubtnAuswBedienerabrechnung.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswBedienerabrechnung.TabIndex = 29;
            this.ubtnAuswBedienerabrechnung.Text = "Bedienerabrechnung";
            this.ubtnAuswBedienerabrechnung.Click += new System.EventHandler(this.ubtnAuswBedienerabrechnung_Click);
            // 
            // ubtnAuswTagesabschluss
            // 
            this.ubtnAuswTagesabschluss.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswTagesabschluss.Location = new System.Drawing.Point(10, 510);
            this.ubtnAuswTagesabschluss.Name = "ubtnAuswTagesabschluss";
            this.ubtnAuswTagesabschluss.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswTagesabschluss.TabIndex = 30;
            this.ubtnAuswTagesabschluss.Text = "Tagesabschluss";
            this.ubtnAuswTagesabschluss.Click += new System.EventHandler(this.ubtnAuswTagesabschluss_Click);
            // 
            // ubtnAuswMonatsAuswertungen
            // 
            this.ubtnAuswMonatsAuswertungen.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAuswMonatsAuswertungen.Location = new System.Drawing.Point(320, 510);
            this.ubtnAuswMonatsAuswertungen.Name = "ubtnAuswMonatsAuswertungen";
            this.ubtnAuswMonatsAuswertungen.Size = new System.Drawing.Size(300, 40);
            this.ubtnAuswMonatsAuswertungen.TabIndex = 31;
            this.ubtnAuswMonatsAuswertungen.Text = "Monatsauswertungen";
            this.ubtnAuswMonatsAuswertungen.Click += new System.EventHandler(this.ubtnAuswMonatsAuswertungen_Click);
            // 
            // ubtnLagerBestellungWareneingang
            // 
            this.ubtnLagerBestellungWareneingang.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerBestellungWareneingang.Location = new System.Drawing.Point(630, 510);
            this.ubtnLagerBestellungWareneingang.Name = "ubtnLagerBestellungWareneingang";
            this.ubtnLagerBestellungWareneingang.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerBestellungWareneingang.TabIndex = 32;
            this.ubtnLagerBestellungWareneingang.Text = "Bestellung";
            this.ubtnLagerBestellungWareneingang.Click += new System.EventHandler(this.ubtnLagerBestellungWareneingang_Click);
            // 
            // ubtnLagerWareneingang
            // 
            this.ubtnLagerWareneingang.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerWareneingang.Location = new System.Drawing.Point(785, 510);
            this.ubtnLagerWareneingang.Name = "ubtnLagerWareneingang";
            this.ubtnLagerWareneingang.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerWareneingang.TabIndex = 37;
            this.ubtnLagerWareneingang.Text = "Wareneingang";
            this.ubtnLagerWareneingang.Click += new System.EventHandler(this.ubtnLagerWareneingang_Click);
            // 
            // ubtnLagerInventurlisteDifferenzenliste
            // 
            this.ubtnLagerInventurlisteDifferenzenliste.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerInventurlisteDifferenzenliste.Location = new System.Drawing.Point(10, 560);
            this.ubtnLagerInventurlisteDifferenzenliste.Name = "ubtnLagerInventurlisteDifferenzenliste";
            this.ubtnLagerInventurlisteDifferenzenliste.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerInventurlisteDifferenzenliste.TabIndex = 33;
            this.ubtnLagerInventurlisteDifferenzenliste.Text = "Inventurliste";
            this.ubtnLagerInventurlisteDifferenzenliste.Click += new System.EventHandler(this.ubtnLagerInventurlisteDifferenzenliste_Click);
            // 
            // ubtnLagerDifferenzenliste
            // 
            this.ubtnLagerDifferenzenliste.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerDifferenzenliste.Location = new System.Drawing.Point(165, 560);
            this.ubtnLagerDifferenzenliste.Name = "ubtnLagerDifferenzenliste";
            this.ubtnLagerDifferenzenliste.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerDifferenzenliste.TabIndex = 38;
            this.ubtnLagerDifferenzenliste.Text = "Differenzenliste";
            this.ubtnLagerDifferenzenliste.Click += new System.EventHandler(this.ubtnLagerDifferenzenliste_Click);
            // 
            // ubtnLagerKorrBestandAbspeichernDiffKorr
            // 
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Location = new System.Drawing.Point(320, 560);
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Name = "ubtnLagerKorrBestandAbspeichernDiffKorr";
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.TabIndex = 34;
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Text = "Bestand abspeichern";
            this.ubtnLagerKorrBestandAbspeichernDiffKorr.Click += new System.EventHandler(this.ubtnLagerKorrBestandAbspeichernDiffKorr_Click);
            // 
            // ubtnLagerDiffKorr
            // 
            this.ubtnLagerDiffKorr.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerDiffKorr.Location = new System.Drawing.Point(475, 560);
            this.ubtnLagerDiffKorr.Name = "ubtnLagerDiffKorr";
            this.ubtnLagerDiffKorr.Size = new System.Drawing.Size(145, 40);
            this.ubtnLagerDiffKorr.TabIndex = 39;
            this.ubtnLagerDiffKorr.Text = "Differenzen korrigieren";
            this.ubtnLagerDiffKorr.Click += new System.EventHandler(this.ubtnLagerDiffKorr_Click);
            // 
            // ubtnLagerBestellvorschlag
            // 
            this.ubtnLagerBestellvorschlag.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnLagerBestellvorschlag.Location = new System.Drawing.Point(630, 560);
            this.ubtnLagerBestellvorschlag.Name = "ubtnLagerBestellvorschlag";
            this.ubtnLagerBestellvorschlag.Size = new System.Drawing.Size(300, 40);
            this.ubtnLagerBestellvorschlag.TabIndex = 35;
            this.ubtnLagerBestellvorschlag.Text = "Bestellvorschlag";
            this.ubtnLagerBestellvorschlag.Click += new System.EventHandler(this.ubtnLagerBestellvorschlag_Click);
            // 
            // ubtnTischplan
            // 
            this.ubtnTischplan.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnTischplan.Location = new System.Drawing.Point(10, 610);
            this.ubtnTischplan.Name = "ubtnTischplan";
            this.ubtnTischplan.Size = new System.Drawing.Size(300, 40);
            this.ubtnTischplan.TabIndex = 36;
            this.ubtnTischplan.Text = "Tischplan";
            this.ubtnTischplan.Click += new System.EventHandler(this.ubtnTischplan_Click);
            // 
            // formHauptmaske
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.ubtnEinstAllg);
            this.Controls.Add(this.ubtnBelegnummern);
            this.Controls.Add(this.ubtnPasswoerter);
            this.Controls.Add(this.ubtnSteuertabelle);
            this.Controls.Add(this.ubtnWaehrungen);
            this.Controls.Add(this.ubtnEinstArbPlatz);
            this.Controls.Add(this.ubtnArtikel);
            this.Controls.Add(this.ubtnWarengruppen);
            this.Controls.Add(this.ubtnWarenhauptgruppen);
            this.Controls.Add(this.ubtnBediener);
            this.Controls.Add(this.ubtnBetriebe);
            this.Controls.Add(this.ubtnChipdetails);
            this.Controls.Add(this.ubtnChipgruppen);
            this.Controls.Add(this.ubtnGaestekartei);
            this.Controls.Add(this.ubtnKarten);
            this.Controls.Add(this.ubtnInterneKonten);
            this.Controls.Add(this.ubtnLager);
            this.Controls.Add(this.ubtnLieferanten);
            this.Controls.Add(this.ubtnTischgruppen);
            this.Controls.Add(this.ubtnZahlungsarten);
            this.Controls.Add(this.ubtnGutscheine);
            this.Controls.Add(this.ubtnKassabuch);
            this.Controls.Add(this.ubtnAuswProtokoll);
            this.Controls.Add(this.ubtnAuswArtikelstatistik);
            this.Controls.Add(this.ubtnAuswWarengruppenstatistik);
            this.Controls.Add(this.ubtnAuswTischgruppenstatistik);
            this.Controls.Add(this.ubtnAuswZahlungsaufstellung);
            this.Controls.Add(this.ubtnAuswArbeitszeitauswertung);
            this.Controls.Add(this.ubtnAuswSteuerauswertung);
            this.Controls.Add(this.ubtnAuswBedienerabrechnung);
            this.Controls.Add(this.ubtnAuswTagesabschluss);
            this.Controls.Add(this.ubtnAuswMonatsAuswertungen);
            this.Controls.Add(this.ubtnLagerBestellungWareneingang);
            this.Controls.Add(this.ubtnLagerInventurlisteDifferenzenliste);
            this.Controls.Add(this.ubtnLagerKorrBestandAbspeichernDiffKorr);
            this.Controls.Add(this.ubtnLagerBestellvorschlag);
            this.Controls.Add(this.ubtnTischplan);
            this.Controls.Add(this.ubtnLagerWareneingang);
            this.Controls.Add(this.ubtnLagerDifferenzenliste);
            this.Controls.Add(this.ubtnLagerDiffKorr);
            this.Name = "formHauptmaske";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Back office";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.formHauptmaske_FormClosed);
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraButton ubtnEinstAllg;
        private Infragistics.Win.Misc.UltraButton ubtnBelegnummern;
        private Infragistics.Win.Misc.UltraButton ubtnPasswoerter;
        private Infragistics.Win.Misc.UltraButton ubtnSteuertabelle;
        private Infragistics.Win.Misc.UltraButton ubtnWaehrungen;
        private Infragistics.Win.Misc.UltraButton ubtnEinstArbPlatz;
        private Infragistics.Win.Misc.UltraButton ubtnArtikel;
        private Infragistics.Win.Misc.UltraButton ubtnWarengruppen;
        private Infragistics.Win.Misc.UltraButton ubtnWarenhauptgruppen;
        private Infragistics.Win.Misc.UltraButton ubtnBediener;
        private Infragistics.Win.Misc.UltraButton ubtnBetriebe;
        private Infragistics.Win.Misc.UltraButton ubtnChipdetails;
        private Infragistics.Win.Misc.UltraButton ubtnChipgruppen;
        private Infragistics.Win.Misc.UltraButton ubtnGaestekartei;
        private Infragistics.Win.Misc.UltraButton ubtnKarten;
        private Infragistics.Win.Misc.UltraButton ubtnInterneKonten;
        private Infragistics.Win.Misc.UltraButton ubtnLager;
        private Infragistics.Win.Misc.UltraButton ubtnLieferanten;
        private Infragistics.Win.Misc.UltraButton ubtnTischgruppen;
        private Infragistics.Win.Misc.UltraButton ubtnZahlungsarten;
        private Infragistics.Win.Misc.UltraButton ubtnGutscheine;
        private Infragistics.Win.Misc.UltraButton ubtnKassabuch;
        private Infragistics.Win.Misc.UltraButton ubtnAuswProtokoll;
        private Infragistics.Win.Misc.UltraButton ubtnAuswArtikelstatistik;
        private Infragistics.Win.Misc.UltraButton ubtnAuswWarengruppenstatistik;
        private Infragistics.Win.Misc.UltraButton ubtnAuswTischgruppenstatistik;
        private Infragistics.Win.Misc.UltraButton ubtnAuswZahlungsaufstellung;
        private Infragistics.Win.Misc.UltraButton ubtnAuswArbeitszeitauswertung;
        private Infragistics.Win.Misc.UltraButton ubtnAuswSteuerauswertung;
        private Infragistics.Win.Misc.UltraButton ubtnAuswBedienerabrechnung;
        private Infragistics.Win.Misc.UltraButton ubtnAuswTagesabschluss;
        private Infragistics.Win.Misc.UltraButton ubtnAuswMonatsAuswertungen;
        private Infragistics.Win.Misc.UltraButton ubtnLagerBestellungWareneingang;
        private Infragistics.Win.Misc.UltraButton ubtnLagerInventurlisteDifferenzenliste;
        private Infragistics.Win.Misc.UltraButton ubtnLagerKorrBestandAbspeichernDiffKorr;
        private Infragistics.Win.Misc.UltraButton ubtnLagerBestellvorschlag;
        private Infragistics.Win.Misc.UltraButton ubtnTischplan;
        private Infragistics.Win.Misc.UltraButton ubtnLagerWareneingang;
        private Infragistics.Win.Misc.UltraButton ubtnLagerDifferenzenliste;
        private Infragistics.Win.Misc.UltraButton ubtnLagerDiffKorr;
    }
}
