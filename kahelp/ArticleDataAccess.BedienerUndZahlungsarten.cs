/*
 * Reads and updates single records through the BtLib record buffers (_recKafa, _recKafaPbs,
 * _recKafaP, _recKaza, _recKabd, _recKabdBx, _recKapr, _recKali, _recKala), and runs SQL through
 * the shared cmd, sSQL and dataReader fields. Most buffer lookups follow one pattern: write the
 * key fields into the buffer, call Read with RETRIEVE_EQUAL, and on status 0 read the wanted field
 * from the same buffer. Because several methods share one buffer, each call overwrites what an
 * earlier call left there. Errors are caught and logged or shown, and the method then returns
 * empty, 0, false or the list built so far. The shift-end writer holds a table lock on Kapr while
 * it picks a sort number and inserts.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using BtLib;
using System.Collections;
using Pervasive.Data.SqlClient;
using System.Threading;

namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// Returns false if a row of kawgsql has wghauptgruppe 0, if the query throws, or if rows
        /// with the same wghauptgruppe carry different wgmwkz values. An empty table gives true.
        /// </summary>
        public bool WarenhauptgruppenOK()
        {
            List<int> intWg = new List<int>();
            List<int> intMwKz = new List<int>();
            bool retval = true;

            try
            {
                // Sorting by wghauptgruppe puts all rows of one group next to each other, so
                // comparing each row only with its neighbour covers every pair in a group.
                sSQL = "SELECT wghauptgruppe, wgmwkz FROM " + DB_NameEX_AR + "kawgsql ORDER BY wghauptgruppe, wgnr";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                while (dataReader.Read())
                {
                    // A group number of 0 stops the scan at once; the lists stay partial, but
                    // retval is false, so the neighbour check below is skipped.
                    if (Convert.ToInt32(dataReader.GetValue(0)) == 0)
                    {
                        retval = false;
                        break;
                    }
                    intWg.Add(Convert.ToInt32(dataReader.GetValue(0)));
                    intMwKz.Add(Convert.ToInt32(dataReader.GetValue(1)));
                }
                // The reader is closed here on the normal path; the finally block only closes it
                // when an exception left it open.
                dataReader.Close();

            }
            catch (PsqlException pex)
            {
                retval = false;
                // Failures here are written to the log only, with no message box, and make the
                // method return false.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, pex.Message); 
            }
            catch (System.Exception ex)
            {
                retval = false;
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex.Message); 
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            if (retval)
            {
                // The bound Count - 1 keeps i + 1 inside the list. With zero or one row the loop
                // does not run and the result stays true. Example: rows (5,1), (5,1), (5,2) stop
                // at i = 1 with false, while (5,1), (6,2) pass.
                for (int i = 0; i < intWg.Count - 1; i++)
                {
                    if (intWg[i] == intWg[i + 1] && intMwKz[i] != intMwKz[i + 1])
                    {
                        retval = false;
                        break;
                    }
                }
            }

            return retval;
        }

        /// <summary>
        /// Reads the record keyed "FA" and turns its fawgprotokollkette field into numbers split at
        /// '/'. Example: "3/7/" gives [3, 7], because empty pieces are skipped.
        /// </summary>
        private List<int> Refresh_Warengruppenstatistik_Protokollketten()
        {
            List<int> intProtokknn = new List<int>();
            
            try
            {
                ((Hashtable)_recKafa)["fakey"] = "FA";
                _recKafa.Read(Operation.RETRIEVE_EQUAL); 	// hole den Zusatzsatz "FA"
                if (!string.IsNullOrEmpty(_recKafa["fawgprotokollkette"].ToString()))
                {
                    string[] _sProtokoll = _recKafa["fawgprotokollkette"].ToString().Split('/');
                    foreach (var s in _sProtokoll)
                    {
                        // A piece that is not a number throws a FormatException. The general
                        // handler shows it, and the numbers parsed before it are still returned.
                        if (s != string.Empty) intProtokknn.Add(int.Parse(s));
                    }
                }
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return intProtokknn;
        }

        /// <summary>
        /// Works the same way as the method above, but parses the fataprotokollkette field of the
        /// "FA" record. Example: "12//4" gives [12, 4].
        /// </summary>
        private List<int> Refresh_Tagesabschluss_Protokollketten()
        {
            List<int> intProtokknn = new List<int>();
            
            try
            {
                ((Hashtable)_recKafa)["fakey"] = "FA";
                _recKafa.Read(Operation.RETRIEVE_EQUAL); 	// hole den Zusatzsatz "FA"
                if (!string.IsNullOrEmpty(_recKafa["fataprotokollkette"].ToString()))
                {
                    string[] _sProtokoll = _recKafa["fataprotokollkette"].ToString().Split('/');
                    foreach (var s in _sProtokoll)
                    {
                        if (s != string.Empty) intProtokknn.Add(int.Parse(s));
                    }
                }
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return intProtokknn;
        }
        
        public string BedAbrechnung_Filename(int WSNR)
        {
            try
            {
                ((Hashtable)_recKafaPbs)["fapbswsnr"] = WSNR;
                ((Hashtable)_recKafaPbs)["fapbsnr"] = 1;
                ((Hashtable)_recKafaPbs)["fapbszeilennr"] = 1;
                if (_recKafaPbs.Read(Operation.RETRIEVE_EQUAL) == 0)
                {
                    return "KEABR." + ((Hashtable)_recKafaPbs)["fapbsbdabrextension"].ToString();
                }
                return string.Empty;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return string.Empty;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Finds the printer for the given workstation and Bonsteuerung, then passes the stored
        /// name through DruckerAliasDruckername. Values outside 1..9 become 1; for example, 12 uses
        /// entry 1.
        /// </summary>
        public string BedAbrechnung_Drucker(int WSNR, int Bonsteuerung)
        {
            try
            {
                if (Bonsteuerung < 1 || Bonsteuerung > 9) Bonsteuerung = 1;
                ((Hashtable)_recKafaPbs)["fapbswsnr"] = WSNR;
                ((Hashtable)_recKafaPbs)["fapbsnr"] = Bonsteuerung;
                ((Hashtable)_recKafaPbs)["fapbszeilennr"] = 1;
                // retval is a class field, so its status is shared with every other method that
                // writes it.
                retval = _recKafaPbs.Read(Operation.RETRIEVE_EQUAL);
                // If entry 3 is missing, or exists with an empty printer field, the lookup is
                // repeated with entry 1. With Bonsteuerung 1 there is no second try, so an empty
                // printer field is passed on as it is.
                if (retval != 0 || ((Hashtable)_recKafaPbs)["fapbsbdabrdrucker"].ToString() == string.Empty)
                {
                    if( Bonsteuerung > 1)
                    {
                        ((Hashtable)_recKafaPbs)["fapbsnr"] = 1;
                        retval = _recKafaPbs.Read(Operation.RETRIEVE_EQUAL);
                    }
                }
                // The status checked here comes from the last read, which is the fallback read
                // when one was made.
                if (retval != 0) return string.Empty;

                return DruckerAliasDruckername(((Hashtable)_recKafaPbs)["fapbsbdabrdrucker"].ToString());
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return string.Empty;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return string.Empty;
            }            
        }

        /// <summary>
        /// Reads the _recKafaP record of the current workstationNr and returns true when
        /// fapbdabrmitcode is greater than 0. It returns false on errors.
        /// </summary>
        private bool Refresh_BedAbrechnungPasswort2Code()
        {
            try
            {
                ((Hashtable)_recKafaP)["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.RETRIEVE_EQUAL);
                return Convert.ToInt32(((Hashtable)_recKafaP)["fapbdabrmitcode"]) > 0;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return false;
            }
        }

        /// <summary>
        /// The next four methods key _recKaza by the given short code. Each one returns one field
        /// of the found record, or a neutral value when the status is not 0.
        /// </summary>
        public string ZahlungsartBezeichnung(string Kurzbezeichnung)
        {
            try
            {
                ((Hashtable)_recKaza)["zakurz"] = Kurzbezeichnung;
                if (_recKaza.Read(Operation.RETRIEVE_EQUAL) == 0) return ((Hashtable)_recKaza)["zabez"].ToString();
                return string.Empty;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return string.Empty;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns zasortierung as an int, or 0 when the code is not found; 0 therefore also stands
        /// for "no record".
        /// </summary>
        public int ZahlungsartSortKZ(string Kurzbezeichnung)
        {
            try
            {
                ((Hashtable)_recKaza)["zakurz"] = Kurzbezeichnung;
                if (_recKaza.Read(Operation.RETRIEVE_EQUAL) == 0) return Convert.ToInt32(((Hashtable)_recKaza)["zasortierung"]);
                return 0;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return 0;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return 0;
            }
        }

        /// <summary>
        /// Returns zakonto, or 0 when the record is missing or the read throws.
        /// </summary>
        public int ZahlungsartKonto(string Kurzbezeichnung)
        {
            try
            {
                ((Hashtable)_recKaza)["zakurz"] = Kurzbezeichnung;
                return (_recKaza.Read(Operation.RETRIEVE_EQUAL) == 0) ? Convert.ToInt32(((Hashtable)_recKaza)["zakonto"]) : 0;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return 0;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return 0;
            }
        }

        /// <summary>
        /// Only a stored value of exactly 1 counts as true; for example, 2 gives false, as do a
        /// missing record and any error.
        /// </summary>
        public bool ZahlungsartSummeCash(string ZA)
        {
            try
            {
                ((Hashtable)_recKaza)["zakurz"] = ZA;
                if (_recKaza.Read(Operation.RETRIEVE_EQUAL) == 0) return Convert.ToInt32(((Hashtable)_recKaza)["zasummecash"]) == 1;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }
            return false;
        }

        /// <summary>
        /// Collects, right-trimmed and sorted by code, every zakurz in kazasql whose
        /// zabdabrrgeinzeln is 1.
        /// </summary>
        private List<string> Refresh_ZahlungsartenBedAbrRgEinzeln()
        {
            List<string> sZahlungsartKurz = new List<string>();
            
            try
            {
                sSQL = "SELECT RTRIM(zakurz)" +
                        " FROM kazasql" +
                        " WHERE zabdabrrgeinzeln = 1" +
                        " ORDER BY zakurz";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                while (dataReader.Read())
                {
                    sZahlungsartKurz.Add(dataReader.GetString(0));
                }
                dataReader.Close();
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                // A PsqlException from this query has no handler of its own and lands in this
                // general handler.
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            return sZahlungsartKurz;
        }

        /// <summary>
        /// Returns bdsqlname for the given number, or an empty string when the record is missing or
        /// an error occurs.
        /// </summary>
        public string BedienerName(int BedNr)
        {
            try
            {
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) == 0) return ((Hashtable)_recKabd)["bdsqlname"].ToString();
                return string.Empty;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return string.Empty;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return string.Empty;
            }           
        }

        /// <summary>
        /// Returns true when bdsqlistbestand is above 0 for the given number; a missing record
        /// gives false.
        /// </summary>
        public bool BedienerIsteingabeErfolgt(int BedNr)
        {
            try
            {
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) == 0) return Convert.ToInt32(((Hashtable)_recKabd)["bdsqlistbestand"]) > 0;
                return false;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return false;
            }            
        }

        /// <summary>
        /// Reads the record first so the update writes back the complete current record, with only
        /// bdsqlistbestand changed to 1 or 0. It returns false when the record is missing or the
        /// update status is not 0.
        /// </summary>
        public bool BedienerSetIsteingabe(int BedNr, bool Erfolgt)
        {
            try
            {
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) == 0)
                {
                    ((Hashtable)_recKabd)["bdsqlistbestand"] = Erfolgt ? 1 : 0;
                    return _recKabd.Write(Operation.UPDATE) == 0;
                }
                return false;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return false;
            }
        }

        // Aufrufer mit der Bediener-Kurzbezeichnung als Text
        public bool BedienerIsteingabeErfolgt(string BedKurz) { return BedienerIsteingabeErfolgt(Convert.ToInt32(BedKurz)); }
        /// <summary>
        /// Like the overload above, the text is converted with Convert.ToInt32 outside any try
        /// block. Non-numeric text therefore raises a FormatException to the caller, while null
        /// converts to 0.
        /// </summary>
        public bool BedienerIsteingabeSetToTrue(string BedKurz) { return BedienerSetIsteingabe(Convert.ToInt32(BedKurz), true); }

        /// <summary>
        /// Sets bdsqlistbestand to 0 on every row of kabdsql in one statement. It returns true even
        /// when no row is changed.
        /// </summary>
        public bool BedienerIsteingabeResetAll()
        {
            try
            {
                sSQL = "UPDATE " + sDB_NameEX_BD + "kabdsql" + 
                        " SET bdsqlistbestand = 0";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                return true;
            }
            catch (PsqlException pex)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, pex);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return false;
            }
        }

        public bool SetBedienerAbgerechnet(int BedNr, bool Abgerechnet, bool In_KabdBx, int BetriebsNr)
        {
            try
            {
                if(In_KabdBx)
                {
                    // Clearing first means a newly inserted record holds only the three key
                    // fields, and no values left over from an earlier read.
                    _recKabdBx.Clear();
                    ((Hashtable)_recKabdBx)["bdbxnr"] = BedNr;
                    ((Hashtable)_recKabdBx)["bdbxbenr"] = BetriebsNr;
                    ((Hashtable)_recKabdBx)["bdbxzeilennr"] = 1;
                    if(_recKabdBx.Read(Operation.RETRIEVE_EQUAL) != 0)
                    {
                        // A missing record is inserted and then read again, so the update below
                        // has a current record. The statuses of the insert and the re-read are not
                        // tested; only the final update decides the result.
                        _recKabdBx.Write(Operation.INSERT);
                        _recKabdBx.Read(Operation.RETRIEVE_EQUAL);
                    }
                    ((Hashtable)_recKabdBx)["bdbxabgerechnet"] = Convert.ToInt32(Abgerechnet);
                    return _recKabdBx.Write(Operation.UPDATE) == 0;
                }
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                // In the _recKabd path, a missing record gives false with no insert.
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) != 0) return false;
                ((Hashtable)_recKabd)["bdsqlabgerechnet"] = Convert.ToInt32(Abgerechnet);
                return _recKabd.Write(Operation.UPDATE) == 0;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return false;
            }
        }
        
        /// <summary>
        /// Returns two flags: [0] is true when bdzeiterfassung is 1, and [1] is true when bdsqlzeit
        /// is 0. Both stay false when the record is missing or an error occurs.
        /// </summary>
        public List<bool> BedienerZeiterfassungAktiv(int BedNr)
        {
            List<bool> zeiterfassungAktiv = new List<bool>();
            zeiterfassungAktiv.Add(false);
            zeiterfassungAktiv.Add(false);

            try
            {
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) == 0)
                {
                    zeiterfassungAktiv[0] = Convert.ToInt32(((Hashtable)_recKabd)["bdzeiterfassung"]) == 1;
                    // BedienerZeiterfassungEintragen writes bdsqlzeit as 0 for a start and 1 for
                    // an end, so this flag is true after a start has been recorded.
                    zeiterfassungAktiv[1] = Convert.ToInt32(((Hashtable)_recKabd)["bdsqlzeit"]) == 0;
                }

                return zeiterfassungAktiv;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return zeiterfassungAktiv;
        }

        /// <summary>
        /// Records a start or an end for the given number. Both update bdsqlzeit (start 0, end 1);
        /// only an end also inserts a row into kazesql. If the insert fails, the bdsqlzeit update
        /// stays written and the method returns false.
        /// </summary>
        public bool BedienerZeiterfassungEintragen(int BedNr, bool Beginn)
        {
            try
            {
                // "kabd"
                ((Hashtable)_recKabd)["bdsqlkurz"] = BedNr;
                // The number must exist in _recKabd; otherwise nothing is written.
                if (_recKabd.Read(Operation.RETRIEVE_EQUAL) != 0) return false;
                ((Hashtable)_recKabd)["bdsqlzeit"] = Convert.ToInt32(!Beginn);
                if (_recKabd.Write(Operation.UPDATE) != 0) return false;

                // "kaze"                
                if (!Beginn)
                {
                    long zesort = 0;

                    cmd.Parameters.Clear();
                    // Finds the highest zesort for today's date (yyMMdd) and this number, so the
                    // new row takes the next one.
                    sSQL = "SELECT MAX(zesort)" +
                            " FROM kazesql" +
                            " WHERE zecomputerdatum = " + System.DateTime.Today.ToString("yyMMdd") + 
                                    " AND zebdcommiskurz = " + BedNr;
                    cmd.CommandText = sSQL;
                    dataReader = cmd.ExecuteReader();
                    // An aggregate query always yields one row. With no matching rows MAX is NULL,
                    // which is why DBNull is tested and zesort stays 0.
                    dataReader.Read();
                    if (dataReader.GetValue(0) != DBNull.Value) zesort = Convert.ToInt64(dataReader.GetValue(0));
                    dataReader.Close();
                    // Example: a highest existing zesort of 4 gives 5; no earlier row gives 1.
                    zesort++;

                    // Quotes in the name are doubled so it fits inside the SQL string literal.
                    // zeuhrz uses HHmmssff, so 14:05:09.37 is written as 14050937.
                    sSQL = "INSERT INTO kazesql" +
                            " (zecomputerdatum, zebdcommiskurz, zesort, zebdcommisname, zestatus, zeuhrz, " + 
                            _BtrvFiller[Table.Kaze] + ")" +
                            " VALUES (" + System.DateTime.Today.ToString("yyMMdd") + 
                                    ", " + BedNr +
                                    ", " + zesort +
                                    ", " + "'" + BedienerName(BedNr).Replace("'", "''") + "'" +
                                    ", 1" +
                                    ", " + System.DateTime.Now.ToString("HHmmssff") +
                                    ", ''" + ")";
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                }
                
                return true;
            }
            catch (PsqlException pex)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, pex);
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return false;
        }

        /// <summary>
        /// Returns true when zenlavio holds a row for this date (yyMMdd), this number and prsatzart
        /// 10, the record type that BedienerSchichtEndeEintragen writes.
        /// </summary>
        public bool BedienerSchichtendeVorhanden(int BedNr, DateTime Datum)
        {
            bool retval = false;

            try
            {
                cmd.Parameters.Clear();
                sSQL = "SELECT * FROM zenlavio" +
                        " WHERE prdatum = " + Datum.ToString("yyMMdd") +
                                " AND prke = " + BedNr +
                                " AND prsatzart = 10";
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                // HasRows is tested first, so GetValue is only called when a row was read.
                dataReader.Read();
                if (dataReader.HasRows && dataReader.GetValue(0) != DBNull.Value) retval = true;
                dataReader.Close();
            }
            catch (PsqlException pex)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, pex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return retval;
        }

        /// <summary>
        /// Inserts a _recKapr record with prsatzart 10 for the number and date. While the lock is
        /// held, it takes the next prsort for that date, so no other holder of the Kapr lock can
        /// pick the same number between the read and the insert.
        /// </summary>
        public bool BedienerSchichtEndeEintragen(int BedNr, DateTime Datum)
        {
            long lngSort;
            bool gesperrt = false;

            try
            {
                // Waits with 100 ms pauses until the lock is granted, with no time limit.
                while (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen.Kapr, false))
                {
                    Thread.Sleep(100);
                }
                // The flag marks that this call owns the lock, so the finally block releases it
                // only in that case.
                gesperrt = true;

                lngSort = 0;
                ((Hashtable)_recKapr)["prdatum"] = Datum.ToString("yyMMdd");
                ((Hashtable)_recKapr)["prsort"] = "9999999999";
                // RETRIEVE_LE with the key (date, "9999999999") lands on the last record at or
                // below that key. That record can belong to an earlier date, which is why its date
                // is compared before its prsort is used.
                if (_recKapr.Read(Operation.RETRIEVE_LE) == 0)
                {
                    // PadLeft restores a leading zero that a numeric date field loses, so a
                    // five-digit value still matches the six-digit yyMMdd text.
                    if (((Hashtable)_recKapr)["prdatum"].ToString().PadLeft(6, '0') == Datum.ToString("yyMMdd"))
                        lngSort = Convert.ToInt64(((Hashtable)_recKapr)["prsort"]);
                }
                // Example: a last prsort of 41 for the date gives 42; no record for the date gives
                // 1.
                lngSort++;

                ((Hashtable)_recKapr)["prdatum"] = Datum.ToString("yyMMdd");
                ((Hashtable)_recKapr)["prdatum2"] = Datum.ToString("yyMMdd");
                ((Hashtable)_recKapr)["prloedatum"] = 0;
                ((Hashtable)_recKapr)["prdatum3vorbon"] = Datum.ToString("yyMMdd");
                ((Hashtable)_recKapr)["prdatumcomputer"] = System.DateTime.Today.ToString("yyMMdd");
                ((Hashtable)_recKapr)["pruhrz"] = System.DateTime.Now.ToString("HHmm");
                ((Hashtable)_recKapr)["prsort"] = lngSort;
                ((Hashtable)_recKapr)["prsort2"] = lngSort;
                ((Hashtable)_recKapr)["prsort3"] = lngSort;
                ((Hashtable)_recKapr)["prke"] = BedNr;
                ((Hashtable)_recKapr)["prke2"] = BedNr;
                ((Hashtable)_recKapr)["prart"] = 1;
                ((Hashtable)_recKapr)["prart3"] = 1;
                ((Hashtable)_recKapr)["prwsnr"] = workstationNr;
                ((Hashtable)_recKapr)["prsatzart"] = 10;
                ((Hashtable)_recKapr)["prloeke"] = 0;
                ((Hashtable)_recKapr)["prloerenr"] = 0;
                ((Hashtable)_recKapr)["prloearnr"] = string.Empty;
                ((Hashtable)_recKapr)["prguid"] = Guid.NewGuid();
                // "prpassw" per Vorgabe
                ((Hashtable)_recKapr)["prpassw"] = 0;
                ((Hashtable)_recKapr)["prloe"] = 0;
                ((Hashtable)_recKapr)["prlfnr"] = 0;
                ((Hashtable)_recKapr)["pruebung"] = 0;
                ((Hashtable)_recKapr)["prtinr"] = 0;
                ((Hashtable)_recKapr)["prtinrvorumbuaufint"] = 0;
                ((Hashtable)_recKapr)["prtinrvorkomma"] = 0;
                ((Hashtable)_recKapr)["prtinrnachkomma"] = 0;
                ((Hashtable)_recKapr)["prrenr"] = 0;
                ((Hashtable)_recKapr)["przinr"] = 0;
                ((Hashtable)_recKapr)["prbukz"] = 0;
                ((Hashtable)_recKapr)["prbisdatumbmfjournal"] = 0;
                ((Hashtable)_recKapr)["prchef"] = 0;
                ((Hashtable)_recKapr)["prganr"] = string.Empty;
                ((Hashtable)_recKapr)[_BtrvFiller[Table.Kapr]] = string.Empty;
                // The insert status goes into the shared retval field and is turned into the
                // result below.
                retval = _recKapr.Write(Operation.INSERT);

                // The lock is released here on success; when an exception is thrown before this
                // line, the finally block below releases it.
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.Kapr);
                // Clearing the flag keeps the finally block from deleting the lock a second time.
                gesperrt = false;

                return retval == 0;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }
            finally
            {
                if (gesperrt) kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen.Kapr);
            }

            return false;
        }

        /// <summary>
        /// Returns lisqlname for the given number, or an empty string when it is missing or an
        /// error occurs.
        /// </summary>
        public string LieferantName(int LieferantNr)
        {            
            try
            {
                ((Hashtable)_recKali)["lisqlnr"] = LieferantNr;
                if (_recKali.Read(Operation.RETRIEVE_EQUAL) == 0) return ((Hashtable)_recKali)["lisqlname"].ToString();
                return string.Empty;
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
                return string.Empty;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
                return string.Empty;
            }
        }        

        /// <summary>
        /// Returns the right-trimmed kakubez of the first kakakusql row whose kakukurzbez matches.
        /// Null input is searched as an empty code, and quotes are doubled for the SQL literal. The
        /// result is empty when no row matches.
        /// </summary>
        public string Karte_Bezeichnung(string KarteKurz)
        {
            string retval = string.Empty;

            try
            {
                sSQL = "SELECT TOP 1 RTRIM(kakubez) FROM " + sDB_NameEX_AR + "kakakusql WHERE kakukurzbez = '" + (KarteKurz ?? string.Empty).Replace("'", "''") + "'";
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                dataReader = cmd.ExecuteReader();
                dataReader.Read();
                if(dataReader.HasRows) retval = dataReader.GetString(0);
                dataReader.Close();                
            }
            catch (PsqlException pex)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, pex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            return retval;
        }

        /// <summary>
        /// Number 0 returns "Hauptlager" without reading the buffer. Any other number returns
        /// lasqlbez, or an empty string when the record is missing.
        /// </summary>
        public string Lager_Bezeichnung(int LagerNr)
        {
            string retval = string.Empty;

            try
            {
                if (LagerNr == 0) return "Hauptlager";
                ((Hashtable)_recKala)["lasqlnr"] = LagerNr;
                if (_recKala.Read(Operation.RETRIEVE_EQUAL) == 0) retval = ((Hashtable)_recKala)["lasqlbez"].ToString();
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return retval;
        }

        /// <summary>
        /// Reads the _recKafaP record for the given workstation and returns its faperlaubteraumnrn
        /// numbers, split at '/' and sorted in ascending order. Example: "12/3/" gives [3, 12].
        /// This read replaces whatever Refresh_BedAbrechnungPasswort2Code left in the same buffer.
        /// </summary>
        public List<int> TischplanErlaubteRaeume(int WSNR)
        {
            List<int> raumnummern = new List<int>();

            try
            {
                ((Hashtable)_recKafaP)["fapwsnr"] = WSNR;
                _recKafaP.Read(Operation.RETRIEVE_EQUAL);
                foreach(string s in ((Hashtable)_recKafaP)["faperlaubteraumnrn"].ToString().Split('/'))
                {
                    if(!string.IsNullOrEmpty(s))
                    raumnummern.Add(int.Parse(s));
                }

                // If a piece fails to parse, this sort is skipped, and the caller gets the numbers
                // parsed so far in stored order.
                raumnummern.Sort();                
            }
            catch (BtLib.Exception Bex)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, Bex);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Prg_Bedienerabrechnung_gv_kahelp, ex);
            }

            return raumnummern;
        }
    }
}
