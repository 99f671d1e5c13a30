/*
 * Reads company-wide settings (the record keyed "FA"), per-workstation settings (keyed by
 * workstation number) and currency and counter records through shared record objects, and
 * renumbers prlfnr in _recKapr from a given date on. Most readers set the key field, read with
 * GetEqual and turn stored integer flags into bool or int values. Btrieve and other exceptions are
 * shown through log message boxes instead of being thrown, and the caller gets a default such as
 * false, an empty string, 0 or a partly filled list. The record objects are class fields shared by
 * every method, so each read replaces the buffer that another method may have just filled.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;

using System.Windows.Forms;
using System.Security.Cryptography;
using System.Threading;
using System.Drawing; // Image
using System.Drawing.Imaging;
using System.Drawing.Printing;

using Pervasive.Data.SqlClient;

using BtException = BtLib.Exception;
using Operation = BtLib.Operation;

namespace kahelp
{
    public partial class clsKahelp
    {
        #region Dezentralisierung

        /// <summary>
        /// Renumbers prlfnr for every record dated on or after AbDatum, continuing from the last
        /// number used before that day. Example: if the last earlier record holds prlfnr 41, the
        /// first record on AbDatum gets 42, the next 43, and so on. Returns true after the run, or
        /// false after a caught exception, in which case records already updated keep their new
        /// numbers.
        /// </summary>
        public bool TagesabschlussPrlfnrNeuVergeben(DateTime AbDatum)
        {
            // Tracks whether this call holds the _kapr lock, so the catch blocks release only a
            // lock that this call actually took.
            bool bLockGesetzt = false;
            try
            {
                // Try_insert_lock returns false while the lock can't be taken; the loop polls
                // every 100 ms with no limit, so the method waits here until it gets the lock.
                while (!kalock.Try_insert_lock(string.Empty, global::kalock.clsKalock.enumTabellen._kapr, false))
                {
                    Thread.Sleep(100);
                }
                bLockGesetzt = true;

                // The search key is the day before AbDatum in yyMMdd form; together with the large
                // prsort below, GetLessOrEqual lands on the last record at or before that day.
                _recKapr["prdatum"] = AbDatum.AddDays(-1).ToString("yyMMdd");
                _recKapr["prsort"] = 9999999999;

                int iNeuePrlfnr = 0;

                // Status 0 means a record was found and its prlfnr is the starting point;
                // otherwise the counter stays 0 and numbering starts at 1.
                if (_recKapr.Read(Operation.GetLessOrEqual) == 0) iNeuePrlfnr = Convert.ToInt32(_recKapr["prlfnr"]);

                iNeuePrlfnr++;

                // Resets the key to AbDatum with prsort 0, so GetGreaterOrEqual positions on the
                // first record of that day or the next later one.
                _recKapr["prdatum"] = AbDatum.ToString("yyMMdd");
                _recKapr["prsort"] = 0;

                // retval is a field; a nonzero status here means no record from AbDatum on, and
                // the loop below never runs.
                retval = _recKapr.Read(Operation.GetGreaterOrEqual);

                string sFaName = Refresh_FaName();
                // Repair mode is on only when the company name starts with a fixed prefix, the
                // machine name matches one fixed name, and the workstation number is 100, 200, 300
                // or 400; all three must hold.
                bool bRepair = sFaName.ToUpper().StartsWith("PELTETO") && Environment.MachineName.ToUpper() == "DEMOKASSEI3" && (workstationNr == "100" || workstationNr == "200" || workstationNr == "300" || workstationNr == "400");
                // Parsed to int so it can be compared numerically with prdatum; yyMMdd values as
                // integers grow with the date within one century.
                int kassendatumyymmddint = int.Parse(KassendatumYYMMDD);

                // Each pass writes the current number into the positioned record, updates it, then
                // moves on with GetNext; the loop ends when GetNext returns a nonzero status.
                while (retval == 0)
                {
                    _recKapr["prlfnr"] = iNeuePrlfnr;
                    _recKapr.Write(Operation.Update);

                    retval = _recKapr.Read(Operation.GetNext);
                    // Incremented after the move, so the next record read gets the following
                    // number.
                    iNeuePrlfnr++;

                    if (bRepair) // Das ist nur zum Korrigieren von falschen Prlfnr. Hier können keine Test-Daten enthalten sein.
                    {
                        // In repair mode, a record dated after the cash-register date ends the
                        // loop before it is written, so it and all later records keep their old
                        // prlfnr.
                        if (Convert.ToInt32(_recKapr["prdatum"]) > kassendatumyymmddint)
                        {
                            break;
                        }
                    }
                }

                // Released before returning; the catch blocks release it as well, so the lock
                // isn't left held after a caught exception.
                kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen._kapr);
                return true;
            }
            catch (BtException e)
            {
                // Releases the lock only if it was taken; an exception raised while waiting in the
                // lock loop leaves bLockGesetzt false.
                if (bLockGesetzt) kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen._kapr);
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                if (bLockGesetzt) kalock.Delete_lock(string.Empty, global::kalock.clsKalock.enumTabellen._kapr);
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Reads the workstation parameter record for WSNR and returns its fapbez text; an
        /// exception yields an empty string. The Read status isn't checked, so the result is
        /// whatever fapbez the buffer holds after the read.
        /// </summary>
        public string WS_Name(int WSNR)
        {
            try
            {
                _recKafaP["fapwsnr"] = WSNR;
                _recKafaP.Read(Operation.GetEqual);

                return _recKafaP["fapbez"].ToString();
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns fastaat from the company record keyed "FA", or an empty string after an
        /// exception.
        /// </summary>
        string Refresh_Staat_Vorgabe()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return _recKafa["fastaat"].ToString();
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }

        /// <summary>
        /// Runs an SQL query over kafawaesql and collects the eight currency short-name columns of
        /// the first row in column order, skipping blank ones, so the list holds zero to eight
        /// entries. After an exception the message box is shown and whatever was collected so far
        /// is returned.
        /// </summary>
        List<string> Refresh_WaehrungenKurzBez()
        {
            List<string> sWaehrungen = new List<string>();

            try
            {
                sSQL = "SELECT RTRIM(fawaekurz1), RTRIM(fawaekurz2), RTRIM(fawaekurz3), RTRIM(fawaekurz4), RTRIM(fawaekurz5), RTRIM(fawaekurz6), RTRIM(fawaekurz7), RTRIM(fawaekurz8) FROM kafawaesql";

                // cmd is shared with other queries, so old parameters are cleared before the new
                // text is set.
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;

                dataReader = cmd.ExecuteReader();
                // Only the first row is read; the eight columns are taken from it.
                dataReader.Read();

                for (int i = 0; i < 8; i++)
                {
                    // RTRIM in the query turns all-blank columns into empty strings, which this
                    // check then drops, so the entries keep their order but not their column
                    // positions.
                    if (!string.IsNullOrEmpty(dataReader.GetString(i))) sWaehrungen.Add(dataReader.GetString(i));
                }

                dataReader.Close();
            }
            catch (PsqlException e)
            {
                log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }

            // Returned in every case, even after an error, so callers may get an empty or partial
            // list.
            return sWaehrungen;
        }

        /// <summary>
        /// Returns fawaekurz1 of the record keyed "FAWAE", the first of the eight short-name
        /// columns, or an empty string after an exception.
        /// </summary>
        string Refresh_Heimatwaehrung()
        {
            try
            {
                _recKafaWae["fawaekey"] = "FAWAE";
                _recKafaWae.Read(Operation.GetEqual);

                return _recKafaWae["fawaekurz1"].ToString();
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }

        /// <summary>
        /// Reads the record keyed "FANR" first so the update writes back its other fields as
        /// stored, then sets fanrbonr to Bonnummer and returns true only when the update status is
        /// 0.
        /// </summary>
        public bool SetBonnummer(long Bonnummer)
        {
            try
            {
                _recKafaNr["fanrkey"] = "FANR";
                _recKafaNr.Read(Operation.GetEqual);

                _recKafaNr["fanrbonr"] = Bonnummer;
                return (_recKafaNr.Write(Operation.Update) == 0);
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        #endregion

        #region Parameterabfrage

        /// <summary>
        /// Reads the flag fapvollbild for this workstation; Convert.ToBoolean on an int gives true
        /// for any nonzero value. The Read status isn't checked.
        /// </summary>
        bool Refresh_Vollbild()
        {
             try
            {
                // workstationNr is the current workstation's number held by the class, and it is
                // also the key for the other per-workstation readers below.
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafaP["fapvollbild"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
       }

        /// <summary>
        /// Returns true only when the workstation record exists (status 0) and its fapausgabea4
        /// value is nonzero; the &amp;&amp; skips the field conversion when the read fails.
        /// </summary>
        bool Refresh_AusgabeA4()
        {
            try
            {
                _recKafaP["fapwsnr"] = workstationNr;

                return ((_recKafaP.Read(Operation.GetEqual) == 0) && Convert.ToBoolean(Convert.ToInt32(_recKafaP["fapausgabea4"])));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return false;
        }

        /// <summary>
        /// Same pattern as Refresh_AusgabeA4 for the fapsb field: a workstation without a record
        /// yields false.
        /// </summary>
        bool Refresh_SB_Modus()
        {
            try
            {
                _recKafaP["fapwsnr"] = workstationNr;

                return ((_recKafaP.Read(Operation.GetEqual) == 0) && Convert.ToBoolean(Convert.ToInt32(_recKafaP["fapsb"])));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return false;
        }

        /// <summary>
        /// Returns a list of exactly 11 entries: 0 company name, 1 and 2 module flags, 3 license
        /// check, 4 and 5 decimal places for quantity and amount (default 3), 6 the parsed fadatum,
        /// 7 and 8 the fields faauswfrueherdatum and faauswfrueherausn, 9 and 10 the workstation A4
        /// and SB flags. After an exception, the entries set before the failure keep their values
        /// and the rest keep the defaults.
        /// </summary>
        List<object> Refresh_ProtokollParameter()
        {
            List<object> Parameter = new List<object>() { string.Empty, false, false, false, 3, 3, DateTime.Today, false, DateTime.Today, false, false };

            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                Parameter[0] = _recKafa["faname"].ToString();
                Parameter[1] = Convert.ToBoolean(Convert.ToInt32(_recKafa["famodullagerbasis"]));
                Parameter[2] = Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulcc_kiew"]));
                // True only when fakey as read back differs from the given text and falizenznr6
                // equals one of the four listed values.
                Parameter[3] = ((_recKafa["fakey"].ToString() != "Demoversion für Schulen") && (_recKafa["falizenznr6"].ToString() == "999000" || _recKafa["falizenznr6"].ToString() == "999009" || _recKafa["falizenznr6"].ToString() == "109000" || _recKafa["falizenznr6"].ToString() == "119000"));
                Parameter[4] = Convert.ToInt32(_recKafa["faprotmengekomma"]);
                Parameter[5] = Convert.ToInt32(_recKafa["faprotbetragkomma"]);
                Parameter[6] = DatumParsen(_recKafa["fadatum"].ToString());
                // Stored as the raw field object without conversion, so its type is whatever the
                // record indexer returns.
                Parameter[7] = _recKafa["faauswfrueherdatum"];
                Parameter[8] = _recKafa["faauswfrueherausn"].ToString();

                // The second read switches to the workstation record; a failure here leaves
                // entries 9 and 10 at false while 0 to 8 are already filled.
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);

                Parameter[9] = Convert.ToBoolean(Convert.ToInt32(_recKafaP["fapausgabea4"]));
                Parameter[10] = Convert.ToBoolean(Convert.ToInt32(_recKafaP["fapsb"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return Parameter;
        }

        /// <summary>
        /// Returns the famodullagerbasis flag of the company record, true for any nonzero value.
        /// </summary>
        bool Refresh_LagerBasisModul()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafa["famodullagerbasis"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns the faekvk flag of the company record, true for any nonzero value, false after
        /// an exception.
        /// </summary>
        bool Refresh_EK_gleich_VK()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafa["faekvk"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Only the stored value 1 counts as true here, unlike the readers that use
        /// Convert.ToBoolean and accept any nonzero value.
        /// </summary>
        bool Refresh_LagerauswahlBeiWareneingang()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return (Convert.ToInt32(_recKafa["fawelagerauswahl"]) == 1);
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns two bools: index 0 is true when fainveintragen is 0, index 1 when
        /// fasollbest_ueberschr is 1. After an exception the list may hold none or one entry, so
        /// callers that index it must check Count.
        /// </summary>
        List<bool> Refresh_BestandAbspeichernNullEintragen_SollbestandUeberschreiten()
        {
            List<bool> Parameter = new List<bool>();

            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                Parameter.Add(Convert.ToInt32(_recKafa["fainveintragen"]) == 0); // Bestandsabspeichern
                Parameter.Add(Convert.ToInt32(_recKafa["fasollbest_ueberschr"]) == 1);
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return Parameter;
        }

        /// <summary>
        /// True only when both famodulcc and famodulcc_kiew are nonzero; either flag at 0 gives
        /// false.
        /// </summary>
        bool Refresh_Modul_CC_Kiew()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulcc"])) && Convert.ToBoolean(Convert.ToInt32(_recKafa["famodulcc_kiew"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns fafaprebene upper-cased, so callers can compare it against upper-case values; an
        /// exception gives an empty string.
        /// </summary>
        string Refresh_Sonderpreis_Fassung()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return _recKafa["fafaprebene"].ToString().ToUpper();
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns the famobileinv flag of the company record, true for any nonzero value.
        /// </summary>
        bool Refresh_MobileInventurPPC()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafa["famobileinv"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns the fabetriebsverwaltung flag of the company record, true for any nonzero value.
        /// </summary>
        bool Refresh_Betriebsverwaltung()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToBoolean(Convert.ToInt32(_recKafa["fabetriebsverwaltung"]));
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Any positive fabetriebsart counts here, while Refresh_FilialverwaltungZentrale accepts
        /// only 1; the article-master readers also test for 2. A value of 0 or below gives false.
        /// </summary>
        bool Refresh_Filialverwaltung()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToInt32(_recKafa["fabetriebsart"]) > 0;
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// True only for fabetriebsart 1; for example, 2 gives true in Refresh_Filialverwaltung but
        /// false here.
        /// </summary>
        bool Refresh_FilialverwaltungZentrale()
        {
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                return Convert.ToInt32(_recKafa["fabetriebsart"]) == 1;
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Returns fapbenr of this workstation's record, or 0 when an exception occurs; the Read
        /// status isn't checked.
        /// </summary>
        int Refresh_Betriebszuordnung()
        {
            try
            {
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);

                return Convert.ToInt32(_recKafaP["fapbenr"]);
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return 0;
        }

        /// <summary>
        /// Returns four entries: company name, parsed fadatum, faauswfrueherdatum as raw field
        /// object and faauswfrueherausn text; the defaults are string.Empty, today, 0 and
        /// string.Empty, and they stay in place for entries not reached before an exception.
        /// </summary>
        List<object> Refresh_Auswertungen_FaName_Kassendatum_AuswFrueherNurChef()
        {
            List<object> Parameter = new List<object>() { string.Empty, DateTime.Today, 0, string.Empty };

            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                Parameter[0] = _recKafa["faname"].ToString();
                Parameter[1] = DatumParsen(_recKafa["fadatum"].ToString());
                Parameter[2] = _recKafa["faauswfrueherdatum"];
                Parameter[3] = _recKafa["faauswfrueherausn"].ToString();
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return Parameter;
        }

        /// <summary>
        /// Builds the list by appending, so the order is fixed: company name, fabetriebsverwaltung
        /// as bool, fabetriebsart as int, export flag, fapbenr, A4 flag, SB flag. After an
        /// exception only the entries added before it are present.
        /// </summary>
        List<object> Refresh_BedienerstammParameter()
        {
            List<object> Parameter = new List<object>();

            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                Parameter.Add(_recKafa["faname"].ToString());
                Parameter.Add(Convert.ToBoolean(Convert.ToInt32(_recKafa["fabetriebsverwaltung"])));
                Parameter.Add(Convert.ToInt32(_recKafa["fabetriebsart"]));
                Parameter.Add(Convert.ToInt32(_recKafa["fafilverwexportarwg"]) == 1);

                // Switches to the workstation record; a failure here leaves a list with only the
                // first four company entries.
                _recKafaP["fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);

                Parameter.Add(Convert.ToInt32(_recKafaP["fapbenr"]));
                Parameter.Add(Convert.ToInt32(_recKafaP["fapausgabea4"]) == 1);
                Parameter.Add(Convert.ToInt32(_recKafaP["fapsb"]) == 1);
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return Parameter;
        }

        /// <summary>
        /// Returns exactly 16 entries pre-filled with defaults; only the value 1 counts as true for
        /// the flags, except entry 1, which is true when fainveintragen is 0. Entries 7 and 8 test
        /// fabetriebsart for 1 and 2, and entries 11 to 13 are the integer automatic-EAN settings.
        /// </summary>
        List<object> Refresh_ParameterArtikelstammKAFA()
        {
            List<object> Parameter = new List<object>() { string.Empty, false, false, false, false, false, false, false, false, false, false, 0, 0, 0, false, false };
            try
            {
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                Parameter[0] = _recKafa["faname"].ToString();
                Parameter[1] = Convert.ToInt32(_recKafa["fainveintragen"]) == 0; // Bestandsabspeichern
                Parameter[2] = Convert.ToInt32(_recKafa["famoduletiketten"]) == 1;
                Parameter[3] = Convert.ToInt32(_recKafa["famobileinv"]) == 1;
                Parameter[4] = Convert.ToInt32(_recKafa["fabetriebsverwaltung"]) == 1;
                Parameter[5] = Convert.ToInt32(_recKafa["faartouchprobetrieb"]) == 1;
                Parameter[6] = Convert.ToInt32(_recKafa["fabetriebsverwarbx"]) == 1;
                Parameter[7] = Convert.ToInt32(_recKafa["fabetriebsart"]) == 1;
                Parameter[8] = Convert.ToInt32(_recKafa["fabetriebsart"]) == 2;
                Parameter[9] = Convert.ToInt32(_recKafa["fafilverwexportarwg"]) == 1;
                Parameter[10] = Convert.ToInt32(_recKafa["faautoean"]) == 1;
                Parameter[11] = Convert.ToInt32(_recKafa["faautoeanarnrv"]);
                Parameter[12] = Convert.ToInt32(_recKafa["faautoeanarnrb"]);
                Parameter[13] = Convert.ToInt32(_recKafa["faautoeanpraefix"]);
                Parameter[14] = Convert.ToInt32(_recKafa["fainveingabechef"]) == 1;
                Parameter[15] = Convert.ToInt32(_recKafa["fawebestandaendern"]) == 1;
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            return Parameter;
        }

        /// <summary>
        /// Fills six entries for WSNR from two records; each block is copied only when its read
        /// returns status 0, so a missing record leaves that block at the defaults (0, false,
        /// false, 0, empty, empty).
        /// </summary>
        public List<object> ParameterArtikelstammKAFAP(int WSNR)
        {
            List<object> Parameter = new List<object>() { 0, false, false, 0, string.Empty, string.Empty }; // Zugeordnetes Betriebs, Ausgabe auf A4, SB-Modus, Rezeptnr., Standardbonetikett, Standardbondrucker
            try
            {
                _recKafaP["fapwsnr"] = WSNR;

                if (_recKafaP.Read(Operation.GetEqual) == 0)
                {
                    Parameter[0] = Convert.ToInt32(_recKafaP["fapbenr"]);
                    Parameter[1] = Convert.ToInt32(_recKafaP["fapausgabea4"]) == 1;
                    Parameter[2] = Convert.ToInt32(_recKafaP["fapsb"]) == 1;
                    Parameter[3] = Convert.ToInt32(_recKafaP["faprezeptnr"]);
                }

                // The key has three parts; fixed values 1 and 1 select the first entry of the
                // first block for this workstation.
                _recKafaPbs["fapbswsnr"] = WSNR;
                _recKafaPbs["fapbsnr"] = 1;
                _recKafaPbs["fapbszeilennr"] = 1;

                if (_recKafaPbs.Read(Operation.GetEqual) == 0)
                {
                    Parameter[4] = _recKafaPbs["fapbset"].ToString();
                    // The stored printer value goes through DruckerAliasDruckername before it is
                    // returned.
                    Parameter[5] = DruckerAliasDruckername(_recKafaPbs["fapbsetdrucker"].ToString());
                }
            }
            catch (BtException e)
            {
                log.Show_MessageBox_BtrieveException(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen._kahelp, e, MessageBoxButtons.OK);
            }

            // Returned after any outcome; defaults and filled entries may be mixed when only one
            // read succeeded or an exception occurred.
            return Parameter;
        }

        #endregion
    }
}
