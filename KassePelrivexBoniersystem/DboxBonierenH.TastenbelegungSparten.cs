/*
 * Builds the order-entry screen of this form from data held in _MKD.KasseDaten and the
 * clsVariablen tables. InitDisplayButtons reads a pipe-separated record to fill header labels, to
 * show, label and tag function buttons from a list of codes, and to find the current karte.
 * DisplaySparten and DisplaySubSparten rebuild pnSparten as a grid of tiles for the rows of
 * tabKarten or tabSubSparten that match a karte code, and DisplayArtikel rebuilds pnArtikel as a
 * paged article grid whose tile size depends on the row count. All three grid builders clear the
 * old tiles through ClearPanelControls and route tile clicks to shared handlers. They also leave
 * state for those handlers and for later calls, such as the highlighted tile, beilproSparte,
 * arSparteDisp and lastIndex.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Array = System.Array;
using Exception = System.Exception;
using Environment = System.Environment;
using Sysbytes.ControlLibrary;
using Pelrivex.KasseKlasses;
using Pelrivex.KasseKlasses.Kasse;
using KassePelrivexBoniersystem.Properties;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : Form
    {

        /// <summary>
        /// Fills the labels and function buttons from the pipe-separated record in
        /// _MKD.KasseDaten.Daten. Fields 0 to 26 hold button codes, 27 the table number in
        /// hundredths, 28 to 31 the guest labels, the price level and _retr, 32 the karte code, 33
        /// the date, 34 lblBediener, 35 the Mwst text and 38 a flag. Any exception, such as a
        /// record that is too short or a code that is not a number, is logged and ends the rest of
        /// the setup.
        /// </summary>
        private void InitDisplayButtons(){

            string[] arrSplit;
            bool barEnabled=false;
            // The log message includes position, which marks the last step reached. Its values are
            // step labels rather than a running count: 5 to 7 are set near the end of the method
            // and 53 and 54 are used twice.
            int position =0;
            SetDisplayButtonsVisible();
            position=1;
            // Reset here. The flag only becomes true again if code 9 appears in the code list
            // below.
            this.rabattAktiv=false;
            
            position=2;
            try
            {
                arrSplit = _MKD.KasseDaten.Daten.Split('|');

                position =3;

                string ocKurz = arrSplit[32];
                // Kept both locally and in KasseDaten, because the karte lookup at the end of this
                // method filters tabKarten by this code.
                _MKD.KasseDaten.KartenZuOrdnungKurz = ocKurz;

                position =4;

                char[] arStammEnabled = arrSplit[38].ToCharArray();

                // Only the first character counts: '1' turns the flag on and any other character
                // turns it off. An empty field leaves isArtikelStammEnabled as it was.
                if (arStammEnabled.Length > 0) 
                {
                    if (arStammEnabled[0] =='1') isArtikelStammEnabled=true;
                    else isArtikelStammEnabled=false;
                }

                lblGastKurz2.Text=arrSplit[28].Trim();//Display Gastname
                
                position=8;
                lblGastname2.Text=arrSplit[29].Trim();
                // The unsuffixed guest labels are cleared so that only the "2" labels show the
                // values from the record.
                lblGastname.Text = string.Empty;
                lblGastKurz.Text = string.Empty;

                position =9;

                aktPreisebene=arrSplit[30].Trim();
                // A price level that is empty or only spaces hides the label entirely.
                if (string.IsNullOrEmpty(aktPreisebene))
                {
                    lblPreisEbene.Visible=false;
                }
                else
                {
                    lblPreisEbene.Visible=true;
                    lblPreisEbene.Text="Preisebene: " + aktPreisebene;
                }
                position =10;
                _retr = arrSplit[31].Trim();
                position=11;
                lblRetr.Text=_retr;
                position =12;
                // Field 27 is in hundredths. For example, "12345" becomes 123.45 and is shown with
                // two decimals.
                decimal tisch = Math.Round(decimal.Parse(arrSplit[27])/100, 2);
                lblTischnummer.Text=string.Format("{0:F2}", tisch);

                position =13;

                // Table 995 (field "99500") turns on tiFassung. DisplayArtikel then uses article
                // group "E" instead of "V".
                if (tisch == 995) tiFassung=true;
                else tiFassung=false;

                position =14;
                // The label shows the parsed date, while Kassendatum keeps the raw field text.
                lblTagesdatum.Text = clsHelpFunc.GetDateFromString(arrSplit[33]).ToShortDateString();
                clsVariablen.Kassendatum = arrSplit[33];

                position =15;
                lblBediener.Text=arrSplit[34];
                position =16;
                btnMwst.Text="Mwst: " + arrSplit[35];

                position =17;
                bool zwbon = false;
                int nummer =0;
                position =18;


                // Each of the 27 slots holds a code. nummer is the code minus one and indexes
                // ButtonText in SetButtonText. A code with no case, including 0, changes no
                // button. Several codes target the same button, so the later slot decides its text
                // and tag.
                for(int i=0; i < 27 ; i++)
                {
                    nummer = int.Parse(arrSplit[i]) -1;

                    
                    position=19;
                    // Most codes map to one button wherever they appear. Codes 14, 15, 17 and 19
                    // also check the slot index i, so the same code fills a different button in
                    // one particular slot.
                    switch (int.Parse(arrSplit[i]))
                    {
                        case 1:         // Abmelden 
                            SetButtonText(btnAbmelden,nummer);
                            position=20;
                            break;
                            
                        case 32:
                            SetButtonText(btnAbmelden, nummer);
                            break;

                        case 33:        //Gaenge 
                            if (clsVariablen.lGaengeListe.Count > 0)
                            {
                                SetButtonText(btnGang, nummer);
                            }
                            break;

                        case 2:         // Tischnummer für Backstube
                            SetButtonText(btnTi,nummer);
                            SetButtonText(btnTi2, nummer); //Autoscroll-->Eingangsfenster.
                            // btnTi2 gets the same label as btnTi, minus its last character.
                            btnTi2.Text=btnTi2.Text.Remove(btnTi2.Text.Length -1);
                            break;

                        case 3:         // Tischnummer Handkasse
                            SetButtonText(btnTi,nummer);
                            SetButtonText(btnTi2, nummer); //Autoscroll-->Eingangsfenster.
                            btnTi2.Text=btnTi2.Text.Remove(btnTi2.Text.Length -1);
                            position=22;
                            break;

                        case 4:        // Restaurant vor 
                            SetButtonText(btnRetr,nummer);
                            position=23;
                            break;

                        case 5:           // Restaurant neu
                            SetButtonText(btnRetr,nummer);
                            position=24;
                            break;

                        case 6:         // Beilagen
                            SetButtonText(btnBeilagen,nummer);
                            position=25;
                            // In SB mode the label from ButtonText is replaced by "Extras". The
                            // button always takes the karte colours.
                            if (clsVariablen.isSBModus) btnBeilagen.Text = "Extras";
                            btnBeilagen.BackColor=KartenBackColor;
                            btnBeilagen.ForeColor=KartenForeColor;
                            break;

                        case 7:     //Karte
                            SetButtonText(btnKarte,nummer);
                            btnKarte.Enabled=true;
                            position=26;
                            break;

                        case 8:         //Storno
                            SetButtonText(btnSto,nummer);
                            position=27;
                            break;

                        case 9:         //Rabatt
                            SetButtonText(btnRabatt,nummer);
                            // This is the only place in this method where rabattAktiv is set to
                            // true.
                            this.rabattAktiv=true;
                            position=28;
                            break;

                        case 10:        //Artikel Register
                            SetButtonText(btnAr,nummer);
                            position=29;
                            break;

                        case 11:        //Edit Bonieren
                            SetButtonText(btnEdit, nummer);
                            position=30;
                            break;

                        case 12:        // Rechnung
                            SetButtonText(btnRE,nummer);
                            SetButtonText(btnRechnung2, nummer); //Autoscroll-->Eingangsfenster.
                            position=31;
                            break;

                        case 13:        //Rechnung 2
                            SetButtonText(btnRE,nummer);
                            SetButtonText(btnRechnung2, nummer); //Autoscroll-->Eingangsfenster.
                            position=32;
                            break;

                        case 14:        //Sammeln
                            // Code 14 in slot 15 fills btnSammeln. In any other slot it fills
                            // btnSplt.
                            if (i == 15)
                            {
                                SetButtonText(btnSammeln,nummer);
                                position=33;
                            }
                            else 
                            {
                                SetButtonText(btnSplt,nummer);
                                position=34;
                            }
                            break;

                        case 15:        //Splitten
                            // Code 15 in slot 25 fills btnBarNormal. Unlike code 36, it does not
                            // set barEnabled, so no currency suffix is added.
                            if (i == 25)
                            {
                                SetButtonText(btnBarNormal, nummer);
                            }
                            else
                            {
                                SetButtonText(btnSplt, nummer);
                            }
                            position=35;
                            break;

                        case 16:        //Schreiben
                            SetButtonText(btnSplt,nummer);
                            position=36;
                            break;

                        case 17:        //Wunschbon
                            // Code 17 in slot 12 fills btnZwReSB and then replaces its ButtonText
                            // label with the fixed text "ZW-R". In any other slot it fills btnWB.
                            if(i == 12)
                            {
                                SetButtonText(btnZwReSB,nummer);
                                btnZwReSB.Text = "ZW-R";
                                position = 37;
                            }
                            else
                                SetButtonText(btnWB,nummer);
                            position=38;
                            break;

                        case 18:        //Wunschbon
                            SetButtonText(btnWB,nummer);
                            position=39;
                            break;

                        case 19:       //Zwbon Abrechnen --> Kalkulieren!!
                            // Code 19 in slot 17 fills btnZwBonSB with the fixed text "ZW-B".
                            // Elsewhere it fills btnZwBon. Unlike code 20, it does not set zwbon,
                            // so the btnZwBon layout below is not applied.
                            if (i == 17)
                            {
                                SetButtonText(btnZwBonSB, nummer);
                                btnZwBonSB.Text = "ZW-B";
                                position = 40;
                            }
                            else
                            {
                                SetButtonText(btnZwBon, nummer);
                                position = 41;
                            }
                            break;

                        case 20:       //Zwboneditieren
                            // Only code 20 sets zwbon, which triggers the btnZwBon rearrangement
                            // after the loop.
                            zwbon=true;
                            SetButtonText(btnZwBon,nummer);
                            position=42;
                            break;

                        case 21:        //btnCC
                            SetButtonText(btnCC,nummer);
                            position=43;
                            break;

                        case 22:
                            SetButtonText(btnSammeln,nummer);
                            position=44;
                            break;

                        case 23:
                            SetButtonText(btnBK,nummer);
                            position=45;
                            break;

                        case 24:        //PGM
                            SetButtonText(btnPGM,nummer);
                            position=46;
                            break;

                        case 25:        //Bestell
                            SetButtonText(btnBestellvorschlag,nummer);
                            position=47;
                            break;

                        case 26:
                            SetButtonText(btnBestellvorschlag,nummer);
                            position=48;
                            break;

                        case 27:        //Mwst
                            SetButtonText(btnMwst,nummer);
                            position=49;
                            break;

                        case 28:      //ProduktInfo
                            SetButtonText(btnProduktInfo,nummer);
                            position=50;
                            break;

                        case 29:        //Zwischenbon Sammelbereich
                            SetButtonText(btnZwBonSB,nummer);
                            position=51;
                            break;

                        case 30:        //Bar Disp 
                            SetButtonText(btnMBDisp,nummer);
                            position=53;
                            break;

                        case 31:
                            SetButtonText(btnSammeln,nummer);
                            position=54;
                            break;

                        case 34:        //Bestell in Sonderfunktionen
                            SetButtonText(btnBestellvorschlag, nummer);
                            position = 55;
                            break;

                        case 35:        //Zoom Button
                            showZoomButton= true;
                            SetButtonText(btnZoom,nummer);
                            position=56;
                            break;

                        case 36:        // Bar Normal disp
                            // Besides the button text, barEnabled appends the foreign currency to
                            // the text after the loop and decides where btnWB is placed in the
                            // zwbon layout.
                            barEnabled =true;
                            SetButtonText(btnBarNormal,nummer);
                            position=57;
                            break;
                    }
                }
                

                if (barEnabled)
                {
                    btnBarNormal.Text= btnBarNormal.Text + " " + _MKD.KasseDaten.Fremdwaehrung;
                }

                // Arranges btnZwBon around btnWB and btnCC. If neither of those is enabled,
                // btnZwBon takes a fixed 190×86 size at picWB's location. Otherwise the placement
                // depends on whether btnCC is visible.
                if (zwbon)
                {
                    if (!btnWB.Enabled && !btnCC.Enabled)
                    {
                         btnZwBon.Size= new Size(190,86);
                        btnZwBon.Location=picWB.Location;
                    }
                    else
                    {
                        if (!btnCC.Visible)
                        {

                            // Only a btnWB whose text contains "Wunschbon" is resized. It gets
                            // btnRE's width, and btnZwBon moves into the picPos slot.
                            if (btnWB.Text.Contains("Wunschbon"))
                            {
                                btnWB.Width=btnRE.Width;
                                if (btnCC.Visible)
                                    {
                                    btnCC.Location =picPos2.Location;
                                    btnCC.Size=picPos2.Size;
                                    }
                                else
                                {
                                    // Without the bar button, btnWB takes picPos's height at
                                    // picWB's location. With it, btnWB moves to picPos2 instead.
                                    if (!barEnabled)
                                    {
                                        btnWB.Height=picPos.Height;
                                        btnWB.Location=picWB.Location;
                                    }else
                                    {
                                        btnWB.Location=picPos2.Location;
                                    }
                                }
                        
                                btnWB.Image= null;
                                btnZwBon.Size = picPos.Size;
                                btnZwBon.Location=picPos.Location;
                        
                            }

                        }else
                        {

                            // With btnCC visible, btnZwBon first returns to the saved vglBtnZwBon
                            // size and point. It only moves to picPos if btnWB is a "Wunschbon"
                            // button.
                            btnZwBon.Size=vglBtnZwBonSize;
                            btnZwBon.Location=vglBtnZwBonPoint;

                            if (btnWB.Text.Contains("Wunschbon"))
                            {
                                btnWB.Width=btnRE.Width;
                                if (btnCC.Visible)
                                {
                                    // btnCC takes the picPos2 slot, and btnWB gets picPos's
                                    // height.
                                    btnCC.Location =picPos2.Location;
                                    btnCC.Size=picPos2.Size;
                                }else
                                {
                               
                                    btnWB.Height=picPos.Height;
                                 
                                }    
                                btnWB.Image= null;
                                btnZwBon.Size = picPos.Size;
                                btnZwBon.Location=picPos.Location;
                               
                            }

                        }
                   
                    }
                }

                // With no wildcard in ocKurz, LIKE works as an exact match, and only the first
                // matching row is used. If no row matches, aktKarte and aktKartename keep their
                // values from before this call.
                if(clsVariablen.tabKarten != null)
                {
                    DataRow [] kartlist = clsVariablen.tabKarten.Select("kkurz LIKE '" + ocKurz + "'");
                    position =5;
                    if (kartlist != null)
                    {
                        if (kartlist.Length > 0)
                        {
                            DataRow dr = kartlist[0];
                            position =6;
                            // kkurz enthählt die Karten identifizierung
                            aktKarte = dr["kkurz"].ToString();
                            // The two name columns become two lines of text on btnKarte.
                            aktKartename = dr["kname"] + Environment.NewLine +dr["kname2"].ToString();
                            position =7;
                        }
                    }
                }
              
                // Written again because code 27 in the loop replaces the earlier "Mwst: " text
                // with its ButtonText label.
                btnMwst.Text="Mwst: " + arrSplit[35];
                position =53;
                btnKarte.Text="Karte" + Environment.NewLine + aktKartename;
                position =54;
            }
            catch(NullReferenceException ex)
            {
                // Null references are logged under their own title. Both handlers include the
                // position reached, and neither rethrows, so the buttons stay as far as they were
                // set.
                WriteLog.OnLogFileEvent(new object(), 
                                                                new LogFileArgs( ex, "InitDisplayButtons NullReferenceExeption",
                                                                    ex.Message + "Position: " + position, "DboxBonieren"));
                    
                // Passes the exception and clsVariablen.Workstation to clsLogException.
                clsLogException Ex = new clsLogException(ex, clsVariablen.Workstation);
            }
            catch(Exception ex)
            {
                    WriteLog.OnLogFileEvent(new object(), 
                                                                new LogFileArgs( ex, "InitDisplayButtons",
                                                                    ex.Message + "Position: " + position, "DboxBonieren"));
                clsLogException Ex = new clsLogException(ex, clsVariablen.Workstation);
            }
            
        }


        /// <summary>
        /// Makes btn visible and enabled, labels it with ButtonText[nummer] and stores nummer + 1
        /// in the tag. For example, code 9 reaches here as nummer 8, so the button shows
        /// ButtonText[8] and gets Tag "9".
        /// </summary>
        private void SetButtonText(Button btn, int nummer)
        {
            int i = nummer + 1;
            btn.Visible =true;
            btn.Enabled=true;
            btn.Text=ButtonText[nummer];
            btn.Tag = i.ToString();
        }

        /// <summary>
        /// Removes all controls from the panel and disposes them with their own fonts, except keep.
        /// </summary>
        private void ClearPanelControls(Panel panel, Control keep)
        {
            // The controls are copied out first so that they can still be disposed after the
            // panel's collection is cleared.
            Control[] alt = new Control[panel.Controls.Count];
            panel.Controls.CopyTo(alt, 0);
            Font[] fonts = new Font[alt.Length];
            // Fonts are read while the controls are still on the panel. A control without its own
            // font reports the panel's font at this point, so the comparison below skips it. Read
            // after Clear, such a control would report a different font.
            for (int i = 0; i < alt.Length; i++) fonts[i] = alt[i].Font;
            // Clear also removes keep. The callers add pnBeilKarte back after building the new
            // tiles.
            panel.Controls.Clear();
            for (int i = 0; i < alt.Length; i++)
            {
                if (alt[i] == keep) continue;
                alt[i].Dispose();
                // keep is neither disposed nor has its font disposed. Every other control is
                // disposed, along with its font whenever that font differs from the panel's font.
                if (fonts[i] != panel.Font) fonts[i].Dispose();
            }
        }


        /// <summary>
        /// Rebuilds pnSparten with one tile per tabKarten row for karte, keeping pnBeilKarte and
        /// adding it back last. If aktKarte has not changed and previous is false, it only clears
        /// isLoading and returns. The highlighted tile's spkurz becomes arSparteDisp and, unless
        /// NotRefreshPreis is set, is sent in a PREISE? request.
        /// </summary>
        private void DisplaySparten(string karte,bool previous)
        {
            // Speichern der letzen Beilagen-Zahl im aktuellen Discount vor
            // einer hoeheren Grenzmenge!
            GrenzMengeFixeBeilagen = 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;
            // hashproSp maps each spkurz to its beilpsp value. It is rebuilt on every call and
            // used below to set beilproSparte.
            hashproSp = new Hashtable();

            int posHigh = 0;
            int posLow = 0;
            int height =49;
            int width = 75 ;
            

            // In full-screen mode the tile size is scaled and truncated. For example, with scaleX
            // 1.5 the width becomes 112.
            if (_MKD.KasseDaten.Vollbild)
            {
                height = (int)(height * scaleY);
                width = (int)(width * scaleX);
            }

            // The check compares aktKarte, not the karte parameter. The early return happens
            // before SuspendLayout, so no layout state needs restoring.
            if (aktKarte != vglaktKarte)
            {
                vglaktKarte = aktKarte;
            }
            else
            {
                if (!previous)
                {
                    this.isLoading = false;
                    return;
                }
            }

            int column =0;
            // A row wraps once column exceeds 7, so each row holds eight tiles. With ten tiles,
            // eight sit at y 0 and two at y 49 (unscaled).
            int maxColumns =7 ;
            string firstTag=string.Empty;

            try
            {
                this.SuspendLayout();
                
                ClearPanelControls(pnSparten, pnBeilKarte);
                   
                DataRow [] drsparten = clsVariablen.tabKarten.Select("kkurz LIKE '" + karte + "'");
                // A row with both names empty produces text that is only this line break.
                string withoutValueButton = "\r\n";

                foreach(DataRow datarow in drsparten)
                {
                    if (column > maxColumns)
                    {
                        posLow += height;
                        posHigh = 0;
                        column=0;
                    }

                    Button btnsparten= new Button();

                    // schreibt aktSparte
                    btnsparten.Location = new Point(posHigh,posLow);
                    btnsparten.Text = datarow["spname"].ToString() + Environment.NewLine + datarow["spname2"].ToString();
                    btnsparten.Tag  = datarow["spkurz"].ToString();

                    // Empty rows are skipped before posHigh and column advance, so they leave no
                    // gap in the grid.
                    if (string.IsNullOrEmpty(btnsparten.Tag.ToString()) && btnsparten.Text == withoutValueButton)
                    {
                        continue;
                    }

                    // If spkurz repeats, the first row's beilpsp value is kept.
                    if (!hashproSp.Contains(datarow["spkurz"].ToString())) hashproSp.Add(datarow["spkurz"].ToString(), datarow["beilpsp"].ToString());

                    btnsparten.Height=height;
                    btnsparten.Width= width;
                    // The font size is truncated to whole points. For example, a scaleFont of 1.3
                    // gives 18.2, which becomes 18.
                    btnsparten.Font=new System.Drawing.Font("Sans Serif",(float)(int)(14* scaleFont),System.Drawing.FontStyle.Regular);
                    btnsparten.BackColor=KartenBackColor;
                    btnsparten.ForeColor=KartenForeColor;
                    btnsparten.Click+=new System.EventHandler(bsparte_Click);
                    // Tiles are placed one pixel apart.
                    posHigh = posHigh + width +1; // neuer x-Wert


                    // When a subgroup tile is remembered and MerkeKartenzuordnung is on, only the
                    // row whose spkurz equals that tile's Tag is highlighted red and becomes
                    // letzterSpartenButton. Clearing letzterUntergruppenButton sends later rows to
                    // the else branch, where firstTag is already set, so nothing else is
                    // highlighted. If no row matches, no tile is highlighted and firstTag stays
                    // empty.
                    if (letzterUntergruppenButton != null && clsVariablen.MerkeKartenzuordnung)
                    {
                        if (datarow["spkurz"].ToString() == letzterUntergruppenButton.Tag.ToString())
                        {
                            firstTag = datarow["spkurz"].ToString();
                            btnsparten.BackColor=System.Drawing.Color.Red;
                            letzterSpartenButton=btnsparten;
                            letzterSpartenButtonBeil=btnsparten;
                            if (hashproSp.ContainsKey(firstTag)) beilproSparte = hashproSp[firstTag].ToString();
                            else beilproSparte=string.Empty;
                            letzterUntergruppenButton = null;
                        }
                    }
                    else
                    {
                        // Otherwise the first row that gets a tile is highlighted and sets
                        // beilproSparte from hashproSp.
                        if (string.IsNullOrEmpty(firstTag))
                        {
                            firstTag = datarow["spkurz"].ToString();
                            btnsparten.BackColor=System.Drawing.Color.Red;
                            letzterSpartenButton=btnsparten;
                            letzterSpartenButtonBeil=btnsparten;
                            if (hashproSp.ContainsKey(firstTag))
                                beilproSparte = hashproSp[firstTag].ToString();
                            else
                                beilproSparte=string.Empty;
                        }
                    }


                    column++;
                    pnSparten.Controls.Add(btnsparten);
                }

                // Restores the saved geometry of pnBeilKarte, btnKarte and btnBeilagen, so a
                // rebuild does not leave them at other positions.
                if (isSizeSaved)
                {
                    this.pnBeilKarte.Size = this.SizeOfPanelBeilKarte;
                    this.pnBeilKarte.Location = this.LocationOfPanelBeilKarte;
                    this.btnKarte.Size = this.SizeOfbtnKarte;
                    this.btnKarte.Location = this.LocationOfbtnKarte;
                    this.btnBeilagen.Size = this.SizeOfbtnBeilagen;
                    this.btnBeilagen.Location = this.LocationOfbtnBeilage;
                }
                
                // pnBeilKarte goes back onto the panel after the tiles, since ClearPanelControls
                // removed it.
                pnSparten.Controls.Add(pnBeilKarte);

                arSparteDisp = firstTag;
                if (!NotRefreshPreis)
                {
                    this.isPreiseRefreshAktiv=true;
                    // The request carries firstTag, which may be empty if no tile was highlighted.
                    KassePelrivexFilePCOM.WriteKasseFile("PREISE?",firstTag,_MKD.WS);
                }
            }
            catch(Exception ex)
            {
                WriteLog.OnLogFileEvent(new object(), 
                                                                new LogFileArgs( ex, "DisplaySparten",
                                                                    ex.Message, "DboxBonieren"));
                // The error is logged and shown. ResumeLayout still runs in finally.
                MessageBox.Show(ex.Message + "DisplaySparten");
                clsLogException Ex = new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();
            }


        }

        /// <summary>
        /// Works like DisplaySparten, but for the tabSubSparten rows matching karte and
        /// hauptsparte, followed by a "Zurück" tile tagged PREVIOUS. It always rebuilds, always
        /// sends the PREISE? request without checking NotRefreshPreis, and does not suspend layout.
        /// </summary>
        private void DisplaySubSparten(string karte, string hauptsparte)
        {

            int posHigh = 0;
            int posLow = 0;
            int height =49;
            int width = 75;
            
            if (_MKD.KasseDaten.Vollbild)
            {
                height = (int)(height * scaleY);
                width = (int)(width * scaleX);
            }

            GrenzMengeFixeBeilagen = 0;
            FixeBeilagenAktiv = false;
            vglMengeFixeBeilagen = 0;

            int column =0;
            int maxColumns =7;
            string firstTag =string.Empty;
            // One font object is shared by every tile built here, including the back tile.
            Font textkacheltext = new Font("Sans Serif",(float)(int)(14* scaleFont),System.Drawing.FontStyle.Regular);

            try
            {
                // hashproUSp maps subsp to beilpusp. The first row for a given subsp wins.
                hashproUSp = new Hashtable();
                
                ClearPanelControls(pnSparten, pnBeilKarte);

                DataRow [] subpartendrs = clsVariablen.tabSubSparten.Select("kkurz LIKE '" + karte + "' AND sparte LIKE '" + hauptsparte + "' ");

                foreach(DataRow datarow in subpartendrs)
                {
                    if (column > maxColumns)
                    {
                        posLow += height;
                        posHigh = 0;
                        column=0;
                    }

                    Button btnsubsparten= new Button();

                    // AddButtonToPanel only styles and positions the tile. The click handler and
                    // the panel add follow below.
                    AddButtonToPanel(btnsubsparten,datarow["subname"].ToString(), datarow["subname2"].ToString(),
                        datarow["subsp"].ToString(), posHigh, posLow, height, width, 
                        textkacheltext, this.KartenBackColor, this.KartenForeColor);

                    string subTag = datarow["subsp"].ToString();

                    if (!hashproUSp.Contains(subTag)) hashproUSp.Add(subTag, datarow["beilpusp"].ToString());

                    btnsubsparten.Click+=new System.EventHandler(bsparte_Click);
                    posHigh = posHigh + width +1; // neuer x-Wert

                    // The first row is always highlighted red. Its beilpusp value becomes
                    // beilproSparte, trimmed here, unlike in DisplaySparten.
                    if (string.IsNullOrEmpty(firstTag))
                    {
                    firstTag=datarow["subsp"].ToString();
                    letzterSpartenButton=btnsubsparten;
                    beilproSparte = datarow["beilpusp"].ToString().Trim();
                    btnsubsparten.BackColor=System.Drawing.Color.Red;
                    }
                    column++;
                    pnSparten.Controls.Add(btnsubsparten);
                }

                // The back tile uses a lower threshold than the loop. With six sub tiles, column
                // is 6, so the back tile starts a new row at x 0. With five, it sits in column 5
                // of the same row.
                if (column > 5)
                {
                    posLow += height;
                    posHigh = 0;
                    column=0;
                }

                Button btnBack = new Button();

                AddButtonToPanel(btnBack,
                    "Zurück",
                    string.Empty,
                    "PREVIOUS",
                    posHigh,
                    posLow,
                    height,
                    width,
                    textkacheltext,
                    this.KartenBackColor,
                    this.KartenForeColor);

                // The back tile shares bsparte_Click with the other tiles and is told apart by its
                // PREVIOUS tag.
                btnBack.Click+=new System.EventHandler(bsparte_Click);
                posHigh = posHigh + width +1; // neuer x-Wert

                    
                
                column++;
                pnSparten.Controls.Add(btnBack);
                if (isSizeSaved)
                {
                    this.pnBeilKarte.Size = this.SizeOfPanelBeilKarte;
                    this.pnBeilKarte.Location = this.LocationOfPanelBeilKarte;
                    this.btnKarte.Size = this.SizeOfbtnKarte;
                    this.btnKarte.Location = this.LocationOfbtnKarte;
                    this.btnBeilagen.Size = this.SizeOfbtnBeilagen;
                    this.btnBeilagen.Location = this.LocationOfbtnBeilage;
                }
                pnSparten.Controls.Add(pnBeilKarte);
                this.isPreiseRefreshAktiv=true;
                arSparteDisp=firstTag;
                // The request carries the first sub tile's tag. It is empty if there are no rows,
                // and in that case the panel holds only the back tile and pnBeilKarte.
                KassePelrivexFilePCOM.WriteKasseFile("PREISE?",firstTag,_MKD.WS);
                
            }
            catch(Exception ex)
            {
                // Shows and logs the error without rethrowing, so the panel may be left partly
                // rebuilt.
                MessageBox.Show(ex.Message + " DisplaySubSparten");
                clsLogException Ex = new clsLogException(ex, clsVariablen.Workstation);
            }
        
        }


        #region Add Buttons first into customer ordering panel then to the main panel

        /// <summary>
        /// Sets the position, two-line text, tag, Popup style, size, font and colours of b. It
        /// neither adds b to a panel nor attaches handlers; the callers do both.
        /// </summary>
        private void AddButtonToPanel(Button b,string name,string name2,string tag, int xpos, int ypos,
            int height, int width,Font f,Color c,Color fore)
        {
            b.Location= new Point(xpos, ypos);
            b.Text = name + System.Environment.NewLine + name2;
            b.Tag  = tag;
            b.FlatStyle = FlatStyle.Popup;
            b.Height = height;
            b.Width = width;
            b.Font=f;
            b.BackColor = c;
            b.ForeColor=fore;
        }
        #endregion
        

        /// <summary>
        /// Returns true when at least one tabSubSparten row matches karte and hauptsparte, and
        /// records hauptsparte in aktHauptSparte. With no match it clears aktHauptSparte. On an
        /// exception it logs, shows a message and returns false, leaving aktHauptSparte unchanged.
        /// </summary>
        private bool CheckSubSparten(string karte, string hauptsparte)
        {
            
            try
            {
                DataRow [] subpartendrs = clsVariablen.tabSubSparten.Select("kkurz LIKE '" + karte + "' AND sparte LIKE '" + hauptsparte + "' ");
                if (subpartendrs.GetLength(0)>0)
                {
                    aktHauptSparte = hauptsparte;
                    return true;
                }
                else
                {
                    aktHauptSparte=string.Empty;
                    return false;
                }
            }
            catch(Exception ex)
            {
                clsLogException Ex = new clsLogException(ex, clsVariablen.Workstation);
                MessageBox.Show("CheckSubSparten " + ex.Message);
                return false;
            }
        }
        
        /// <summary>
        /// Rebuilds pnArtikel with the tabArtikel tiles for sparte. When nextsite is true it shows
        /// the rows after lastIndex and adds a back tile. A page holds at most 71 articles; if more
        /// rows follow, the next position becomes a "--&gt;&gt;" tile tagged NEXTSITE.
        /// </summary>
        private void DisplayArtikel(string sparte,bool nextsite)
        {
            pnArtikel.Visible = true;
            pnSparten.Visible = true;
            aktSparte = sparte;
            int posHigh = 0;
            int posLow = 0;
            int height =75;
            int width = 119;
            
            // Articles are filtered by group "V", or by "E" while tiFassung is set (table 995).
            string pbkgroup = "V";

            if (tiFassung) pbkgroup="E";
            int column =0;
            int row = 0;
            int anzArt =0;
            bool nextPage=false;
            Font fonttemp = new Font("Sans Serif",(float)(int)(15* scaleFont),System.Drawing.FontStyle.Bold);
            int ArtikelSize;
            int currIndex=0;

            try
            {
                this.SuspendLayout();
                // keep is null, so every old tile and its own font is removed.
                ClearPanelControls(pnArtikel, null);
                   
                DataRow [] drArtikel;

                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        // A following page selects only rows whose index is above lastIndex, which
                        // is the index of the last article tile on the previous page.
                        drArtikel =  clsVariablen.tabArtikel.Select("art LIKE '" + pbkgroup + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());
                    }
                    else
                    drArtikel =  clsVariablen.tabArtikel.Select("art LIKE '" + pbkgroup + "' AND sparte LIKE '" + sparte +"' AND index > " + lastIndex.ToString());
                    currIndex = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        drArtikel = clsVariablen.tabArtikel.Select("art LIKE '" + pbkgroup + "' AND sparte LIKE '" + sparte + "'");
                    }else
                        drArtikel=clsVariablen.tabArtikel.Select("art LIKE '" + pbkgroup + "' AND sparte LIKE '" + sparte + "'");
                }
                anzArt = drArtikel.GetLength(0);

                double factor =11;
                double factor2 =12;
                double factor3 = 13;


                // On a following page the count includes the back tile, so the sizing below
                // accounts for it.
                if (nextsite) anzArt++;

                // Tile size and row width follow the count. Any following page or more than 56
                // rows gives 74×42 tiles, eight per row. 37 to 49 gives 85×54, seven per row. 26
                // to 36 gives 99×63, six per row. 50 to 56 gives 85×47, seven per row. Up to 25
                // keeps 119×75, five per row, at 15 points. For example, 40 rows give 85×54 tiles
                // in six rows of seven.
                if (anzArt > 56 | nextsite)
                {
                    width = 74;
                    height = 42;
                    ArtikelSize=7;
                    fonttemp = new Font("Sans Serif", (float)(int)(factor * scaleFont),System.Drawing.FontStyle.Bold);
                }
                else if (anzArt > 36 && anzArt <= 49)
                {
                        width = 85;
                        height = 54;
                        ArtikelSize=6;
                        fonttemp = new Font("Sans Serif", (float)(int)(factor2 * scaleFont),System.Drawing.FontStyle.Bold);
                }
                else if (anzArt > 25 && anzArt <= 36)
                {
                        width = 99;
                        height = 63;
                        ArtikelSize=5;
                        fonttemp = new Font("Sans Serif", (float)(int)(factor3 * scaleFont),System.Drawing.FontStyle.Bold);
                }
                else if (anzArt > 49 && anzArt <= 56)
                {
                    width = 85;
                    height = 47;
                    ArtikelSize=6;
                    fonttemp = new Font("Sans Serif", (float)(int)(factor2 * scaleFont),System.Drawing.FontStyle.Bold);
                }
                else
                {
                    // ArtikelSize is the highest column index in a row: the row wraps once column
                    // exceeds it.
                    ArtikelSize=4;//maxColumns

                    if (nextsite)
                    {
                        width = 74;
                        height = 42;
                        ArtikelSize=7;
                        fonttemp = new Font("Sans Serif", (float)(int)(factor * scaleFont),System.Drawing.FontStyle.Bold);
                    }
                }

                if (_MKD.KasseDaten.Vollbild)
                {
                    height = (int)(height * scaleY);
                    width = (int)(width * scaleX);
                }
                
                string[] arCheckPrice = _MKD.KasseDaten.Daten2.Split('|'); // Array für Preiscontrolle bereits initieren

                foreach(DataRow datarow in drArtikel)
                {

                    if (column > ArtikelSize)
                    {
                        posLow += height;
                        posHigh = 0;
                        column=0;
                    }

                    SBButton btnartikel= new SBButton();
                    // On a weak processor, rounded corners and the focus cue are turned off.
                    if (clsVariablen.isWeakProcessor)
                    {
                        btnartikel.RoundedCorners=false;
                        btnartikel.ShowFocusCue=false;
                    }

                    // row counts tiles on this page. After 71 articles, the 72nd position turns
                    // into the "-->>" tile and the loop stops once it is added. That row's article
                    // is not shown and lastIndex stays at the previous article, so the next page
                    // starts with it. For example, 80 rows give 71 articles plus "-->>", and the
                    // next page gets the remaining 9 plus a back tile.
                    if (row > 70)
                    {
                        btnartikel.Location= new Point(posHigh,posLow);
                        btnartikel.Text= "-->>";
                        btnartikel.Tag = "NEXTSITE";
                        btnartikel.Height=height;
                        btnartikel.Width=width;
                        btnartikel.Font=fonttemp;
                        btnartikel.BackColor=Color.Red;
                        nextPage=true;
                    }
                    else
                    {
                        string showamountsb = string.Empty;

                        if (tiFassung) showamountsb= datarow["einheit"].ToString();
                        else
                        {
                            try
                            {
                                if (double.Parse(arCheckPrice[currIndex]) > 0) showamountsb= clsHelpFunc.GetFormatedDouble2(arCheckPrice[currIndex]);
                            }
                            catch
                            {
                                showamountsb="0";
                            }
                        }

                        btnartikel.Location= new Point(posHigh,posLow);

                        // Fuer Textkacheln werden entweder 1 2 oder 3 Linien angezeigt 
                        // siehe auch Textkachel Eintrag der Tabelle stammart 
                        string buttonName = datarow["arbez"].ToString();
                        // arzeile2 and arzeile3 are 1-based positions in arbez where the second
                        // and third lines begin. 0 means no break.
                        int linestart = int.Parse(datarow["arzeile2"].ToString());
                        int lineend = int.Parse(datarow["arzeile3"].ToString());

                        // A break position past the end of the name is dropped. A third-line break
                        // without a second-line break, or one that is not after it, is also
                        // dropped.
                        if (buttonName.Length < linestart) linestart =0;
                        if (buttonName.Length < lineend) lineend = 0;
                        if ((linestart == 0 && lineend > 0) || !(lineend > linestart))
                        {
                            lineend = 0;
                        }
                        //Kriterien erstmal auf erste und zweite Zeile beziehen
                        if (linestart == 0 && lineend == 0)
                        {
                            btnartikel.Text = datarow["arbez"].ToString().Trim();
                        }
                        else
                        {
                            if (linestart > 0 && lineend == 0)
                            {
                                // Two lines. With "Schnitzel Wiener Art" and linestart 11, the
                                // text becomes "Schnitzel" and "Wiener Art".
                                btnartikel.Text = datarow["arbez"].ToString().Substring(0, linestart-1).Trim() +
                                    System.Environment.NewLine +
                                    datarow["arbez"].ToString().Substring(linestart-1).Trim();
                                
                            }
                            else
                            {
                                // Three lines. With the same name, linestart 11 and lineend 18
                                // give Substring(0,10) "Schnitzel", Substring(10,7) "Wiener" and
                                // Substring(17) "Art", each trimmed.
                                int length2 = lineend - linestart;
                                // zeile 1
                                string zeile1 = datarow["arbez"].ToString().Substring(0, linestart-1).Trim();
                                
                                // zeile 2
                                string zeile2 = datarow["arbez"].ToString().Substring(linestart-1, length2).Trim();
                                
                                // zeile 3
                                string zeile3 = datarow["arbez"].ToString().Substring(lineend-1).Trim();
                                
                                btnartikel.Text = zeile1.Trim() + System.Environment.NewLine + zeile2.Trim() +
                                    System.Environment.NewLine + zeile3.Trim();               
                            }
                        }

                        // The article number becomes the tag, which the click handlers receive
                        // with the tile.
                        btnartikel.Tag  = datarow["arnr"].ToString();
                        btnartikel.Height=height;
                        btnartikel.Width=width;
                        btnartikel.Font=fonttemp;
                        btnartikel.BackColor=Color.Cyan;
                        // lastIndex is only updated for article tiles, never for the "-->>" tile.
                        lastIndex = int.Parse(datarow["index"].ToString());
                    }

                    // Colour 0 hides the tile and attaches no click handlers. It still takes a
                    // grid position and a price index. The next-page tile stays visible whatever
                    // colour that row has, and red when it is 0.
                    int farbnr = int.Parse(datarow["farbe"].ToString());
                    if (farbnr == 0 && !nextPage)
                    {
                        btnartikel.Text = string.Empty;
                        btnartikel.Visible = false;
                    }
                    else
                    {
                        // In PGM mode, rows with pgm "1" get an icon, and a positive pgmsort is
                        // appended to the text as " / n". This also applies to a "-->>" tile whose
                        // row has a colour.
                        if (bPgm)
                        {
                            if (datarow["pgm"].ToString() == "1")
                                btnartikel.Image=Resources.RUN_icon_16;
                            if (int.Parse(datarow["pgmsort"].ToString()) > 0)
                            {
                                btnartikel.Text = btnartikel.Text + " / " + datarow["pgmsort"].ToString();
                            }
                        }
                    }

                    // The colour number selects both fore and back colours through GetColors,
                    // except that a "-->>" tile on a colour-0 row is white on red.
                    KassePelrivexFarben farbobj = (farbnr == 0 && nextPage) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(farbnr);
                    btnartikel.BackColor=farbobj.BackColor;
                    btnartikel.ForeColor=farbobj.ForeColor;
                    btnartikel.DefaultStyle.BackColor1=farbobj.BackColor;
                    btnartikel.DefaultStyle.BackColor2=farbobj.BackColor;
                    btnartikel.DefaultStyle.GlowColor=farbobj.BackColor;
                    // On a weak processor the first highlight layer is switched off. Otherwise it
                    // uses opacity 200.
                    if (clsVariablen.isWeakProcessor) btnartikel.DefaultStyle.HightLightOpacity1=0;
                    else btnartikel.DefaultStyle.HightLightOpacity1=200;
                    btnartikel.DefaultStyle.HightLightOpacity2=0;
                    btnartikel.DefaultStyle.TextColor=farbobj.ForeColor;
                    btnartikel.DefaultStyle.Font=fonttemp;
                    // The hover style is the same style object as the default, so hovering does
                    // not change a tile's look.
                    btnartikel.MouseOverStyle=btnartikel.DefaultStyle;
                    // Only visible tiles respond to click, double-click and press/release.
                    if (farbnr != 0 || nextPage)
                    {
                        btnartikel.Click+=new System.EventHandler(bArtikel_Click);
                        btnartikel.DoubleClick+=new System.EventHandler(bArtikel_DoubleClick);
                        btnartikel.MouseDown+=new System.Windows.Forms.MouseEventHandler(bArtikel_MouseDown);
                        btnartikel.MouseUp+=new System.Windows.Forms.MouseEventHandler(bArtikel_MouseUp);
                        btnartikel.MouseLeave +=new EventHandler(bArtikel_MouseLeave);
                    }
                     
                    // Tiles are placed one pixel apart.
                    posHigh = posHigh + width +1; // neuer x-Wert

                    column++;
                    row++;
                    currIndex++;

                    pnArtikel.Controls.Add(btnartikel);
                    // The loop stops right after the "-->>" tile, so no further rows are placed on
                    // this page.
                    if  (nextPage) break;
                }
                
                // The back tile is added after the last row's tile, wrapping to a new row when
                // that row is full. It is tagged PREVIOUSSITE and only handles Click.
                if (nextsite)
                {
                    if (column > ArtikelSize)
                    {
                        posLow += height;
                        posHigh = 0;
                        column=0;
                    }

                    SBButton btnartikel= new SBButton();

                    btnartikel.Location= new Point(posHigh,posLow);
                    btnartikel.Text= "<<--";
                    btnartikel.Tag = "PREVIOUSSITE";
                    btnartikel.Height=height;
                    btnartikel.Width=width;
                    btnartikel.Font=fonttemp;
                    btnartikel.BackColor=Color.Red;
                    btnartikel.Click+=new System.EventHandler(bArtikel_Click);
                    nextPage=true;
                    pnArtikel.Controls.Add(btnartikel);
                }
            }
            catch(Exception ex)
            {
                // Errors are only logged, with no message shown, so a partly built grid can
                // remain.
                clsLogException ExFehler = new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                // Runs even after an exception, so the SuspendLayout at the start of the try block
                // is always balanced.
                this.ResumeLayout();
            }
        }
    }
}
