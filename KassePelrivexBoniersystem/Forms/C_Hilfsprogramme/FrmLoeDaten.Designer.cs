namespace KassePelrivexBoniersystem.Forms.C_Hilfsprogramme
{
    partial class FrmLoeDaten
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.chkAlleDaten = new System.Windows.Forms.CheckBox();
            this.chkWareneingang = new System.Windows.Forms.CheckBox();
            this.chkBdLgZt = new System.Windows.Forms.CheckBox();
            this.chkTiKto = new System.Windows.Forms.CheckBox();
            this.chkBewegungsdateien = new System.Windows.Forms.CheckBox();
            this.chkSonderTische = new System.Windows.Forms.CheckBox();
            this.chkRechnungsduplikate = new System.Windows.Forms.CheckBox();
            this.chkReservierungen = new System.Windows.Forms.CheckBox();
            this.chkChipsalden = new System.Windows.Forms.CheckBox();
            this.chkKassabuchdaten = new System.Windows.Forms.CheckBox();
            this.chkGutscheinhistory = new System.Windows.Forms.CheckBox();
            this.chkBedienerAbrechnen = new System.Windows.Forms.CheckBox();
            this.chkReNull = new System.Windows.Forms.CheckBox();
            this.mskWeVon = new System.Windows.Forms.MaskedTextBox();
            this.mskWeBis = new System.Windows.Forms.MaskedTextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.mskBdBis = new System.Windows.Forms.MaskedTextBox();
            this.mskBdVon = new System.Windows.Forms.MaskedTextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.mskSonderBis = new System.Windows.Forms.MaskedTextBox();
            this.mskSonderVon = new System.Windows.Forms.MaskedTextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.mskReduplBis = new System.Windows.Forms.MaskedTextBox();
            this.mskReduplVon = new System.Windows.Forms.MaskedTextBox();
            this.txtBed = new ExtendedTextBox.ExtTextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtTisch = new ExtendedTextBox.ExtTextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.btnLoeschen = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(35, 39);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(338, 20);
            this.label1.TabIndex = 0;
            this.label1.Text = "Folgende Daten können gelöscht werden";
            // 
            // chkAlleDaten
            // 
            this.chkAlleDaten.AutoSize = true;
            this.chkAlleDaten.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkAlleDaten.Location = new System.Drawing.Point(39, 91);
            this.chkAlleDaten.Name = "chkAlleDaten";
            this.chkAlleDaten.Size = new System.Drawing.Size(179, 24);
            this.chkAlleDaten.TabIndex = 1;
            this.chkAlleDaten.Text = "Alle Daten löschen";
            this.chkAlleDaten.UseVisualStyleBackColor = true;
            this.chkAlleDaten.CheckedChanged += new System.EventHandler(this.chkAlleDaten_CheckedChanged);
            // 
            // chkWareneingang
            // 
            this.chkWareneingang.AutoSize = true;
            this.chkWareneingang.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkWareneingang.Location = new System.Drawing.Point(39, 135);
            this.chkWareneingang.Name = "chkWareneingang";
            this.chkWareneingang.Size = new System.Drawing.Size(290, 24);
            this.chkWareneingang.TabIndex = 2;
            this.chkWareneingang.Text = "Wareneingang (kawz*.*, kawp*.*)";
            this.chkWareneingang.UseVisualStyleBackColor = true;
            this.chkWareneingang.CheckedChanged += new System.EventHandler(this.chkWareneingang_CheckedChanged);
            // 
            // chkBdLgZt
            // 
            this.chkBdLgZt.AutoSize = true;
            this.chkBdLgZt.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkBdLgZt.Location = new System.Drawing.Point(39, 165);
            this.chkBdLgZt.Name = "chkBdLgZt";
            this.chkBdLgZt.Size = new System.Drawing.Size(507, 24);
            this.chkBdLgZt.TabIndex = 5;
            this.chkBdLgZt.Text = "Bediener-, Lager- und Zeitprotokoll (kapr*.*, kalk*.*, kaze*.*)";
            this.chkBdLgZt.UseVisualStyleBackColor = true;
            this.chkBdLgZt.CheckedChanged += new System.EventHandler(this.chkBdLgZt_CheckedChanged);
            // 
            // chkTiKto
            // 
            this.chkTiKto.AutoSize = true;
            this.chkTiKto.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkTiKto.Location = new System.Drawing.Point(39, 195);
            this.chkTiKto.Name = "chkTiKto";
            this.chkTiKto.Size = new System.Drawing.Size(326, 24);
            this.chkTiKto.TabIndex = 6;
            this.chkTiKto.Text = "Tische/Konten (kati*.*, kaketisql.mkd)";
            this.chkTiKto.UseVisualStyleBackColor = true;
            this.chkTiKto.CheckStateChanged += new System.EventHandler(this.chkTiKto_CheckStateChanged);
            // 
            // chkBewegungsdateien
            // 
            this.chkBewegungsdateien.AutoSize = true;
            this.chkBewegungsdateien.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkBewegungsdateien.Location = new System.Drawing.Point(39, 225);
            this.chkBewegungsdateien.Name = "chkBewegungsdateien";
            this.chkBewegungsdateien.Size = new System.Drawing.Size(242, 24);
            this.chkBewegungsdateien.TabIndex = 9;
            this.chkBewegungsdateien.Text = "Bewegungsdateien (*.bew)";
            this.chkBewegungsdateien.UseVisualStyleBackColor = true;
            // 
            // chkSonderTische
            // 
            this.chkSonderTische.AutoSize = true;
            this.chkSonderTische.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkSonderTische.Location = new System.Drawing.Point(39, 255);
            this.chkSonderTische.Name = "chkSonderTische";
            this.chkSonderTische.Size = new System.Drawing.Size(350, 24);
            this.chkSonderTische.TabIndex = 10;
            this.chkSonderTische.Text = "Sondertische/Konten mit Name (kaso*.*)";
            this.chkSonderTische.UseVisualStyleBackColor = true;
            this.chkSonderTische.CheckedChanged += new System.EventHandler(this.chkSonderTische_CheckedChanged);
            // 
            // chkRechnungsduplikate
            // 
            this.chkRechnungsduplikate.AutoSize = true;
            this.chkRechnungsduplikate.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkRechnungsduplikate.Location = new System.Drawing.Point(39, 285);
            this.chkRechnungsduplikate.Name = "chkRechnungsduplikate";
            this.chkRechnungsduplikate.Size = new System.Drawing.Size(326, 24);
            this.chkRechnungsduplikate.TabIndex = 13;
            this.chkRechnungsduplikate.Text = "Rechnungsduplikate (karp*.*, karz*.*)";
            this.chkRechnungsduplikate.UseVisualStyleBackColor = true;
            this.chkRechnungsduplikate.CheckedChanged += new System.EventHandler(this.chkRechnungsduplikate_CheckedChanged);
            // 
            // chkReservierungen
            // 
            this.chkReservierungen.AutoSize = true;
            this.chkReservierungen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkReservierungen.Location = new System.Drawing.Point(39, 315);
            this.chkReservierungen.Name = "chkReservierungen";
            this.chkReservierungen.Size = new System.Drawing.Size(260, 24);
            this.chkReservierungen.TabIndex = 16;
            this.chkReservierungen.Text = "Reservierungen (kares*.mkd)";
            this.chkReservierungen.UseVisualStyleBackColor = true;
            // 
            // chkChipsalden
            // 
            this.chkChipsalden.AutoSize = true;
            this.chkChipsalden.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkChipsalden.Location = new System.Drawing.Point(39, 345);
            this.chkChipsalden.Name = "chkChipsalden";
            this.chkChipsalden.Size = new System.Drawing.Size(117, 24);
            this.chkChipsalden.TabIndex = 17;
            this.chkChipsalden.Text = "Chipsalden";
            this.chkChipsalden.UseVisualStyleBackColor = true;
            // 
            // chkKassabuchdaten
            // 
            this.chkKassabuchdaten.AutoSize = true;
            this.chkKassabuchdaten.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkKassabuchdaten.Location = new System.Drawing.Point(39, 375);
            this.chkKassabuchdaten.Name = "chkKassabuchdaten";
            this.chkKassabuchdaten.Size = new System.Drawing.Size(433, 24);
            this.chkKassabuchdaten.TabIndex = 18;
            this.chkKassabuchdaten.Text = "Kassabuchdaten (Anfangssalden bleiben erhalten)";
            this.chkKassabuchdaten.UseVisualStyleBackColor = true;
            // 
            // chkGutscheinhistory
            // 
            this.chkGutscheinhistory.AutoSize = true;
            this.chkGutscheinhistory.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkGutscheinhistory.Location = new System.Drawing.Point(39, 405);
            this.chkGutscheinhistory.Name = "chkGutscheinhistory";
            this.chkGutscheinhistory.Size = new System.Drawing.Size(679, 24);
            this.chkGutscheinhistory.TabIndex = 19;
            this.chkGutscheinhistory.Text = "Gutscheinhistory interne GS-Verwaltung (angelegte Gutscheine bleiben erhalten)";
            this.chkGutscheinhistory.UseVisualStyleBackColor = true;
            // 
            // chkBedienerAbrechnen
            // 
            this.chkBedienerAbrechnen.AutoSize = true;
            this.chkBedienerAbrechnen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkBedienerAbrechnen.Location = new System.Drawing.Point(39, 435);
            this.chkBedienerAbrechnen.Name = "chkBedienerAbrechnen";
            this.chkBedienerAbrechnen.Size = new System.Drawing.Size(190, 24);
            this.chkBedienerAbrechnen.TabIndex = 20;
            this.chkBedienerAbrechnen.Text = "Bediener abrechnen";
            this.chkBedienerAbrechnen.UseVisualStyleBackColor = true;
            // 
            // chkReNull
            // 
            this.chkReNull.AutoSize = true;
            this.chkReNull.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkReNull.Location = new System.Drawing.Point(39, 465);
            this.chkReNull.Name = "chkReNull";
            this.chkReNull.Size = new System.Drawing.Size(287, 24);
            this.chkReNull.TabIndex = 21;
            this.chkReNull.Text = "Rechnungsnummer auf 0 stellen";
            this.chkReNull.UseVisualStyleBackColor = true;
            // 
            // mskWeVon
            // 
            this.mskWeVon.Location = new System.Drawing.Point(587, 135);
            this.mskWeVon.Mask = "00/00/0000";
            this.mskWeVon.Name = "mskWeVon";
            this.mskWeVon.Size = new System.Drawing.Size(76, 20);
            this.mskWeVon.TabIndex = 3;
            this.mskWeVon.ValidatingType = typeof(System.DateTime);
            // 
            // mskWeBis
            // 
            this.mskWeBis.Location = new System.Drawing.Point(697, 135);
            this.mskWeBis.Mask = "00/00/0000";
            this.mskWeBis.Name = "mskWeBis";
            this.mskWeBis.Size = new System.Drawing.Size(76, 20);
            this.mskWeBis.TabIndex = 4;
            this.mskWeBis.ValidatingType = typeof(System.DateTime);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(677, 135);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(10, 13);
            this.label2.TabIndex = 3;
            this.label2.Text = "-";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(677, 169);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(10, 13);
            this.label3.TabIndex = 4;
            this.label3.Text = "-";
            // 
            // mskBdBis
            // 
            this.mskBdBis.Location = new System.Drawing.Point(697, 169);
            this.mskBdBis.Mask = "00/00/0000";
            this.mskBdBis.Name = "mskBdBis";
            this.mskBdBis.Size = new System.Drawing.Size(76, 20);
            this.mskBdBis.TabIndex = 18;
            this.mskBdBis.ValidatingType = typeof(System.DateTime);
            // 
            // mskBdVon
            // 
            this.mskBdVon.Location = new System.Drawing.Point(587, 169);
            this.mskBdVon.Mask = "00/00/0000";
            this.mskBdVon.Name = "mskBdVon";
            this.mskBdVon.Size = new System.Drawing.Size(76, 20);
            this.mskBdVon.TabIndex = 4;
            this.mskBdVon.ValidatingType = typeof(System.DateTime);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(677, 255);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(10, 13);
            this.label4.TabIndex = 22;
            this.label4.Text = "-";
            // 
            // mskSonderBis
            // 
            this.mskSonderBis.Location = new System.Drawing.Point(697, 252);
            this.mskSonderBis.Mask = "00/00/0000";
            this.mskSonderBis.Name = "mskSonderBis";
            this.mskSonderBis.Size = new System.Drawing.Size(76, 20);
            this.mskSonderBis.TabIndex = 12;
            this.mskSonderBis.ValidatingType = typeof(System.DateTime);
            // 
            // mskSonderVon
            // 
            this.mskSonderVon.Location = new System.Drawing.Point(587, 252);
            this.mskSonderVon.Mask = "00/00/0000";
            this.mskSonderVon.Name = "mskSonderVon";
            this.mskSonderVon.Size = new System.Drawing.Size(76, 20);
            this.mskSonderVon.TabIndex = 11;
            this.mskSonderVon.ValidatingType = typeof(System.DateTime);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(677, 281);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(10, 13);
            this.label5.TabIndex = 25;
            this.label5.Text = "-";
            // 
            // mskReduplBis
            // 
            this.mskReduplBis.Location = new System.Drawing.Point(697, 281);
            this.mskReduplBis.Mask = "00/00/0000";
            this.mskReduplBis.Name = "mskReduplBis";
            this.mskReduplBis.Size = new System.Drawing.Size(76, 20);
            this.mskReduplBis.TabIndex = 15;
            this.mskReduplBis.ValidatingType = typeof(System.DateTime);
            // 
            // mskReduplVon
            // 
            this.mskReduplVon.Location = new System.Drawing.Point(587, 281);
            this.mskReduplVon.Mask = "00/00/0000";
            this.mskReduplVon.Name = "mskReduplVon";
            this.mskReduplVon.Size = new System.Drawing.Size(76, 20);
            this.mskReduplVon.TabIndex = 14;
            this.mskReduplVon.ValidatingType = typeof(System.DateTime);
            // 
            // txtBed
            // 
            this.txtBed.DecimalKommaDigits = 0;
            this.txtBed.InputType = ExtendedTextBox.ExtTextBox.enmInputType.Integer;
            this.txtBed.Location = new System.Drawing.Point(613, 199);
            this.txtBed.Name = "txtBed";
            this.txtBed.OnAcceptMinus = false;
            this.txtBed.OnFocusColor = System.Drawing.Color.Empty;
            this.txtBed.OnFocusSelText = false;
            this.txtBed.OnLeaveColor = System.Drawing.Color.Empty;
            this.txtBed.PreDecimalKommaDigits = 0;
            this.txtBed.ShortcutsEnabled = false;
            this.txtBed.Size = new System.Drawing.Size(50, 20);
            this.txtBed.TabIndex = 7;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(584, 202);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(23, 13);
            this.label6.TabIndex = 5;
            this.label6.Text = "Bd:";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(406, 202);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(140, 13);
            this.label7.TabIndex = 28;
            this.label7.Text = "bestimmter Tisch (leer = alle)";
            // 
            // txtTisch
            // 
            this.txtTisch.DecimalKommaDigits = 2;
            this.txtTisch.InputType = ExtendedTextBox.ExtTextBox.enmInputType.Decimal;
            this.txtTisch.Location = new System.Drawing.Point(767, 198);
            this.txtTisch.MaxLength = 17;
            this.txtTisch.Name = "txtTisch";
            this.txtTisch.OnAcceptMinus = false;
            this.txtTisch.OnFocusColor = System.Drawing.Color.Empty;
            this.txtTisch.OnFocusSelText = false;
            this.txtTisch.OnLeaveColor = System.Drawing.Color.Empty;
            this.txtTisch.PreDecimalKommaDigits = 14;
            this.txtTisch.ShortcutsEnabled = false;
            this.txtTisch.Size = new System.Drawing.Size(114, 20);
            this.txtTisch.TabIndex = 8;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(695, 202);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(66, 13);
            this.label8.TabIndex = 28;
            this.label8.Text = "Tisch/Konto";
            // 
            // btnLoeschen
            // 
            this.btnLoeschen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnLoeschen.Location = new System.Drawing.Point(631, 598);
            this.btnLoeschen.Name = "btnLoeschen";
            this.btnLoeschen.Size = new System.Drawing.Size(142, 32);
            this.btnLoeschen.TabIndex = 25;
            this.btnLoeschen.Text = "Löschen";
            this.btnLoeschen.UseVisualStyleBackColor = true;
            this.btnLoeschen.Click += new System.EventHandler(this.btnLoeschen_Click);
            // 
            // btnClose
            // 
            this.btnClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClose.Location = new System.Drawing.Point(796, 598);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(155, 32);
            this.btnClose.TabIndex = 26;
            this.btnClose.Text = "Schließen";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // FrmLoeDaten
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 642);
            this.ControlBox = false;
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnLoeschen);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.txtTisch);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.txtBed);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.mskReduplBis);
            this.Controls.Add(this.mskReduplVon);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.mskSonderBis);
            this.Controls.Add(this.mskSonderVon);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.mskBdBis);
            this.Controls.Add(this.mskBdVon);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.mskWeBis);
            this.Controls.Add(this.mskWeVon);
            this.Controls.Add(this.chkReNull);
            this.Controls.Add(this.chkBedienerAbrechnen);
            this.Controls.Add(this.chkGutscheinhistory);
            this.Controls.Add(this.chkKassabuchdaten);
            this.Controls.Add(this.chkChipsalden);
            this.Controls.Add(this.chkReservierungen);
            this.Controls.Add(this.chkRechnungsduplikate);
            this.Controls.Add(this.chkSonderTische);
            this.Controls.Add(this.chkBewegungsdateien);
            this.Controls.Add(this.chkTiKto);
            this.Controls.Add(this.chkBdLgZt);
            this.Controls.Add(this.chkWareneingang);
            this.Controls.Add(this.chkAlleDaten);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "FrmLoeDaten";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkAlleDaten;
        private System.Windows.Forms.CheckBox chkWareneingang;
        private System.Windows.Forms.CheckBox chkBdLgZt;
        private System.Windows.Forms.CheckBox chkTiKto;
        private System.Windows.Forms.CheckBox chkBewegungsdateien;
        private System.Windows.Forms.CheckBox chkSonderTische;
        private System.Windows.Forms.CheckBox chkRechnungsduplikate;
        private System.Windows.Forms.CheckBox chkReservierungen;
        private System.Windows.Forms.CheckBox chkChipsalden;
        private System.Windows.Forms.CheckBox chkKassabuchdaten;
        private System.Windows.Forms.CheckBox chkGutscheinhistory;
        private System.Windows.Forms.CheckBox chkBedienerAbrechnen;
        private System.Windows.Forms.CheckBox chkReNull;
        private System.Windows.Forms.MaskedTextBox mskWeVon;
        private System.Windows.Forms.MaskedTextBox mskWeBis;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.MaskedTextBox mskBdBis;
        private System.Windows.Forms.MaskedTextBox mskBdVon;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.MaskedTextBox mskSonderBis;
        private System.Windows.Forms.MaskedTextBox mskSonderVon;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.MaskedTextBox mskReduplBis;
        private System.Windows.Forms.MaskedTextBox mskReduplVon;
        private ExtendedTextBox.ExtTextBox txtBed;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private ExtendedTextBox.ExtTextBox txtTisch;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Button btnLoeschen;
        private System.Windows.Forms.Button btnClose;
    }
}
