/*
 * Reads program settings from the KAFA parameter records and returns them as lists whose positions
 * carry the meaning. It also sums stock quantities for an article over several Lager at a given
 * date, using the KAARLA stock records and the KALK entries, and reads the filter list from
 * zenlaviofilter over SQL. All methods share the class's record buffers (_recKafa, _recKafaLw,
 * _recKalk and others) and the fields retval, cmd and dataReader. Each key-based read therefore
 * sets its key fields right before reading. Most methods catch exceptions, show them through log,
 * and return whatever defaults or partial values were reached.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.IO.Compression;
using Pervasive.Data.SqlClient;
using System.Text;
using System.Windows.Forms;
using BtLib;

namespace kahelp
{
    public partial class clsKahelp
    {
        #region Zugriffe auf KAFA

        // KA-Parameter aktualisieren
        private List<object> Refresh_XBonusParameter()
        {
            // Callers read results by position, so the three defaults keep indexes 0 to 2 valid
            // even when a read throws before they are filled.
            var slParameter = new List<object>();
            slParameter.Add(false); // 0 modul_marketing?
            slParameter.Add(false); // 1 marketing?
            slParameter.Add(string.Empty); // 2 marketing_aktor

            try
            {
                // The key "FA" selects the parameter record, and the fields below are taken from
                // the buffer after this read.
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // Flag columns are stored as integers and only exactly 1 counts as true, e.g. 2
                // yields false.
                slParameter[0] = Convert.ToInt32(_recKafa["famodulmarketing"]) == 1;
                slParameter[1] = Convert.ToInt32(_recKafa["famarketing"]) == 1;

                // FALW is a second keyed record that holds text values; here it supplies the
                // string for position 2.
                _recKafaLw["falwkey"] = "FALW";
                _recKafaLw.Read(Operation.GetEqual);
                slParameter[2] = _recKafaLw["falwmarketing"].ToString();
            }
            catch (BtLib.Exception b) { log.Show_MessageBox_BtrieveException((kalog.clsKalog.enumTabellen)41, b, System.Windows.Forms.MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception((kalog.clsKalog.enumTabellen)41, ex, System.Windows.Forms.MessageBoxButtons.OK); }
            // After a caught exception the list still has all three entries: those set before the
            // failure plus the remaining defaults.
            return slParameter;
        }
        // Parameter
        public List<object> WareneingangParameter(int PasswortEbene)
        {
            // The eight slots are 0 Lager selection flag, 1 and 2 derived from fabetriebsart, 3
            // etiketten module flag, 4 import text from FALW, 5 permission, 6 stock-change flag, 7
            // date.
            var slParameter = new List<object>();
            slParameter.Add(false);
            slParameter.Add(false);
            slParameter.Add(false);
            slParameter.Add(false);
            slParameter.Add(string.Empty);
            slParameter.Add(false);
            slParameter.Add(false);
            slParameter.Add(DateTime.MinValue);

            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                slParameter[0] = Convert.ToInt32(_recKafa["fawelagerauswahl"]) == 1;
                // fabetriebsart feeds two slots: slot 1 is true for any positive value and slot 2
                // only for exactly 1, so a value of 2 gives true and false.
                slParameter[1] = Convert.ToInt32(_recKafa["fabetriebsart"]) > 0;
                slParameter[2] = Convert.ToInt32(_recKafa["fabetriebsart"]) == 1;
                slParameter[3] = Convert.ToInt32(_recKafa["famoduletiketten"]) == 1;

                _recKafaLw["falwkey"] = "FALW";
                _recKafaLw.Read(Operation.GetEqual);
                slParameter[4] = _recKafaLw["falwimportls"].ToString();

                // Level 0 is treated as level 1, which grants permission without a lookup.
                if (PasswortEbene == 0)
                    PasswortEbene = 1;

                // Levels 2 to 9 read the record with sort number 1300 and check the column
                // faupberechtigung plus the level digit, e.g. level 3 reads faupberechtigung3.
                // Negative levels and levels above 9 get false.
                if (PasswortEbene == 1)
                    slParameter[5] = true;
                else if (PasswortEbene >= 1 && PasswortEbene <= 9)
                {
                    _recKafaUp["faupsortnr"] = 1300;
                    // The && short-circuits, so the column is only read when the read status is 0.
                    slParameter[5] = _recKafaUp.Read(Operation.GetEqual) == 0 && Convert.ToInt32(_recKafaUp["faupberechtigung" + PasswortEbene.ToString()]) == 1;
                }
                else
                    slParameter[5] = false;

                slParameter[6] = Convert.ToInt32(_recKafa["fawebestandaendern"]) == 1;
                // If an earlier step throws, this slot keeps DateTime.MinValue.
                slParameter[7] = DatumParsen(_recKafa["fadatum"].ToString());
            }
            catch (BtLib.Exception b) { log.Show_MessageBox_BtrieveException((kalog.clsKalog.enumTabellen)41, b, System.Windows.Forms.MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception((kalog.clsKalog.enumTabellen)41, ex, System.Windows.Forms.MessageBoxButtons.OK); }
            return slParameter;
        }
        // Wareneingang Formulare
        public List<string> Wareneingang_Formulare()
        {
            var slFormulare = new List<string>();
            for (int i = 0; i < 10; i++ )
                slFormulare.Add(string.Empty);

            try
            {
                // These are parallel lists in which the same index holds a printer name and its
                // alias from DruckerAliasDruckername. A name already seen in this call reuses its
                // alias instead of resolving it again.
                var slDrucker = new List<string>();
                var slDruckerAlias = new List<string>();

                // The key is this workstation, set number 1, line number 1.
                _recKafaPbs["fapbswsnr"] = workstationNr;
                _recKafaPbs["fapbsnr"] = 1;
                _recKafaPbs["fapbszeilennr"] = 1;
                if (_recKafaPbs.Read(Operation.GetEqual) == 0)
                {
                    slFormulare[0] = _recKafaPbs["fapbsbe"].ToString();
                    slFormulare[1] = DruckerAliasDruckername(_recKafaPbs["fapbsbedrucker"].ToString());
                    slFormulare[4] = _recKafaPbs["fapbswe"].ToString();

                    // On a cache miss, the name and the alias are appended together so their
                    // indexes stay aligned, and the new alias is the last element.
                    if (slDrucker.Contains(_recKafaPbs["fapbswedrucker"].ToString()))
                        slFormulare[5] = slDruckerAlias[slDrucker.IndexOf(_recKafaPbs["fapbswedrucker"].ToString())];
                    else
                    {
                        slDrucker.Add(_recKafaPbs["fapbswedrucker"].ToString());
                        slDruckerAlias.Add(DruckerAliasDruckername(_recKafaPbs["fapbswedrucker"].ToString()));
                        slFormulare[5] = slDruckerAlias[slDruckerAlias.Count - 1];
                    }

                    slFormulare[8] = _recKafaPbs["fapbset"].ToString(); ;

                    if (slDrucker.Contains(_recKafaPbs["fapbsetdrucker"].ToString()))
                        slFormulare[9] = slDruckerAlias[slDrucker.IndexOf(_recKafaPbs["fapbsetdrucker"].ToString())];
                    else
                    {
                        slDrucker.Add(_recKafaPbs["fapbsetdrucker"].ToString());
                        slDruckerAlias.Add(DruckerAliasDruckername(_recKafaPbs["fapbsetdrucker"].ToString()));
                        slFormulare[9] = slDruckerAlias[slDruckerAlias.Count - 1];
                    }
                }


                _recKafaPbs["fapbszeilennr"] = 2;
                if (_recKafaPbs.Read(Operation.GetEqual) == 0)
                {
                    slFormulare[2] = _recKafaPbs["fapbsbe"].ToString();

                    if (slDrucker.Contains(_recKafaPbs["fapbsbedrucker"].ToString()))
                        slFormulare[3] = slDruckerAlias[slDrucker.IndexOf(_recKafaPbs["fapbsbedrucker"].ToString())];
                    else
                    {
                        slDrucker.Add(_recKafaPbs["fapbsbedrucker"].ToString());
                        slDruckerAlias.Add(DruckerAliasDruckername(_recKafaPbs["fapbsbedrucker"].ToString()));
                        slFormulare[3] = slDruckerAlias[slDruckerAlias.Count - 1];
                    }

                    slFormulare[6] = _recKafaPbs["fapbswe"].ToString(); ;


                    if (slDrucker.Contains(_recKafaPbs["fapbswedrucker"].ToString()))
                        slFormulare[7] = slDruckerAlias[slDrucker.IndexOf(_recKafaPbs["fapbswedrucker"].ToString())];
                    else
                    {
                        slDrucker.Add(_recKafaPbs["fapbswedrucker"].ToString());
                        slDruckerAlias.Add(DruckerAliasDruckername(_recKafaPbs["fapbswedrucker"].ToString()));
                        slFormulare[7] = slDruckerAlias[slDruckerAlias.Count - 1];
                    }
                }
            }
            catch (BtLib.Exception b) { log.Show_MessageBox_BtrieveException((kalog.clsKalog.enumTabellen)41, b, System.Windows.Forms.MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception((kalog.clsKalog.enumTabellen)41, ex, System.Windows.Forms.MessageBoxButtons.OK); }
            return slFormulare;
        }
        #endregion

        #region Zugriffe auf KALK

        /// <summary>
        /// Per Lager, the start value is arlabestinkle from KAARLA. The method then searches KALK
        /// backward for the latest usable entry at or before the key and takes its
        /// lkbestandneuinkle. Failing that, it searches forward for the first later entry and takes
        /// its lkbestandaltinkle. With Anfangsbestand, sort 0 leaves out that day's entries with a
        /// higher sort; otherwise 9999999999 includes all of them. Example: KAARLA 50, earlier
        /// entry neu 30, so the result is 30; with no earlier entry but a later one with alt 20, it
        /// is 20.
        /// </summary>
        public double LagerbestandInKlEinhBeiDatum(int ArtikelNr, List<int> LagerListe, int DatumYYMMDD, bool Anfangsbestand)
        {
            var dRVal = 0.0;
            var dlBestand = new List<double>();

            // The article key is set once, and only the Lager field changes per read.
            _recKaarLa["arlanr"] = ArtikelNr;
            foreach (int Lager in LagerListe)
            {
                _recKaarLa["arlalagernr"] = Lager;
                // A non-zero status gives 0.0, and slot positions match LagerListe positions. The
                // dot in stored numbers is swapped for sDecSep before Double.Parse reads them.
                if (_recKaarLa.Read(Operation.GetEqual) == 0)
                    dlBestand.Add(Double.Parse(_recKaarLa["arlabestinkle"].ToString().Replace(".", sDecSep)));
                else
                    dlBestand.Add(0.0);
            }

            // Index 2 is the key made of the fields with suffix 2, and it must be selected before
            // the key-based reads below.
            _recKalk.IndexNumber = 2;
            foreach (int Lager in LagerListe)
            {
                _recKalk["lklagernrnum2"] = Lager;
                _recKalk["lkekarnr2"] = ArtikelNr;
                _recKalk["lkdatum2"] = DatumYYMMDD;
                if (Anfangsbestand)
                    _recKalk["lksort2"] = 0;
                else
                    _recKalk["lksort2"] = 9999999999;

                // GetKeyLessOrEqual lands on the last key not above the search key, which may
                // belong to another Lager or article, hence the checks in the loop.
                retval = _recKalk.Read(Operation.GetKeyLessOrEqual);
                while (retval == 0)
                {
                    // Entries flagged lkdatensatznichtverw = 1 are stepped over backward.
                    if (Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 1)
                        retval = _recKalk.Read(Operation.GetPrevious);
                    else if (Convert.ToInt32(_recKalk["lklagernrnum2"]) == Lager && Convert.ToInt32(_recKalk["lkekarnr2"]) == ArtikelNr)
                    {
                        // IndexOf returns the first position of Lager, so if LagerListe holds the
                        // same number twice, both passes write that first slot.
                        dlBestand[LagerListe.IndexOf(Lager)] = Double.Parse(_recKalk["lkbestandneuinkle"].ToString().Replace(".", sDecSep));
                        break;
                    }
                    else
                    {
                        // Setting retval to 1 marks that no usable earlier entry exists, so the
                        // forward search runs. Running off the file also leaves retval non-zero.
                        retval = 1;
                        break;
                    }
                }

                // The key fields are set again because the scan has replaced the buffer contents
                // with other records.
                if (retval != 0)
                {
                    _recKalk["lklagernrnum2"] = Lager;
                    _recKalk["lkekarnr2"] = ArtikelNr;
                    _recKalk["lkdatum2"] = DatumYYMMDD;
                    if (Anfangsbestand)
                        _recKalk["lksort2"] = 0;
                    else
                        _recKalk["lksort2"] = 9999999999;

                    // The first usable entry after the point gives the stock before that movement.
                    // If none matches, the KAARLA value stays.
                    retval = _recKalk.Read(Operation.GetGreaterOrEqual);
                    while (retval == 0)
                    {
                        if (Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 1)
                            retval = _recKalk.Read(Operation.GetNext);
                        else if (Convert.ToInt32(_recKalk["lklagernrnum2"]) == Lager && Convert.ToInt32(_recKalk["lkekarnr2"]) == ArtikelNr)
                        {
                            dlBestand[LagerListe.IndexOf(Lager)] = Double.Parse(_recKalk["lkbestandaltinkle"].ToString().Replace(".", sDecSep));
                            break;
                        }
                        else
                            break;
                    }
                }
            }

            // An empty LagerListe returns 0.0.
            foreach (double dLager in dlBestand)
                dRVal += dLager;

            return dRVal;
        }
        /// <summary>
        /// Wraps the single Lager in a list so both overloads share one implementation.
        /// </summary>
        public List<double> LagerDifferenzInKlEinhBeiDatum(int ArtikelNr, int LagerNr, int DatumYYMMDD)
        {
            var lLagerList = new List<int>();
            lLagerList.Add(LagerNr);
            return LagerDifferenzInKlEinhBeiDatum(ArtikelNr, lLagerList, DatumYYMMDD);
        }
        /// <summary>
        /// Returns three sums over all Lager: [0] old stock, [1] new stock, [2] change. They come
        /// from the last valid entry with lkart1 = 4 dated exactly DatumYYMMDD, and a Lager without
        /// one adds 0.
        /// </summary>
        public List<double> LagerDifferenzInKlEinhBeiDatum(int ArtikelNr, List<int> LagerListe, int DatumYYMMDD)
        {
            var dlVal = new List<double>();
            dlVal.Add(0.0);
            dlVal.Add(0.0);
            dlVal.Add(0.0);
            var dlBestandAlt = new List<double>();
            var dlBestandNeu = new List<double>();
            var dlVeraenderung = new List<double>();

            _recKalk.IndexNumber = 2;
            foreach (int Lager in LagerListe)
            {
                dlBestandAlt.Add(0.0);
                dlBestandNeu.Add(0.0);
                dlVeraenderung.Add(0.0);

                _recKalk["lklagernrnum2"] = Lager;
                _recKalk["lkekarnr2"] = ArtikelNr;
                _recKalk["lkdatum2"] = DatumYYMMDD;
                // The maximum sort value starts the scan at the last entry of that date.
                _recKalk["lksort2"] = 9999999999;

                // The found entry is checked for Lager, article and date, so the scan ends once it
                // reaches an earlier date or another key.
                retval = _recKalk.Read(Operation.GetKeyLessOrEqual);
                while (retval == 0)
                {
                    if (Convert.ToInt32(_recKalk["lkdatensatznichtverw"]) == 1)
                        retval = _recKalk.Read(Operation.GetPrevious);
                    else if (Convert.ToInt32(_recKalk["lklagernrnum2"]) == Lager && Convert.ToInt32(_recKalk["lkekarnr2"]) == ArtikelNr && Convert.ToInt32(_recKalk["lkdatum2"]) == DatumYYMMDD)
                    {
                        // Entries of other kinds on the same date are skipped by stepping
                        // backward.
                        if (Convert.ToInt32(_recKalk["lkart1"]) == 4)
                        {
                            dlBestandAlt[LagerListe.IndexOf(Lager)] = Double.Parse(_recKalk["lkbestandaltinkle"].ToString().Replace(".", sDecSep));
                            dlBestandNeu[LagerListe.IndexOf(Lager)] = Double.Parse(_recKalk["lkbestandneuinkle"].ToString().Replace(".", sDecSep));
                            dlVeraenderung[LagerListe.IndexOf(Lager)] = Double.Parse(_recKalk["lkbestveraendinkle"].ToString().Replace(".", sDecSep));
                            break;
                        }
                        else
                            retval = _recKalk.Read(Operation.GetPrevious);
                    }
                    else
                    {
                        break;
                    }
                }
            }

            // The three lists were grown together, so they share their length and positions; an
            // empty LagerListe gives [0, 0, 0].
            for (int Nr = 0; Nr < dlVeraenderung.Count; Nr++)
            {
                dlVal[0] += dlBestandAlt[Nr];
                dlVal[1] += dlBestandNeu[Nr];
                dlVal[2] += dlVeraenderung[Nr];
            }

            return dlVal;
        }

        #endregion

        #region Zugriffe auf ZENLAVIOFILTER

        /// <summary>
        /// Returns two lists paired by index inside an object array: [0] the filter ids as int and
        /// [1] the names, in filterid order.
        /// </summary>
        private object[] Refresh_ProtokollFilter()
        {
            object[] oParamRet = new object[2];
            oParamRet[0] = new List<int>();
            oParamRet[1] = new List<string>();

            try
            {
                sSQL = "SELECT filterid, filtername FROM zenlaviofilter ORDER BY filterid";
                cmd.CommandText = sSQL;
                // The command is shared, so parameters from its earlier uses are cleared before
                // this query runs.
                cmd.Parameters.Clear();
                // dataReader is a shared field, and the finally block closes it when an exception
                // leaves it open.
                dataReader = cmd.ExecuteReader();
                while (dataReader.Read())
                {
                    ((List<int>)oParamRet[0]).Add(Convert.ToInt32(dataReader.GetValue(0)));
                    ((List<string>)oParamRet[1]).Add(dataReader.GetString(1));
                }
                dataReader.Close();
            }
            catch (PsqlException psEX) { log.Show_MessageBox_PSQLException((kalog.clsKalog.enumTabellen)41, psEX, System.Windows.Forms.MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception((kalog.clsKalog.enumTabellen)41, ex, System.Windows.Forms.MessageBoxButtons.OK); }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            // After an error, both lists hold the rows read before it.
            return oParamRet;
        }

        #endregion

        #region Zugriffe auf KAREPORTPARAMETER

        /// <summary>
        /// Builds the list by appending, so the position comments are the layout. If a read throws
        /// partway, the list is returned shorter than its 45 positions.
        /// </summary>
        private List<object> Refresh_TagesabschlussParameter()
        {
            var slParameter = (List<object>)null;

            try
            {
                slParameter = new List<object>();
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                slParameter.Add(_recKafa["faname"].ToString());                         // 0
                slParameter.Add(DatumParsen(_recKafa["fadatum"].ToString()));           // 1

                // Convert.ToBoolean on an int is true for any non-zero value, unlike the == 1
                // checks elsewhere; e.g. 2 gives true here.
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabdabr"])));// 2
                slParameter.Add(Convert.ToInt32(_recKafa["fatabdabrcopies"]));         // 3
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabdabrdetails"])));// 4

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatatagesabdrucken"])));// 5

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatatibar"])));// 6
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatatibardrucken"])));// 7

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabon0"])));// 8

                slParameter.Add(new List<int>());                                                       // 9
                // fataprotokollkette holds slash-separated numbers and empty pieces are skipped,
                // e.g. "3/7/" gives [3, 7]. A non-numeric piece makes Int32.Parse throw, which the
                // catch below handles.
                foreach (string sProtNr in _recKafa["fataprotokollkette"].ToString().Split('/'))
                    if (!string.IsNullOrEmpty(sProtNr))
                        ((List<int>)slParameter[slParameter.Count - 1]).Add(Int32.Parse(sProtNr));// 9

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatasteuerauswertung"])));// 10

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatatioffen"])));// 11
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatalisteoffeneti"])));// 12
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatastornobons"])));// 13

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatazi"])));// 14
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fataziprorg"])));// 15

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabd"])));// 16
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatabdeigeneseite"])));// 17
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatahideneutral"])));// 18
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fataausgprobetrstand"])));// 19

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fahotel"])));// 20
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fataverbuchenhotel"])));// 21
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fataverbuchenhotelrz"])));// 22

                // True only when both the module flag and the export flag are 1 and falizenznr6
                // matches none of the four listed values.
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulkassabuch"]) == 1 &&
                                                  Convert.ToInt32(_recKafa["fataexportkb"]) == 1 &&
                                                  _recKafa["falizenznr6"].ToString() != "999000" &&
                                                  _recKafa["falizenznr6"].ToString() != "999009" &&
                                                  _recKafa["falizenznr6"].ToString() != "109000" &&
                                                  _recKafa["falizenznr6"].ToString() != "119000"));// 23
                slParameter.Add(Convert.ToInt32(_recKafa["fakassabuchbetriebnr"]));// 24
                slParameter.Add(_recKafa["fataemail"].ToString());// 25

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatawghgstandard"])));// 26

                // This slot stores the raw field object without conversion.
                slParameter.Add(_recKafa["faauswfrueherdatum"]); // 27
                slParameter.Add(_recKafa["faauswfrueherausn"].ToString());// 28

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabetriebsverwaltung"])));// 29
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabetriebsverwarbx"])));// 30

                slParameter.Add(Convert.ToInt32(_recKafa["fabetriebsart"]));// 31

                slParameter.Add(Convert.ToInt32(_recKafa["fafilverwexportarwg"]) == 1);// 32

                // Read by this workstation's number from a separate record, not from FA.
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);
                slParameter.Add(Convert.ToInt32(_recKafaP["fapbenr"]));// 33

                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fatarabattrechnungen"])));// 34
                slParameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fajederaufjedentisch"])));// 35
                slParameter.Add(Convert.ToInt32(_recKafa["famodulfibu_bmd"]) == 1 && Convert.ToInt32(_recKafa["fafibu"]) == 6);// 36
                slParameter.Add(Convert.ToInt32(_recKafa["famodulwawikost"]) == 1 && Convert.ToInt32(_recKafa["fawawi"]) == 2);// 37

                _recKafaLw["falwkey"] = "FALW";
                _recKafaLw.Read(Operation.GetEqual);
                // A value starting with two backslashes or containing a colon is kept as a full
                // path; otherwise WorkingDirectory is prefixed, e.g. "fibu" becomes
                // WorkingDirectory\fibu.
                if (_recKafaLw["falwfibu"].ToString().StartsWith(@"\\") || _recKafaLw["falwfibu"].ToString().Contains(":"))
                    slParameter.Add(_recKafaLw["falwfibu"].ToString()); // 38
                else
                    slParameter.Add(WorkingDirectory + @"\" + _recKafaLw["falwfibu"].ToString());// 38

                if (_recKafaLw["falwwawi"].ToString().StartsWith(@"\\") || _recKafaLw["falwwawi"].ToString().Contains(":"))
                    slParameter.Add(_recKafaLw["falwwawi"].ToString());         // 39
                else
                    slParameter.Add(WorkingDirectory + @"\" + _recKafaLw["falwwawi"].ToString());          // 39

                slParameter.Add(Convert.ToInt32(_recKafa["fataausgabesumme0"]) == 1);// 40

                slParameter.Add(Convert.ToInt32(_recKafa["famodulfibu_sage"]) == 1 && Convert.ToInt32(_recKafa["fafibu"]) == 7);// 41
                slParameter.Add(Convert.ToInt32(_recKafa["famodulgsincert"]) == 1 || Convert.ToInt32(_recKafa["famodulgsintern"]) == 1);// 42

                // True only when faname equals the fixed text exactly.
                slParameter.Add(_recKafa["faname"].ToString() == "Musterfirma Registrierkassen");// 43
                
                _recKafaNr["fanrkey"] = "FANR";
                _recKafaNr.Read(Operation.GetEqual);
                // The text "0" is kept as is, and other values are left-padded with zeros to four
                // digits, e.g. "24" becomes "0024".
                slParameter.Add(_recKafaNr["fanrbeginnwirt_jahr"].ToString() == "0" ? "0" : _recKafaNr["fanrbeginnwirt_jahr"].ToString().PadLeft(4, '0'));// 44
            }
            catch (BtLib.Exception b) { log.Show_MessageBox_BtrieveException((kalog.clsKalog.enumTabellen)41, b, System.Windows.Forms.MessageBoxButtons.OK); }
            catch (System.Exception ex) { log.Show_MessageBox_Exception((kalog.clsKalog.enumTabellen)41, ex, System.Windows.Forms.MessageBoxButtons.OK); }

            return slParameter;
        }

        #endregion
    }
}
