/*
 * Article and product-group data access for a partial class that works on record buffers addressed
 * by field name. Article copying reads a source article and then, for each target number, deletes
 * the target's rows in two SQL tables through the shared `cmd`. It then reuses the same article
 * buffer as a template to insert the target, and copies the source's extra lines, price rows and
 * bx lines. The other methods are lookups or small updates on buffers such as `_recKaar`,
 * `_recKaarX` and `_recKawg`, which are shared between methods. Each of these sets its key fields
 * itself before a GetEqual read, so it needs no call order, but every read overwrites whatever an
 * earlier call left in that buffer. Errors are shown through `log` message boxes and turned into a
 * default result rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using Pervasive.Data.SqlClient;
using BtLib;
using kalock;
using kalog;

namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// Create Or Copy article
        /// </summary>
        /// <param name="ArtikelNr">Article number of article that should be copied</param>
        /// <param name="AufArtikelNrVon">First article number</param>
        /// <param name="AufArtikelNrBis">Last article number</param>
        /// <param name="Betriebszuordnung">Company number</param>
        /// <param name="AutoEAN">Genarate EAN number</param>
        /// <param name="AutoEAN_ArtikelVon">EAN-Number from article</param>
        /// <param name="AutoEAN_ArtikelBis">EAN-Number to article</param>
        /// <param name="AutoEAN_Praefix">Prefix code</param>
        /// <returns>Errorcode 0 = OK, 1 = Sourcerecord not exist, 2 = Error</returns>
        public int ArtikelKopieren(int ArtikelNr, int AufArtikelNrVon, int AufArtikelNrBis, int Betriebszuordnung, Boolean AutoEAN, 
            int AutoEAN_ArtikelVon, int AutoEAN_ArtikelBis, int AutoEAN_Praefix) {
            // Any exception leads to a message box and a return of 2. Nothing here undoes the
            // inserts already made for earlier targets in the range, so a failure part-way leaves
            // those copies written.
            try {
                // Vorbereiten
                ((Hashtable)BtrvRec[Table.Kaar])["arnr"] = ArtikelNr;
                // A successful read leaves the source article in the `Kaar` buffer, and that
                // buffer is the template for every target. Each iteration overwrites only the
                // fields listed below, so all other fields carry over from the source. Fields
                // reset in one iteration stay reset for the next one.
                if (BtrvRec[Table.Kaar].Read(Operation.GetEqual) != 0) // Quelle Artikel nicht gefunden
                    return 1;

                // Schleife von Zielkopieren
                for (int KopienArtNr = AufArtikelNrVon; KopienArtNr <= AufArtikelNrBis; KopienArtNr++) {
                    // The source number is skipped, so the range may include it without the source
                    // being overwritten. Example: source 100 with range 99..101 copies to 99 and
                    // 101 only. An empty range (Von greater than Bis) inserts nothing and the
                    // method returns 0.
                    if (KopienArtNr == ArtikelNr) continue;

                    //Zieldaten in SQL-Tabellen löschen
                    // KaarLa  //arlanr
                    cmd.Parameters.Clear();
                    // The shared `cmd` had its parameters cleared above, and the statement is
                    // built by appending the integer target number. All `kaarlasql` rows with that
                    // article number are removed, whatever their other columns hold.
                    sSQL = "DELETE " + DB_NameEX_AR + "kaarlasql WHERE arlanr = " + KopienArtNr;
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();

                    // KaarBx  //arbxnr, arbxbenr
                    sSQL = "DELETE kaarbxsql WHERE arbxnr = " + KopienArtNr + " AND arbxbenr = " + Betriebszuordnung;
                    // Only the target's rows for the given company number are deleted. This
                    // matches the bx copy loop further down, which copies only that company's
                    // lines.
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();

                    // Merken ob Einkaufartikel
                    Boolean boIsEkArtikel = Convert.ToInt32(((Hashtable)BtrvRec[Table.Kaar])["areinkauf"]) == 1;
                    // Felder leeren
                    ((Hashtable)BtrvRec[Table.Kaar])["arnr"] = KopienArtNr;       // Selber Schlüssel
                    ((Hashtable)BtrvRec[Table.Kaar])["arbezlang"] = string.Empty;       //String.Empty
                    ((Hashtable)BtrvRec[Table.Kaar])["arpreisabzugprebene"] = 0;        //numerisch mit 7 Dezimalstell.

                    // A new EAN is built only when AutoEAN is set and the target lies in the
                    // inclusive range. The text passed on is the prefix digits followed by the
                    // article digits, for example prefix 20 and article 1234 give "201234".
                    // Element 0 of the returned list goes to arean_a and element 1 goes to
                    // areanprintcode. Outside the range, both fields are emptied so the target
                    // cannot inherit the source's EAN.
                    if (AutoEAN && KopienArtNr >= AutoEAN_ArtikelVon && KopienArtNr <= AutoEAN_ArtikelBis) {
                        // EAN und Printcode neu
                        List<string> listEAN_Printcode = EAN_PruefzifferAnhaengenUndPrintcode(AutoEAN_Praefix.ToString() + KopienArtNr.ToString());
                        ((Hashtable)BtrvRec[Table.Kaar])["arean_a"] = listEAN_Printcode[0];        //numerisch
                        ((Hashtable)BtrvRec[Table.Kaar])["areanprintcode"] = listEAN_Printcode[1];       // String.Empty
                    } else {
                        // EAN und Printcode leeren
                        ((Hashtable)BtrvRec[Table.Kaar])["arean_a"] = 0;        //numerisch
                        ((Hashtable)BtrvRec[Table.Kaar])["areanprintcode"] = string.Empty;       // String.Empty
                    }
                    ((Hashtable)BtrvRec[Table.Kaar])["arean_b"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arean_c"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arean_d"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arean_e"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arkredit"] = 0;       //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arexportmarketing"] = 1;      //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_a_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_a_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_b_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_b_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_c_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_c_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_d_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_d_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_e_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_e_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_f_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_f_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_g_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_g_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_h_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_h_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_i_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_i_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_j_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_j_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_k_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_k_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_l_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_l_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_m_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_m_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_n_sort"] = 0;        //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arku_n_zeilenumbruch"] = 0;     //numerisch
                    ((Hashtable)BtrvRec[Table.Kaar])["arwearnr"] = 0;       //numerisch
                    // A non-zero insert status stops the whole copy with 2. Targets already done
                    // in earlier iterations stay inserted.
                    if (BtrvRec[Table.Kaar].Write(Operation.Insert) != 0)
                        return 2;

                    // Extra lines are copied by an exact-key read for each line number from 1 to
                    // MaxZeilenKaarX. Missing line numbers are skipped, so gaps in the source
                    // numbering stay the same in the copy. The four recipe fields are cleared on
                    // every copied line, and the insert status is not evaluated.
                    for (int i = 1; i <= MaxZeilenKaarX; i++) {
                        //KaarX
                        ((Hashtable)BtrvRec[Table.KaarX])["arxnr"] = ArtikelNr;
                        ((Hashtable)BtrvRec[Table.KaarX])["arxzeilennr"] = i;
                        if (BtrvRec[Table.KaarX].Read(Operation.GetEqual) == 0) {
                            // Kopie
                            ((Hashtable)BtrvRec[Table.KaarX])["arxnr"] = KopienArtNr;
                            ((Hashtable)BtrvRec[Table.KaarX])["arxrezeptarnr"] = 0;       //numerisch
                            ((Hashtable)BtrvRec[Table.KaarX])["arxrezeptmenge"] = 0;       //numerisch
                            ((Hashtable)BtrvRec[Table.KaarX])["arxrezepteinheit"] = string.Empty;       //String.Empty
                            ((Hashtable)BtrvRec[Table.KaarX])["arxrezeptlanr"] = string.Empty;       //String.Empty

                            // Speichern
                            BtrvRec[Table.KaarX].Write(Operation.Insert);
                        }
                    }

                    // Every combination of price level 1..MaxArtikelPreisebenen and branch
                    // 0..MaxFilialen is tried, with branch 0 included. That makes
                    // MaxArtikelPreisebenen × (MaxFilialen + 1) exact reads per target. Only the
                    // article number is changed before each insert.
                    for (int ii = 1; ii <= MaxArtikelPreisebenen; ii++) {
                        for (int FilNr = 0; FilNr <= MaxFilialen; FilNr++) {
                            //KaarPr
                            ((Hashtable)BtrvRec[Table.KaarPr])["arprnr"] = ArtikelNr;
                            ((Hashtable)BtrvRec[Table.KaarPr])["arprpreisebene"] = ii;
                            ((Hashtable)BtrvRec[Table.KaarPr])["arprfilnr"] = FilNr;
                            if (BtrvRec[Table.KaarPr].Read(Operation.GetEqual) == 0) {
                                // Kopie
                                ((Hashtable)BtrvRec[Table.KaarPr])["arprnr"] = KopienArtNr;
                                // Speichern
                                BtrvRec[Table.KaarPr].Write(Operation.Insert);
                            }
                        }
                    }


                    //KaarBx
                    ((Hashtable)BtrvRec[Table.KaarBx])["arbxnr"] = ArtikelNr;
                    ((Hashtable)BtrvRec[Table.KaarBx])["arbxbenr"] = Betriebszuordnung;
                    ((Hashtable)BtrvRec[Table.KaarBx])["arbxzeilennr"] = 1;
                    retval = BtrvRec[Table.KaarBx].Read(Operation.GetGreaterThanOrEqual);
                    //While
                    while (retval == 0 && Convert.ToInt32(((Hashtable)BtrvRec[Table.KaarBx])["arbxnr"]) == ArtikelNr
                        && Convert.ToInt32(((Hashtable)BtrvRec[Table.KaarBx])["arbxbenr"]) == Betriebszuordnung) {
                        //copy
                        ((Hashtable)BtrvRec[Table.KaarBx])["arbxnr"] = KopienArtNr;
                        // This insert changes the buffer's article to the target. That is why the
                        // key fields are written again below before the next read.
                        BtrvRec[Table.KaarBx].Write(Operation.Insert);
                        // next source line
                        ((Hashtable)BtrvRec[Table.KaarBx])["arbxnr"] = ArtikelNr;
                        ((Hashtable)BtrvRec[Table.KaarBx])["arbxbenr"] = Betriebszuordnung;
                        ((Hashtable)BtrvRec[Table.KaarBx])["arbxzeilennr"] = Convert.ToInt32(((Hashtable)BtrvRec[Table.KaarBx])["arbxzeilennr"]) + 1;
                        // The line number is incremented from the value the last read returned,
                        // not from a counter, so gaps in the numbering are jumped in a single
                        // read.
                        retval = BtrvRec[Table.KaarBx].Read(Operation.GetGreaterThanOrEqual);
                    }

                    // Stammdaten_Aend_Del eintragen    (New Article)
                    Write_StammdatenAend_Ins_Del(KopienArtNr, ((Hashtable)BtrvRec[Table.Kaar])["arbez"].ToString(), 1);
                }
            }
            catch (PsqlException ex) {
                // PsqlException comes from the SQL deletes and BtLib.Exception from the record
                // operations; anything else falls through to the general handler. All three return
                // 2.
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.EXTRA, ex, MessageBoxButtons.OK);
                return 2;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 2;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 2;
            }
            // 0 is reached only after every target in the range has been processed without a
            // failing article insert and without an exception.
            return 0;
        }


        /// <summary>
        /// Request purchase data of article
        /// </summary>
        /// <param name="ArtikelNr">Articel number</param>
        /// <param name="LagerNr">Store number</param>
        /// <returns>Array:
        /// dataArray[0] (bool) = found and purchase article, 
        /// dataArray[1] (string) = Name, 
        /// dataArray[2] (string) = cash unit, 
        /// dataArray[3] (double) = Content,
        /// dataArray[4] (string) = Unit, 
        /// dataArray[5] (string) = Flexible unit, 
        /// dataArray[6] (double) = Price, 
        /// dataArray[7] (bool) = Print label
        /// dataArray[8] (Int64) = EAN
        /// dataArray[9] (string) = Printcode
        /// dataArray[10] (double) = Stock units
        /// dataArray[11] (double) = RBs minimum units
        /// dataArray[12] (double) = Target RBS Unit
        /// dataArray[13] (double) = Containers filler units
        /// </returns>
        public List<object> ArtikelEK_Info(int ArtikelNr, int LagerNr) {
            // Array bilden
            List<object> dataArray = new List<object>();
            // The list always has 14 entries in the documented order. Every early return, and an
            // exception, hands back these defaults, with any slots already filled keeping their
            // values.
            dataArray.Add(false);        // 0
            dataArray.Add(string.Empty);    // 1
            dataArray.Add(string.Empty);    // 2
            dataArray.Add(0);         // 3
            dataArray.Add(string.Empty);    // 4
            dataArray.Add(string.Empty);    // 5
            dataArray.Add(0);         // 6
            dataArray.Add(false);        // 7
            dataArray.Add(0);         // 8
            dataArray.Add(string.Empty);    // 9
            dataArray.Add(0);         // 10
            dataArray.Add(0);         // 11
            dataArray.Add(0);         // 12
            dataArray.Add(0);         // 13


            try {
                //Artikelstamm
                ((Hashtable)_recKaar)["arnr"] = ArtikelNr;
                // When the article does not exist, slot 0 stays false and everything else stays at
                // its default.
                if (_recKaar.Read(Operation.GetEqual) != 0) // Artikel nicht gefunden
                    return dataArray;

                // Only areinkauf equal to 1 counts as a purchase article. Any other value returns
                // at once with slot 0 false and no further fields read.
                dataArray[0] = (Convert.ToInt32(((Hashtable)_recKaar)["areinkauf"]) == 1);
                if (!(Boolean)dataArray[0]) // Verkaufsartikel
                    return dataArray;

                // The long name is used when it is non-empty; otherwise the short name arbez is
                // used.
                dataArray[1] = string.IsNullOrEmpty(((Hashtable)_recKaar)["arbezlang"].ToString())
                    ? ((Hashtable)_recKaar)["arbez"].ToString()
                    : ((Hashtable)_recKaar)["arbezlang"].ToString();
                dataArray[2] = ((Hashtable)_recKaar)["arme"].ToString();
                // Numeric fields arrive as text with a dot. The dot is replaced by sDecSep before
                // double.Parse, which without an explicit culture uses the current one. Example:
                // "1.5" with sDecSep "," becomes "1,5".
                dataArray[3] = double.Parse(((Hashtable)_recKaar)["arinhalt"].ToString().Replace(".", sDecSep));
                dataArray[4] = ((Hashtable)_recKaar)["areinheit"].ToString();
                dataArray[5] = ((Hashtable)_recKaar)["areinheitoffen"].ToString();
                dataArray[7] = (Convert.ToInt32(((Hashtable)_recKaar)["aretikettedrucken"]) == 1); // Etikett
                // The EAN goes in as Int64, so slot 8 holds a long whenever the article passed the
                // checks above.
                dataArray[8] = Convert.ToInt64(((Hashtable)_recKaar)["arean_a"]);
                dataArray[9] = ((Hashtable)_recKaar)["areanprintcode"].ToString();

                //Artikelpreis
                ((Hashtable)_recKaarPr)["arprnr"] = ArtikelNr;
                ((Hashtable)_recKaarPr)["arprpreisebene"] = 1; // Preisstufe 1
                ((Hashtable)_recKaarPr)["arprfilnr"] = 0;
                // Only price level 1 for branch 0 is read. If that row is missing, slot 6 keeps
                // its default.
                if (_recKaarPr.Read(Operation.GetEqual) == 0) {
                    dataArray[6] = double.Parse(((Hashtable)_recKaarPr)["arprpreis"].ToString().Replace(".", sDecSep));
                }

                // Artikel Lagerdaten
                ((Hashtable)_recKaarLa)["arlanr"] = ArtikelNr;
                ((Hashtable)_recKaarLa)["arlalagernr"] = LagerNr;
                // Stock figures come from the row for this article and the given store number. If
                // there is no such row, slots 10 to 13 keep their defaults.
                if (_recKaarLa.Read(Operation.GetEqual) == 0) {
                    dataArray[10] = double.Parse(((Hashtable)_recKaarLa)["arlabestinkle"].ToString().Replace(".", sDecSep));
                    dataArray[11] = double.Parse(((Hashtable)_recKaarLa)["arlamindinkle"].ToString().Replace(".", sDecSep));
                    dataArray[12] = double.Parse(((Hashtable)_recKaarLa)["arlasollinkle"].ToString().Replace(".", sDecSep));
                    dataArray[13] = double.Parse(((Hashtable)_recKaarLa)["arlaeinheitengebinde"].ToString().Replace(".", sDecSep));
                }
            }
            catch (BtLib.Exception e) {
                // After a shown exception, the list is still returned, holding whatever was filled
                // before the failure.
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }

            return dataArray;
        }


        /// <summary>
        /// Request cost price of article for a vendor
        /// </summary>
        /// <param name="ArtikelNr">Articel number</param>
        /// <param name="LieferantNr">Vendor</param>
        /// <returns>Price if found or 0</returns>
        public double ArtikelEK_Preis(int ArtikelNr, int LieferantNr) {
            // This stays 0 when no line carries the supplier or when an exception occurs.
            double PreisCent = 0;

            try {
                // Preis im Artikel nachsehen
                ((Hashtable)_recKaarX)["arxnr"] = ArtikelNr;
                for (int i = 1; i <= MaxArtikelLieferanten; i++) { // Schleife über alle Lieferanten
                    ((Hashtable)_recKaarX)["arxzeilennr"] = i;
                    if (_recKaarX.Read(Operation.GetEqual) == 0) {
                        if (Convert.ToInt32(((Hashtable)_recKaarX)["arxlinr"]) == LieferantNr) {
                            // The stored price text is converted with the same dot-to-sDecSep
                            // replacement used by the other readers in this class.
                            PreisCent = double.Parse(((Hashtable)_recKaarX)["arxliekp"].ToString().Replace(".", sDecSep));
                            break; // Lieferant gefunden
                        }
                    }
                }
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }
            return PreisCent;
        }


        /// <summary>
        /// Returns arlaeinheitengebinde for the article and store, or 0 when the row is missing.
        /// int.Parse accepts only whole numbers, so stored text with a fractional part raises an
        /// exception, which is shown and also leads to 0.
        /// </summary>
        public int ArtikelEK_EinhProGebinde(int ArtikelNr, int LagerNr) {
            int EinhProGebinde = 0;

            try {
                // Einheiten pro Gebinde im Artikel nachsehen
                ((Hashtable)_recKaarLa)["arlanr"] = ArtikelNr;
                ((Hashtable)_recKaarLa)["arlalagernr"] = LagerNr;
                if (_recKaarLa.Read(Operation.GetEqual) == 0)
                    EinhProGebinde = int.Parse(((Hashtable)_recKaarLa)["arlaeinheitengebinde"].ToString().Replace(".", sDecSep));
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }

            return EinhProGebinde;
        }


        /// <summary>
        /// Entered vendor in article
        /// </summary>
        /// <param name="ArtikelNr">Artikelnumber</param>
        /// <param name="LieferantNr">Vendor</param>
        /// <param name="EK_Preis">Cost Price</param>
        /// <returns>true = OK, false = ERROR</returns>
        public bool LieferantBeiArtikelEintragen(int ArtikelNr, int LieferantNr, double EK_Preis) {
            // The lock is requested with the article number as key. The finally block deletes it
            // on every exit path, including the returns from inside the loop.
            try {
                // wenn Artikel von JEMAND anderen gelockt, dann Abbruch
                kalock.Try_insert_lock(ArtikelNr.ToString(), global::kalock.clsKalock.enumTabellen.Kaar, true); // Artikel

                //Artikelstamm
                for (int i = 1; i <= MaxArtikelLieferanten; i++) { // Schleife über alle Lieferanten
                    // Both reset calls run before the key fields are set for each line. When the
                    // read misses, the insert below writes what the buffer holds after these calls
                    // plus the key, supplier and price set here.
                    _recKaarX.ClearData();
                    _recKaarX.Clear();
                    ((Hashtable)_recKaarX)["arxnr"] = ArtikelNr;
                    ((Hashtable)_recKaarX)["arxzeilennr"] = i;
                    if (_recKaarX.Read(Operation.GetEqual) == 0) {
                        if (Convert.ToInt32(((Hashtable)_recKaarX)["arxlinr"]) == 0) { // Freie NULLzeile gefunden
                            ((Hashtable)_recKaarX)["arxlinr"] = LieferantNr;
                            ((Hashtable)_recKaarX)["arxliekp"] = EK_Preis.ToString().Replace(",", ".");
                            return (_recKaarX.Write(Operation.Update) == 0);
                        }
                    } else { // Zeile frei gefunden
                        ((Hashtable)_recKaarX)["arxlinr"] = LieferantNr;
                        ((Hashtable)_recKaarX)["arxliekp"] = EK_Preis.ToString().Replace(",", ".");
                        return (_recKaarX.Write(Operation.Insert) == 0);
                    }
                } // for (int i 

                // Reached only when every line from 1 to MaxArtikelLieferanten exists with a
                // non-zero supplier. The message names that maximum, and the lock is still removed
                // by finally.
                log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXTRA, "Es sind bereits " + MaxArtikelLieferanten + " Lieferanten eingetragen. \nVorgang nicht möglich.", MessageBoxButtons.OK);
                return false;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return false;
            }
            finally {
                // Art-Nr lock löschen
                kalock.Delete_lock(ArtikelNr.ToString(), global::kalock.clsKalock.enumTabellen.Kaar);
            }
        }


        /// <summary>
        /// Changes cost price of article
        /// </summary>
        public bool Artikel_EK_Preis_Aendern(int ArtikelNr, int LieferantNr, double EK_PreisNeu) {
            // This uses the same lock-then-release pattern as adding a supplier. The lock is
            // deleted in finally whether a line is updated, nothing matches, or an exception
            // occurs.
            try {
                // wenn Artikel von JEMAND anderen gelockt, dann Abbruch
                kalock.Try_insert_lock(ArtikelNr.ToString(), global::kalock.clsKalock.enumTabellen.Kaar, true); // Artikel

                //Artikelstamm
                ((Hashtable)_recKaarX)["arxnr"] = ArtikelNr;
                for (int i = 1; i <= MaxArtikelLieferanten; i++) { // Schleife über alle Lieferanten
                    ((Hashtable)_recKaarX)["arxzeilennr"] = i;
                    if (_recKaarX.Read(Operation.GetEqual) == 0) {
                        if ((LieferantNr == 0 && i == 1) || Convert.ToInt32(((Hashtable)_recKaarX)["arxlinr"]) == LieferantNr) {
                            ((Hashtable)_recKaarX)["arxliekp"] = EK_PreisNeu.ToString().Replace(",", ".");
                            return (_recKaarX.Write(Operation.Update) == 0);
                        }
                    }
                } // for (int i 
                // false means no existing line matched; it is also the result of a failed update
                // status and of any exception.
                return false; // nichts gefunden
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return false;
            }
            finally {
                // Art-Nr lock löschen
                kalock.Delete_lock(ArtikelNr.ToString(), global::kalock.clsKalock.enumTabellen.Kaar);
            }
        }


        public int Artikel_WG_1(int ArtikelNr) {
            try {
                // WG suchen
                ((Hashtable)_recKaarX)["arxnr"] = ArtikelNr;
                ((Hashtable)_recKaarX)["arxzeilennr"] = 1;
                if (_recKaarX.Read(Operation.GetEqual) == 0) {
                    return Convert.ToInt32(((Hashtable)_recKaarX)["arxwgnr"]);
                }

                return 0;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
        }


        /// <summary>
        /// Returns wgbez for the group number; a missing group or an exception gives an empty
        /// string.
        /// </summary>
        public string Warengruppe_Bezeichnung(int WG) {
            try {
                // WG suchen
                ((Hashtable)_recKawg)["wgnr"] = WG;
                if (_recKawg.Read(Operation.GetEqual) == 0) {
                    return ((Hashtable)_recKawg)["wgbez"].ToString();
                }

                return string.Empty;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }


        /// <summary>
        /// The code is returned only when the group exists and wgmwkz lies in 1..4. Anything else,
        /// including 0, negative values or 5, gives 0. This is the same check that gates the
        /// percentage lookup below.
        /// </summary>
        public int Warengruppe_MwSt_KZ(int WG) {
            try {
                // WG suchen
                ((Hashtable)_recKawg)["wgnr"] = WG;
                if ((_recKawg.Read(Operation.GetEqual) == 0)
                    && (Convert.ToInt32(((Hashtable)_recKawg)["wgmwkz"]) > 0)
                    && (Convert.ToInt32(((Hashtable)_recKawg)["wgmwkz"]) <= 4)) {
                    return Convert.ToInt32(((Hashtable)_recKawg)["wgmwkz"]);
                }

                return 0;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
        }


        /// <summary>
        /// After the 1..4 check, the record with key "FAST" is read and the field name is built
        /// from the code. Example: code 2 reads field "fastmwpr2". The text is then converted with
        /// the dot-to-sDecSep replacement.
        /// </summary>
        public double Warengruppe_MwStProzent(int WG) {
            try {
                // WG suchen
                ((Hashtable)_recKawg)["wgnr"] = WG;
                if ((_recKawg.Read(Operation.GetEqual) == 0)
                    && (Convert.ToInt32(((Hashtable)_recKawg)["wgmwkz"]) > 0)
                    && (Convert.ToInt32(((Hashtable)_recKawg)["wgmwkz"]) <= 4)) {
                    ((Hashtable)_recKafaSt)["fastkey"] = "FAST";
                    _recKafaSt.Read(Operation.GetEqual);
                    return double.Parse(((Hashtable)_recKafaSt)["fastmwpr" + ((Hashtable)_recKawg)["wgmwkz"]].ToString().Replace(".", sDecSep));
                }

                return 0;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
        }


        /// <summary>
        /// A level outside 1..9 returns 0 before any read. Within range, the level is used as the
        /// line number of the wgx record for the group.
        /// </summary>
        public double Warengruppe_BedProzent(int WG, int Ebene_1bis9) {
            if (Ebene_1bis9 < 1 || Ebene_1bis9 > 9)
                return 0;

            try {
                // WG suchen
                ((Hashtable)_recKawgX)["wgxnr"] = WG;
                ((Hashtable)_recKawgX)["wgxzeilennr"] = Ebene_1bis9;
                if (_recKawgX.Read(Operation.GetEqual) == 0) {
                    return double.Parse(((Hashtable)_recKawgX)["wgxbedproz"].ToString().Replace(".", sDecSep));
                }

                return 0;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return 0;
            }
        }


        /// <summary>
        /// Returns the wgkonto text of the group; a missing group or an exception gives an empty
        /// string.
        /// </summary>
        public string Warengruppe_Konto(int WG) {
            try {
                // WG suchen
                ((Hashtable)_recKawg)["wgnr"] = WG;
                if (_recKawg.Read(Operation.GetEqual) == 0) {
                    return ((Hashtable)_recKawg)["wgkonto"].ToString();
                }

                return string.Empty;
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }


        /// <summary>
        /// Read from Tables: KAWG and KAWH
        /// </summary>
        /// <param name="WG"></param>
        /// <returns>Info from Group: dataArray[0] = WH nummer, dataArray[1] = WH bezeichnung</returns>
        public List<object> WarengruppeHauptgruppe(int WG) {  // Infos zur Warengruppe holen
            // The two-entry list defaults to 0 and an empty name. These defaults are returned when
            // the group is missing, has no main group, when the main-group record is missing, or
            // on an exception.
            List<object> dataArray = new List<object>();
            dataArray.Add(0);  // Hauptgruppe nummer
            dataArray.Add(string.Empty);  // Bezeichnung Hauptgruppe

            try {
                ((Hashtable)_recKawg)["wgnr"] = WG;

                if (_recKawg.Read(Operation.GetEqual) == 0) {
                    // Only a positive wghauptgruppe is looked up; 0 or a negative value leaves the
                    // defaults in place.
                    if (Convert.ToInt32(((Hashtable)_recKawg)["wghauptgruppe"]) > 0) {
                        ((Hashtable)_recKawh)["whnr"] = ((Hashtable)_recKawg)["wghauptgruppe"];

                        if (_recKawh.Read(Operation.GetEqual) == 0) {
                            // Slot 0 is taken from the whnr of the record just read, so both
                            // entries describe the same main-group record.
                            dataArray[0] = Convert.ToInt32(((Hashtable)_recKawh)["whnr"]);
                            dataArray[1] = ((Hashtable)_recKawh)["whbez"].ToString();
                        }
                    }
                }
            }
            catch (BtLib.Exception e) {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }
            catch (System.Exception e) {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.EXTRA, e, MessageBoxButtons.OK);
            }

            return dataArray;
        }
    }
}
