/*
 * Reads settings and permission flags for the surrounding class from BtLib record objects
 * (_recKafa, _recKafaP, _recKafaSt and others) and from Pervasive SQL queries, and returns them as
 * bools, ints, strings or lists whose meaning depends on position. Record-based methods set a key
 * field on a shared record object, read it with GetEqual or walk it with GetGreaterOrEqual and
 * GetNext, and then convert single fields. SQL-based methods put their text in the shared sSQL,
 * run it through the shared cmd, and read the result with the shared dataReader. Because the
 * record objects, cmd, dataReader and retval are class fields, each call overwrites whatever the
 * previous call left in them. Errors are shown through the log message boxes and replaced by a
 * fallback value, such as false, 0, an empty string or the list's initial entries.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using BtLib;
using kalog;

namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// obtains the permissions associated with the article master for the current role (list of bool)
        /// Art.0 Stammdaten F.1.1 Menu Stammdaten -> Artikelstamm
        /// Art.0 Stammdaten F.2.1 Menu Stammdaten -> Artikelstamm -> F7 Neuer Artikel
        /// Art.0 Stammdaten F.3.1 Menu Stammdaten -> Artikelstamm -> F8 Artikel löschen
        /// </summary>
        public List<bool> ParameterArtikelstammKAFAUP(int Passwortebene)
        {
            // The list is created with three false entries before anything can throw, so every
            // return path, including the catch blocks, hands back exactly three flags in the order
            // 1200, 1300, 1310.
            List<bool> xRetlist = new List<bool>();
            xRetlist.Add(false);
            xRetlist.Add(false);
            xRetlist.Add(false);
            try
            {
                // Level 0 is treated as level 1, and level 1 is granted all three rights without a
                // query. For example, input 0 returns [true, true, true].
                if (Passwortebene == 0) Passwortebene = 1;
                if (Passwortebene == 1)
                {
                    xRetlist[0] = true;
                    xRetlist[1] = true;
                    xRetlist[2] = true;
                    return xRetlist;
                }
                // Only levels 2 through 9 reach the database. Negative values and values of 10 or
                // more return the three false defaults.
                if (Passwortebene < 1 || Passwortebene > 9)
                {
                    return xRetlist;
                }

                // The level is concatenated into the column name, so level 3 selects
                // faupberechtigung3. Casting to BIT lets GetBoolean read the value directly. ORDER
                // BY makes row i match index i.
                sSQL = "SELECT CAST(faupberechtigung" + Passwortebene + " AS BIT) "
                     + "FROM kafaupsql "
                     + "WHERE faupsortnr IN (1200, 1300, 1310) "
                     + "ORDER BY faupsortnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                // Exactly three rows are expected. If fewer come back, Read returns false, and the
                // following GetBoolean throws into the general catch. Entries already filled keep
                // their values, and the rest stay false.
                for (int i = 0; i < 3; i++)
                {
                    dataReader.Read();
                    xRetlist[i] = dataReader.GetBoolean(0);
                }
                dataReader.Close();
            }
            catch (PsqlException psqlex)
            {
                // Both catch blocks only report the error and fall through to return the list in
                // whatever state it reached.
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            finally { if (dataReader != null && !dataReader.IsClosed) dataReader.Close(); }
            // The finally block has already closed the reader if an exception left it open.
            return xRetlist;
        }

        /// <summary>
        /// gets the printer name for a printer alias
        /// </summary>
        public string DruckerAliasDruckername(string Alias)
        {
            try
            {
                _recKafaPx[@"fapxwsnr"] = workstationNr;
                _recKafaPx[@"fapxzeilennr"] = 1;
                // A status of 0 means a record was read. Any other status, such as end of file,
                // ends the loop without a match.
                retval = _recKafaPx.Read(Operation.GetGreaterOrEqual);
                // Each record's fapxalias is compared to Alias by exact, case-sensitive string
                // equality. The first match returns its fapxaliasdrucker.
                while (retval == 0)
                {
                    if (_recKafaPx[@"fapxalias"].ToString() == Alias)
                    {
                        return _recKafaPx[@"fapxaliasdrucker"].ToString();
                    }
                    retval = _recKafaPx.Read(Operation.GetNext);
                };
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            // When no record matches, or a read throws, the alias itself is returned. The caller
            // therefore always gets a non-null name, which may be the alias text unchanged.
            return Alias;
        }

        /************************************************************************* 
         * Preisrundung
         *-----------------------------------------------------------------------*
         * 
         * Ermittlung dieser Beträge
         *  kleinster Betrag
         * 
         * aus der Datei KAFAWAE.DAT
         *  
        *************************************************************************/
        void Refresh_Preisrundung()
        {
            try
            {
                // FAWAE is the fixed key of the single record read here. The status returned by
                // Read is not checked before the field is used.
                _recKafaWae[@"fawaekey"] = "FAWAE";
                _recKafaWae.Read(Operation.GetEqual);
                // The stored value uses '.' as its decimal point. It is replaced by sDecSep before
                // double.Parse, which parses with the current culture. For example, if sDecSep is
                // ',', "0.05" becomes "0,05" and parses as 0.05. On any error dblPreisrundung
                // keeps its earlier value.
                dblPreisrundung = double.Parse(_recKafaWae[@"fawaekleinsteszm1"].ToString().Replace(".", sDecSep));
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
        }

        /************************************************************************* 
         * MwSt-Sätze
         *-----------------------------------------------------------------------*
         * 
         * Ermittlung dieser Beträge
         *     fastmwpr1 -                        Steuersatz 1
         *     fastmwpr2 -                        Steuersatz 2
         *     fastmwpr3 -                        Steuersatz 3
         *     fastmwpr4 -                        Steuersatz 4
         * aus der Datei KAFAST.DAT
         *  
        *************************************************************************/
        void Refresh_MwSt_Saetze()
        {
            try
            {
                // The list is reused and cleared rather than replaced, so references held
                // elsewhere see the refreshed rates.
                if (dblListMwSt_Saetze == null)
                    dblListMwSt_Saetze = new List<double>();
                else
                    dblListMwSt_Saetze.Clear();

                // All four rates come from the single record with key FAST, and are added in
                // order, so index 0 holds fastmwpr1 and index 3 holds fastmwpr4.
                _recKafaSt[@"fastkey"] = "FAST";
                _recKafaSt.Read(Operation.GetEqual);
                // Each rate goes through the same '.'-to-sDecSep replacement as the rounding
                // amount. If one parse fails, the list keeps only the rates added before it.
                dblListMwSt_Saetze.Add(double.Parse(_recKafaSt[@"fastmwpr1"].ToString().Replace(".", sDecSep)));
                dblListMwSt_Saetze.Add(double.Parse(_recKafaSt[@"fastmwpr2"].ToString().Replace(".", sDecSep)));
                dblListMwSt_Saetze.Add(double.Parse(_recKafaSt[@"fastmwpr3"].ToString().Replace(".", sDecSep)));
                dblListMwSt_Saetze.Add(double.Parse(_recKafaSt[@"fastmwpr4"].ToString().Replace(".", sDecSep)));
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Startnummer der "echten" Tische (also max. Zahl für Sammeltisch = 9999)
        /// </summary>
        int Refresh_SammeltischAb()
        {
            try
            {
                // The value of faersterstischkartei from the FA record is returned as is. A thrown
                // error yields 0, which callers cannot tell apart from a stored 0.
                _recKafa[@"fakey"] = "FA";                                      
                _recKafa.Read(Operation.GetEqual);
                return Convert.ToInt32(_recKafa[@"faersterstischkartei"]);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                // Both catch blocks return 0 after showing the message.
                return 0;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return 0;
            }
        }

        /// <summary>
        /// Zusatzmodule Ordercard und Galvonia-NFC Einstellungen
        /// list
        ///     [0] bool:      Ordercard Modul freigeschalten
        ///     [1] bool:      Ordercard an diesem Arbeitsplatz aktiviert
        ///     [2] int:       Ordercard Artikel
        ///     [3] bool:      Galvonia NFC Modul freigeschalten
        ///     [4] bool:      Galvonia NFC an diesem Arbeitsplatz aktiviert
        ///     [5] int:       Galvonia NFC Artikel
        ///     [6] bool:      Galvonia NFC Nummer
        ///     [7] int:       Chip Com Schnittstelle
        ///     [8] int:       Baudrate der Com Schnittstelle
        /// </summary>
        private List<object> Refresh_OrdercardGalvoniaNFCSettings()
        {
            // Nine defaults are added up front, so every index listed in the summary exists even
            // when the reads fail. Callers must cast each entry according to its index.
            List<object> xRetlist = new List<object>();
            xRetlist.Add(false);
            xRetlist.Add(false);
            xRetlist.Add(0);
            xRetlist.Add(false);
            xRetlist.Add(false);
            xRetlist.Add(false);
            xRetlist.Add(0);
            xRetlist.Add(0);
            xRetlist.Add(0);
            try
            {
                _recKafa[@"fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // A module counts as enabled only when famodulchip is 1 and the module's own flag
                // is also 1. For example, famodulchip = 0 with famodulchip_orderc = 1 gives false.
                xRetlist[0] = Convert.ToInt32(_recKafa[@"famodulchip"]) == 1 && Convert.ToInt32(_recKafa[@"famodulchip_orderc"]) == 1;
                xRetlist[3] = Convert.ToInt32(_recKafa[@"famodulchip"]) == 1 && Convert.ToInt32(_recKafa[@"famodulchip_om_nfc"]) == 1;

                // The workstation record is looked up by workstationNr. The activation flags
                // depend on which value its single fapchip field holds: 9 sets index 1 and 12 sets
                // index 4, so at most one of the two can be true.
                _recKafaP[@"fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);
                // Index 1 only says whether this workstation has fapchip set to 9. It is not
                // combined with the module flag at index 0, so callers have to check both.
                xRetlist[1] = (Convert.ToInt32(_recKafaP[@"fapchip"]) == 9);
                xRetlist[2] = Convert.ToInt32(_recKafaP[@"fapchipordercardart"]);
                xRetlist[4] = (Convert.ToInt32(_recKafaP[@"fapchip"]) == 12);
                xRetlist[5] = Convert.ToInt32(_recKafaP[@"fapchip_om_nfc_art"]);
                // fapchip_om_nfc_num is turned into a bool: 1 gives true, and any other value
                // gives false.
                xRetlist[6] = Convert.ToInt32(_recKafaP[@"fapchip_om_nfc_num"]) == 1;
                xRetlist[7] = Convert.ToInt32(_recKafaP[@"fapchipcom"]);
                // The COM number just stored at index 7 is used as the line number in the key of
                // the COM-settings record. Index 7 therefore has to be filled before this lookup.
                _recKafaPcom[@"fapcomwsnr"] = workstationNr;
                _recKafaPcom[@"fapcomzeilennr"] = xRetlist[7];
                _recKafaPcom.Read(Operation.GetEqual);
                // If reading the COM record throws, the baud rate stays 0 while indices 0 to 7
                // keep the values already read.
                xRetlist[8] = Convert.ToInt32(_recKafaPcom[@"fapcombaud"]);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            // On any exception the list still holds every value set before the failing line, with
            // defaults for the rest.
            return xRetlist;
        }

        /// <summary>
        /// Zusatzmodule QuickACR Einstellungen
        /// list
        ///     [0] bool:      Quick ACR Modul freigeschalten
        ///     [1] bool:      Quick ACR aktiviert
        /// </summary>
        private List<bool> Refresh_Chip_QuickACR()
        {
            // Two false defaults guarantee a two-entry result on every path.
            List<bool> xRetlist = new List<bool>();
            xRetlist.Add(false);
            xRetlist.Add(false);
            try
            {
                _recKafa[@"fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // Unlike the Ordercard and Galvonia NFC flags, this module flag is not combined
                // with famodulchip.
                xRetlist[0] = Convert.ToInt32(_recKafa[@"famodulchip_quickacr"]) == 1;
                // Index 1 reads the same fapchip field of the workstation record as the Ordercard
                // and NFC settings, and is true only for value 11.
                _recKafaP[@"fapwsnr"] = workstationNr;
                _recKafaP.Read(Operation.GetEqual);
                xRetlist[1] = (Convert.ToInt32(_recKafaP[@"fapchip"]) == 11);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            return xRetlist;
        }

        /// <summary>
        /// Wawi-Necta
        /// </summary>
        private bool Refresh_WawiNecta()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";
                // Unlike most of the reads in this file, the status of Read is checked here. A
                // missing FA record gives false, and so does any value other than 1 in either
                // famodulwawinecta or fawawi.
                if (_recKafa.Read(Operation.GetEqual) == 0 &&
                    Convert.ToInt32(_recKafa[@"famodulwawinecta"]) == 1 &&
                    Convert.ToInt32(_recKafa[@"fawawi"]) == 1)
                    return true;
                else
                    return false;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        private string Refresh_PfadFibu()
        {
            string Pfad = string.Empty;
            try
            {
                // The path is taken from falwfibu of the record with key FALW. The value is used
                // as stored, apart from the trailing separator added below.
                _recKafaLw[@"falwkey"] = "FALW";
                _recKafaLw.Read(Operation.GetEqual);
                Pfad = _recKafaLw[@"falwfibu"].ToString();
                // A backslash is appended so callers can append a file name directly. For example,
                // "fibu" becomes "fibu\" and "fibu\" stays unchanged. An empty path stays empty,
                // and errors also return empty.
                if (Pfad != string.Empty && !Pfad.EndsWith("\\")) Pfad += "\\";
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            return Pfad;
        }

        /// <summary>
        /// Etikettendruck
        /// </summary>
        private void Refresh_EtikettenDruck()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // The field goes through Int64 and then Boolean, so any non-zero value, such as 2,
                // sets bEtikettenDruck to true. On an error the field keeps its previous value.
                bEtikettenDruck = Convert.ToBoolean(Convert.ToInt64(_recKafa[@"famoduletiketten"]));
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Task_3481 kassa8->kassa9 Synchro
        /// </summary>
        private bool Refresh_Hotelverbund()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";                                      
                _recKafa.Read(Operation.GetEqual);
                // Any positive fahotel value counts. The values 2 and 14 that the other hotel
                // checks test for therefore also make this method return true.
                return (Convert.ToInt32(_recKafa[@"fahotel"]) > 0);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Hotelverbund Komfort IM_HS3 / EDV_HS3
        /// </summary>
        private bool Refresh_Hotelverbund_HS3_Komfort()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // Only the exact value 14 returns true. Any other value, including other positive
                // values that Refresh_Hotelverbund accepts, returns false.
                return (Convert.ToInt32(_recKafa[@"fahotel"]) == 14);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        ///     IfBelegabgleich
        ///             PseudozimmerV und PseudozimmerB
        /// </summary>
        private List<int> Refresh_HotelPseudozimmer()
        {
            List<int> xRetlist = new List<int>();
            try
            {
                // The scan starts at line number 1 and walks every following record with GetNext
                // until a read returns a non-zero status.
                _recKafaX[@"faxzeilennr"] = 1;
                retval = _recKafaX.Read(Operation.GetGreaterOrEqual);
                while (retval == 0)
                {
                    // A record is skipped only when both numbers are 0. Otherwise both are
                    // appended as a pair, even if one of them is 0.
                    if (Convert.ToInt32(_recKafaX[@"faxpseudozimmerv"]) != 0 || Convert.ToInt32(_recKafaX[@"faxpseudozimmerb"]) != 0)
                    {
                        xRetlist.Add(Convert.ToInt32(_recKafaX[@"faxpseudozimmerv"]));
                        xRetlist.Add(Convert.ToInt32(_recKafaX[@"faxpseudozimmerb"]));
                    }
                    retval = _recKafaX.Read(Operation.GetNext);
                }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            // The list always has even length, with pairs at 2k and 2k+1 in the order v, b. For
            // example, records (0,0), (101,0) and (0,205) give [101, 0, 0, 205]. It is empty when
            // no record qualifies, and partial if a read throws mid-scan.
            return xRetlist;
        }

        /// <summary>
        /// Fidelio Hotel-Verbundsystem
        /// </summary>
        private List<bool> Refresh_HotelverbundFidelioUndVerbuchungHotel()
        {
            List<bool> xRetlist = new List<bool>();
            xRetlist.Add(false);
            xRetlist.Add(false);
            try
            {
                _recKafa[@"fakey"] = "FA";                                      
                _recKafa.Read(Operation.GetEqual);
                // Index 0 is true only for fahotel value 2.
                xRetlist[0] = Convert.ToInt32(_recKafa[@"fahotel"]) == 2;
                // Index 1 is read independently of index 0, so it can be true even when fahotel is
                // not 2.
                xRetlist[1] = Convert.ToInt32(_recKafa[@"fafidelioverbuchenrg"]) == 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            return xRetlist;
        }

        /// <summary>
        /// Geld-Gutscheine INCERT
        /// </summary>
        private bool Refresh_Modul_GS_Incert()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";                                      
                _recKafa.Read(Operation.GetEqual);
                return Convert.ToInt32(_recKafa[@"famodulgsincert"]) == 1;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Tischplan Zimmeruebersicht
        /// </summary>
        private bool Refresh_TischplanZimmeruebersicht()
        {
            try
            {
                // The workstation record is read only when Refresh_Hotelverbund, which reads the
                // FA record again, reports a positive fahotel. Otherwise the method returns false
                // without reading.
                if (Refresh_Hotelverbund())
                {
                    _recKafaP[@"fapwsnr"] = workstationNr;
                    _recKafaP.Read(Operation.GetEqual);
                    // Any positive faptiplanzi value of this workstation's record enables the
                    // overview.
                    return Convert.ToInt32(_recKafaP[@"faptiplanzi"]) > 0;
                }
                else
                    return false;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Tischplan Stammgaeste Sortierung (beim Komfortabgleich für Galvonia)
        /// </summary>
        private int Refresh_TischplanStammgaesteSort()
        {
            try
            {
                _recKafa[@"fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // The stored fagasort value is returned unchanged, and 0 on any error.
                return Convert.ToInt32(_recKafa[@"fagasort"]);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return 0;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return 0;
            }
        }

        /// <summary>
        ///     falsch - wenn vor Tagesabschluss schon Echt-Tische (ausser Sammeltisch 9999) mit nicht-NULL-Werten vorhanden sind
        ///     richtig - sonst; ebenso bei der Meldung -4987 invalid column name
        /// </summary>
        private bool Refresh_TischeAbgerechnetAusserSammelt()
        {
            try
            {
                // Tables other than 9999 are selected here. Refresh_SammelTischeAbgerechnet
                // selects only 9999, so between them the two queries cover every row.
                sSQL = "SELECT ketisqlke FROM kaketisql WHERE ketisqlke <> 9999";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                // Only the first returned row is checked. The result is true when there is no
                // row or its value is NULL.
                return (!dataReader.Read() || dataReader.GetValue(0) == DBNull.Value);
            }
            catch(PsqlException psqlex)
            {
                // Error -4987 is reported as an invalid column name. It is treated as nothing
                // booked, so the method returns true without showing a message. Every other SQL
                // error shows a message and returns false.
                if (psqlex.Number == -4987)
                {
                    return true;
                }
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                // The shared dataReader is closed whichever path was taken, including the early
                // return inside try.
                dataReader.Close();
            }
        }

        /// <summary>
        ///     falsch - wenn vor Tagesabschluss schon Sammeltische mit nicht-NULL-Werten vorhanden sind
        ///     richtig - sonst; ebenso bei der Meldung -4987 invalid column name
        /// </summary>
        private bool Refresh_SammelTischeAbgerechnet()
        {
            try
            {
                // The same check as the previous method, restricted to table 9999. It returns true
                // when there is no row or the first row's value is NULL, and on error -4987.
                sSQL = "SELECT ketisqlke FROM kaketisql WHERE ketisqlke = 9999";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                return (!dataReader.Read() || dataReader.GetValue(0) == DBNull.Value);
            }
            catch (PsqlException psqlex)
            {
                // As in the previous method, -4987 counts as nothing booked and no message is
                // shown.
                if (psqlex.Number == -4987)
                {
                    return true;
                }
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                dataReader.Close();
            }
        }

        /// <summary>
        ///     true  - wenn für das Kassendatum bereits ein Eintrag in zenlavio vorhanden ist
        ///     false - noch nicht bonitert, normaler Tagesabschluss-Ablauf
        /// </summary>
        private bool Refresh_HeuteBereitsBoniert()
        {
            try
            {
                // The value from Refresh_Kassendatum is concatenated into the SQL text as is, not
                // passed as a parameter. The clearing of the parameters below only removes
                // leftovers from earlier commands.
                sSQL = "SELECT prdatum FROM zenlavio WHERE prdatum = " + Refresh_Kassendatum();
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                dataReader.Read();
                // HasRows is true as soon as the query returned at least one row for that date,
                // whatever its content. Any SQL error, including -4987, returns false here, which
                // is the normal path of the day-end close.
                if (dataReader.HasRows)
                    return true;
                else
                    return false;
            }
            catch (PsqlException psqlex)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                dataReader.Close();
            }
        }

        /// <summary>
        ///     true  - wenn heute bereits die Rechnungszählung gemacht wurde
        ///     false - noch nicht gemacht, normaler Tagesabschluss-Ablauf
        /// </summary>
        private bool Refresh_HeuteBereitsRgAbgeschlossen()
        {
            try
            {
                // Same pattern as the previous method, applied to rzdatum in karzsql: one or more
                // rows for the date returns true, and no row or any error returns false.
                sSQL = "SELECT rzdatum FROM karzsql WHERE rzdatum = " + Refresh_Kassendatum();
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                dataReader = cmd.ExecuteReader();
                dataReader.Read();
                if (dataReader.HasRows)
                    return true;
                else
                    return false;
            }
            catch (PsqlException psqlex)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                dataReader.Close();
            }
        }

        /// <summary>
        /// Testen ob der aktuelle Benutzer die Berechtigung für Schankzuordnungen im Artikelstamm hat
        /// </summary>
        public bool StammdatenArtikelSchankzuordnungen_erlaubt(int Passwortebene)
        {
            try
            {
                // The same level rule as in ParameterArtikelstammKAFAUP applies: 0 is treated as
                // 1, level 1 is always allowed, and levels outside 1 to 9 are refused without a
                // query.
                if (Passwortebene == 0) Passwortebene = 1;
                if (Passwortebene == 1)
                {
                    return true;
                }
                else if (Passwortebene < 1 || Passwortebene > 9)
                {
                    return false;
                }
                else
                {
                    // Only the row for 1310 is read, which is the same row that fills index 2 of
                    // ParameterArtikelstammKAFAUP. For example, level 4 reads faupberechtigung4.
                    sSQL = "SELECT CAST(faupberechtigung" + Passwortebene + " AS BIT) "
                         + "FROM kafaupsql "
                         + "WHERE faupsortnr = 1310";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    dataReader = cmd.ExecuteReader();
                    dataReader.Read();
                    // A missing row or a NULL value counts as not allowed.
                    if (dataReader.HasRows && !dataReader.IsDBNull(0))
                    {
                        return dataReader.GetBoolean(0);
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (PsqlException psqlex)
            {
                log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kahelp, psqlex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            finally
            {
                dataReader.Close();
            }
        }

        /// <summary>
        /// Task_3482: MwSt-Flag für interne Konten (MwSt muss abgezogen werden, d. h. im Flag steht 0, wenn ein 0%-Steuersatz definiert ist.
        /// </summary>
        public bool InternesKontoHatMwSt(int iSonderTischNr)
        {
            try
            {
                string InternerKontoKuerzel;
                
                // Each table number maps to a two-letter code that forms part of a field name in
                // the FAST record. 995 and 997 have no entry and fall to the default.
                switch (iSonderTischNr)
                {
                    case 990: InternerKontoKuerzel = "vw"; break;
                    case 991: InternerKontoKuerzel = "bs"; break;
                    case 992: InternerKontoKuerzel = "pe"; break;
                    case 993: InternerKontoKuerzel = "ev"; break;
                    case 994: InternerKontoKuerzel = "br"; break;
                    case 996: InternerKontoKuerzel = "ku"; break;
                    case 998: InternerKontoKuerzel = "ai"; break;
                    case 999: InternerKontoKuerzel = "sc"; break;
                    default: InternerKontoKuerzel = string.Empty; break;
                }
                // Unmapped table numbers return false without reading the record.
                if (InternerKontoKuerzel == string.Empty)
                    return false;

                _recKafaSt[@"fastkey"] = "FAST";
                _recKafaSt.Read(Operation.GetEqual);
                // The field name is built at run time. For example, table 992 reads "fastpemw".
                // Only the value 1 counts as true.
                return (Convert.ToInt32(_recKafaSt["fast" + InternerKontoKuerzel + "mw"]) == 1);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// Task_4605: MwSt- und BedEntgelt-Flags für interne Konten (MwSt muss abgezogen werden, d. h. im Flag steht 0, wenn ein 0%-Steuersatz definiert ist.
        /// </summary>
        public List<bool> InterneKontenMwSt_BedEntgelt()
        {
            List<bool> xRetList = new List<bool>(); 

            // Thirteen false defaults are added, so the list always has thirteen entries. If
            // reading the record fails, the flags not yet set stay false.
            for (int l = 0; l < 13; l++)
            {     
                xRetList.Add(false);
            }

            try
            {
                _recKafaSt[@"fastkey"] = "FAST";
                _recKafaSt.Read(Operation.GetEqual);
                // Fixed order: 0 vw-mw; 1 and 2 bs mw and bd; 3 and 4 pe mw and bd; 5 and 6 ev mw
                // and bd; 7 br-mw; 8 and 9 ku mw and bd; 10 and 11 ai mw and bd; 12 sc-mw. Only
                // the value 1 counts as true.
                xRetList[0] = (Convert.ToInt32(_recKafaSt["fastvwmw"]) == 1);   //Versorgungskto
                xRetList[1] = (Convert.ToInt32(_recKafaSt["fastbsmw"]) == 1);
                xRetList[2] = (Convert.ToInt32(_recKafaSt["fastbsbd"]) == 1);
                xRetList[3] = (Convert.ToInt32(_recKafaSt["fastpemw"]) == 1);
                xRetList[4] = (Convert.ToInt32(_recKafaSt["fastpebd"]) == 1);
                xRetList[5] = (Convert.ToInt32(_recKafaSt["fastevmw"]) == 1);
                xRetList[6] = (Convert.ToInt32(_recKafaSt["fastevbd"]) == 1);
                xRetList[7] = (Convert.ToInt32(_recKafaSt["fastbrmw"]) == 1);
                xRetList[8] = (Convert.ToInt32(_recKafaSt["fastkumw"]) == 1);
                xRetList[9] = (Convert.ToInt32(_recKafaSt["fastkubd"]) == 1);
                xRetList[10] = (Convert.ToInt32(_recKafaSt["fastaimw"]) == 1);
                xRetList[11] = (Convert.ToInt32(_recKafaSt["fastaibd"]) == 1);
                xRetList[12] = (Convert.ToInt32(_recKafaSt["fastscmw"]) == 1);   //Schnittstellenkonto
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
            }
            return xRetList;
        }

        /// <summary>
        /// Task_3482: BedEntgelt-Flag für interne Konten (Bedienungsentgelt für Raumbuchung verlangen)
        /// </summary>
        public bool InternesKontoHatBedEntgelt(int iSonderTischNr)
        {
            try
            {
                string InternerKontoKuerzel;

                // Only five tables have a service-charge flag. 990, 994 and 999 have an mw flag in
                // InternesKontoHatMwSt but none here, so they return false like any other unmapped
                // number.
                switch (iSonderTischNr)
                {
                    case 991: InternerKontoKuerzel = "bs"; break;
                    case 992: InternerKontoKuerzel = "pe"; break;
                    case 993: InternerKontoKuerzel = "ev"; break;
                    case 996: InternerKontoKuerzel = "ku"; break;
                    case 998: InternerKontoKuerzel = "ai"; break;
                    default: InternerKontoKuerzel = string.Empty; break;
                }
                if (InternerKontoKuerzel == string.Empty)
                    return false;

                _recKafaSt[@"fastkey"] = "FAST";
                _recKafaSt.Read(Operation.GetEqual);
                // Here any non-zero value counts as true. The mw check in InternesKontoHatMwSt
                // accepts only 1. For example, table 996 with fastkubd = 2 returns true.
                if (Convert.ToInt32(_recKafaSt["fast" + InternerKontoKuerzel + "bd"]) == 0)
                    return false;
                else
                    return true;
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp, ex, MessageBoxButtons.OK);
                return false;
            }
        }

        /// <summary>
        /// liefert den Aenderungs-Zeitstempel der Tischplanliste
        /// </summary>
        public string TischplanAenderungGUID
        {
            get
            {
                // Nothing is cached: every read of the property calls
                // Refresh_TischplanAenderungGUID again, so two reads in a row can return different
                // values.
                return Refresh_TischplanAenderungGUID();
            }
        }
    }
}
