namespace DorraVo
{
    partial class formMonatsAuswertungen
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
            this.ulblDatumVon = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumVon = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ulblDatumBis = new Infragistics.Win.Misc.UltraLabel();
            this.udtDatumBis = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.ucbWarengruppenstatistik = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbArtikelstatistik = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbZahlungsaufstellung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbSteuerauswertung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbArbeitszeitauswertung = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbProtokolle = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.utbProtokollKetten = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ucbAutomatisch = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ucbDrucker = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.uceDrucker = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
            this.ucbEmail = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.utbEmail = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ubtnStarten = new Infragistics.Win.Misc.UltraButton();
            this.ubtnAbbrechen = new Infragistics.Win.Misc.UltraButton();
            this.SuspendLayout();
            // 
            // ulblDatumVon
            // 
            this.ulblDatumVon.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblDatumVon.Location = new System.Drawing.Point(15, 18);
            this.ulblDatumVon.Name = "ulblDatumVon";
            this.ulblDatumVon.Size = new System.Drawing.Size(90, 23);
            this.ulblDatumVon.TabIndex = 0;
            this.ulblDatumVon.Text = "Datum von";
            // 
            // udtDatumVon
            // 
            this.udtDatumVon.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.udtDatumVon.Location = new System.Drawing.Point(110, 15);
            this.udtDatumVon.Name = "udtDatumVon";
            this.udtDatumVon.Size = new System.Drawing.Size(130, 24);
            this.udtDatumVon.TabIndex = 1;
            // 
            // ulblDatumBis
            // 
            this.ulblDatumBis.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ulblDatumBis.Location = new System.Drawing.Point(260, 18);
            this.ulblDatumBis.Name = "ulblDatumBis";
            this.ulblDatumBis.Size = new System.Drawing.Size(40, 23);
            this.ulblDatumBis.TabIndex = 2;
            this.ulblDatumBis.Text = "bis";
            // 
            // udtDatumBis
            // 
            this.udtDatumBis.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.udtDatumBis.Location = new System.Drawing.Point(300, 15);
            this.udtDatumBis.Name = "udtDatumBis";
            this.udtDatumBis.Size = new System.Drawing.Size(130, 24);
            this.udtDatumBis.TabIndex = 3;
            // 
            // ucbWarengruppenstatistik
            // 
            this.ucbWarengruppenstatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbWarengruppenstatistik.Location = new System.Drawing.Point(15, 55);
            this.ucbWarengruppenstatistik.Name = "ucbWarengruppenstatistik";
            this.ucbWarengruppenstatistik.Size = new System.Drawing.Size(250, 24);
            this.ucbWarengruppenstatistik.TabIndex = 4;
            this.ucbWarengruppenstatistik.Text = "Warengruppenstatistik";
            // 
            // ucbArtikelstatistik
            // 
            this.ucbArtikelstatistik.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbArtikelstatistik.Location = new System.Drawing.Point(15, 83);
            this.ucbArtikelstatistik.Name = "ucbArtikelstatistik";
            this.ucbArtikelstatistik.Size = new System.Drawing.Size(250, 24);
            this.ucbArtikelstatistik.TabIndex = 5;
            this.ucbArtikelstatistik.Text = "Artikelstatistik";
            // 
            // ucbZahlungsaufstellung
            // 
            this.ucbZahlungsaufstellung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbZahlungsaufstellung.Location = new System.Drawing.Point(15, 111);
            this.ucbZahlungsaufstellung.Name = "ucbZahlungsaufstellung";
            this.ucbZahlungsaufstellung.Size = new System.Drawing.Size(250, 24);
            this.ucbZahlungsaufstellung.TabIndex = 6;
            this.ucbZahlungsaufstellung.Text = "Zahlungsaufstellung";
            // 
            // ucbSteuerauswertung
            // 
            this.ucbSteuerauswertung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbSteuerauswertung.Location = new System.Drawing.Point(15, 139);
            this.ucbSteuerauswertung.Name = "ucbSteuerauswertung";
            this.ucbSteuerauswertung.Size = new System.Drawing.Size(250, 24);
            this.ucbSteuerauswertung.TabIndex = 7;
            this.ucbSteuerauswertung.Text = "Steuerauswertung";
            // 
            // ucbArbeitszeitauswertung
            // 
            this.ucbArbeitszeitauswertung.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbArbeitszeitauswertung.Location = new System.Drawing.Point(15, 167);
            this.ucbArbeitszeitauswertung.Name = "ucbArbeitszeitauswertung";
            this.ucbArbeitszeitauswertung.Size = new System.Drawing.Size(250, 24);
            this.ucbArbeitszeitauswertung.TabIndex = 8;
            this.ucbArbeitszeitauswertung.Text = "Arbeitszeitauswertung";
            // 
            // ucbProtokolle
            // 
            this.ucbProtokolle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbProtokolle.Location = new System.Drawing.Point(15, 195);
            this.ucbProtokolle.Name = "ucbProtokolle";
            this.ucbProtokolle.Size = new System.Drawing.Size(300, 24);
            this.ucbProtokolle.TabIndex = 9;
            this.ucbProtokolle.Text = "Protokollketten (Filter-Nr., getrennt mit /)";
            // 
            // utbProtokollKetten
            // 
            this.utbProtokollKetten.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.utbProtokollKetten.Location = new System.Drawing.Point(320, 195);
            this.utbProtokollKetten.Name = "utbProtokollKetten";
            this.utbProtokollKetten.Size = new System.Drawing.Size(110, 24);
            this.utbProtokollKetten.TabIndex = 10;
            // 
            // ucbAutomatisch
            // 
            this.ucbAutomatisch.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbAutomatisch.Location = new System.Drawing.Point(15, 235);
            this.ucbAutomatisch.Name = "ucbAutomatisch";
            this.ucbAutomatisch.Size = new System.Drawing.Size(250, 24);
            this.ucbAutomatisch.TabIndex = 11;
            this.ucbAutomatisch.Text = "Automatisch ausgeben";
            // 
            // ucbDrucker
            // 
            this.ucbDrucker.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbDrucker.Location = new System.Drawing.Point(15, 263);
            this.ucbDrucker.Name = "ucbDrucker";
            this.ucbDrucker.Size = new System.Drawing.Size(100, 24);
            this.ucbDrucker.TabIndex = 12;
            this.ucbDrucker.Text = "Drucker";
            // 
            // uceDrucker
            // 
            this.uceDrucker.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uceDrucker.Location = new System.Drawing.Point(120, 263);
            this.uceDrucker.Name = "uceDrucker";
            this.uceDrucker.Size = new System.Drawing.Size(310, 24);
            this.uceDrucker.TabIndex = 13;
            this.uceDrucker.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
            // 
            // ucbEmail
            // 
            this.ucbEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucbEmail.Location = new System.Drawing.Point(15, 291);
            this.ucbEmail.Name = "ucbEmail";
            this.ucbEmail.Size = new System.Drawing.Size(100, 24);
            this.ucbEmail.TabIndex = 14;
            this.ucbEmail.Text = "E-Mail an";
            // 
            // utbEmail
            // 
            this.utbEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.utbEmail.Location = new System.Drawing.Point(120, 291);
            this.utbEmail.Name = "utbEmail";
            this.utbEmail.Size = new System.Drawing.Size(310, 24);
            this.utbEmail.TabIndex = 15;
            // 
            // ubtnStarten
            // 
            this.ubtnStarten.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnStarten.Location = new System.Drawing.Point(150, 336);
            this.ubtnStarten.Name = "ubtnStarten";
            this.ubtnStarten.Size = new System.Drawing.Size(133, 35);
            this.ubtnStarten.TabIndex = 16;
            this.ubtnStarten.Text = "Starten";
            this.ubtnStarten.Click += new System.EventHandler(this.ubtnStarten_Click);
            // 
            // ubtnAbbrechen
            // 
            this.ubtnAbbrechen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ubtnAbbrechen.Location = new System.Drawing.Point(297, 336);
            this.ubtnAbbrechen.Name = "ubtnAbbrechen";
            this.ubtnAbbrechen.Size = new System.Drawing.Size(133, 35);
            this.ubtnAbbrechen.TabIndex = 17;
            this.ubtnAbbrechen.Text = "Abbrechen";
            this.ubtnAbbrechen.Click += new System.EventHandler(this.ubtnAbbrechen_Click);
            // 
            // formMonatsAuswertungen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(450, 386);
            this.Controls.Add(this.ulblDatumVon);
            this.Controls.Add(this.udtDatumVon);
            this.Controls.Add(this.ulblDatumBis);
            this.Controls.Add(this.udtDatumBis);
            this.Controls.Add(this.ucbWarengruppenstatistik);
            this.Controls.Add(this.ucbArtikelstatistik);
            this.Controls.Add(this.ucbZahlungsaufstellung);
            this.Controls.Add(this.ucbSteuerauswertung);
            this.Controls.Add(this.ucbArbeitszeitauswertung);
            this.Controls.Add(this.ucbProtokolle);
            this.Controls.Add(this.utbProtokollKetten);
            this.Controls.Add(this.ucbAutomatisch);
            this.Controls.Add(this.ucbDrucker);
            this.Controls.Add(this.uceDrucker);
            this.Controls.Add(this.ucbEmail);
            this.Controls.Add(this.utbEmail);
            this.Controls.Add(this.ubtnStarten);
            this.Controls.Add(this.ubtnAbbrechen);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formMonatsAuswertungen";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Monatsauswertungen";
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel ulblDatumVon;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtDatumVon;
        private Infragistics.Win.Misc.UltraLabel ulblDatumBis;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor udtDatumBis;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbWarengruppenstatistik;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbArtikelstatistik;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbZahlungsaufstellung;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbSteuerauswertung;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbArbeitszeitauswertung;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbProtokolle;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utbProtokollKetten;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbAutomatisch;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbDrucker;
        private Infragistics.Win.UltraWinEditors.UltraComboEditor uceDrucker;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ucbEmail;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor utbEmail;
        private Infragistics.Win.Misc.UltraButton ubtnStarten;
        private Infragistics.Win.Misc.UltraButton ubtnAbbrechen;
    }
}
