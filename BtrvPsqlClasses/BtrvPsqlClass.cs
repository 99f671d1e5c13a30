/*
 * Reads single records from Btrieve/Pervasive tables through one shared clsSqlHandler that
 * Initialize stores and every other method uses. GetTblKafa and GetTblkaar open a table file under
 * the handler's DataPath themselves, read by key0 and close it again. The methods in GlobalTables
 * instead take a Record from the handler's BtrvRec collection, select index 0, fill the key
 * fields, read with EqualKeyField and wrap a hit in a table-specific class. Initialize must run
 * first, and the lookups report a missing record and a failure alike, as null or an empty string.
 */
using System;
using kahelp;
using VeltaTo;
using BtLib;
using DorraVo;

namespace BtrvPsqlClasses
{
    public static class BtrvPsqlClass
    {
        /// <summary>
        /// Null until Initialize runs; a lookup made before then throws a NullReferenceException,
        /// which every method except GetTblkaar catches and turns into null or an empty string.
        /// </summary>
        private static clsSqlHandler _sqlhandler;

        /// <summary>
        /// Initialisierung initialize
        /// </summary>
        /// <param name="sqlhandler">Btrv-Psql-verbindung</param>
        public static void Initialize(clsSqlHandler sqlhandler)
        {
            // A later call replaces the handler for every following read of the class.
            _sqlhandler = sqlhandler;
        }

        /// <summary>
        /// Returns the fadatum field of the first record in key0 order as text, or an empty string
        /// when the table has no record, the read status is not 0 or anything throws.
        /// </summary>
        public static string GetTblKafa()
        {
            BtrieveFile3 tbl = null;
            try
            {
                // Created inside the try, so a failing constructor also yields an empty string,
                // and finally skips the close because tbl is still null.
                tbl = new BtrieveFile3(_sqlhandler.DataPath, true);
                tbl.btrOpen((VeltaTo.BtrieveFile3.OpenModes)(-64));
                short retCode;
                // Only status 0 counts as a hit; every other Btrieve status gives the empty
                // string.
                retCode = tbl.btrGetFirst(BtrieveFile3.KeyName.key0);
                if (retCode == 0)
                {
                    return tbl.fldfadatum.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (Exception ex)
            {
                return string.Empty;
            }
            finally
            {
                // The table is closed after every read, whether it succeeded, failed or threw.
                if (tbl != null) tbl.btrClose();
            }
        }

        /// <summary>
        /// Scans the article table from key arnr 3 upward, joins number, description and price of
        /// each record into a local string and measures the elapsed seconds; nothing is returned or
        /// stored.
        /// </summary>
        public static void GetTblkaar()
        {
            // Created before the try, so a failing constructor or a null handler throws straight
            // to the caller without btrClose.
            VeltaTo.ArticleTable tbl = new ArticleTable(_sqlhandler.DataPath, true);
            DateTime t1 = DateTime.Now;
            try
            {
                tbl.btrOpen((VeltaTo.ArticleTable.OpenModes)(-64));
                // The key buffer is set before the search, so btrGetGreaterThanOrEqual lands on
                // the first record with arnr >= 3; with keys 1, 2, 5 and 8 it starts at 5.
                tbl.Keys.idx00_key0.sgm00_arnr = 3; 
                short retCode;
                retCode = tbl.btrGetGreaterThanOrEqual(ArticleTable.KeyName.key0);
                while (retCode == 0)
                {
                    // Each pass moves to the next record before reading fields, and the loop ends
                    // at the next check after a read returns a nonzero status.
                    retCode = tbl.btrGetNext(ArticleTable.KeyName.key0);
                    string arnr = tbl.fldarnr.ToString();
                    string arbez = tbl.fldarbez;
                    string arpreis0erl = tbl.fldarpreis0erl.ToString();
                    string retval = arnr + " " + arbez + " " + arpreis0erl;
                }
                tbl.btrClose();
                TimeSpan ts = DateTime.Now - t1;
                double t = ts.TotalSeconds;
            }
            catch (Exception ex)
            {
                // The table is closed before rethrowing, and throw; keeps the original stack
                // trace.
                tbl.btrClose();
                throw;
            }

        }

        #region GlobalTables

        /// <summary>
        /// holt kaanr-daten
        /// </summary>
        /// <returns>kaanr-daten (klasse)</returns>
        public static clskafanrsql GetKafanr()
        {
            try
            {
                // Takes the Record for table kafanr from the handler, selects index 0 and puts the
                // fixed key text into fanrkey; status 0 from the EqualKeyField read becomes a
                // clskafanrsql, while any other status or any exception yields null, so the caller
                // cannot tell a missing record from a failure.
                Record fanrRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafanr];
                fanrRec.IndexNumber = 0;
                fanrRec["fanrkey"] = "FANR";
                if (fanrRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafanrsql(fanrRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaalw-daten
        /// </summary>
        /// <returns>kaalw-daten (klasse)</returns>
        public static clskafalwsql GetKafalw()
        {
            try
            {
                // Same lookup as GetKafanr, on table kafalw with key field falwkey.
                Record falwRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafalw];
                falwRec.IndexNumber = 0;
                falwRec["falwkey"] = "FALW";
                if (falwRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafalwsql(falwRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaawae-daten
        /// </summary>
        /// <returns>kaawae-daten (klasse)</returns>
        public static clskafawaesql GetKafaWae()
        {
            try
            {
                // Same lookup on table kafawae, key field fawaekey.
                Record fawaeRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafawae];
                fawaeRec.IndexNumber = 0;
                fawaeRec["fawaekey"] = "FAWAE";
                if (fawaeRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafawaesql(fawaeRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkt-daten
        /// </summary>
        /// <returns>kaafkt-daten (klasse)</returns>
        public static clskafasql GetKafa()
        {
            try
            {
                // Same lookup on table kafa; the key field fakey gets the fixed text.
                Record faRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafa];
                faRec.IndexNumber = 0;
                faRec["fakey"] = "FA";
                if (faRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafasql(faRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkt-daten
        /// </summary>
        /// <returns>kaafkt-daten (klasse)</returns>
        public static clskafaxsql GetKafaX(int zeile)
        {
            try
            {
                Record faxRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafax];
                faxRec.IndexNumber = 0;
                // Here the key is the caller's zeile rather than fixed text, so each number
                // selects its own kafax record; a number with no record gives null.
                faxRec["faxzeilennr"] = zeile;
                if (faxRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafaxsql(faxRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaast-daten
        /// </summary>
        /// <returns>kaast-daten (klasse)</returns>
        public static clskafastsql GetKafaSt()
        {
            try
            {
                Record fastRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafast];
                fastRec.IndexNumber = 0;
                fastRec["fastkey"] = "FAST";
                if (fastRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafastsql(fastRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkp-daten
        /// </summary>
        /// <returns>kaafkp-daten (klasse)</returns>
        public static clskafapsql GetKafaP(int wsnr)
        {
            try
            {
                // Table kafkp, keyed by the wsnr passed in.
                Record fapRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafkp];
                fapRec.IndexNumber = 0;
                fapRec["fapwsnr"] = wsnr;
                if (fapRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafapsql(fapRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkpx-daten
        /// </summary>
        /// <returns>kaafkpx-daten (klasse)</returns>
        public static clskafapxsql GetKafaPx(int wsnr, int zeile)
        {
            try
            {
                Record fapxRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafkpx];
                fapxRec.IndexNumber = 0;
                // Both values are set into the Record before the single EqualKeyField read on
                // index 0.
                fapxRec["fapxwsnr"] = wsnr;
                fapxRec["fapxzeilennr"] = zeile;
                if (fapxRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafapxsql(fapxRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkpbsx-daten
        /// </summary>
        /// <returns>kaafkpbsx-daten (klasse)</returns>
        public static clskafapbssql GetKafaPbs(int wsnr, int nummer, int zeile)
        {
            try
            {
                Record fapbsRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafkpbs];
                fapbsRec.IndexNumber = 0;
                // Three key fields, wsnr, nummer and zeile, are set before the read; a failed or
                // missing lookup still yields null.
                fapbsRec["fapbswsnr"] = wsnr;
                fapbsRec["fapbsnr"] = nummer;
                fapbsRec["fapbszeilennr"] = zeile;
                if (fapbsRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafapbssql(fapbsRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkfcom-daten
        /// </summary>
        /// <returns>kaafkfcom-daten (klasse)</returns>
        public static clskafapcomsql GetKafaPcom(int wsnr, int zeile)
        {
            try
            {
                Record fapcomRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafkpcom];
                fapcomRec.IndexNumber = 0;
                // Same two-field lookup as GetKafaPx, on table kafkpcom.
                fapcomRec["fapcomwsnr"] = wsnr;
                fapcomRec["fapcomzeilennr"] = zeile;
                if (fapcomRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafapcomsql(fapcomRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// holt kaafkppr-daten
        /// </summary>
        /// <returns>kaafkppr-daten (klasse)</returns>
        public static clskafapprsql GetKafaPpr(int wsnr, int zeile)
        {
            try
            {
                Record fapprRec = _sqlhandler.help.BtrvRec[kahelp.clsKahelp.Table.kafkppr];
                fapprRec.IndexNumber = 0;
                // Same two-field lookup on table kafkppr.
                fapprRec["fapprwsnr"] = wsnr;
                fapprRec["fapprzeilennr"] = zeile;
                if (fapprRec.Read(Operation.EqualKeyField) == 0)
                {
                    return new clskafapprsql(fapprRec);
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                return null;
            }
        }

        #endregion
    }
}
