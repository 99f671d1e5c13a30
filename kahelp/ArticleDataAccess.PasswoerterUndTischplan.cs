/* Dynamische Funktionen zum Holen von möglichen Sondereinstellungen. */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

//retval können Btrieve Stati enthalten, wenn alles korrekt durchläuft = 0

namespace kahelp
{
    public partial class clsKahelp
    {
        //------------------------------Rechnungskompatibilität UND
        private List<object> Refresh_BedAbrechnungParameter()
        {
            /* Gibt die dafür benötigten Werte zurück */
            /* False = alles so wie früher bei Kassabediener, UND AUCH War bei Kassabediener 0 bzw. false */
            List<object> l = null;
            // Builds a list of 27 settings (indexes 0 to 26, as marked on each line) that callers
            // read by position, so the order of the Add calls must not change. If a read or
            // conversion throws, the message box below is shown and the list is returned holding
            // only the entries added up to that point.
            try
            {
                l = new List<object>();

                // Positions the company record by its fixed key "FA". Every entry except 14, 21
                // and 22 is taken from this record's buffer.
                _recKafa["fakey"] = "FA";
                _recKafa.Read(BtLib.Operation.Equal);
                // Index 0 is the company date field, run through DatumParsen.
                l.Add(DatumParsen(_recKafa["fadatum"].ToString()));                                            //0
                // Stored integer flags become booleans through Convert.ToInt32 and then
                // Convert.ToBoolean, so any non-zero value gives true and only 0 gives false (2
                // gives true, for example).
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrwg"])));                              //1
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrstornobons"])));                      //2
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrbedentgelt"])));                      //3
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrzeiterfassung"])));                   //4
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrhausbelege"])));                      //5
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrzimmersumme"])));                     //6
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabristeingabe"])));                      //7
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabristeingabe1x"])));                    //8
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrzusammenf"])));                       //9
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabdabrdetails"])));                       //10
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrfile"])));                            //11
                // Index 12 is added as the raw field value with no conversion, so callers get
                // whatever type the field indexer returns.
                l.Add(_recKafa["faauswfrueherdatum"]);                                                                    //12
                l.Add(_recKafa["faauswfrueherausn"].ToString());                                               //13
                // A second record, keyed "FALW", supplies only index 14. The entries after it go
                // back to _recKafa, which still holds the company record read earlier.
                _recKafaLw["falwkey"] = "FALW";
                _recKafaLw.Read(BtLib.Operation.Equal);
                l.Add(_recKafaLw["falwfilebdabr"].ToString());                                                 //14                        
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fazeiterfassung"])));                        //15
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fajederaufjedentisch"])));                   //16
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatatioffen"])));                            //17
                // Unlike the Convert.ToBoolean flags, this test is true only for the value 1 (2
                // gives false). Indexes 20, 22 and 25 use the same rule.
                l.Add(Convert.ToInt32(_recKafa["fabetriebsverwaltung"]) == 1);                                 //18
                // Index 19 stays an int rather than a flag.
                l.Add(Convert.ToInt32(_recKafa["fabetriebsart"]));                                             //19
                l.Add(Convert.ToInt32(_recKafa["fafilverwexportarwg"]) == 1);                                  //20
                // The workstation record is looked up by workstationNr and supplies indexes 21 and
                // 22.
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(BtLib.Operation.Equal);
                l.Add(Convert.ToInt32(_recKafaP["fapbenr"]));                                                  //21
                l.Add(Convert.ToInt32(_recKafaP["fapbdabrmitcode"]) == 1);                                     //22
                // Index 23 is true only when the company name matches the fixed text exactly,
                // using case-sensitive string equality.
                l.Add(_recKafa["faname"].ToString() == "Musterfirma Rental");                                  //23
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabdabrschicht"])));                         //24
                // Index 25 is true when either of the two module fields equals 1.
                l.Add(Convert.ToInt32(_recKafa["famodulgsincert"]) == 1 || Convert.ToInt32(_recKafa["famodulgsintern"]) == 1);            //25
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabd_ik_artikelgenau"])));                   //26
            }
            catch (BtLib.Exception ex)
            {
                // Neither handler rethrows. Both show a message box with an OK button, and
                // execution then falls through to the return.
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            // Returns null only if the list was never created; otherwise it returns the list,
            // possibly shorter than 27 entries.
            return l;
        }

        /// <summary>
        /// Reads the operator record by its short number and turns the '/'-separated chain field
        /// into integers. For example, "3/7//12/" gives [3, 7, 12].
        /// </summary>
        public List<int> BedienerProtokollKette(int BedNr)
        {
            /* Gibt eine Liste der berechtigten Bedienernummer für das letztmaligen oder nächstmaligen Drucken aus */

            List<int> l = new List<int>();

            try
            {
                _recKabd["bdsqlkurz"] = BedNr;
                // A non-zero Btrieve status, such as a missing operator, returns the empty list
                // without any message.
                if (_recKabd.Read(BtLib.Operation.Equal) != 0) return l;

                // Split keeps empty parts from doubled or trailing separators, which is why empty
                // parts are skipped. A non-numeric part makes int.Parse throw; the general handler
                // then reports it and the numbers parsed so far are returned.
                string[] sub = _recKabd["bdsqlprotkette"].ToString().Split(new[] { '/' });
                foreach (string s in sub)
                { if (!string.IsNullOrEmpty(s)) l.Add(int.Parse(s)); }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }

        /// <summary>
        /// Works like BedienerProtokollKette but reads the inventory chain field of the same
        /// operator record. It returns an empty list when the operator is missing.
        /// </summary>
        public List<int> BedienerInventurKette(int BedNr)
        {
            /* Gibt eine Liste der berechtigten Bedienernummer für das letztmaligen oder nächstmaligen Drucken aus */
            List<int> l = new List<int>();

            try
            {
                _recKabd["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(BtLib.Operation.Equal) != 0) return l;

                string[] sub = _recKabd["bdsqlinventurkette"].ToString().Split(new[] { '/' });
                foreach (string s in sub)
                { if (!string.IsNullOrEmpty(s)) l.Add(int.Parse(s)); }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }

        /// <summary>
        /// Shares the _recKabd buffer with the other operator lookups, so after the call that
        /// buffer holds the record for BedNr.
        /// </summary>
        public bool BedienerProtokollInventurKetteUmsatz0(int BedNr)
        {
            /* Offen lassen und kein Drucken? */
            try
            {
                _recKabd["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(BtLib.Operation.Equal) != 0) return false;

                // True only when the field is exactly 1. A missing record or an exception gives
                // false.
                return Convert.ToInt32(_recKabd["bdsqlketteumsatz0"]) == 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return false;
            }
        }


        /// <summary>
        /// Returns true only when the operator record exists and its flag equals 1. The &amp;&amp;
        /// operator makes sure the field is read only after a successful Read.
        /// </summary>
        public bool BedienerAbrechnungOffeneTischeDrucken(int BedNr)
        {
            /* ErloesAbrechnung: D - Drucken, N - nicht Drucken, beim Modified Programm auch Verlassen wenn offene Tische existieren, wenn N  Warnung */
            /* Brauerei            Testen ob der offene Tisch in seiner Schicht ist, wenn D Anzeigen, dass Drucken wird und Fehler-Eintrag,
             *                     wenn N Hinweis beim Schichtwechelsel, dass il der Schicht noch dieser Tisch ist */
            try
            {
                _recKabd["bdsqlkurz"] = BedNr;
                return _recKabd.Read(BtLib.Operation.Equal) == 0 && Convert.ToInt32(_recKabd["bdsqlbelegtetidruck"]) == 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return false;
            }
        }


        //------------------------------Passwortwerte UND
        private List<bool> Refresh_PasswoerterParameter()
        {
            // Collects eight module flags from the company record at indexes 0 to 7. On an
            // exception, the entries added before it are returned and the message box is shown.
            List<bool> l = null;

            try
            {
                l = new List<bool>();

                _recKafa["fakey"] = "FA";
                _recKafa.Read(BtLib.Operation.Equal);
                // Any non-zero stored value counts as an enabled module.
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodullagerbasis"])));                //0
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodullagerkontr"])));                //1
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodullagereinkauf"])));              //2
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulhotel"])));                     //3
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulschank"])));                    //4
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulchip"])));                      //5
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodultischgr"])));                   //6
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulkassabuch"])));                 //7
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }


        /// <summary>
        /// Returns 47 permission flags for a password level. Level 0 is treated as level 1. Level 1
        /// gets all 47 flags true without any database access. Levels 2 to 9 start all false and
        /// are filled from the upgrade table. Any other level, including negative ones or 10 and
        /// above, gets all 47 false.
        /// </summary>
        public List<bool> PasswoerterBerechtigungen(int PasswortEbene)
        {
            if (PasswortEbene == 0) PasswortEbene = 1;      //Falsche Ausganswerte herausnehmen
            List<bool> l = new List<bool>();
            // The loop runs i from 0 to 46 inclusive, which creates exactly 47 entries, one for
            // each sort number in FaupSortNr below.
            for (int i = 0; i <= 46; i++) { l.Add((PasswortEbene == 1)); }
            // For levels 2 to 9, the initial values are all false, so any entry that is not found
            // or not granted stays false.
            if (PasswortEbene > 1 && PasswortEbene <= 9)                    //Mit dem BtrieveRecord "Passwörter Upgegradet" abgleichen
            {
                try
                {
                    // The position in this list is the index in the result: sort number 100 fills
                    // index 0, 950 fills index 9, and 4500 fills index 46. Inserting a value in
                    // the middle shifts every later index that callers rely on. The list must also
                    // stay at no more than 47 values, or l[i] goes out of range.
                    List<int> FaupSortNr = new List<int>();                         //Liste der SortNr in Keyreihenfolge (Aber nicht fortlaufend)
                    FaupSortNr.Add(100);
                    FaupSortNr.Add(200);
                    FaupSortNr.Add(300);
                    FaupSortNr.Add(400);
                    FaupSortNr.Add(500);
                    FaupSortNr.Add(600);
                    FaupSortNr.Add(700);
                    FaupSortNr.Add(800);
                    FaupSortNr.Add(900);
                    FaupSortNr.Add(950);
                    FaupSortNr.Add(1000);
                    FaupSortNr.Add(1100);
                    FaupSortNr.Add(1200);
                    FaupSortNr.Add(1300);
                    FaupSortNr.Add(1310);
                    FaupSortNr.Add(1400);
                    FaupSortNr.Add(1500);
                    FaupSortNr.Add(1600);
                    FaupSortNr.Add(1700);
                    FaupSortNr.Add(1800);
                    FaupSortNr.Add(1900);
                    FaupSortNr.Add(2000);
                    FaupSortNr.Add(2100);
                    FaupSortNr.Add(2200);
                    FaupSortNr.Add(2300);
                    FaupSortNr.Add(2400);
                    FaupSortNr.Add(2500);
                    FaupSortNr.Add(2600);
                    FaupSortNr.Add(2700);
                    FaupSortNr.Add(2800);
                    FaupSortNr.Add(2900);
                    FaupSortNr.Add(3000);
                    FaupSortNr.Add(3200);
                    FaupSortNr.Add(3250);
                    FaupSortNr.Add(3300);
                    FaupSortNr.Add(3400);
                    FaupSortNr.Add(3500);
                    FaupSortNr.Add(3600);
                    FaupSortNr.Add(3700);
                    FaupSortNr.Add(3800);
                    FaupSortNr.Add(3900);
                    FaupSortNr.Add(4000);
                    FaupSortNr.Add(4100);
                    FaupSortNr.Add(4200);
                    FaupSortNr.Add(4300);
                    FaupSortNr.Add(4400);
                    FaupSortNr.Add(4500);

                    // If an exception stops the loop partway through, the remaining entries keep
                    // their initial false.
                    for (int i = 0; i < FaupSortNr.Count; i++)
                    {
                        _recKafaUp["faupsortnr"] = FaupSortNr[i];
                        retval = _recKafaUp.Read(BtLib.Operation.Equal);
                        // The column name is built from the level, so level 3 reads
                        // "faupberechtigung3". A missing upgrade record (non-zero status) gives
                        // false, and because of short-circuit evaluation the field is not read in
                        // that case.
                        l[i] = (retval == 0 && Convert.ToInt32(_recKafaUp["faupberechtigung" + PasswortEbene]) == 1);
                    }
                }
                catch (BtLib.Exception ex)
                {
                    log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                }
                catch (Exception ex)
                {
                    log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                }
            }

            return l;
        }


        //------------------------------Tischplanparameter UND
        public List<object> TischplanParameter(int ChefBedNr, int BedNr)
        {
            /* False = alles so wie original- standardverhalten*/
            List<object> l = null;

            // Builds 25 table-plan settings (indexes 0 to 24) from four lookups in this order: the
            // company record, the workstation record, the record for ChefBedNr, and then the
            // record for BedNr. On an exception, the list is returned with only the entries added
            // so far.
            try
            {
                l = new List<object>();

                _recKafa["fakey"] = "FA";
                _recKafa.Read(BtLib.Operation.Equal);

                //Allgemeine...
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fahotel"])));                          //0
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fajederaufjedentisch"])));             //1
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fagasort"])));                         //2
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodultires"])));                     //3
                // Index 4 is kept as an int.
                l.Add(Convert.ToInt32(_recKafa["faerstertischname"]));                                       //4

                //PC-Bezogen...    
                _recKafaP["fapwsnr"] = workstationNr;
                // Indexes 5 to 8 come from this workstation's record; index 5 is a flag and
                // indexes 6 to 8 are ints.
                _recKafaP.Read(BtLib.Operation.Equal);
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKafaP["faptiplanzi"])));                     //5
                l.Add(Convert.ToInt32(_recKafaP["fapvorgaberaumnr"]));                                   //6
                l.Add(Convert.ToInt32(_recKafaP["fapvorgabetinr"]));                                     //7
                l.Add(Convert.ToInt32(_recKafaP["faptischtimeoutfarbe"]));                               //8  

                //Bedienerbezogen...
                _recKabd["bdsqlkurz"] = ChefBedNr;
                // Indexes 9 to 23 come from ChefBedNr's record, not from BedNr's, so the chef's
                // rights decide these settings.
                _recKabd.Read(BtLib.Operation.Equal);
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlumbuzi"])));                      //9
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlkartei"])));                      //10
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlstammgaanzeigen"])));             //11
                // Simplified, index 12 is true when any one of the four flags is non-zero. With
                // all four at 0 it is false; with only the last one set it is true.
                l.Add(!(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlrekorransheute"])) == false &&   //12
                        Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlrekorransfrueh"])) == false &&
                        Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlrekorrrgstorno"])) == false) ||
                        Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlrekorraendernza"])));
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlumbuti"])));                      //13
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlsperrestoumbu"])));               //14
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlnureigeneti"])));                 //15
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqltireservierung"])));              //16
                l.Add(Convert.ToInt32(_recKabd["bdtiplanstartmodus"]));                                  //17
                l.Add(Convert.ToInt32(_recKabd["bdsqlvorgaberaumnr"]));                                  //18
                l.Add(Convert.ToInt32(_recKabd["bdsqlvorgabetinr"]));                                    //19
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqltiverschieben"])));               //20
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlraumgestaltung"])));              //21
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqltigestaltung"])));                //22
                l.Add(Convert.ToBoolean(Convert.ToInt32(_recKabd["bdsqlscreenshot"])));                  //23
                // When both numbers are the same, the buffer already holds the right operator, so
                // the second read is skipped. Index 24 is true only when the field is exactly "U".
                if (ChefBedNr == BedNr) l.Add(_recKabd["bdsqlsond"].ToString() == "U");
                else
                {
                    // After this read, _recKabd holds BedNr's record rather than the chef's.
                    _recKabd["bdsqlkurz"] = BedNr;
                    _recKabd.Read(BtLib.Operation.Equal);
                    l.Add(_recKabd["bdsqlsond"].ToString() == "U");             //24
                }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }


        /// <summary>
        /// Returns [new room index, new room number]. It stays [1, 1] when the Last read fails, for
        /// example on an empty table.
        /// </summary>
        public List<int> TischplanNeueRaumIDundNummer()
        {
            /* Gibt in eine Liste aus die neue Id und Raumnummer */
            List<int> l = new List<int> { 1, 1 };

            try
            {
                // Reads the last record in the current key order to get the highest index.
                if (_recKatpRaum.Read(BtLib.Operation.Last) == 0)
                {
                    // The new index is one above that record's raumindex; for example, 7 gives 8.
                    l[0] = Convert.ToInt32(_recKatpRaum["raumindex"]) + 1;
                    retval = _recKatpRaum.Read(BtLib.Operation.First);
                    while (retval == 0)
                    {
                        // Scans every record for the largest room number. Because the running
                        // maximum starts at 1, numbers 3, 5 and 4 give 6, while a table whose
                        // numbers are all 0 gives 2.
                        if (Convert.ToInt32(_recKatpRaum["raumnummer"]) > l[1]) l[1] = Convert.ToInt32(_recKatpRaum["raumnummer"]);
                        retval = _recKatpRaum.Read(BtLib.Operation.Next);
                    }
                    // If an exception interrupts the scan, this increment is skipped and the
                    // partly computed values are returned.
                    l[1]++;
                }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }

        /// <summary>
        /// Returns the last record's id plus 1, or 1 when the Last read fails. An exception returns
        /// 0, so callers can tell an error apart from a first id.
        /// </summary>
        public int TischplanNeueTischID()
        {
            try
            {
                // The maximum id is taken from the record that Read(Last) positions on, in that
                // file's current key order.
                return (_recKatpIxvaza.Read(BtLib.Operation.Last) == 0) ? Convert.ToInt32(_recKatpIxvaza["id"]) + 1 : 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return 0;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return 0;
            }
        }

        /// <summary>
        /// Gets the next label id from the SQL table rather than through a Btrieve record: MAX(id)
        /// plus 1, for example 41 gives 42. An empty table yields DBNull, so i stays 0 and the
        /// result is 1.
        /// </summary>
        public int TischplanNeueLabelID()
        {
            int i = 0;
            try
            {
                // cmd and dataReader are shared fields, so the parameters are cleared in case a
                // previous statement left some on the reused command.
                sSQL = "SELECT MAX(id) FROM katpsqllabel";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                dataReader.Read();
                // If an exception happens before the increment, i has not been incremented: it is
                // 0 if the failure came before this assignment, otherwise it is the stored
                // maximum.
                if (dataReader.GetValue(0) != DBNull.Value) i = Convert.ToInt32(dataReader.GetValue(0));
                dataReader.Close();
                i++;
            }
            catch (Pervasive.Data.SqlClient.PsqlException ex)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            // This value is returned in every case, including after a reported error.
            return i;
        }

        /// <summary>
        /// Uses the same rule as TischplanNeueTischID for the graphics file: last id plus 1, 1 when
        /// Last fails, and 0 after an exception.
        /// </summary>
        public int TischplanNeueGrafikID()
        {
            try
            {
                return (_recKatpBitm.Read(BtLib.Operation.Last) == 0) ? Convert.ToInt32(_recKatpBitm["id"]) + 1 : 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return 0;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return 0;
            }
        }

        /// <summary>
        /// Searches upward from TischsucheAbNr for the first table number the operator may use that
        /// has no open entry. It returns that number, or 0 when none is found, when no permission
        /// rows exist, or after an exception. A candidate must lie in one of the operator's
        /// permitted ranges. It must also lie in one of the workstation's table group ranges when
        /// that setting is not empty. Finally, it must have no entry for the chosen key in
        /// _recKaketi. For example, with ranges 1-50 and 100-120, a start of 45, and entries for
        /// tables 45 and 46, the result is 47.
        /// </summary>
        public long TischplanFreieTischNr(int BedNr, int ChefBedNr, bool Uebung, long TischsucheAbNr, bool JederAufJedenTisch)
        {
            /* Gibt die nächste freie Tischnr zurück*/

            long l = 0;

            try
            {
                // Berechtigung der Tische einlesen
                _recKabdTi["bdtisqlkurz"] = (BedNr != ChefBedNr) ? ChefBedNr : BedNr;
                _recKabdTi["bdtisqlzeilennr"] = 1;
                List<long> BedTischVon = new List<long>();
                List<long> BedTischBis = new List<long>();
                long MaxTichNr = 0;

                retval = _recKabdTi.Read(BtLib.Operation.GreaterOrEqual);
                // GreaterOrEqual can land on rows of a later operator, so the loop stops as soon
                // as the operator number changes.
                while (retval == 0 && Convert.ToInt32(_recKabdTi["bdtisqlkurz"]) == ((BedNr != ChefBedNr) ? ChefBedNr : BedNr))
                {
                    BedTischVon.Add(Convert.ToInt64(_recKabdTi["bdtisqltischvon"]));
                    BedTischBis.Add(Convert.ToInt64(_recKabdTi["bdtisqltischbis"]));
                    retval = _recKabdTi.Read(BtLib.Operation.Next);
                }
                // Returns 0 without a message when the operator has no permission rows.
                if (BedTischVon.Count == 0) return 0;           //Es wurde noch keine Berechtigung definiert

                //maximalen TischNr ermitteln. Dient als Abbruchbedingung
                for (int i = 0; i < BedTischBis.Count; i++) { if (BedTischBis[i] > MaxTichNr) MaxTichNr = BedTischBis[i]; }
                // The highest upper bound limits the search, and it is capped at 9998, so no
                // number above 9998 is ever returned.
                if (MaxTichNr > 9998) MaxTichNr = 9998;

                //aufglobale Tischrechte durch GAs....................... 
                List<long> GaTiVonL = new List<long>();
                List<long> GaTiBisL = new List<long>();
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(BtLib.Operation.Equal);
                // The workstation's allowed table groups are stored as a '/'-separated list of
                // group keys. Each key's range rows are collected into GaTiVonL and GaTiBisL.
                string sP = _recKafaP["faperlaubtetigr"].ToString();
                if (!string.IsNullOrEmpty(sP))
                {
                    string[] sub = sP.Split(new[] { '/' });
                    for (int i = 0; i < sub.Length; i++)
                    {
                        // Starting at row 1 with Equal and reading Next only while the key still
                        // matches gathers all range rows of one group. An empty part from a
                        // doubled '/' is looked up like any other key.
                        _recKatgTi["tgtinr"] = sub[i];
                        _recKatgTi["tgtizeilennr"] = 1;
                        retval = _recKatgTi.Read(BtLib.Operation.Equal);
                        while (retval == 0 && _recKatgTi["tgtinr"].ToString() == sub[i])
                        {
                            GaTiVonL.Add(Convert.ToInt64(_recKatgTi["tgtitinrv"]));
                            GaTiBisL.Add(Convert.ToInt64(_recKatgTi["tgtitinrb"]));
                            retval = _recKatgTi.Read(BtLib.Operation.Next);
                        }
                    }
                }

                //evetuelle zusätzliche Tische wg JederAufJedenTisch ermitteln
                long FatiVon = 0;
                long FatiBis = 0;
                // The company-wide range is loaded only when JederAufJedenTisch is false.
                // Otherwise both bounds stay 0 and the overlap check below never runs.
                if (!JederAufJedenTisch)
                {
                    _recKafa["fakey"] = "FA";
                    _recKafa.Read(BtLib.Operation.Equal);
                    FatiVon = Convert.ToInt64(_recKafa["fatinrv"]);
                    FatiBis = Convert.ToInt64(_recKafa["fatinrb"]);
                }

                //Was ist bei überlappendem Betrieb zu tun?
                int iKe;
                // Operator 98, practice mode, or JederAufJedenTisch being false searches the
                // operator's own entries. Otherwise key 0 is used: with JederAufJedenTisch true,
                // no practice mode and BedNr 5, the key is 0; with JederAufJedenTisch false, it is
                // 5.
                if (BedNr == 98 | Uebung | !JederAufJedenTisch) iKe = BedNr;
                else iKe = 0;
                //Welche der 900 Tische sind frei
                bool bTiGefunden = false;

                // The upper bound is inclusive, so MaxTichNr itself is tested.
                for (long i = TischsucheAbNr; i < MaxTichNr + 1; i++)
                {
                    // Numbers 900 to 999 are never returned. Setting i to 999 lets the loop
                    // increment continue at 1000.
                    if (i >= 900 & i < 1000) { i = 999; continue; }
                    //Berechtigungen

                    //Schleife um die 3 möglichen Berechtigungsreihen durchzugehen
                    bTiGefunden = false;
                    // It is enough for the number to fall into one operator range; the first match
                    // ends the loop.
                    for (int i2 = 0; i2 < BedTischVon.Count; i2++)
                    {
                        if (i >= BedTischVon[i2] & i <= BedTischBis[i2])
                        {
                            bTiGefunden = true;
                            break;
                        }
                    }
                    if (!bTiGefunden) continue;
                    // When groups are configured, the number must also lie in a group range. If
                    // the setting names groups but none of them has rows, no number qualifies and
                    // the result is 0.
                    if (!string.IsNullOrEmpty(sP))
                    {
                        bTiGefunden = false;
                        for (int i3 = 0; i3 < GaTiVonL.Count; i3++)
                        {
                            if (i >= GaTiVonL[i3] & i <= GaTiBisL[i3])
                            {
                                bTiGefunden = true;
                                break;
                            }
                        }
                        if (!bTiGefunden) continue;
                    }

                    _recKaketi["ketisqlke"] = iKe;
                    _recKaketi["ketisqltinr"] = i;
                    // A non-zero status means there is no entry for this key and number, so the
                    // table counts as free for this key.
                    if (_recKaketi.Read(BtLib.Operation.Equal) != 0)
                    {
                        //Jeder auf jeden Tisch und Überlappungmöglichkeit überprüfen
                        if (!JederAufJedenTisch && BedNr != 98 && (i >= FatiVon & i <= FatiBis))
                        {
                            // Inside the company range, and unless the operator is 98, all entries
                            // are scanned from the first key. A number used under any key other
                            // than 98 is rejected. Entries of key 98 never block a number.
                            _recKaketi["ketisqlke"] = 0;
                            _recKaketi["ketisqltinr"] = 0;
                            retval = _recKaketi.Read(BtLib.Operation.GreaterOrEqual);
                            while (retval == 0)
                            {
                                // bTiGefunden is true when this loop starts, because of the range
                                // checks above, so only a matching entry sets it to false and
                                // skips the number.
                                if (Convert.ToInt64(_recKaketi["ketisqltinr"]) == i && Convert.ToInt32(_recKaketi["ketisqlke"]) != 98) { bTiGefunden = false; break; }
                                retval = _recKaketi.Read(BtLib.Operation.Next);
                            }
                            if (!bTiGefunden) continue;
                        }
                        // Stores the first free number found and ends the search.
                        l = i;
                        break;
                    }
                }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            return l;
        }

        /// <summary>
        /// Returns the stored table-plan change marker, or an empty string after an exception. A
        /// caller can compare two values read at different times to see whether
        /// Set_TischplanAenderungGUID has written a new marker in between.
        /// </summary>
        private string Refresh_TischplanAenderungGUID()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(BtLib.Operation.Equal);
                // Reads whatever text is stored. Before any marker has been set, this may be an
                // empty or default field value.
                return _recKafa["fatischplanaenderung"].ToString();
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return String.Empty;
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
                return String.Empty;
            }
        }


        /// <summary>
        /// Writes a new random 8-character marker into the company record and returns it. On an
        /// exception before the marker is generated, the empty string is returned.
        /// </summary>
        public string Set_TischplanAenderungGUID()
        {
            /* Gibt die neue Änderungskennung zurück */

            string se = string.Empty;
            try
            {
                // Keeps the first 8 characters of the default GUID text, which are the hexadecimal
                // digits before the first hyphen.
                se = Guid.NewGuid().ToString().Substring(0, 8);
                _recKafa["fakey"] = "FA";
                // Reading first positions on the company record and fills the buffer, so the
                // update changes only the marker field and writes the other fields back as they
                // were read.
                _recKafa.Read(BtLib.Operation.Equal);
                _recKafa["fatischplanaenderung"] = se;
                _recKafa.Write(BtLib.Operation.Update);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.FA, ex, MessageBoxButtons.OK);
            }

            // If the read or the update throws after the marker has been generated, the message
            // box is shown and the new marker is still returned, even though it may not have been
            // stored.
            return se;
        }
    }
}
