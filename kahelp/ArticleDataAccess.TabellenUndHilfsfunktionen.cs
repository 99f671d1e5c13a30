/*
 * Shared helpers of clsKahelp that work with the Btrieve records held in _recKabe and the
 * Table-keyed _BtrvRec dictionary. Data changes are announced through two file channels. One is a
 * one-line "OK" check file for each business unit other than the current one. The other is
 * semicolon-separated lines appended to a per-workstation change file, with prices taken either
 * from the KaarPr record or from the caller. File and parse failures are reported through log
 * message boxes, and methods with a result then return false or a default value. The remaining
 * utilities parse compact date and time strings, align parent and child form windows, check e-mail
 * lists, compute percentage deviation, rewrite umlauts, run a splash screen on its own thread and
 * reset or close all records.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;
using BtLib;
using System.Threading;
using System.Text.RegularExpressions;
using System.Drawing;

// ReSharper disable once CheckNamespace
namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// Selects the check file Write_Checkfile writes: each value maps to a short suffix after
        /// "wr" in the file name. Original has the same value as Bediener, so it produces the same
        /// "bd" files.
        /// </summary>
        public enum CheckfileModus { Artikel, ArtikelSchankzuordnungen, ArtikelMixAndMatch, ArtikelRezepturen, ArtikelStornoGruende, Warengruppen, Warenhauptgruppen, Karten, Bediener, Gaestekartei, Lieferanten, ChipGruppen, ChipDetails,
            Original = Bediener }   // Name in der Bedienermaske formKABDSQL

        /// <summary>
        /// Identifies the Btrieve tables and serves as the key of the record dictionary. The lower
        /// block gives extra names the value of a canonical member, so Table.kabdsql, Table.BDSQL
        /// and Table.Kabd are equal and address the same dictionary entry. Because several names
        /// share one value, ToString on such a value may return any of them.
        /// </summary>
        public enum Table
        {
            Kafa, KafaX, KafaUp, KafaP, KafaPx, KafaPbs, KafaPpr, KafaPcom, KafaWae, KafaSt, KafaLw, KafaNr,
            Kaar, Kaar2, KaarX, KaarPr, KaarLa, KaarGr, KaarRz, KaarRzZu, KaarSc, KaarScAr, KaarScZu, KaarMm, KaarMmZu, KaarPrBz, KaarSg, KaarBx,
            Kalk, Kawg, KawgX, Kawh,
            Kaka, KakaKu, KakaEk, KakaBs, Kaki,
            Kaga, KagaMo, KagaRa, KagaBem, KagaAnreden, KagaTitel, KagaMotive, KagaStaaten, KagaOrte, Kags,
            Kapr, KaprBo, KaprBoX, KaprZl, KaprZlqu,
            Karp, KarpX, Karz, Kaza, KazaTi,
            Kabd, KabdTi, KabdRa, KabdBx, Kabe,
            Kacd, KacdAr, Kacg, Kala, Kali,
            Katg, KatgTi, Kawp, Kawz, KatpRaum, KatpIxvaza, KatpBitm,
            Kazi, Kazi2, Kaze, Kati, Kaketi, Kalock, KalockEX,
            Kakb, KakbKo, KakbBu,

            // Namen der Aufrufer für dieselben Tabellen
            kafa = Kafa, IK = Kafa, famodullizenzen = Kafa, famodulsc_AppSQL = Kafa,
            kafax = KafaX, kafast = KafaSt, kafanr = KafaNr, kafalw = KafaLw, kafawae = KafaWae,
            kafkp = KafaP, fapreise = KafaP, fapwsn = KafaP,
            kafkpx = KafaPx, fapreisex = KafaPx, fapwsx = KafaPx,
            kafkpbs = KafaPbs, kafkpcom = KafaPcom, kafkppr = KafaPpr,
            kabdsql = Kabd, BDSQL = Kabd, KABD = Kabd, kassenbedsql_ = Kabd,
            kabdtisql = KabdTi, KABDTI = KabdTi, kabdrasql = KabdRa, KABDRA = KabdRa,
            Chipdetail = Kacd, Chipdetailar = KacdAr,
            kagasql = Kaga, KAGASQL = Kaga, GASQL = Kaga, sql_eg = Kaga,
            GAMOSQL = KagaMo, KAGAMOSQL = KagaMo, GARASQL = KagaRa, kagarasql = KagaRa, GABEMSQL = KagaBem,
            kagasqlorte = KagaOrte,
            kakasql = Kaka, kakakusql = KakaKu, kakabssql = KakaBs,
            lasql = Kala,
            TISCHBILDER = KatpBitm
        }

        // Btrieve-Status, den die Aufrufer vergleichen (0 = kein Fehler)
        public enum BtrErrors { NoErrors = 0 }


        /// <summary>
        /// Writes "OK" into a check file for every business unit in the Kabe table except the
        /// current BusinessUnit. Each file is overwritten, not appended. The path is the working
        /// directory, "\wr", the mode suffix, the unit number padded to two digits and ".chk". For
        /// Artikel and besqlnr 3 that gives "wrar03.chk".
        /// </summary>
        public void Write_Checkfile(CheckfileModus Modus)
        {
            try
            {
                string sPath = sWorkingDirectory + @"\wr";
                if (Modus == CheckfileModus.Artikel) sPath += "ar";
                if (Modus == CheckfileModus.ArtikelSchankzuordnungen) sPath += "arsc";
                if (Modus == CheckfileModus.ArtikelMixAndMatch) sPath += "armm";
                if (Modus == CheckfileModus.ArtikelRezepturen) sPath += "arrz";
                if (Modus == CheckfileModus.ArtikelStornoGruende) sPath += "arsg";
                if (Modus == CheckfileModus.Warengruppen) sPath += "wg";
                if (Modus == CheckfileModus.Warenhauptgruppen) sPath += "wh";
                if (Modus == CheckfileModus.Karten) sPath += "ka";
                if (Modus == CheckfileModus.Bediener) sPath += "bd";
                if (Modus == CheckfileModus.Gaestekartei) sPath += "ga";
                if (Modus == CheckfileModus.Lieferanten) sPath += "li";
                if (Modus == CheckfileModus.ChipGruppen) sPath += "cg";
                if (Modus == CheckfileModus.ChipDetails) sPath += "cd";
                StreamWriter sw;
                int nbes = this.BusinessUnit;
                // Walks all Kabe records with GetFirst/GetNext until the status in the retval
                // field is non-zero. This moves the position of the shared _recKabe record.
                retval = _recKabe.Read(Operation.GetFirst);
                while (retval == 0)
                {
                    // The own unit is skipped. The cursor must be advanced here because continue
                    // bypasses the read at the end of the loop.
                    if (Convert.ToInt32(((Hashtable)_recKabe)["besqlnr"]) == nbes)
                    {
                        retval = _recKabe.Read(Operation.GetNext);
                        continue;
                    }
                    int retry = 0;
                    // Makes up to 100 immediate attempts with no delay. The first success leaves
                    // via break. Only a failure on the last attempt (retry 99) is shown, and the
                    // outer loop goes on, so the remaining units still get their files.
                    while (retry < 100)
                    {
                        try
                        {
                            sw = new StreamWriter(sPath + ((Hashtable)_recKabe)["besqlnr"].ToString().PadLeft(2, '0') + ".chk", false);
                            sw.WriteLine("OK");
                            sw.Close();
                            break;
                        }
                        catch
                        {
                            if (retry == 99)
                            {
                                log.Show_MessageBox(kalog.clsKalog.enumTabellen.WriteCheckfile, "Schreibfehler " + sPath + "xy.chk", MessageBoxButtons.OK);
                            }
                        }
                        retry++;
                    }
                    retval = _recKabe.Read(Operation.GetNext);
                }
            }
            catch (BtLib.Exception bex) { log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.WriteCheckfile, bex, MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.WriteCheckfile, ex, MessageBoxButtons.OK); }
        }


        /// <summary>
        /// Satzart: 1 für Artikel angelegt, 2 für Artikel gelöscht
        /// </summary>
        /// <returns>True bei Erfolg, False bei Misserfolg</returns>
        public bool Write_StammdatenAend_Ins_Del(int Artikelnummer, string Bezeichnung, int Satzart)
        {
            // Only record types 1 and 2 are accepted. Any other value returns false without
            // touching the file.
            if (Satzart < 1 || Satzart > 2) { return false; }
            // The change file is per workstation and is shared with Write_StammdatenAend_Update,
            // whose lines carry record type 03.
            string sPath = WorkingDirectory + @"\StammdatenAenderungen" + workstationNr + ".#00";
            string sZeile, sPreis;
            bool bErfolg = false;
            string sFehler = string.Empty;
            // Each line holds yyMMdd;HHmm;type as two digits;the article number right-aligned in 5
            // characters;the description left-aligned in 20 characters, followed by nine prices.
            // Article 42 "Cola" as type 1 gives "…;01;   42;Cola                ;". PadRight never
            // shortens, so a longer description widens its field.
            sZeile = DateTime.Now.ToString("yyMMdd") + ";";
            sZeile = sZeile + DateTime.Now.ToString("HHmm") + ";";
            sZeile = sZeile + Satzart.ToString().PadLeft(2, '0') + ";";
            sZeile = sZeile + Artikelnummer.ToString().PadLeft(5, ' ') + ";";
            sZeile = sZeile + Bezeichnung.PadRight(20, ' ') + ";";
            ((Hashtable)BtrvRec[Table.KaarPr])["arprnr"] = Artikelnummer;
            ((Hashtable)BtrvRec[Table.KaarPr])["arprfilnr"] = 0;
            // The KaarPr record is keyed by article number, branch 0 and price level. Each level
            // from 1 to 9 is read with GetEqual, which overwrites the shared KaarPr record's
            // contents and position.
            for (int nPreisebene = 1; nPreisebene <= 9; nPreisebene++ )
            {
                ((Hashtable)BtrvRec[Table.KaarPr])["arprpreisebene"] = nPreisebene;
                // A level without a price record contributes "    0,00".
                if (BtrvRec[Table.KaarPr].Read(Operation.GetEqual) == 0)
                {
                    sPreis = string.Format("{0:#.00}", Convert.ToDouble(((Hashtable)BtrvRec[Table.KaarPr])["arprpreis"].ToString().Replace(".", sDecSep))).PadLeft(8, ' ').Replace(sDecSep, ",");
                    sZeile = sZeile + sPreis + ";";
                }
                else { sZeile += "    0,00;"; }
            }
            // Drops the semicolon after the ninth price, so the line ends without an empty field.
            sZeile = sZeile.Remove(sZeile.Length - 1);
            StreamWriter sw;
            // Makes up to 100 attempts to append the line in code page 1252. Only the last
            // exception message is kept for the error box, and a success ends the loop at once.
            for (int retry = 0; retry < 100; retry++)
            {
                try
                {
                    using (sw = new StreamWriter(sPath, true, System.Text.Encoding.GetEncoding(1252)))
                    {
                        sw.WriteLine(sZeile);
                    }
                    bErfolg = true;
                    break;
                }
                catch (System.Exception ex) { sFehler = ex.Message; }
            }
            // Once every attempt has failed, the error is shown and false is returned, and no line
            // is written.
            if (!bErfolg)
            {
                log.Show_MessageBox(kalog.clsKalog.enumTabellen.StammdatenAend_Ins_Del, "Fehler beim Schreiben von StammdatenAenderungen" + workstationNr + ".#00: " + sFehler, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }


        /// <summary>
        /// Appends a type 03 record to the same per-workstation file, holding the old and new
        /// descriptions. It then adds nine old prices from column 0 and nine new prices from column
        /// 1 of dblArrayPreiseBisherNeu, which therefore needs at least 9 rows and 2 columns. No
        /// table is read here; all prices come from the caller.
        /// </summary>
        public bool Write_StammdatenAend_Update(int Artikelnummer, string Bez_bisher, string Bez_neu, double[,] dblArrayPreiseBisherNeu)
        {
            string sPath = WorkingDirectory + @"\StammdatenAenderungen" + workstationNr + ".#00";
            string sZeile;
            bool bErfolg = false;
            string sFehler = string.Empty;
            sZeile = DateTime.Now.ToString("yyMMdd") + ";";
            sZeile = sZeile + DateTime.Now.ToString("HHmm") + ";";
            sZeile +="03;";
            sZeile = sZeile + Artikelnummer.ToString().PadLeft(5, ' ') + ";";
            sZeile = sZeile + Bez_bisher.PadRight(20, ' ') + ";";
            sZeile = sZeile + Bez_neu.PadRight(20, ' ') + ";";
            // Each price is formatted with "0.00", its sDecSep turned into a comma, then padded to
            // 8 characters. If the formatted text uses sDecSep ".", then 12.5 becomes "12.50",
            // then "12,50", then "   12,50".
            for (int i = 0; i < 9; i++)
            {
                sZeile = sZeile + string.Format("{0:0.00}", dblArrayPreiseBisherNeu[i, 0]).Replace(sDecSep, ",").PadLeft(8, ' ') + ";";
            }
            for (int i = 0; i < 9; i++)
            {
                sZeile = sZeile + string.Format("{0:0.00}", dblArrayPreiseBisherNeu[i, 1]).Replace(sDecSep, ",").PadLeft(8, ' ') + ";";
            }
            // Removes the semicolon after the last new price.
            sZeile = sZeile.Remove(sZeile.Length - 1);
            StreamWriter sw;
            for (int retry = 0; retry < 100; retry++)
            {
                try
                {
                    using (sw = new StreamWriter(sPath, true, System.Text.Encoding.GetEncoding(1252)))
                    {
                        sw.WriteLine(sZeile);
                    }
                    bErfolg = true;
                    break;
                }
                catch (System.Exception ex) { sFehler = ex.Message; }
            }
            // Failures are logged under the same StammdatenAend_Ins_Del category as the
            // insert/delete record.
            if (!bErfolg)
            {
                log.Show_MessageBox(kalog.clsKalog.enumTabellen.StammdatenAend_Ins_Del, "Fehler beim Schreiben von StammdatenAenderungen" + workstationNr + ".#00: " + sFehler, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }


        /// <summary>
        /// Parses a yyMMdd date with the current culture. Shorter input is left-padded with zeros,
        /// so "50101" is read as "050101". Any result in the 1900s is moved forward 100 years, so a
        /// year 99 that the calendar reads as 1999 becomes 2099. On a parse error the box is shown
        /// and DateTime.MinValue is returned. A null argument throws from PadLeft, outside the try.
        /// </summary>
        public DateTime DatumParsen(string DatumYYMMDD_VornullenOptional)
        {
            DatumYYMMDD_VornullenOptional = DatumYYMMDD_VornullenOptional.PadLeft(6, '0');
            DateTime dttemp = DateTime.MinValue;
            try
            {
                dttemp = DateTime.ParseExact(DatumYYMMDD_VornullenOptional, "yyMMdd", null);
                if (dttemp.Year.ToString().StartsWith("19")) dttemp = dttemp.AddYears(100);
            }
            catch (System.Exception ex) { log.Show_MessageBox(kalog.clsKalog.enumTabellen.WriteCheckfile, "\"" + DatumYYMMDD_VornullenOptional + "\": \n" + ex.Message, MessageBoxButtons.OK); }
            return dttemp;
        }


        /// <summary>
        /// Parses HHmm. Because the format has no date part, ParseExact gives the result today's
        /// date. "830" is padded to "0830" (08:30), and "2400", which HHmm rejects, is changed to
        /// "2359". On error, midnight of today is returned after the box is shown.
        /// </summary>
        public DateTime UhrzeitParsen(string ZeitHHMM_VornullenOptional)
        {
            ZeitHHMM_VornullenOptional = ZeitHHMM_VornullenOptional.PadLeft(4, '0');
            if (ZeitHHMM_VornullenOptional == "2400") ZeitHHMM_VornullenOptional = "2359";
            DateTime dttemp = DateTime.ParseExact("0000", "HHmm", null);
            try
            {
                dttemp = DateTime.ParseExact(ZeitHHMM_VornullenOptional, "HHmm", null);
            }
            catch (System.Exception ex) { log.Show_MessageBox(kalog.clsKalog.enumTabellen.WriteCheckfile, "\"" + ZeitHHMM_VornullenOptional + "\": \n" + ex.Message, MessageBoxButtons.OK); }
            return dttemp;
        }


        /// <summary>
        /// Works like UhrzeitParsen with seconds, so "93015" is padded to "093015". "240000" is
        /// mapped to "235900", with the seconds left at zero.
        /// </summary>
        public DateTime UhrzeitParsenSekunden(string ZeitHHMMSS_VornullenOptional)
        {
            ZeitHHMMSS_VornullenOptional = ZeitHHMMSS_VornullenOptional.PadLeft(6, '0');
            if (ZeitHHMMSS_VornullenOptional == "240000") ZeitHHMMSS_VornullenOptional = "235900";
            DateTime dttemp = DateTime.ParseExact("000000", "HHmmss", null);
            try
            {
                dttemp = DateTime.ParseExact(ZeitHHMMSS_VornullenOptional, "HHmmss", null);
            }
            catch (System.Exception ex) { log.Show_MessageBox(kalog.clsKalog.enumTabellen.WriteCheckfile, "\"" + ZeitHHMMSS_VornullenOptional + "\": \n" + ex.Message, MessageBoxButtons.OK); }
            return dttemp;
        }


        /// <summary>
        /// With Open true, the child takes the parent's window state and position. With Open false,
        /// the parent takes the child's state and position and is shown and brought to front again.
        /// </summary>
        public void SetWindowStateLocationSize(bool Open, Form parent, Form child)
        {
            if (Open) //Hauptform öffnen Kindform
            {
                // A minimized parent is first restored to Normal, and the child then opens normal
                // at the parent's bounds.
                if (parent.WindowState == FormWindowState.Minimized)
                {
                    parent.WindowState = FormWindowState.Normal;
                    child.WindowState = FormWindowState.Normal;
                    child.Bounds = parent.Bounds;
                }
                else
                {
                    child.WindowState = parent.WindowState;
                    if (parent.WindowState == FormWindowState.Maximized)
                    {
                        // For a maximized parent, the child copies RestoreBounds, the parent's
                        // normal-state rectangle. Leaving the maximized state on the child then
                        // lands on that rectangle.
                        child.Bounds = parent.RestoreBounds;
                    }
                    else
                    {
                        child.Bounds = parent.Bounds;
                    }
                } 
            }
            else //Kindform schließen, Hauptform reaktivieren
            {
                // On closing, a minimized or maximized child hands its RestoreBounds to the
                // parent, and a normal child hands its current Bounds. The parent ends up
                // Maximized only when the child was maximized, and Normal otherwise.
                if (child.WindowState == FormWindowState.Minimized)
                {
                    // A parent that is still maximized is shown and brought to front before its
                    // state and bounds change. Otherwise state and bounds are set first and the
                    // form is shown afterwards.
                    if (parent.WindowState == FormWindowState.Maximized)
                    {
                        parent.Show();
                        parent.Refresh();
                        parent.BringToFront();
                        parent.WindowState = FormWindowState.Normal;
                        parent.Bounds = child.RestoreBounds;
                    }
                    else
                    {
                        parent.WindowState = FormWindowState.Normal;
                        parent.Bounds = child.RestoreBounds;
                        parent.Show();
                        parent.Refresh();
                        parent.BringToFront();
                    }

                }
                else
                {
                    if (child.WindowState == FormWindowState.Maximized)
                    {
                        parent.WindowState = FormWindowState.Maximized;
                        parent.Bounds = child.RestoreBounds;
                        parent.Show();
                        parent.Refresh();
                        parent.BringToFront();
                    }
                    else
                    {
                        if (parent.WindowState == FormWindowState.Maximized)
                        {
                            parent.Show();
                            parent.Refresh();
                            parent.BringToFront();
                            parent.WindowState = FormWindowState.Normal;
                            parent.Bounds = child.Bounds;
                        }
                        else
                        {
                            parent.WindowState = FormWindowState.Normal;
                            parent.Bounds = child.Bounds;
                            parent.Show();
                            parent.Refresh();
                            parent.BringToFront();
                        }
                    }
                }
            }
        }


        /// <summary>
        /// With an empty separator the whole string is one address. Otherwise it is split on the
        /// separator, dropping empty pieces. Every piece must match, so a string made only of
        /// separators yields no pieces and counts as valid. Any exception, for example from a null
        /// address, is shown and gives false.
        /// </summary>
        public bool EmailAdresseGueltigesFormat(string Adresse, string Trennzeichen)
        {
            try
            {
                string[] adresse;
                if (Trennzeichen == string.Empty) adresse = new[] { Adresse };
                else adresse = Adresse.Split(new[] { Trennzeichen }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string item in adresse)
                {
                    if (!Regex.IsMatch(item, "^[_a-zA-Z0-9-]+(\\.[_a-zA-Z0-9-]+)*@[a-zA-Z0-9-]+(\\.[a-zA-Z0-9-]+)*(\\.[a-zA-Z]{2,4})$"))
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.WriteCheckfile, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns the deviation of Prozentwert from Basiswert in percent of |Basiswert|, rounded
        /// to RundungStellen decimals. Base 200 with value 150 gives (150 - 200) / 200 * 100 = -25,
        /// and base -200 with value -150 gives 50 / 200 * 100 = 25. RundungStellen above 15 makes
        /// Math.Round throw.
        /// </summary>
        public double Prozentabweichung(double Basiswert, double Prozentwert, uint RundungStellen)
        {
            //Basiswert sollte positiv sein! Er ist das, dessentwegen man 100% erreichen möchte.
            //Prozentwert kann positiv sein oder Null, oder negativ.
            double dblErgebnis = 0;
            // For a non-zero base these constants equal what the formula gives, (0 - B) / |B| *
            // 100. The branch only changes the outcome when both values are zero, which yields 0.
            if (Prozentwert == 0) //Prozentwert ist Null.
            {
                if (Basiswert == 0) //Basiswert ist Null, also ist der Prozentsatz 0%.
                    dblErgebnis = 0;
                else
                    dblErgebnis = (Basiswert > 0) ? -100 : 100;
            }
            else //Prozentwert ist nicht Null
            {
                // Here only the sign of Prozentwert decides, so 0.01 and 5000 both give 100. These
                // fixed results are not rounded.
                if (Basiswert == 0) //Basiswert ist Null, Prozentwert nicht. Das führt aber implizit zur Division durch Null.
                    dblErgebnis = (Prozentwert > 0) ? 100 : -100;
                else
                {
                    // Prozentabweichung = (Wert1 - Wert2) / abs(Wert2) * 100.
                    // Es wird a - b / a auf a bezogen, d.h. als einzige Richtung vom Basiswert aus betrachtet.
                    dblErgebnis = Math.Round((Prozentwert - Basiswert) / Math.Abs(Basiswert) * 100, (int)RundungStellen);
                }
            }
            return dblErgebnis;
        }
        
        /// <summary>
        /// Spells out German umlauts and ß as two letters, so "Größe" becomes "Groesse". Other
        /// accented letters stay as they are, and a null string throws.
        /// </summary>
        public string SonderzeichenErsetzen(string s)
        {
            return s.Replace("Ä", "Ae").Replace("ä", "ae").Replace("Ö", "Oe").Replace("ö", "oe").Replace("Ü", "Ue").Replace("ü", "ue").Replace("ß", "ss");
        }

        /// <summary>
        /// Builds SQL expression text around s, which is inserted verbatim and must itself be an
        /// expression such as a column name. UPPER comes first, so only capitals need mapping. Ä,
        /// Ö, Ü and ß become the vowel or S plus "ZZZ", and acute or grave A, E, O, U become the
        /// plain letter. "Äpfel" turns into "AZZZPFEL", which sorts after "APFEL" and "AZUR" but
        /// before any B word.
        /// </summary>
        public string SQL_SonderzeichenErsetzen(string s)
        {
            return "REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(UPPER(" + s + "), 'Ä', 'AZZZ'), 'Ö', 'OZZZ'), 'Ü', 'UZZZ'), 'ß', 'SZZZ'), 'Á', 'A'), 'À', 'A'), 'É', 'E'), 'È', 'E'), 'Ó', 'O'), 'Ò', 'O'), 'Ú', 'U'), 'Ù', 'U')";
        }

        /// <summary>
        /// Set by the splash thread once splash2 has been assigned. CloseSplashScreen2 waits on it
        /// so that it does not call CloseSplashScreen before the form exists.
        /// </summary>
        private readonly ManualResetEvent splash2Ready = new ManualResetEvent(false);

        /// <summary>
        /// Starts a background splash thread only when none exists; a call while one exists does
        /// nothing. The location travels through the splash2location field, which the thread reads
        /// when it creates the form.
        /// </summary>
        public void ShowSplashScreen2(Point location)
        {
            if (splashthread2 == null)
            {
                // Clears an event left set by an earlier splash, so CloseSplashScreen2 waits for
                // the new form instead of passing at once.
                splash2Ready.Reset();
                splash2location = location;
                splashthread2 = new Thread(_ShowSplashScreen2);
                splashthread2.IsBackground = true;
                splashthread2.Start();
            }
        }

        private void _ShowSplashScreen2()
        {
            if (splash2 == null)
            {
                splash2 = new formSplashScreen2(splash2location);
                // Set after splash2 is assigned and before ShowSplashScreen, which releases a
                // waiting CloseSplashScreen2.
                splash2Ready.Set();
                splash2.ShowSplashScreen();
            }
        }

        /// <summary>
        /// Does nothing if no splash thread exists. Otherwise it waits for the form, closes it and
        /// joins the thread before clearing splashthread2, so the next ShowSplashScreen2 starts a
        /// fresh thread.
        /// </summary>
        public void CloseSplashScreen2()
        {
            if (splashthread2 != null)
            {
                splash2Ready.WaitOne();
                splash2.CloseSplashScreen();
                splash2 = null;
                splashthread2.Join();
                splashthread2 = null;
            }
        }

        /// <summary>
        /// Sets IndexNumber to 0 on every record in _BtrvRec. An exception from one record is
        /// swallowed so that the remaining records are still reset.
        /// </summary>
        public void BtrieveIndexNumber0()
        {
            foreach (KeyValuePair<Table, Record> kvp in _BtrvRec)
            {
                try { kvp.Value.IndexNumber = 0; }
                catch { }
            }
        }

        /// <summary>
        /// Closes every record in _BtrvRec, ignoring exceptions per record so that one failed close
        /// does not keep the others open.
        /// </summary>
        public void Close_DB_Connection()
        {
            foreach (KeyValuePair<Table, Record> kvp in _BtrvRec)
            {
                try { kvp.Value.Close(); }
                catch { }
            }
        }
    }
}
