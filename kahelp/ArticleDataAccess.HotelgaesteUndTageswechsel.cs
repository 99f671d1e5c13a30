/*
 * Looks up guests and reads or updates a settings record through the shared BtLib record objects
 * _recKazi and _recKafa. ReservierungHotelgaesteInfo matches each semicolon-separated guest number
 * against _recKazi and builds one result row per number. Refresh_GutscheinGueltigAnzahlTage and
 * Tageswechsel both position _recKafa on the "FA" key: the first reads a day count and the second
 * writes a new date. BtLib and other exceptions are shown through the log's message box methods
 * and turned into a default return value.
 */
using System;
using System.Windows.Forms;
using BtLib;
using kalog;
using Stimulsoft.Report;
using Stimulsoft.Report.Export;
using System.Drawing.Printing;
using System.Data.SqlClient;

namespace kahelp
{
    public partial class clsKahelp
    {

        //********************************************************
        //* Reservierung_Hotelgaeste_Info
        //*
        //********************************************************
        public object[,] ReservierungHotelgaesteInfo(string ZiGastnummern)
        {
            // An empty 0x0 array is returned if splitting fails, while a later exception returns
            // the rows filled so far.
            object[,] result = new object[0, 0];

            string[] GastArray;
            try
            {
                try
                {
                    // A null input throws here and yields the empty result; "101; 205" gives two
                    // entries that are trimmed below.
                    GastArray = ZiGastnummern.Split(';');
                }
                catch
                {
                    return result;
                }

                // One row per entry with five columns: zizinr as int, ziname, the ziabr value
                // parsed by DatumParsen, guest category and the trimmed input number.
                result = new object[GastArray.Length, 5];

                bool bgefunden;
                int retval;

                for (int i1 = 0; i1 < GastArray.Length; i1++)
                {
                    GastArray[i1] = GastArray[i1].Trim();

                    bgefunden = false;
                    // Every guest restarts the scan from the first record, so the work is guests
                    // times records, and only the first record whose ziganr equals the trimmed
                    // number is used.
                    retval = _recKazi.Read(Operation.GetFirst);
                    while (retval == 0)
                    {
                        if (_recKazi["ziganr"].ToString() == GastArray[i1])
                        {
                            result[i1, 0] = Convert.ToInt32(_recKazi["zizinr"]);
                            result[i1, 1] = _recKazi["ziname"].ToString();
                            result[i1, 2] = DatumParsen(_recKazi["ziabr"].ToString());
                            // Names ending in "/S", "/SK" or "/SB" count as "REHA/Kurgast", all
                            // others as "Privatgast".
                            result[i1, 3] = _recKazi["ziname"].ToString().EndsWith("/S")
                                || _recKazi["ziname"].ToString().EndsWith("/SK")
                                || _recKazi["ziname"].ToString().EndsWith("/SB")
                                ? "REHA/Kurgast" : "Privatgast";
                            bgefunden = true;
                            break;
                        }
                        retval = _recKazi.Read(Operation.GetNext);
                    }
                    // Unmatched numbers get 0, a message text, DateTime.MinValue and an empty
                    // category, so callers can detect them by a 0 in column 0.
                    if (!bgefunden)
                    {
                        result[i1, 0] = 0;
                        result[i1, 1] = "Hotelgast nicht gefunden";
                        result[i1, 2] = DateTime.MinValue;
                        result[i1, 3] = string.Empty;
                    }
                    // Set for found and missing rows alike, so each row can be tied back to its
                    // input.
                    result[i1, 4] = GastArray[i1];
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

            return result;
        }

        //********************************************************
        //* Refresh_GutscheinGueltigAnzahlTage()
        //*
        //********************************************************
        private int Refresh_GutscheinGueltigAnzahlTage()
        {

            int retval;

            try
            {
                // Positions on the record keyed "FA" and takes the day count from its
                // fagsgueltiganztage field.
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);

                retval = Convert.ToInt32(_recKafa["fagsgueltiganztage"]);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp , ex, MessageBoxButtons.OK);
                // Any error yields a count of 0 after the message box.
                retval = 0;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp , ex, MessageBoxButtons.OK);
                retval = 0;
            }

            return retval;
        }

        //********************************************************
        //* WS_Directory(String WSNR)
        //*
        //********************************************************
        public String WS_Directory(String WSNR)
        {
            // With base D:\Data and WSNR "3" this yields D:\Data\WS3; externalFap chooses between
            // the two base directories and WSNR is appended as given.
            return (externalFap ? sWorkingDirectoryEX : sWorkingDirectory) + "\\WS" + WSNR;
        }

        //********************************************************
        //* Tageswechsel(DateTime DatumNeu)
        //*
        //********************************************************
        public bool Tageswechsel(DateTime DatumNeu, uint ErrorMessageBoxTimeout)
        {
            try
            {
                log.Logfiles_write(clsKalog.enumTabellen.kafa , "Tagesabschluss. Neues Datum: " + DatumNeu.ToString("dd.MM.yyyy"), clsKalog.enumLogModus.Normal);
                _recKafa["fakey"] = "FA";
                _recKafa.Read(Operation.GetEqual);
                // The new date is stored as six characters in yyMMdd form, a two-digit year
                // followed by month and day.
                _recKafa["fadatum"] = DatumNeu.ToString("yyMMdd");
                // Only an Update status of 0 counts as success, and any other status is logged and
                // returns false.
                if (_recKafa.Write(Operation.Update) == 0)
                {
                    return true;
                }
                else
                {
                    log.Logfiles_write(clsKalog.enumTabellen.kafa , "Tagesabschluss fehlgeschlagen", clsKalog.enumLogModus.Normal);
                    return false;
                }
            }
            catch (BtLib.Exception ex)
            {
                // ErrorMessageBoxTimeout is passed on to the message box call in both catch
                // branches.
                log.Show_MessageBox_BtrieveException(clsKalog.enumTabellen.kahelp , ex, MessageBoxButtons.OK, ErrorMessageBoxTimeout);
                return false;
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(clsKalog.enumTabellen.kahelp , ex, MessageBoxButtons.OK, ErrorMessageBoxTimeout);
                return false;
            }
        }
    }
}
