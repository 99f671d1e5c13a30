/*
 * Checks and brings up to date the table set of the working database. CheckTablesAndFiles picks
 * the online or offline connection and reads its table and column schema, plus the external
 * database's when one is in use. It then walks a fixed list of tables, comparing each existing
 * table with its expected column array and creating any table that is absent. Before that list, a
 * one-off detection on kabdsql may run a conversion and restart the whole pass; after it,
 * flag-driven updates adjust data and indexes. The pass shares class fields such as _conExec, the
 * schema tables, the command cmd, the reader _dr and the splash screen, and reports through
 * _errorNumber: -4 or the converter's number for a failed conversion step, -3 for any exception.
 */
using System;
using System.Windows.Forms; 
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Pervasive.Data.SqlClient;
using System.Threading;
using Infragistics.Win;
using Infragistics.Win.UltraWinListView;
using kalog;
using kahelp;

using KAFAEAGSQL;    //Artikelgruppen
using KAFAEAPSQL;    //Artikelpreise
using KAFANRSQL;     //Belegnummern
using KAFAUPSQL;     //Berechtigungen
using KAFASTSQL;     //Bildsteuerung
using KAFAWAESQL;    //Waehrung


using KAARSQL;              //Artikel
using KABDSQL;              //Bediener
using KABESQL;              //Bemerkungstexte
using KACDSQL;              //Kontomgruppen Debitor
using KACGSQL;              //Kontogruppen
using KAGASQL;              //Geraete
using KAKASQL;              //Kundenartikel
using KAKISQL;              //Kunden
using KALASQL;              //Lagerplaetze
using KALISQL;              //Lieferanten
using KATGSQL;              //Tische Gruppe
using KAWGSQL;              //Warengruppen
using KAWHSQL;              //Warengruppenhierarchie
using KAZASQL;              //Zahlungsarten
using ZENLAVIO;              //Protokoll Verkauf
using KAPRARSQL;            //Protokoll Archiv
using KAPRWGSQL;            //Protokoll Warengruppe
using KAPRSTSQL;            //Protokoll Steuer
using KAPRTGSQL;            //Protokoll Tischgruppe
using KAPRZASQL;            //Protokoll Zahlung
using KAPRZESQL;            //Protokoll Zeiten
using KAPRBASQL;            //Protokoll Barbestand
using KAPRTASQL;            //Protokoll Tische
using TELDANIA;              //Warenwirtschaft Einkauf
using KAWEBASQL;            //Warenwirtschaft Einkauf Bestellung
using KAWEBVSQL;            //Warenwirtschaft Einkauf Bestellvorschlag
using KAWEIVSQL;            //Warenwirtschaft Einkauf Inventur
using Tischplan;            //Tischplan
using KAGSSQL;              //Ganztragsbuchung
using KAKBSQL;              //Preisklasse


namespace DorraVo
{
    public partial class clsSqlHandler
    {
        /// <summary>
        /// Runs at most two passes of the while loop. The second pass only happens when the kabdsql
        /// detection converts the database; every other route ends the loop by break or return.
        /// Online selects the main connection and path, otherwise the offline ones. With Online
        /// true, the per-area bDB_extern flags decide which tables are checked on the external
        /// connection _conEX. Results go only through _errorNumber, which this method sets to -3,
        /// -4 or the converter's error number.
        /// </summary>
        private void CheckTablesAndFiles(bool Online)
        {
            // Holds the outcome of the latest column check; at the end it is reused for the
            // kafaupsql lookup.
            Boolean bVorhanden = false;
            // Status from CheckTableAndFileStatus for the current table. 3 sends the table to the
            // column check, any value below 3 is handed to the table's create method, and a value
            // above 3 triggers neither.
            int iReturn;
            // The loop only exists to allow that restart; the break at the end of the body makes a
            // normal run a single pass.
            while (true)    //DB1501-Check muss erneut erfolgen: Schleifen-Neustart
            {
                // Both fields are reassigned at the start of every pass. The restarted pass and
                // every helper reading _conExec or sDataPathExec therefore work on the same side,
                // online or offline, as the first pass.
                _conExec = Online ? _con : _conOFF;
                sDataPathExec = Online ? sDataPath : sDataPathOFF;

                try
                {
                    // Only a closed connection is opened; a connection in any other state is used
                    // as it is.
                    if (_conExec.State == ConnectionState.Closed)
                        _conExec.Open();
                    // The schema is read afresh on each pass. This matters after a DB1501
                    // conversion, because the restarted pass then compares tables against the
                    // converted columns rather than those read before the conversion.
                    dtTables = _conExec.GetSchema("Tables");
                    dtColumns = _conExec.GetSchema("Columns");
                    // The list is a field reused across calls, so it is cleared rather than
                    // reallocated. Names are lowercased, matching the lowercase table names passed
                    // to CheckTableAndFileStatus below.
                    if (sTableList == null)
                        sTableList = new List<string>();
                    else
                        sTableList.Clear();
                    foreach (DataRow dataRow in dtTables.Rows)
                        sTableList.Add(dataRow["Table_Name"].ToString().ToLower());
                    // The external schema is loaded only when online and bDB_extern is set. Later
                    // blocks read _conEX and dtColumnsEX whenever Online and their own area flag
                    // (bDB_extern_AR, _BD, _CD and so on) are true, so those blocks rely on this
                    // load having happened in the same pass.
                    if (Online && bDB_extern)
                    {
                        if (_conEX.State == ConnectionState.Closed)
                            _conEX.Open();
                        dtTablesEX = _conEX.GetSchema("Tables");
                        dtColumnsEX = _conEX.GetSchema("Columns");
                        if (sTableListEX == null)
                            sTableListEX = new List<string>();
                        else
                            sTableListEX.Clear();
                        foreach (DataRow dataRow in dtTablesEX.Rows)
                            sTableListEX.Add(dataRow["Table_Name"].ToString().ToLower());
                    }

                    //---> pruefen, ob DB1501-Umstellung nötig ist
                    if (bCheckDB1501 == false)
                    {
                        // The detection scans the column rows for kabdsql.bdsqlkurz. Both names
                        // are lowercased before comparing, so the stored case does not matter. If
                        // kabdsql or that column is absent, the scan ends without a match and the
                        // pass continues with bCheckDB1501 still false.
                        foreach (DataRow dataRow in dtColumns.Rows)
                            if (dataRow["Table_Name"].ToString().ToLower() == "kabdsql" &&
                                dataRow["Column_Name"].ToString().ToLower() == "bdsqlkurz")
                            {
                                // Native type CHAR marks the database as not yet converted. For
                                // example, bdsqlkurz reported as char starts the conversion, while
                                // any other native type goes to the break after this block and
                                // nothing is converted.
                                if (dataRow["NATIVE_DATA_TYPE"].ToString().ToUpper() == "CHAR")
                                {
                                    // The converter receives this handler and its startup
                                    // settings. When its own error number is not zero, that number
                                    // becomes this method's result and the pass ends before any
                                    // table is touched.
                                    clsCheckTables1501 clsCheck1501 = new clsCheckTables1501(this, sWSNR, iModusKonstruktor, sWorkingDirectory);
                                    clsCheck1501.OpenDatabase(iModusOpenDB);
                                    if (clsCheck1501.ErrorNumber != 0)
                                    {
                                        _errorNumber = clsCheck1501.ErrorNumber;
                                        return;
                                    }
                                    // The converter's connection is closed and the reference
                                    // dropped before the schema steps below run on _conExec.
                                    clsCheck1501.CloseDB_Connection();
                                    clsCheck1501 = null;
                                    // The three steps run in this order and each must succeed. The
                                    // first one returning false sets -4 and returns, leaving the
                                    // later steps undone and bCheckDB1501 still false.
                                    if (!MBoxAnpassungTabSchema(_conExec))
                                    {
                                        _errorNumber = -4;
                                        return;
                                    }
                                    // The argument is true when working offline or when articles
                                    // are not kept in the external database. For example, Online
                                    // true with bDB_extern_AR true gives false, while Online false
                                    // gives true whatever the flag is.
                                    if (!BedienerNumerisch(!Online || !bDB_extern_AR))
                                    {
                                        _errorNumber = -4;
                                        return;
                                    }
                                    if (!TischplanNeu(_conExec))
                                    {
                                        _errorNumber = -4;
                                        return;
                                    }
                                    // The flag is set before the loop restarts. The restarted pass
                                    // then skips this detection, and the closing block further
                                    // down runs the flag-dependent updates of zenlavio, karpsql and
                                    // karzsql.
                                    bCheckDB1501 = true;
                                    // Leaves the column scan; the test right after the loop sees
                                    // the flag and restarts the pass.
                                    break;
                                }
                                // The first kabdsql.bdsqlkurz row ends the scan either way, so a
                                // non-CHAR type is looked at once and left alone.
                                break;
                            }
                        // A continue inside try runs the finally block first, so StopSplashScreen
                        // is called before the restarted pass begins.
                        if (bCheckDB1501)
                            continue;   //DB1501-Check muss erneut erfolgen: Schleifen-Neustart
                    }

                    // Every table block follows one pattern. With status 3, the existing table's
                    // columns are checked against the expected array using the given connection
                    // and column schema. With a status below 3, the table's create method receives
                    // the status. A false result from either call breaks out of the while loop, so
                    // all later tables and the closing updates are skipped, and this method sets
                    // no error number on that path.
                    bVorhanden = false;
                    // kalocksql is checked first and is the only table checked in both databases:
                    // the local one here, the external one in the block below.
                    iReturn = CheckTableAndFileStatus("kalocksql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kalocksql", _conExec, sArrayKalock, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        // The second argument 0 selects the local copy; the external block below
                        // passes 1.
                        if (CreateTableKalocksql(iReturn, 0, Online) == false) break;
                    }
                    if (Online && bDB_extern)
                    {
                        // Passing true asks for the external status; the columns are then compared
                        // against dtColumnsEX on _conEX, the schema read at the top of this pass.
                        iReturn = CheckTableAndFileStatus("kalocksql", true);
                        if (iReturn == 3)
                        {
                            bVorhanden = CheckTableFields("kalocksql", _conEX, sArrayKalock, dtColumnsEX);
                            if (bVorhanden == false) break;
                        }
                        if (iReturn < 3)
                        {
                            if (CreateTableKalocksql(iReturn, 1, Online) == false) break;
                        }
                    }

                    // From kafasql through kafawaesql the status call always passes false, and the
                    // checks use _conExec and dtColumns even when an external database is in use.
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafasql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafasql", _conExec, sArrayKafa, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaSql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafaxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafaxsql", _conExec, sArrayKafaX, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaxSql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafalwsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafalwsql", _conExec, sArrayKafaLw, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaLwSql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafanrsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafanrsql", _conExec, sArrayKafaNr, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaNrSql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafaesql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafaesql", _conExec, sArrayKafaE, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaESql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafaupsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafaupsql", _conExec, sArrayKafaUp, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaUpSql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafastsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafastsql", _conExec, sArrayKafaSt, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaStSql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kafawaesql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafawaesql", _conExec, sArrayKafaWae, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaWaeSql(iReturn, Online) == false) break;
                    }

                    // From here the target depends on Online && bDB_extern_FAP. For example,
                    // online with bDB_extern_FAP true checks kafapsql on _conEX against
                    // dtColumnsEX; offline, or with the flag false, checks it on _conExec against
                    // dtColumns. The create method receives only the status and Online, not the
                    // chosen connection.
                    iReturn = CheckTableAndFileStatus("kafapsql", Online && bDB_extern_FAP);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafapsql", Online && bDB_extern_FAP ? _conEX : _conExec, sArrayKafaP, Online && bDB_extern_FAP ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaPSql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kafapxsql", Online && bDB_extern_FAP);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafapxsql", Online && bDB_extern_FAP ? _conEX : _conExec, sArrayKafaPx, Online && bDB_extern_FAP ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaPxSql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kafapprsql", Online && bDB_extern_FAP);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafapprsql", Online && bDB_extern_FAP ? _conEX : _conExec, sArrayKafaPpr, Online && bDB_extern_FAP ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaPprSql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kafapbssql", Online && bDB_extern_FAP);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafapbssql", Online && bDB_extern_FAP ? _conEX : _conExec, sArrayKafaPbs, Online && bDB_extern_FAP ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaPbsSql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kafapcomsql", Online && bDB_extern_FAP);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kafapcomsql", Online && bDB_extern_FAP ? _conEX : _conExec, sArrayKafaPcom, Online && bDB_extern_FAP ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKafaPcomSql(iReturn, Online) == false) break;
                    }

                    // The article area, from kaarsql through kalksql, follows bDB_extern_AR the
                    // same way the price tables above followed bDB_extern_FAP.
                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaarsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaar, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarsql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarxsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarxsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarX, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarxsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarprsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarprsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarPr, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarprsql(iReturn, Online) == false) break;
                    }
                           
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarlasql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarlasql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarLa, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarlasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaargrsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaargrsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarGr, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaargrsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarrzsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarrzsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarRz, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarrzsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarrzzusql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarrzzusql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarRzzu, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarrzzusql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarscsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarscsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarSc, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarscsql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarscarsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarscarsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarScar, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarscarsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarsczusql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarsczusql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarSczu, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarsczusql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarmmsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarmmsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarMm, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarmmsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarmmzusql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarmmzusql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarMmzu, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarmmzusql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarprbzsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarprbzsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarPrBz, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarprbzsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaarsgsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarsgsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaarSg, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarsgsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    // The article filter table is compared with sArrayFilterArtikel, while plain
                    // filter tables of other areas share sArrayFilter.
                    iReturn = CheckTableAndFileStatus("kaarsqlfilter", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarsqlfilter", Online && bDB_extern_AR ? _conEX : _conExec, sArrayFilterArtikel, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarsqlFilter(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kawgsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kawgsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKawg, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawgsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kawgxsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kawgxsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKawgX, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawgxsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kawgsqlfilter", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        // kawgsqlfilter uses the shared sArrayFilter layout, as do kabdsqlfilter,
                        // kacdsqlfilter, kalisqlfilter and kazasqlfilter further down.
                        bVorhanden = CheckTableFields("kawgsqlfilter", Online && bDB_extern_AR ? _conEX : _conExec, sArrayFilter, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawgsqlFilter(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kawhsql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kawhsql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKawh, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawhsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    // The kaka tables still sit inside the article block and so also follow
                    // bDB_extern_AR.
                    iReturn = CheckTableAndFileStatus("kakasql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakasql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKaka, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kakaeksql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakaeksql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKakaek, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakaeksql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kakakusql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakakusql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKakaku, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakakusql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kakasqlfarben", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakasqlfarben", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKakafarben, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakasqlfarben(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kakabssql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakabssql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKakabs, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakabssql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kalasql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kalasql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKala, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKalasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kalksql", Online && bDB_extern_AR);
                    if (iReturn == 3)
                    {
                        // kalksql is judged by its indexes before its columns. The Indexes schema
                        // is restricted to the current database and to kalksql, on whichever
                        // connection the article flag selects.
                        DataTable dtIndexes;
                        if (Online && bDB_extern_AR)
                            dtIndexes = _conEX.GetSchema("Indexes", new string[] { _conEX.Database, "kalksql" });
                        else
                            dtIndexes = _conExec.GetSchema("Indexes", new string[] { _conExec.Database, "kalksql" });

                        // Fewer than 17 rows in the Indexes schema mean the table is dropped and
                        // rebuilt. For example, 12 rows drop the table and set iReturn to 0, so
                        // the create block below makes it again and its rows are gone; 17 or more
                        // rows lead to the usual column check.
                        if (dtIndexes.Rows.Count < 17)  //falscher Index --> Tabelle neu anlegen
                        {
                            string sDropTable = "DROP TABLE kalksql";
                            // cmd is a shared field. Its connection is switched for the drop and
                            // set back to _conExec straight after, so cmd points where it did
                            // before.
                            cmd.Connection = Online && bDB_extern_AR ? _conEX : _conExec;
                            cmd.Parameters.Clear();
                            cmd.CommandText = sDropTable;
                            cmd.ExecuteNonQuery();
                            cmd.Connection = _conExec;
                            iReturn = 0;    //Dann wird gleich wieder angelegt
                        }
                        else
                        {
                            // The column check runs only when the index count passed; a dropped
                            // table skips it and goes straight to creation.
                            bVorhanden = CheckTableFields("kalksql", Online && bDB_extern_AR ? _conEX : _conExec, sArrayKalk, Online && bDB_extern_AR ? dtColumnsEX : dtColumns);
                            if (bVorhanden == false) break;
                        }
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKalksql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    // kaarbxsql is always checked locally, unlike the article tables above it.
                    iReturn = CheckTableAndFileStatus("kaarbxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaarbxsql", _conExec, sArrayKaarBx, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaarBxsql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kawzsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kawzsql", _conExec, sArrayKawz, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawzsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kawpsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kawpsql", _conExec, sArrayKawp, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKawpsql(iReturn, Online) == false) break;
                    }

                    //17.04.24: 01.20.02 : Kasse
                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kaketisql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaketisql", _conExec, sArrayKaketi, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaketisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    // The operator tables from kabdsql through kabdsqlfilter follow bDB_extern_BD.
                    // kabdsql is also the table whose bdsqlkurz column drove the DB1501 detection
                    // at the top of the pass.
                    iReturn = CheckTableAndFileStatus("kabdsql", Online && bDB_extern_BD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabdsql", Online && bDB_extern_BD ? _conEX : _conExec, sArrayKabd, Online && bDB_extern_BD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabdsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kabdtisql", Online && bDB_extern_BD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabdtisql", Online && bDB_extern_BD ? _conEX : _conExec, sArrayKabdti, Online && bDB_extern_BD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabdtisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kabdrasql", Online && bDB_extern_BD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabdrasql", Online && bDB_extern_BD ? _conEX : _conExec, sArrayKabdra, Online && bDB_extern_BD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabdrasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kabdsqlfilter", Online && bDB_extern_BD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabdsqlfilter", Online && bDB_extern_BD ? _conEX : _conExec, sArrayFilter, Online && bDB_extern_BD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabdsqlFilter(iReturn, Online) == false) break;
                    }

                    //19.07.21: Bediener Zusammenfassung
                    bVorhanden = false;
                    // kabdbxsql is checked locally regardless of bDB_extern_BD.
                    iReturn = CheckTableAndFileStatus("kabdbxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabdbxsql", _conExec, sArrayKabdBx, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabdBxsql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kabesql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kabesql", _conExec, sArrayKabe, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKabesql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;   //Mehrplatz: ollsql
                    // kacgsql follows the same flag as the kacd tables, bDB_extern_CD.
                    iReturn = CheckTableAndFileStatus("kacgsql", Online && bDB_extern_CD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kacgsql", Online && bDB_extern_CD ? _conEX : _conExec, sArrayKacg, Online && bDB_extern_CD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKacgsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kacdsql", Online && bDB_extern_CD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kacdsql", Online && bDB_extern_CD ? _conEX : _conExec, sArrayKacd, Online && bDB_extern_CD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKacdsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kacdarsql", Online && bDB_extern_CD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kacdarsql", Online && bDB_extern_CD ? _conEX : _conExec, sArrayKacdar, Online && bDB_extern_CD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKacdarsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kacdsqlfilter", Online && bDB_extern_CD);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kacdsqlfilter", Online && bDB_extern_CD ? _conEX : _conExec, sArrayFilter, Online && bDB_extern_CD ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKacdsqlFilter(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    // The kaga tables from here through kagabmsql follow bDB_extern_GA.
                    iReturn = CheckTableAndFileStatus("kagasql", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasql", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKaga, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("kagasqlfilter", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        // kagasqlfilter is compared with sArrayFilterDetails, not with the shared
                        // sArrayFilter.
                        bVorhanden = CheckTableFields("kagasqlfilter", Online && bDB_extern_GA ? _conEX : _conExec, sArrayFilterDetails, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlFilter(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kagamosql", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagamosql", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagamo, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagamosql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kagarasql", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagarasql", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagara, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagarasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kagasqlorte", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasqlorte", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagaorte, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlOrte(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kagasqlmotive", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasqlmotive", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagamotive, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlMotive(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kagasqltitel", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasqltitel", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagatitel, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlTitel(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kagasqlanreden", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasqlanreden", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagaanreden, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlAnreden(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kagasqlstaaten", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagasqlstaaten", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagastaaten, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagasqlStaaten(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kagabemsql", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagabemsql", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagabem, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagabemsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kagabmsql", Online && bDB_extern_GA);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagabmsql", Online && bDB_extern_GA ? _conEX : _conExec, sArrayKagabm, Online && bDB_extern_GA ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagabmsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    // kakisql follows bDB_extern_KI, and the two kali tables follow bDB_extern_LI.
                    // Each area has its own flag, so one area can be external while another stays
                    // local.
                    iReturn = CheckTableAndFileStatus("kakisql", Online && bDB_extern_KI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakisql", Online && bDB_extern_KI ? _conEX : _conExec, sArrayKaki, Online && bDB_extern_KI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kalisql", Online && bDB_extern_LI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kalisql", Online && bDB_extern_LI ? _conEX : _conExec, sArrayKali, Online && bDB_extern_LI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKalisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false; //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kalisqlfilter", Online && bDB_extern_LI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kalisqlfilter", Online && bDB_extern_LI ? _conEX : _conExec, sArrayFilter, Online && bDB_extern_LI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKalisqlFilter(iReturn, Online) == false) break;
                    }

                    // From katgsql through the katpsql table-plan tables every check is local, on
                    // _conExec with dtColumns.
                    iReturn = CheckTableAndFileStatus("katgsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katgsql", _conExec, sArrayKatg, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatgsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;  //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katgtisql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katgtisql", _conExec, sArrayKatgti, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatgtisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katisql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katisql", _conExec, sArrayKati, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katixsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katixsql", _conExec, sArrayKatix, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatixsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    // The kaza tables, kazasqlfilter included, stay local, although filter tables
                    // of other areas follow their area flags.
                    iReturn = CheckTableAndFileStatus("kazasql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazasql", _conExec, sArrayKaza, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazasql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;     //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kazatisql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazatisql", _conExec, sArrayKazati, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazatisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kazasqlfilter", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazasqlfilter", _conExec, sArrayFilter, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazasqlFilter(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katpsqltipl", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqltipl", _conExec, sArrayKatpsqltipl, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqltipl(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katpsqlraum", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqlraum", _conExec, sArrayKatpsqlraum, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqlraum(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katpsqllabel", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqllabel", _conExec, sArrayKatpsqllabel, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqllabel(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("katpsqlbitm", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqlbitm", _conExec, sArrayKatpsqlbitm, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqlbitm(iReturn, Online) == false) break;
                    }

                    // Tabellen des Tischplans ObraNix
                    bVorhanden = false;
                    // Both tables below are created by CreateTableKatpsqlObraNix. It receives the
                    // table name, its column array and a column name ('id' here, 'tischnummer' for
                    // katpsqlzizu), along with the status and Online.
                    iReturn = CheckTableAndFileStatus("katpsqltizu", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqltizu", _conExec, sArrayKatpsqltizu, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqlObraNix("katpsqltizu", sArrayKatpsqltizu, "id", iReturn, Online) == false) break;
                    }

                    bVorhanden = false;
                    iReturn = CheckTableAndFileStatus("katpsqlzizu", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("katpsqlzizu", _conExec, sArrayKatpsqlzizu, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKatpsqlObraNix("katpsqlzizu", sArrayKatpsqlzizu, "tischnummer", iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    // All three kazi tables are compared with sArrayKazi, so they must share one
                    // column layout, yet each has its own create method.
                    iReturn = CheckTableAndFileStatus("kazisql", Online && bDB_extern_ZI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazisql", Online && bDB_extern_ZI ? _conEX : _conExec, sArrayKazi, Online && bDB_extern_ZI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazisql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kazi2sql", Online && bDB_extern_ZI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazi2sql", Online && bDB_extern_ZI ? _conEX : _conExec, sArrayKazi, Online && bDB_extern_ZI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazi2sql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kazi3sql", Online && bDB_extern_ZI);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazi3sql", Online && bDB_extern_ZI ? _conEX : _conExec, sArrayKazi, Online && bDB_extern_ZI ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazi3sql(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaztsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaztsql", _conExec, sArrayKazt, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaztsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    // The kares tables and the bondisplay tables below are local as well.
                    iReturn = CheckTableAndFileStatus("karessql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karessql", _conExec, sArrayKares, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaressql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("karessqlsettings", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karessqlsettings", _conExec, sArrayKaressqlsettings, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaressqlsettings(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("karessqlgainfo", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karessqlgainfo", _conExec, sArrayKaressqlgainfo, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaressqlgainfo(iReturn, Online) == false) break;
                    }
                    
                    bVorhanden = false;    //Mehrplatz: ollsql
                    // bondisplay and bondisplayarchiv are compared with the same sArrayBondisplay,
                    // each created by its own method.
                    iReturn = CheckTableAndFileStatus("bondisplay", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("bondisplay", _conExec, sArrayBondisplay, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableBondisplay(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("bondisplayarchiv", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("bondisplayarchiv", _conExec, sArrayBondisplay, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableBondisplayArchiv(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("bondisplayeinst", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("bondisplayeinst", _conExec, sArrayBonDisplayEinst, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableBondisplayEinst(iReturn, Online) == false) break;
                    }

                    // When zenlavio already exists and bCreateIndexKapr was set, its indexes are
                    // rebuilt once and the flag is cleared. A freshly created table skips this
                    // step.
                    iReturn = CheckTableAndFileStatus("zenlavio", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("zenlavio", _conExec, sArrayKapr, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    // The else branch is taken for status 3 after a passed column check, and also
                    // for any status above 3.
                    if (iReturn < 3)
                    {
                        if (CreateTableZenlavio(iReturn, Online) == false) break;
                    }
                    else
                    {
                        if (bCreateIndexKapr == true)
                        {
                            // The rebuild runs on _conExec with an empty second argument, the same
                            // form DeleteIndexes and CreateIndexesKarp get further down. The flag
                            // is cleared right after, so a later pass does not rebuild again.
                            CreateIndexesKapr(_conExec, string.Empty);
                            bCreateIndexKapr = false;
                        }
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    // The kapr, karp and karz tables below are always checked locally.
                    iReturn = CheckTableAndFileStatus("kaprbosql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaprbosql", _conExec, sArrayKaprbo, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaprbosql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaprboxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaprboxsql", _conExec, sArrayKaprbox, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaprboxsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaprzlsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaprzlsql", _conExec, sArrayKaprzl, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaprzlsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaprzlqusql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaprzlqusql", _conExec, sArrayKaprzlqu, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaprzlqusql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("karpsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karpsql", _conExec, sArrayKarp, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKarpsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;     //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("karpxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karpxsql", _conExec, sArrayKarpx, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKarpxsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("karzsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karzsql", _conExec, sArrayKarz, dtColumns);
                        if (bVorhanden == false) break;
                        // Only an existing karzsql that passed its column check gets here. Fewer
                        // than 7 rows in its Indexes schema lead to CreateIndexKarzKey3, then to
                        // copying rzgakurz, rzdatum and rzalfnr into their rz3 counterparts. For
                        // example, 5 rows build the index and fill the columns, while 7 or more
                        // skip both. The UPDATE has no WHERE, so it rewrites every row each time
                        // it runs.
                        if (_conExec.GetSchema("Indexes", new string[] { _conExec.Database, "karzsql" }).Rows.Count < 7)
                        {
                            CreateIndexKarzKey3(_conExec, sDictionaryIndex);                                                
                            sSQL = "UPDATE karzsql SET rz3gakurz = rzgakurz, rz3datum = rzdatum, rz3lfnr = rzalfnr";
                            cmd.Connection = _conExec;
                            cmd.Parameters.Clear();
                            cmd.CommandText = sSQL;
                            cmd.ExecuteNonQuery();
                        }
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKarzsql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("karzxsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("karzxsql", _conExec, sArrayKarzx, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKarzxsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kazesql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kazesql", _conExec, sArrayKaze, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKazesql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("zenlaviofilter", false);
                    if (iReturn == 3)
                    {
                        // zenlaviofilter is compared with sArrayKaprFilter and kaweivsqlfilter
                        // with sArrayKaweivFilter, so neither uses the common sArrayFilter.
                        bVorhanden = CheckTableFields("zenlaviofilter", _conExec, sArrayKaprFilter, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaprFilter(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kaweivsqlfilter", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kaweivsqlfilter", _conExec, sArrayKaweivFilter, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaweivFilter(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;   //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kacctjsql", false);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kacctjsql", _conExec, sArrayKaCctj, dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKaCctjsql(iReturn, Online) == false) break;
                    }                    

                    // kagssql follows bDB_extern_GS, and the kakb tables below follow
                    // bDB_extern_KB.
                    iReturn = CheckTableAndFileStatus("kagssql", Online && bDB_extern_GS);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kagssql", Online && bDB_extern_GS ? _conEX : _conExec, sArrayKags, Online && bDB_extern_GS ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKagssql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kakbsql", Online && bDB_extern_KB);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakbsql", Online && bDB_extern_KB ? _conEX : _conExec, sArrayKakb, Online && bDB_extern_KB ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakbsql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kakbxsql", Online && bDB_extern_KB);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakbxsql", Online && bDB_extern_KB ? _conEX : _conExec, sArrayKakbX, Online && bDB_extern_KB ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakbXsql(iReturn, Online) == false) break;
                    }

                    bVorhanden = false;    //Mehrplatz: ollsql
                    iReturn = CheckTableAndFileStatus("kakbkosql", Online && bDB_extern_KB);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakbkosql", Online && bDB_extern_KB ? _conEX : _conExec, sArrayKakbKo, Online && bDB_extern_KB ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakbKosql(iReturn, Online) == false) break;
                    }

                    iReturn = CheckTableAndFileStatus("kakbbusql", Online && bDB_extern_KB);
                    if (iReturn == 3)
                    {
                        bVorhanden = CheckTableFields("kakbbusql", Online && bDB_extern_KB ? _conEX : _conExec, sArrayKakbBu, Online && bDB_extern_KB ? dtColumnsEX : dtColumns);
                        if (bVorhanden == false) break;
                    }
                    if (iReturn < 3)
                    {
                        if (CreateTableKakbBusql(iReturn, Online) == false) break;
                    }

                    //---> Spezialaktualisierungen

                    //DB1501-Umstellung
                    if (bCheckDB1501)
                    {
                        // Runs whenever bCheckDB1501 is still true here, which after a conversion
                        // is the restarted pass. It is only reached when every table check before
                        // it succeeded. The three updates set the chef flags in zenlavio, karpsql
                        // and karzsql from the operators marked bdsqlchef = 1.
                        sStatusText ="Update zenlavio.prchef";
                        // This is the splash pattern every closing block uses. With no splash yet,
                        // a background thread running ShowSplashScreen is started; otherwise the
                        // existing splash gets the new text. A background thread does not keep the
                        // process alive, and StopSplashScreen in finally is called on every exit
                        // from the try.
                        if (splash == null)
                        {
                            splashthread = new Thread(new ThreadStart(ShowSplashScreen));
                            splashthread.IsBackground = true;
                            splashthread.Start();
                        }
                        else
                        {
                            splash.UdpateStatusText(sStatusText);
                        }
                        cmd.Connection = _conExec;
                        cmd.Parameters.Clear();
                        // The subquery names kabdsql without a database prefix, so it reads the
                        // operator table reachable through _conExec. For example, operator 'AB'
                        // with bdsqlchef = 1 gets prchef = 1 on every zenlavio row whose prke2 is
                        // 'AB'.
                        sSQL = "UPDATE zenlavio SET prchef = 1 WHERE prke2 IN (SELECT bdsqlkurz FROM kabdsql WHERE bdsqlchef = 1)";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // Each update is logged to the kasqlnet log right after it runs; a failing
                        // update throws before its log line is written.
                        log.Logfiles_write(clsKalog.enumTabellen.kasqlnet, "Tabelle upgedatet: zenlavio Feld prchef", clsKalog.enumLogModus.norm);

                        // The thread started above may not have created splash yet, so the text
                        // is only updated once it exists.
                        if (splash != null)
                            splash.UdpateStatusText("Update karpsql.rpchef");
                        // karpsql rows are matched through rpbd2 against the same chef operators
                        // as above.
                        sSQL = "UPDATE karpsql SET rpchef = 1 WHERE rpbd2 IN (SELECT bdsqlkurz FROM kabdsql WHERE bdsqlchef = 1)";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        log.Logfiles_write(clsKalog.enumTabellen.kasqlnet, "Tabelle upgedatet: karpsql Feld rpchef", clsKalog.enumLogModus.norm);

                        if (splash != null)
                            splash.UdpateStatusText("Update karzsql.rzchef");
                        // karzsql rows are matched through rzbd2 against the same chef operators.
                        sSQL = "UPDATE karzsql SET rzchef = 1 WHERE rzbd2 IN (SELECT bdsqlkurz FROM kabdsql WHERE bdsqlchef = 1)";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        log.Logfiles_write(clsKalog.enumTabellen.kasqlnet, "Tabelle upgedatet: karzsql Feld rzchef", clsKalog.enumLogModus.norm);

                        // Cleared only after all three updates succeeded. An exception before this
                        // point leaves the flag true, so a later call skips the detection and runs
                        // these updates again.
                        bCheckDB1501 = false;
                    }

                    //Preise je Programm: Initialisieren der Felder
                    if (bPreisProGramm)
                    {
                        // Runs when bPreisProGramm is set. It fills the per-program price fields
                        // on rows whose program field is not 0, and clears the flag at the end.
                        sStatusText = "Initialisiere kaprbosql.prbopreisprogramm";
                        if (splash == null)
                        {
                            splashthread = new Thread(new ThreadStart(ShowSplashScreen));
                            splashthread.IsBackground = true;
                            splashthread.Start();
                        }
                        else
                        {
                            splash.UdpateStatusText(sStatusText);
                        }
                        cmd.Connection = _conExec;
                        cmd.Parameters.Clear();
                        // The timeout is raised for the long updates. cmd is a shared field and
                        // nothing here restores the earlier value, so later commands on cmd keep
                        // it.
                        cmd.CommandTimeout = 60000;

                        string sSoftwareListe = String.Empty;
                        // The 'FA' row of kafasql supplies the name tested below; a DBNull value
                        // leaves sSoftwareListe empty.
                        sSQL = "SELECT RTRIM(faname) FROM kafasql WHERE fakey = 'FA'";
                        cmd.CommandText = sSQL;
                        // _dr is a shared reader field; it is closed before cmd runs the next
                        // statement.
                        _dr = cmd.ExecuteReader();
                        _dr.Read();
                        if (_dr.GetValue(0) != DBNull.Value) sSoftwareListe = _dr.GetString(0);
                        _dr.Close();

                        // Only kaprbosql depends on the name. A name starting with the prefix in
                        // the condition gives 1000, and any other name, an empty one included,
                        // gives 100. karpsql and katisql get 100 in both cases.
                        if (sSoftwareListe.StartsWith("Vulcano -"))
                            sSQL = "UPDATE kaprbosql SET prbopreisprogramm = 1000 WHERE prbogramm != 0";
                        else
                            sSQL = "UPDATE kaprbosql SET prbopreisprogramm = 100 WHERE prbogramm != 0";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        if (splash != null)
                            splash.UdpateStatusText("Initialisiere karpsql.rppreisprogramm");
                        sSQL = "UPDATE karpsql SET rppreisprogramm = 100 WHERE rpgramm != 0";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        if (splash != null)
                            splash.UdpateStatusText("Initialisiere katisql.tipreisprogramm");
                        sSQL = "UPDATE katisql SET tipreisprogramm = 100 WHERE tigramm != 0";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        bPreisProGramm = false;
                    }

                    //Letzte Daten kaarrzzusql übertragen (admin)
                    if (bKaarRzzu)
                    {
                        // Runs when bKaarRzzu is set. It copies recipe lines from kaarxsql into
                        // kaarrzzusql, then clears the flag.
                        sStatusText = "Übertrage Rezepturen nach kaarrzzusql";
                        if (splash == null)
                        {
                            splashthread = new Thread(new ThreadStart(ShowSplashScreen));
                            splashthread.IsBackground = true;
                            splashthread.Start();
                        }
                        else
                        {
                            splash.UdpateStatusText(sStatusText);
                        }
                        cmd.Connection = _conExec;
                        cmd.Parameters.Clear();
                        // The timeout is set again here because this block can run without the
                        // price block before it.
                        cmd.CommandTimeout = 60000;

                        // When online and articles are kept externally, both tables are named with
                        // the external database as a prefix ("db.table"), even though the command
                        // runs on _conExec.
                        string sPath = Online && bDB_extern_AR ? _conEX.Database + "." : string.Empty;
                        sSQL = "INSERT INTO " + sPath + "kaarrzzusql (arrzzuarnr, arrzzurezeptnr, arrzzuzeilennr, arrzzurezeptarnr, arrzzurezeptmenge, arrzzurezepteinheit, arrzzurezeptlanr, filler) " +
                               "SELECT arxnr, 0, arxzeilennr, arxrezeptarnr, arxrezeptmenge, arxrezepteinheit, arxrezeptlanr, '' " +
                               "FROM " + sPath + "kaarxsql " +
                               "WHERE arxrezeptarnr > 0 AND NOT EXISTS (SELECT arrzzuarnr, arrzzuzeilennr FROM " + sPath + "kaarrzzusql WHERE (arrzzuarnr = arxnr AND arrzzuzeilennr = arxzeilennr))";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        
                        // Cleared only after the insert succeeded; an exception leaves the flag
                        // set.
                        bKaarRzzu = false;
                    }

                    //Sortierung der karpsql ändert sich: Index neu erstellen
                    if (bKarpSort)
                    {
                        sStatusText = "Index karpsql wird neu erstellt";
                        if (splash == null)
                        {
                            splashthread = new Thread(new ThreadStart(ShowSplashScreen));
                            splashthread.IsBackground = true;
                            splashthread.Start();
                        }
                        else
                        {
                            splash.UdpateStatusText(sStatusText);
                        }

                        // Deletion runs first, so CreateIndexesKarp starts from a table without
                        // its old indexes.
                        DeleteIndexes("karpsql", _conExec, string.Empty); //alle Indizes löschen
                        CreateIndexesKarp(_conExec, string.Empty);        //neu anlegen

                        //alle ehemaligen Verkaufs-Bondrucke kennzeichnen für "noch nicht verbucht"
                        cmd.Connection = _conExec;
                        // Parameters are cleared because cmd is shared and may still carry
                        // parameters from an earlier statement; every statement here is plain
                        // text.
                        cmd.Parameters.Clear();
                        cmd.CommandTimeout = 60000;
                        // After the re-index, every karzsql row with rzreart 'K' is set to
                        // rzfibuverbucht = 1, with no further condition.
                        sSQL = "UPDATE karzsql SET rzfibuverbucht = 1 WHERE rzreart = 'K'";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // The flag is cleared only when both index steps and the update succeeded.
                        bKarpSort = false;
                    }

                    //kafaupsql: neuer Parameter Preise Verkauf: wird eingefügt oder umsortiert
                    bVorhanden = false;
                    // This block runs on every successful pass, with no flag guarding it. It looks
                    // for the kafaupsql entry with sort number 1300 and does nothing further when
                    // that entry exists.
                    sSQL = "SELECT faupsortnr FROM kafaupsql WHERE faupsortnr = 1300";
                    cmd.Connection = _conExec;
                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;
                    _dr = cmd.ExecuteReader();
                    // Both conditions are needed: Read returning false means there is no 1300
                    // entry, and a DBNull first column also counts as absent.
                    if (_dr.Read() && _dr.GetValue(0) != DBNull.Value) bVorhanden = true;   //Satz gefunden -> anpassen ist nicht nötig!
                    _dr.Close();
                    if (bVorhanden == false)
                    {
                        //bestehenden Eintrag 17 auslesen
                        sSQL = "SELECT ";
                        // Builds the column list faupberechtigung1 to faupberechtigung9. Each name
                        // is followed by ', ', and Remove drops the last two characters. For
                        // example, '..., faupberechtigung9, ' becomes '..., faupberechtigung9'
                        // before the FROM clause for entry 1200 is appended.
                        for (int z = 1; z <= 9; z++)
                        {
                            sSQL += "faupberechtigung" + z + ", ";
                        }
                        sSQL = sSQL.Remove(sSQL.Length - 2) + " FROM kafaupsql WHERE faupsortnr = 1200";
                        cmd.CommandText = sSQL;
                        _dr = cmd.ExecuteReader();
                        List<int> list = new List<int>();
                        // The nine values are kept in column order, and only the first is tested
                        // for DBNull. With no 1200 entry or a null first value the list stays
                        // empty and nothing is changed.
                        if (_dr.Read() && _dr.GetValue(0) != DBNull.Value)
                        {
                            for (int z = 0; z <= 8; z++)
                            {
                                // Convert.ToInt32 turns each stored value into an int for the
                                // INSERT text; a DBNull in the second to ninth column makes it
                                // throw and ends in the catch below.
                                list.Add(Convert.ToInt32(_dr.GetValue(z)));
                            }
                        }
                        _dr.Close();
                        if (list.Count > 0)
                        {
                            //filler suchen... da gibt es jetzt so was wie filler, oder filler1
                            string sFieldname = string.Empty;
                            // dtColumns is overwritten with the kafaupsql columns only; the full
                            // list is read again at the start of each pass. The first column whose
                            // name starts with 'filler' is taken, in schema order.
                            dtColumns = _conExec.GetSchema("Columns", new string[] { _conExec.Database, "kafaupsql" });
                            foreach (DataRow dataRow in dtColumns.Rows)
                                if (dataRow["TABLE_NAME"].ToString() == "kafaupsql" && dataRow["COLUMN_NAME"].ToString().StartsWith("filler"))
                                {
                                    sFieldname = dataRow["COLUMN_NAME"].ToString();
                                    break;
                                }
                            //17 -> 18 ändern
                            sSQL = "UPDATE kafaupsql SET faupbez = 'Stammdaten Artikel VK' WHERE faupsortnr = 1200";
                            // The 1200 entry keeps its permissions and only gets the new text.
                            cmd.CommandText = sSQL;
                            cmd.ExecuteNonQuery();
                            //Eintrag 17 für EK neu einfügen und Werte übergeben
                            sSQL = "INSERT INTO kafaupsql (faupsortnr, faupcodecobol, faupbez, ";
                            // The INSERT column list names the nine permission columns and the
                            // filler column found above.
                            for (int z = 1; z <= 9; z++)
                            {
                                sSQL += "faupberechtigung" + z + ", ";
                            }
                            // The values are 1300, code '17E', the new text, the nine saved
                            // permissions in order, and '' for the filler. For example, saved
                            // values 1, 0, 1, ... give VALUES (1300, '17E', 'Stammdaten Artikel
                            // EK', 1, 0, 1, ..., '').
                            sSQL += sFieldname + ") VALUES (1300, '17E', 'Stammdaten Artikel EK', ";
                            for (int z = 0; z <= 8; z++)
                            {
                                sSQL += list[z] + ", ";
                            }
                            sSQL += "'')";
                            cmd.CommandText = sSQL;
                            cmd.ExecuteNonQuery();
                        }
                    }
                    
                } //try
                catch (PsqlException e)
                {
                    // Provider exceptions and any other exception are handled alike: the message
                    // is logged, -3 is set and the method returns, while the finally block still
                    // runs.
                    log.Logfiles_write(clsKalog.enumTabellen.kasqlnet, e.Message, clsKalog.enumLogModus.norm);
                    _errorNumber = -3;
                    return;
                }
                catch (Exception ex)
                {
                    log.Logfiles_write(clsKalog.enumTabellen.kasqlnet, ex.Message, clsKalog.enumLogModus.norm);
                    _errorNumber = -3;
                    return;
                }
                finally
                {
                    // Runs on every way out of the try: return, break, the continue for the
                    // restart, and normal completion.
                    StopSplashScreen();                    
                }

                // Reached after a full pass; the DB1501 restart jumps back before this point
                // through continue.
                break;  //while-Schleife: wird nur bei DB1501 nochmal benötigt, Check sonst nur 1x
            }
        }
    }
}
