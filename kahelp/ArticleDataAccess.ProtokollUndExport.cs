/*
 * Maintains the cash-book protocol table and writes small export and helper data. Both protocol
 * methods lock the BKAPR table by polling every 100 ms until the lock is granted, and they release
 * it on every exit. The first renumbers the running position numbers from a given date onward. The
 * second appends one cash-stock entry and two child records, all linked by a new GUID. The rest
 * converts decimals to and from the record format, computes EAN check digits and barcode print
 * strings, reads a per-printer left-margin shift, stamps change times on the FA record, and writes
 * group, layout and storage-location text files.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using BtLib;
using Pervasive.Data.SqlClient;
using System.IO;
using System.Data;
using Exception = System.Exception;

namespace kahelp
{
    public partial class clsKahelp
    {
        //Vergabe neuer Positionsnummern
        public Boolean Prlfnr_neu_nummerieren(int DatumVonYYMMDD)
        {
            // Gives every non-deleted record from DatumVonYYMMDD onward a consecutive prlfnr,
            // continuing from the last non-zero prlfnr stored before that date. Example: if the
            // nearest earlier non-zero prlfnr is 57, the next three non-deleted records get 58, 59
            // and 60. Returns true on success; on any exception it shows the message and returns
            // false.
            int PositionsNrAlt;

            try
            {
                // Polls until the BKAPR lock is granted, so two callers never number the same
                // records at once; there is no timeout.
                while (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR))
                    System.Threading.Thread.Sleep(100);


                //Initialiserung Zaehler
                PositionsNrAlt = 0;

                //Zaehler setzen auf den bisher hoechsten Wert der Tagesbuchnummernposition,
                //Achtung: loesche Sätze können Zahlen "blockieren"
                _recKapr["prdatum"] = DatumVonYYMMDD;
                _recKapr["prsort"] = 0;
                // With prsort 0 this lands on the record at the very start of the date or on the
                // last record before it, which holds the highest number used so far.
                if (_recKapr.Read(Operation.GetLessThanOrEqual) == 0)
                {
                    // Steps backwards past records whose prlfnr is still 0, so the count continues
                    // from a number that was actually assigned.
                    while (Convert.ToInt32(_recKapr["prlfnr"]) == 0 &&
                    _recKapr.Read(Operation.GetPrevious) == 0)
                    { }
                    PositionsNrAlt = Convert.ToInt32(_recKapr["prlfnr"]);
                }


                //Neuanfang
                _recKapr["prdatum"] = DatumVonYYMMDD;
                _recKapr["prsort"] = 0;
                // From the start of the date the loop reads to the end of the key order, so
                // records of all later dates are renumbered too, not only those of DatumVonYYMMDD.
                retval = _recKapr.Read(Operation.GetGreaterOrEqual);

                while (retval == 0)
                {
                    // Records with a deletion mark keep their old prlfnr and use up no number, so
                    // the sequence has no gaps among live records.
                    if (Convert.ToInt32(_recKapr["prloe"]) == 0)
                    //loeschmarkierte Saetze nicht beachten
                    {
                        PositionsNrAlt++;
                        _recKapr["prlfnr"] = PositionsNrAlt;
                        _recKapr.Write(Operation.InsertOrUpdate);
                    }
                    retval = _recKapr.Read(Operation.GetNext);
                }
                // The lock is released on success as well as in the catch block, so callers
                // polling in the loop above are not blocked for good.
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR);
                return true;

            }
            catch (Exception ex)
            {
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR);
                MessageBox.Show("Vorgang fehlgeschlagen: \n" + ex.Message);
            }

            return false;

        }


        // Protokollintrag für Kassenbestandsaktion
        public Boolean ProtokolleintragKassenIstBestand(int BedNr, int Passwortebene, int Anzahl, string Bezeichnung, string WaehrungKurz, double Betrag)
        {
            // Appends one cash-stock entry for the current cash date, placed after the highest
            // prsort already on that date, and returns true. It writes three linked records: the
            // protocol line, a kaprzl record and a kaprzlqu amount record. On a Btrieve or other
            // exception it releases the lock, shows the error and returns false.
            int PositionsNrAlt;

            try
            {
                // Blocks until BKAPR is locked, because the next free prsort is computed from the
                // table and must not be taken by another writer in between.
                while (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR))
                    System.Threading.Thread.Sleep(100);

                //Initialisierung
                _recKapr["prdatum"] = KassendatumYYMMDD;
                // The largest prsort value makes GetLessThanOrEqual return the last record of the
                // cash date, or of an earlier date if none exists yet.
                _recKapr["prsort"] = 9999999999;

                //Kapr aktuellstes Tagesdatum holen
                //wenn ein nächstes Datum vorhanden ist oder das Datum nicht stimmt, ist die Feldbelegung neu auf vorhanden
                if (_recKapr.Read(Operation.GetLessThanOrEqual) != 0 ||
                    _recKapr["prdatum"].ToString() != KassendatumYYMMDD)
                {
                    // Read failed or returned another date, so the buffer's date is set again and
                    // numbering starts from 0 for this date.
                    _recKapr["prdatum"] = KassendatumYYMMDD;
                    PositionsNrAlt = 0;
                }
                else
                    PositionsNrAlt = Convert.ToInt32(_recKapr["prsort"]);

                // Example: if the last record on the cash date has prsort 42, the new entry tries
                // 43.
                PositionsNrAlt++;

                //prguid neu ermitteln für Protokoll Ausgaben, Anzeigen in KA-Kasse
                string prguid = Guid.NewGuid().ToString();

                _recKapr["prdatum2"] = KassendatumYYMMDD;
                _recKapr["pruhrz"] = DateTime.Now.ToString("HHmm");
                _recKapr["prart"] = 2;       //Zeilenart: Buchung ohne Beleg
                _recKapr["prsatzart"] = 5;    //interner Code für Ausgaben wegen Kasse IstBestand
                _recKapr["prwsnr"] = workstationNr;

                _recKapr["prke"] = BedNr;
                _recKapr["prke2"] = BedNr;
                _recKapr["prpassw"] = Passwortebene;

                _recKapr["prtinr"] = 0;        //prtinr nicht belegt
                _recKapr["prtinrvorumbuaufint"] = 0;
                _recKapr["prtinrvorkomma"] = 0;

                _recKapr["prguid"] = prguid;
                // prsort, prsort2 and prsort3 always carry the same position number, both here and
                // in the retry loop below.
                _recKapr["prsort"] = PositionsNrAlt;
                _recKapr["prsort2"] = PositionsNrAlt;

                //Artikelart
                _recKapr["prart3"] = 2;
                _recKapr["prdatum3vorbon"] = KassendatumYYMMDD;
                _recKapr["prsort3"] = PositionsNrAlt;

                // Status 5 is the Btrieve duplicate-key status; each retry moves all three sort
                // fields up by one, e.g. 43 is taken so 44 is tried, until an insert no longer
                // returns 5.
                while (_recKapr.Write(Operation.Insert) == 5)
                {
                    ++PositionsNrAlt;
                    _recKapr["prsort"] = PositionsNrAlt;
                    _recKapr["prsort2"] = PositionsNrAlt;
                    _recKapr["prsort3"] = PositionsNrAlt;
                }

                // The child records use the same GUID as the protocol line; that GUID is the only
                // link between the three records.
                _recKaprZl["przlguid"] = prguid;
                _recKaprZl["przlkapr2sqlrenraend"] = 0;

                _recKaprZl.Write(Operation.Insert);

                _recKaprZlqu["przlquguid"] = prguid;
                _recKaprZlqu["przlquzeilennr"] = 1;
                // Both amount fields get the same text with a dot as decimal separator, whatever
                // the current culture.
                _recKaprZlqu["przlqubetr"] = BtrvDoubleToString(Betrag);
                _recKaprZlqu["przlqubetr3nachk"] = BtrvDoubleToString(Betrag);
                _recKaprZlqu["przlquart"] = "BA";
                _recKaprZlqu["przlqufw"] = WaehrungKurz;
                _recKaprZlqu["przlquzacode"] = 1;
                _recKaprZlqu["przlquisteingabeanz"] = Anzahl;
                _recKaprZlqu["przlquisteingabebez"] = Bezeichnung;

                _recKaprZlqu.Write(Operation.Insert);

                // Released only after all three inserts, so the whole entry is written under one
                // lock.
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR);
                return true;
            }
            catch (BtLib.Exception ex)
            {
                // Each catch releases the lock before showing the message, so waiting callers can
                // continue.
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR);
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.NULL, ex);
            }
            catch (Exception ex)
            {
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.BKAPR);
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
            }
            return false;
        }

        /// <summary>
        /// Formats with the current culture and then turns any comma into a dot, e.g. 12.5 under a
        /// German culture gives "12,5" and then "12.5".
        /// </summary>
        public string BtrvDoubleToString(double dbl)
        {
            return dbl.ToString().Replace(",", ".");
        }
        /// <summary>
        /// Inverse of BtrvDoubleToString: the dot is replaced by sDecSep before parsing with the
        /// current culture, so if sDecSep is "," the text "12.5" parses as 12.5. On a parse error
        /// it shows the exception and returns 0.
        /// </summary>
        public double BtrvStringToDouble(string s)
        {
            try
            {
                return Double.Parse(s.Replace(".", sDecSep));
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
                return 0;
            }
        }

        /// <summary>
        /// Returns two strings: the EAN with a recomputed check digit, and a print code made of
        /// characters mapped from its digits. Input that is not 7, 8, 12 or 13 digits long, or that
        /// contains a non-digit, comes back with only sGroupSep removed and an empty print code. If
        /// 8 or 13 digits are given, the last one is replaced by the computed check digit, not
        /// checked against it.
        /// </summary>
        public List<string> EAN_PruefzifferAnhaengenUndPrintcode(string EAN)
        {
            // Removes group separators first, so a number typed with separators still has the
            // right length for the checks below.
            EAN = EAN.Replace(sGroupSep, string.Empty);

            List<string> result = new List<string>();
            // result[0] and result[1] hold the defaults returned on rejected input; both are
            // overwritten only when a code is built.
            result.Add(EAN);
            result.Add(string.Empty);

            // The non-short-circuit & is harmless here because each operand is a plain length
            // comparison.
            if (EAN.Length != 7 & EAN.Length != 8 & EAN.Length != 12 & EAN.Length != 13)
                return result;

            // Holds the ten allowed digit characters; any other character makes the method return
            // the defaults.
            List<char> blackList = new List<char>();
            blackList.Add('0');
            blackList.Add('1');
            blackList.Add('2');
            blackList.Add('3');
            blackList.Add('4');
            blackList.Add('5');
            blackList.Add('6');
            blackList.Add('7');
            blackList.Add('8');
            blackList.Add('9');

            foreach (char c in EAN)
                if (!blackList.Contains(c)) return result;

            if (EAN.Length == 7 | EAN.Length == 8)
            {
                // EAN-8 weighting: positions 1, 3, 5 and 7 count three times. Example 9638507:
                // 27+6+9+8+15+0+21 = 86.
                string Prüfziffer = (Int32.Parse(EAN.Substring(0, 1)) * 3 +
                    Int32.Parse(EAN.Substring(1, 1)) +
                    Int32.Parse(EAN.Substring(2, 1)) * 3 +
                    Int32.Parse(EAN.Substring(3, 1)) +
                    Int32.Parse(EAN.Substring(4, 1)) * 3 +
                    Int32.Parse(EAN.Substring(5, 1)) +
                    Int32.Parse(EAN.Substring(6, 1)) * 3).ToString();

                // Takes 10 minus the last digit of the sum, e.g. 86 gives 4, so 9638507 becomes
                // 96385074; a sum ending in 0 would give 10, which the next line turns into 0.
                Prüfziffer = (10 - Int32.Parse(Prüfziffer.Substring(Prüfziffer.Length - 1))).ToString();
                if (Prüfziffer == "10") Prüfziffer = "0";
                // Only the first seven digits are kept, so a supplied eighth digit is always
                // replaced.
                EAN = EAN.Substring(0, 7) + Prüfziffer;

                //Barcodeaufbau
                string Printcode = "*";
                // The print code is "*", four mapped left-half digits, "#", four mapped right-half
                // digits and "*", each half using its own digit-to-character map.
                for (int i = 0; i < 4; i++)
                {
                    switch (EAN.Substring(i, 1))
                    {
                        case "1": Printcode += "q"; break;
                        case "2": Printcode += "w"; break;
                        case "3": Printcode += "e"; break;
                        case "4": Printcode += "r"; break;
                        case "5": Printcode += "t"; break;
                        case "6": Printcode += "z"; break;
                        case "7": Printcode += "u"; break;
                        case "8": Printcode += "i"; break;
                        case "9": Printcode += "o"; break;
                        case "0": Printcode += "p"; break;
                    }
                }
                Printcode += "#";
                for (int i = 4; i < 8; i++)
                {
                    switch (EAN.Substring(i, 1))
                    {
                        case "1": Printcode += "y"; break;
                        case "2": Printcode += "x"; break;
                        case "3": Printcode += "c"; break;
                        case "4": Printcode += "v"; break;
                        case "5": Printcode += "b"; break;
                        case "6": Printcode += "n"; break;
                        case "7": Printcode += "m"; break;
                        case "8": Printcode += ","; break;
                        case "9": Printcode += "."; break;
                        case "0": Printcode += "-"; break;
                    }
                }
                Printcode += "*";
                result[0] = EAN;
                result[1] = Printcode;               
            }

            // Not reached for short codes, because after the block above the EAN is 8 characters
            // long.
            if (EAN.Length == 12 | EAN.Length == 13)
            {
                // EAN-13 weighting: even positions count three times. Example 400638133393:
                // 4+0+0+18+3+24+1+9+3+9+9+9 = 89, so the check digit is 1 and the result is
                // 4006381333931.
                string Prüfziffer = (Int32.Parse(EAN.Substring(0, 1)) +
                    Int32.Parse(EAN.Substring(1, 1)) * 3 +
                    Int32.Parse(EAN.Substring(2, 1)) +
                    Int32.Parse(EAN.Substring(3, 1)) * 3 +
                    Int32.Parse(EAN.Substring(4, 1)) +
                    Int32.Parse(EAN.Substring(5, 1)) * 3 +
                    Int32.Parse(EAN.Substring(6, 1)) +
                    Int32.Parse(EAN.Substring(7, 1)) * 3 +
                    Int32.Parse(EAN.Substring(8, 1)) +
                    Int32.Parse(EAN.Substring(9, 1)) * 3 +
                    Int32.Parse(EAN.Substring(10, 1)) +
                    Int32.Parse(EAN.Substring(11, 1)) * 3).ToString();
                Prüfziffer = (10 - Int32.Parse(Prüfziffer.Substring(Prüfziffer.Length - 1))).ToString();
                if (Prüfziffer == "10") Prüfziffer = "0";
                EAN = EAN.Substring(0, 12) + Prüfziffer;

                // Three lookup lists indexed by digit value 0 to 9: abc and def serve the left
                // half, xyz the right half.
                List<string> abc = new List<string>();
                List<string> def = new List<string>();
                List<string> xyz = new List<string>();
                abc.Add("p");
                abc.Add("q");
                abc.Add("w");
                abc.Add("e");
                abc.Add("r");
                abc.Add("t");
                abc.Add("z");
                abc.Add("u");
                abc.Add("i");
                abc.Add("o");
                def.Add("ö");
                def.Add("a");
                def.Add("s");
                def.Add("d");
                def.Add("f");
                def.Add("g");
                def.Add("h");
                def.Add("j");
                def.Add("k");
                def.Add("l");
                xyz.Add("-");
                xyz.Add("y");
                xyz.Add("x");
                xyz.Add("c");
                xyz.Add("v");
                xyz.Add("b");
                xyz.Add("n");
                xyz.Add("m");
                xyz.Add(",");
                xyz.Add(".");

                //Barcodeaufbau
                string Printcode = EAN.Substring(0, 1) + " *";
                // Following the EAN-13 rule, the leading digit decides for each of the next six
                // digits whether abc or def is used; for 0 all six use abc.
                switch (EAN.Substring(0, 1))
                {
                    case "0":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "1":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "2":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "3":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "4":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "5":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "6":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "7":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "8":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                    case "9":
                        Printcode += abc[Int32.Parse(EAN.Substring(1, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(2, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(3, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(4, 1))];
                        Printcode += def[Int32.Parse(EAN.Substring(5, 1))];
                        Printcode += abc[Int32.Parse(EAN.Substring(6, 1))];
                        break;
                }
                Printcode += "#";
                // The last six digits, check digit included, always use xyz.
                for (int i = 7; i < 13; i++)
                {
                    Printcode += xyz[Int32.Parse(EAN.Substring(i, 1))];
                }
                Printcode += "*";
                result[0] = EAN;
                result[1] = Printcode;
            }

            return result;
        }

        /// <summary>
        /// Looks up the stored left-margin shift for this workstation and the given printer name.
        /// Returns 0 if no row matches, the value is NULL or the query fails, in which case the
        /// error is shown.
        /// </summary>
        public Int32 DruckerSeiteneinzug(string Drucker)
        {
            int Seiteneinzug = 0;

            try
            {
                // The workstation number is put into the text and the printer name is passed as a
                // parameter.
                sSQL = "SELECT fapxeinzugmillimeter FROM " + sDB_NameEX_FAP +
                    "kafapxsql WHERE fapxwsnr = " + workstationNr +
                    " AND fapxeinzugdrucker = ?";

                // cmd is shared by the class, so parameters left from an earlier query must be
                // cleared first.
                cmd.Parameters.Clear();
                cmd.Parameters.Add(new PsqlParameter("Drucker", Drucker));
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                if (dataReader.Read() && dataReader.GetValue(0) != DBNull.Value)
                    Seiteneinzug = Convert.ToInt32(dataReader.GetValue(0));
                dataReader.Close();

            }
            catch (PsqlException px)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.NULL, px);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
            }
            return Seiteneinzug;
        }
        /// <summary>
        /// Moves the left margin of the report's first page by the shift stored for the default
        /// printer. Returns false only if an exception was shown.
        /// </summary>
        public Boolean ReportSeiteneinzug(Stimulsoft.Report.StiReport rpt)
        {
            try
            {
                // A new PrinterSettings refers to the default printer, so the shift depends on the
                // printer set as default, not on one chosen later.
                System.Drawing.Printing.PrinterSettings prSetting = new System.Drawing.Printing.PrinterSettings();
                // The stored value is divided by 10, e.g. 15 shifts the margin by 1.5 and -15 by
                // -1.5; with 0 the margin stays unchanged.
                Double SEinzug = (double)DruckerSeiteneinzug(prSetting.PrinterName) / 10;
                if (SEinzug != 0)
                    rpt.Pages[0].Margins.Left = ((rpt.Pages[0].Margins.Left + SEinzug) < 0) ? 0 : (rpt.Pages[0].Margins.Left + SEinzug);
                return true;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
        }
        /// <summary>
        /// Stamps the AR change date (yyMMdd) and time (HHmmssff) on the single FA record. Returns
        /// false if the FA lock is not granted, the write returns a non-zero status, or an
        /// exception is shown; the BD and GA variants differ only in the field pair they set.
        /// </summary>
        private Boolean SetTimestampAR()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                _recKafa["faomletztearaenddate"] = (DateTime.Now).ToString("yyMMdd");
                _recKafa["faomletztearaendtime"] = (DateTime.Now).ToString("HHmmssff");
                // The lock is requested after the buffer is filled but before the write, so a
                // refused lock skips the write and nothing is stored.
                if (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.FA, true))
                    return false;
                if (_recKafa.Write(Operation.InsertOrUpdate) != 0)
                    return false;
                return true;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
        }
        /// <summary>
        /// Same steps as SetTimestampAR, but for the BD date and time fields.
        /// </summary>
        private Boolean SetTimestampBD()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                _recKafa["faomletztebdaenddate"] = (DateTime.Now).ToString("yyMMdd");
                _recKafa["faomletztebdaendtime"] = (DateTime.Now).ToString("HHmmssff");
                if (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.FA, true))
                    return false;
                if (_recKafa.Write(Operation.InsertOrUpdate) != 0)
                    return false;
                return true;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
        }
        /// <summary>
        /// Same steps as SetTimestampAR, but for the GA date and time fields.
        /// </summary>
        private Boolean SetTimestampGA()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                _recKafa["faomletztegaaenddate"] = (DateTime.Now).ToString("yyMMdd");
                _recKafa["faomletztegaaendtime"] = (DateTime.Now).ToString("HHmmssff");
                if (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.FA, true))
                    return false;
                if (_recKafa.Write(Operation.InsertOrUpdate) != 0)
                    return false;
                return true;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
                return false;
            }
        }

        /// <summary>
        /// Writes all goods groups, sorted by number, to warengruppen.txt in PfadFibu, or in the
        /// working directory if PfadFibu is empty. The file is overwritten each time.
        /// </summary>
        public void Write_warengruppen_txt()
        {
            string Filename = PfadFibu;

            // The file name is appended directly, so a non-empty PfadFibu must already end with a
            // path separator.
            if (Filename == string.Empty) Filename = WorkingDirectory + "\\";
            Filename += "warengruppen.txt";

            string Inhalt = string.Empty;

            sSQL = "SELECT wgnr, RTRIM(wgbez) FROM " + sDB_NameEX_AR + "kawgsql ORDER BY wgnr";

            try
            {
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                while (dataReader.Read())
                {
                    // One line per group, the number padded with zeros to two places, e.g. group 5
                    // gives "05|" followed by the trimmed name.
                    Inhalt += dataReader.GetValue(0).ToString().PadLeft(2, '0') + "|" +
                        dataReader.GetValue(1).ToString() + Environment.NewLine;
                }
                dataReader.Close();

                // Up to 100 write attempts follow each other with no pause; only the last failure
                // is shown, all earlier ones are swallowed.
                for (int i = 0; i < 100; i++)
                {
                    try
                    {
                        // Overwrites the file in code page 1252, so umlauts are stored as single
                        // bytes.
                        StreamWriter sw = new StreamWriter(Filename, false, Encoding.GetEncoding(1252));
                        sw.Write(Inhalt);
                        sw.Close();
                        break;
                    }
                    catch
                    {
                        if (i == 99)
                        {
                            log.Show_MessageBox(kalog.clsKalog.enumTabellen.NULL, "Schreibfehler " + Filename);
                        }
                    }
                }
            }
            catch (PsqlException px)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.NULL, px);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
            }
            finally
            {
                //Connection wieder auf Mileno-SQL Tabellen setzen
                if (externalConnection != null) cmd.Connection = connection;
            }
        }

        /// <summary>
        /// Writes layout.txt with one line for each kakuindex group of KakaKu records, in the order
        /// GetFirst/GetNext returns them. A record with kakuindexug 0 adds the Kaka name plus its
        /// own short name and name; any other record adds only its short name and name. Each field
        /// is padded and followed by "|".
        /// </summary>
        public void Write_Layout_txt()
        {
            string Inhalt = string.Empty;
            string Filename = PfadFibu;

            if (Filename == string.Empty) Filename = WorkingDirectory + "\\";
            Filename += "layout.txt";

            int KakuindexHauptbereich = 0;

            // Building and writing run inside the retry loop, so an exception during reading also
            // starts a new attempt; a message is shown only after 100 failures.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    // No encoding is given, so this file is written as UTF-8, unlike the other
                    // text files here, which use code page 1252.
                    StreamWriter sw = new StreamWriter(Filename, false);

                    // The first record fixes the group, so no empty line is written before it.
                    retval = _recKakaKu.Read(Operation.GetFirst);
                    if (retval == 0)
                        KakuindexHauptbereich = Convert.ToInt32(_recKakaKu["kakuindex"]);

                    while (retval == 0)
                    {
                        // A change of kakuindex ends the current line; this groups correctly only
                        // if equal kakuindex values come one after another in read order.
                        if (Convert.ToInt32(_recKakaKu["kakuindex"]) != KakuindexHauptbereich)
                        {
                            if (Inhalt != string.Empty) sw.WriteLine(Inhalt);
                            Inhalt = string.Empty;
                            KakuindexHauptbereich = Convert.ToInt32(_recKakaKu["kakuindex"]);
                        }

                        if (Convert.ToInt32(_recKakaKu["kakuindexug"]) == 0)
                        {
                            _recKaka["kakurz"] = _recKakaKu["kakukurz"];
                            // A main entry whose kakurz has no Kaka record is skipped entirely,
                            // and so is one whose kalagerkarte is not 0.
                            if (_recKaka.Read(Operation.GetEqual) != 0)
                            {
                                retval = _recKakaKu.Read(Operation.GetNext);
                                continue;
                            }

                            if (Convert.ToInt32(_recKaka["kalagerkarte"]) != 0)
                            {
                                retval = _recKakaKu.Read(Operation.GetNext);
                                continue;
                            }

                            // Hauptkategorie ohne Lager
                            Inhalt += _recKaka["kabez"].ToString().PadRight(30, ' ') + "|";
                            Inhalt += _recKakaKu["kakukurzbez"].ToString().PadRight(4) + "|";
                            Inhalt += _recKakaKu["kakubez"].ToString().PadRight(30) + "|";
                        }
                        else
                        {
                            // Subkategorie
                            Inhalt += _recKakaKu["kakukurzbez"].ToString().PadRight(4) + "|";
                            Inhalt += _recKakaKu["kakubez"].ToString().PadRight(30) + "|";
                        }
                        retval = _recKakaKu.Read(Operation.GetNext);
                    }

                    // Writes the last group, which no later index change would end.
                    if (Inhalt != string.Empty) sw.WriteLine(Inhalt);
                    sw.Close();
                    
                    return; // Alles OK
                }
                catch
                {

                }
            }

            log.Show_MessageBox(kalog.clsKalog.enumTabellen.NULL, "Schreibfehler " + Filename);
        }
        /// <summary>
        /// Writes lager.txt: a fixed main-storage line with number 00 first, then every storage
        /// location sorted by number. Same path rule, code page and 100-attempt write as
        /// warengruppen.txt.
        /// </summary>
        public void Write_Lager_txt()
        {
            string Filename = PfadFibu;

            if (Filename == string.Empty) Filename = WorkingDirectory + "\\";
            Filename += "lager.txt";

            // Zeile für Hauptlager ausgeben
            string Inhalt = "00|" + "Hauptlager".PadRight(30, ' ') + Environment.NewLine;

            sSQL = "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + sDB_NameEX_AR + "kalasql ORDER BY lasqlnr";

            try
            {
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                while (dataReader.Read())
                {
                    // Both columns have fixed widths, e.g. location 3 gives "03|" followed by its
                    // name padded to 30 characters.
                    Inhalt += dataReader.GetValue(0).ToString().PadLeft(2, '0') + "|" +
                        dataReader.GetValue(1).ToString().PadRight(30, ' ') + Environment.NewLine;
                }
                dataReader.Close();

                // The whole file is rewritten on each attempt; after the hundredth failure the
                // write error is shown.
                for (int i = 0; i < 100; i++)
                {
                    try
                    {
                        StreamWriter sw = new StreamWriter(Filename, false, Encoding.GetEncoding(1252));
                        sw.Write(Inhalt);
                        sw.Close();
                        break;
                    }
                    catch
                    {
                        if (i == 99)
                        {
                            log.Show_MessageBox(kalog.clsKalog.enumTabellen.NULL, "Schreibfehler " + Filename);
                        }
                    }
                }
            }
            catch (PsqlException px)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.NULL, px);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.NULL, ex);
            }
        }

    }
}
