using System;
using System.IO;
using System.Data;
using System.Windows.Forms;
using Microsoft.Win32;
using IFNetLib;

// Um das Pervasive .NET-Paket verwenden zu können
using Pervasive.Data.SqlClient;

namespace DorraVo
{
    /// <summary>
    /// One instance holds its connections for its whole lifetime. The constructor leaves them open
    /// after a successful start, so a caller closes them through CloseDatabase when it is done with
    /// the instance.
    /// </summary>
    public class clsSqlHandler
    {
        #region Variablen
        /// <summary>
        /// Main database name from the INI. The same value serves as the server-side DSN in the
        /// connection string, as the database name in CREATE DATABASE and as the registry key name
        /// under ODBC.INI, so all three must agree.
        /// </summary>
        private string sDatabase;
        /// <summary>
        /// Supplier database name. It is made equal to sDatabase when the INI gives no separate
        /// supplier database, and that equality is what decides whether a second connection is
        /// opened.
        /// </summary>
        private string sDatabaseLi;
        /// <summary>
        /// Data path of the main database. The schema check looks here for the .mkd files of every
        /// table outside the supplier group, and CreateDatabase uses it as both dictionary path and
        /// data path.
        /// </summary>
        private string sDataPath;
        /// <summary>
        /// Folder searched for the three supplier files kalisql.mkd, kalisqlfilter.mkd and
        /// kalisqloptionen.mkd. It is read even on the main connection, because the main pass
        /// checks the supplier tables as well.
        /// </summary>
        private string sDataPathLi;
        private string sUser;
        /// <summary>
        /// Server for the main connection and for the server-only connection that CreateDatabase
        /// opens to create the main database.
        /// </summary>
        private string sServer;
        /// <summary>
        /// Supplier server. It is set only in the two-database branch of the constructor. In the
        /// one-database layout it stays null, and no code path reads it there, because neither the
        /// second connection nor CreateDatabaseLi is reached.
        /// </summary>
        private string sServerLi;
        private string sPwd;
        /// <summary>
        /// Workstation identifier from the constructor. Its only use here is naming the log file,
        /// so two instances with the same value append to the same file.
        /// </summary>
        private string _ws;
        private int databasemode = 1;

        /// <summary>
        /// Main connection, opened in the constructor and kept open until CloseDatabase. It stays
        /// null if the PsqlConnection constructor itself throws.
        /// </summary>
        private PsqlConnection _pCon = null;
        /// <summary>
        /// Supplier connection. It is the same object as _pCon when both database names match, its
        /// own connection when they differ, and null when the main connection failed before this
        /// field was reached.
        /// </summary>
        private PsqlConnection _pConLi = null;
        /// <summary>
        /// True when the two database names are equal. In that case the constructor copies _pCon
        /// into _pConLi instead of opening a second connection.
        /// </summary>
        private bool _notOpenLi = false;
        private bool openAr = false;
        private ifSqlHandler _handler = null;
        /// <summary>
        /// Text of the latest constructor failure. Each failure path builds it from the exception
        /// message and, for provider errors, the provider error number, and then passes it to the
        /// log.
        /// </summary>
        private string _errorMessage = string.Empty;
        private bool _showError = false;
        /// <summary>
        /// Last error code recorded. 0 means nothing has failed yet. -1 is a general failure, -2 a
        /// connection failure in the constructor, -11 to -16 group the table creations, and -99 a
        /// failed CreateDatabase. Each failure overwrites the previous value, so only the latest
        /// code is kept.
        /// </summary>
        private int _errorNumber = 0;
        int _mode = 0;

        /// <summary>
        /// Reads and writes the same field that GetErrorCode returns. The setter lets a caller
        /// clear the value, for example back to 0, after it has dealt with a failure.
        /// </summary>
        public int ErrorNumber
        {
            get { return _errorNumber; }
            set { _errorNumber = value; }
        }
        #endregion

        #region Konstruktoren
        /// <summary>
        /// Reads PARAM.INI for the given mode and connects to the main database and, if configured
        /// separately, the supplier database. Missing tables are created on both. Missing databases
        /// are created when the provider reports one of two specific error numbers. The constructor
        /// does not throw: failures are logged to the workstation log and left in ErrorNumber.
        /// </summary>
        public clsSqlHandler(string wsnr, int mode)
        {
            // Both error fields are reset first, so a new instance starts with no message and no
            // display flag, whatever happened to earlier instances.
            _showError = false;
            _errorMessage = string.Empty;
            // Stored before any step that can fail, because every error path below writes to the
            // log file whose name is built from this value.
            _ws = wsnr;
            // Paraminidatei einlesen und SQl Datenbank setzen
            string sIdent = string.Empty;
            // Only the file name is given here. clsReadIni receives it together with the mode
            // argument and supplies every database name, path and server this class uses.
            string sParamfile = "PARAM.INI";

            // All database names, paths and the server come from the INI. An empty supplier
            // database name means suppliers live in the main database.
            clsReadIni ini = new clsReadIni(sParamfile, mode);
            // These three values drive both connection strings and all the file checks. An empty
            // sDataPath makes every file name start with a backslash, for example "\\kagasql.mkd".
            sDatabase = ini.SqlDatenbank;
            sDataPath = ini.SqlDataPath;
            sServer = ini.SqlServer;
            
            // sDataPathLi is always empty at this point, so this copies the main data path. Both
            // branches below then overwrite it anyway.
            if(string.IsNullOrEmpty(sDataPathLi))
                sDataPathLi = sDataPath;

            // Example: SqlDatenbank KASSE with SqlDatenbankLi LIEF takes this branch and opens two
            // connections later. An empty SqlDatenbankLi takes the else branch, and both tables
            // sets then end up in KASSE.
            if (!string.IsNullOrEmpty(ini.SqlDatenbankLi))
            {  // Unterschiedliche Datenbanken
                string[] temp = sIdent.Split(';');
                sDatabaseLi = ini.SqlDatenbankLi;
                // The supplier data path has its own INI entry, so in the two-database layout the
                // supplier .mkd files may sit in a different folder from the main ones.
                sDataPathLi = ini.SqlDataPathLi;
                // The supplier server is also taken from the main SQL server entry, so both
                // databases are expected on the same server.
                sServerLi = ini.SqlServer; ;
            }
            else
            {   // gleiche Datenbanken
                // Copying both the name and the path makes the equality test below set _notOpenLi.
                // The supplier file checks then look in the main data path.
                sDatabaseLi = sDatabase;
                sDataPathLi = sDataPath;
            }
            // Equal names mean one physical database. The second connection is not opened and the
            // main one is reused.
            if (sDatabase == sDatabaseLi)
            {   // gleiche Datenbanken
                // The comparison is an ordinal, case-sensitive string equality. Names that differ
                // only in letter case are treated as two databases and open two connections.
                _notOpenLi = true;
            }
            // The handlers after this block cover opening the main connection, the main schema
            // pass and any exception thrown out of the inner supplier catch block.
            try
            {
                // Both connections use only a server-side DSN name and a server name, so the DSN
                // must already be registered on the server. A failure here is what lets the catch
                // below create the database.
                _pCon = new PsqlConnection(setConnectionStringPVSW());
                // A PsqlException thrown by Open goes to the first outer handler. Its provider
                // error number there decides whether CreateDatabase runs.
                if (_pCon.State == ConnectionState.Closed)
                    _pCon.Open();
                // The main database gets the full table set. The supplier tables are checked here
                // too, so with a single database everything ends up in one dictionary.
                GetAndCreateDatabaseSchema(_pCon, false);
                // This is checked only after the main schema pass, so in the one-database layout
                // the supplier tables already exist in the shared dictionary by the time _pConLi
                // is set.
                if(_notOpenLi)
                {
                    // Both fields point at the same connection object when the databases match.
                    // CloseDatabase then closes it once, and the second check finds it already
                    // closed.
                    _pConLi = _pCon;
                }
                else
                {
                    try
                    {
                        // In this branch sServerLi came from the same INI entry as sServer, so the
                        // two connection strings differ only in their ServerDSN part.
                        _pConLi = new PsqlConnection(setConnectionStringPVSWLi());
                        // A failure here is caught by the inner handler, so an unreachable
                        // supplier database never sends control to the outer handlers that create
                        // the main database.
                        if (_pConLi.State == ConnectionState.Closed)
                            _pConLi.Open();
                        // Passing true stops the schema check after the three supplier tables. The
                        // guest, table-plan, reservation and display tables stay in the main
                        // database only.
                        GetAndCreateDatabaseSchema(_pConLi, true);
                    }
                    catch (PsqlException exli)
                    {
                        // The message is built twice. The second assignment is the one that gets
                        // logged, after CreateDatabaseLi has run.
                        _errorMessage = "clsSqlPervasiveHandler Konstruktor Fehler SqlException: " + exli.Message + " Nummer: " + exli.Number.ToString();
                        _showError = true;
                        // Only these two provider error numbers lead to creating the supplier
                        // database. Every other supplier error is just logged and sets -2.
                        if (exli.Number == -3398 || exli.Number == -1206)
                        {
                            // CreateDatabaseLi has no handler of its own. An exception thrown from
                            // it leaves this catch block and is taken by the outer handlers below,
                            // which may then run CreateDatabase for the main database if the
                            // number matches.
                            CreateDatabaseLi();
                        }
                        _errorMessage = "clsSqlPervasiveHandler Konstruktor Fehler SqlException: " + exli.Message + " Nummer: " + exli.Number.ToString();
                        // The log line is written after CreateDatabaseLi has run. If creation
                        // succeeded, the log shows only this connection error, with its number,
                        // for example "Nummer: -3398".
                        WriteLogFilePsql(_errorMessage);
                        _showError = true;
                        // -2 is set even after the database was created. The connection is not
                        // retried in this constructor, so the tables are only created on a later
                        // start.
                        _errorNumber = -2;
                    }
                }
            }
            catch (PsqlException ex)
            {
                // Reached on a main connection or schema failure. It is also reached when
                // CreateDatabaseLi throws a PsqlException out of the inner catch block, and the
                // message then describes that later error and not the first supplier failure.
                _errorMessage = "clsSqlPervasiveHandler Konstruktor Fehler SqlException: " + ex.Message + " Nummer: " + ex.Number.ToString();
                _showError = true;
                // Same two error numbers as for the supplier database. Here they create the main
                // database and its ODBC entry.
                if (ex.Number == -3398 || ex.Number == -1206)
                {
                    // CreateDatabase catches its own exceptions, so control always continues to
                    // the logging and to the -2 below, whether or not the database was created.
                    CreateDatabase();
                }
                _errorMessage = "clsSqlPervasiveHandler Konstruktor Fehler SqlException: " + ex.Message + " Nummer: " + ex.Number.ToString();
                // Any failure inside CreateDatabase is logged from there first, so in the file a
                // creation error line comes before this connection error line.
                WriteLogFilePsql(_errorMessage);
                _showError = true;
                // Once the main connection fails, the supplier connection is never attempted.
                // _pConLi stays null and CloseDatabase skips it.
                _errorNumber = -2;
            }
            catch (Exception ex)
            {
                // Any non-provider failure, such as an INI read problem, lands here with -1 and no
                // attempt to create anything.
                _errorMessage = "clsSqlPervasiveHandler Konstruktor Fehler Exception: " + ex.Message;
                // Written with the exception message only, because a general exception carries no
                // provider error number.
                WriteLogFilePsql(_errorMessage);
                _showError = true;
                _errorNumber = -1;
            }
        }
        #endregion

        # region Portierung
        /// <summary>
        /// Builds the connection string from the INI values as they stand, for example database
        /// KASSE on server SRV01 gives "ServerDSN=KASSE;ServerName=SRV01".
        /// </summary>
        private string setConnectionStringPVSW()
        {
            // Neither value is quoted, so each INI value goes into the connection string exactly
            // as read.
            return "ServerDSN=" + sDatabase + ";ServerName=" + sServer;
        }

        /// <summary>
        /// Same form as the main string, using the supplier database name and server.
        /// </summary>
        private string setConnectionStringPVSWLi()
        {
            // In the two-database layout sServerLi equals sServer, so this string normally points
            // at the same server with a different DSN.
            return "ServerDSN=" + sDatabaseLi + ";ServerName=" + sServerLi;
        }

        /// <summary>
        /// Lists the tables in the connected database's dictionary and creates or re-links every
        /// expected table that is not usable. A table counts as present only when its dictionary
        /// entry exists and its .mkd file is found under sDataPath, or sDataPathLi for the supplier
        /// tables. When the entry exists but the
        /// file is gone, the matching "new" flag is set and the create method first drops the stale
        /// entry. A missing entry leaves both flags false, and the table is created without a drop.
        /// </summary>
        public void GetAndCreateDatabaseSchema(PsqlConnection pCon, bool nurLieferanten)
        {
            // Ki-Dateien abfragen
            bool exkausql = false;
            // There are twenty-nine tables in the check, each with one flag in this first block
            // and one matching flag ending in "new" in the second block. Adding a table needs both
            // flags, a branch in the loop and a create call after the loop. The flags go by short
            // names as they stand: exkausql tracks kalisql, and exkasql tracks kagasql.
            bool exkausqlfilter = false;
            bool exkausqlopt = false;
            bool exkalocksql = false; 	
            bool exkasql = false;
            bool exkasqlopt = false;
            bool exkasqlfilter = false;
            bool exkamosql = false;
            bool exkarasql = false; 		
            bool exkasqlorte = false; 
            bool exkaketisql = false; 
            bool exkasqlmotive = false; 
            bool exkasqltitel = false;
            bool exkasqlanreden = false;
            bool exkasqlstaaten = false;
            bool exkatpsqlzizu = false;
            bool exkatpsqlueke = false;
            bool exkatpsqltizu = false;
            bool exkatpsqltipl = false;
            bool exkatpsqltigelb = false;
            bool exkatpsqltistga = false;
            bool exkatpsqlraum = false;
            bool exkatpsqllabel = false;
            bool exkatpsqlbitm = false;
            bool exkazisql = false;
            bool exkaressql = false;
            bool exkaressqlsettings = false;
            bool exbondisplay = false;
            bool exbondisplayeinst   = false;
            // A flag in this block is set to true only in the loop, and only in the same step that
            // clears its partner in the first block. So at most one flag of a pair can be true,
            // and a table flagged here always reaches its create method.
            bool exkausqlnew = false;
            bool exkausqlfilternew = false;
            bool exkausqloptnew = false;
            bool exkalocksqlnew = false; 	
            bool exkasqlnew = false;
            bool exkasqloptnew = false;
            bool exkasqlfilternew = false;
            bool exkamosqlnew = false;
            bool exkarasqlnew = false; 		
            bool exkasqlortenew = false; 
            bool exkaketisqlnew = false; 
            bool exkasqlmotivenew = false; 
            bool exkasqltitelnew = false;
            bool exkasqlanredennew = false;
            bool exkasqlstaatennew = false;
            bool exkatpsqlzizunew = false;
            bool exkatpsqluekenew = false;
            bool exkatpsqltizunew = false;
            bool exkatpsqltiplnew = false;
            bool exkatpsqltigelbnew = false;
            bool exkatpsqltistganew = false;
            bool exkatpsqlraumnew = false;
            bool exkatpsqllabelnew = false;
            bool exkatpsqlbitmnew = false;
            bool exkazisqlnew = false;
            bool exkaressqlnew = false;
            bool exkaressqlsettingsnew = false;
            bool exbondisplaynew = false;
            bool exbondisplayeinstnew = false;
            // Any exception in this method, including one from GetSchema, stops all remaining
            // table checks. It is logged with -1. Each create method below catches its own errors,
            // so one failed table does not stop the others.
            DataTable schemaTable = null;
            try
            {
                // A closed connection passed in is opened here, so the public method works whether
                // or not the caller opened it first.
                if (pCon.State == ConnectionState.Closed)
                    pCon.Open();
                // "Tables" returns one row per table known to the connection's dictionary, with
                // its name in Table_Name.
                schemaTable = pCon.GetSchema("Tables");
                // Every row is compared against every expected name. A table name that matches
                // none of them is skipped, so extra tables in the dictionary are left untouched.
                foreach (DataRow row in schemaTable.Rows)
                {
                    // A DBNull cell turns into an empty string here, and that matches none of the
                    // names tested below.
                    string tName = row["Table_Name"].ToString();
                    // Names are compared in lower case because the dictionary may store them with
                    // other casing. BonDisplay, for example, is created mixed-case further down
                    // but matched here as "bondisplay".
                    if (tName.ToLower() == "kalisql")
                    {
                        exkausql = true;
                        // The file name is built from sDataPathLi for the supplier tables and
                        // from sDataPath for all other tables. For example,
                        // "D:\\Daten" gives "D:\\Daten\\kalisql.mkd".
                        string name = sDataPathLi + "\\kalisql.mkd";
                        // File.Exists returns false instead of throwing for a missing folder or an
                        // unreadable path. Such a path also marks the table as present only in the
                        // dictionary, so it is dropped and recreated.
                        if (!File.Exists(name))
                        {
                            exkausql = false;
                            exkausqlnew = true;
                        }
                    }
                    // The filter table follows the kalisql pattern, with its file looked up under
                    // sDataPathLi as well.
                    if (tName.ToLower() == "kalisqlfilter")
                    {
                        exkausqlfilter = true;
                        string name = sDataPathLi + "\\kalisqlfilter.mkd";
                        if (!File.Exists(name))
                        {
                            exkausqlfilter = false;
                            exkausqlfilternew = true;
                        }
                    }
                    // The third and last of the supplier tables, which are the only ones checked
                    // against sDataPathLi.
                    if (tName.ToLower() == "kalisqloptionen")
                    {
                        exkausqlopt = true;
                        string name = sDataPathLi + "\\kalisqloptionen.mkd";
                        if (!File.Exists(name))
                        {
                            exkausqlopt = false;
                            exkausqloptnew = true;
                        }
                    }
                    // From here to the end of the loop, every file is looked up under sDataPath,
                    // the main data folder.
                    if (tName.ToLower() == "kalocksql")
                    {
                        exkalocksql = true;
                        string name = sDataPath + "\\kalocksql.mkd";
                        if (!File.Exists(name))
                        {
                            exkalocksql = false;
                            exkalocksqlnew = true;
                        }
                    }
                    // Example: the dictionary lists kagasql but D:\\Daten\\kagasql.mkd is missing.
                    // Then exkasql ends false and exkasqlnew true, and CreateDataTableGa drops the
                    // entry first. It finds no file, so it creates a new, empty table.
                    if (tName.ToLower() == "kagasql")
                    {
                        exkasql = true;
                        string name = sDataPath + "\\kagasql.mkd";
                        if (!File.Exists(name))
                        {
                            exkasql = false;
                            exkasqlnew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqloptionen")
                    {
                        exkasqlopt = true;
                        string name = sDataPath + "\\kagasqloptionen.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlopt = false;
                            exkasqloptnew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqlfilter")
                    {
                        exkasqlfilter = true;
                        string name = sDataPath + "\\kagasqlfilter.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlfilter = false;
                            exkasqlfilternew = true;
                        }
                    }
                    // The kagamosql result is held in exkamosql and exkamosqlnew, the pair passed
                    // to CreateDataTableGaMo.
                    if (tName.ToLower() == "kagamosql")
                    {
                        exkamosql = true;
                        string name = sDataPath + "\\kagamosql.mkd";
                        if (!File.Exists(name))
                        {
                            exkamosql = false;
                            exkamosqlnew = true;
                        }
                    }
                    // The kagarasql result is held in exkarasql and exkarasqlnew, the pair passed
                    // to CreateDataTableGaRa.
                    if (tName.ToLower() == "kagarasql")
                    {
                        exkarasql = true;
                        string name = sDataPath + "\\kagarasql.mkd";
                        if (!File.Exists(name))
                        {
                            exkarasql = false;
                            exkarasqlnew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqlorte")
                    {
                        exkasqlorte = true;
                        string name = sDataPath + "\\kagasqlorte.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlorte = false;
                            exkasqlortenew = true;
                        }
                    }
                    // kaketisql is checked in the middle of the loop, but it is created ahead of
                    // the guest lookups after the loop. The loop order does not decide the
                    // creation order.
                    if (tName.ToLower() == "kaketisql")
                    {
                        exkaketisql = true;
                        string name = sDataPath + "\\kaketisql.mkd";
                        if (!File.Exists(name))
                        {
                            exkaketisql = false;
                            exkaketisqlnew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqlmotive")
                    {
                        exkasqlmotive = true;
                        string name = sDataPath + "\\kagasqlmotive.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlmotive = false;
                            exkasqlmotivenew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqltitel")
                    {
                        exkasqltitel = true;
                        string name = sDataPath + "\\kagasqltitel.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqltitel = false;
                            exkasqltitelnew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqlanreden")
                    {
                        exkasqlanreden = true;
                        string name = sDataPath + "\\kagasqlanreden.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlanreden = false;
                            exkasqlanredennew = true;
                        }
                    }
                    if (tName.ToLower() == "kagasqlstaaten")
                    {
                        exkasqlstaaten = true;
                        string name = sDataPath + "\\kagasqlstaaten.mkd";
                        if (!File.Exists(name))
                        {
                            exkasqlstaaten = false;
                            exkasqlstaatennew = true;
                        }
                    }
                    // The eleven names starting with katpsql and kazisql follow the same file
                    // test. Each has its own flag pair, and none of them shares a file with
                    // another table.
                    if (tName.ToLower() == "katpsqlzizu")
                    {
                        exkatpsqlzizu = true;
                        string name = sDataPath + "\\katpsqlzizu.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqlzizu = false;
                            exkatpsqlzizunew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqlueke")
                    {
                        exkatpsqlueke = true;
                        string name = sDataPath + "\\katpsqlueke.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqlueke = false;
                            exkatpsqluekenew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqltizu")
                    {
                        exkatpsqltizu = true;
                        string name = sDataPath + "\\katpsqltizu.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqltizu = false;
                            exkatpsqltizunew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqltipl")
                    {
                        exkatpsqltipl = true;
                        string name = sDataPath + "\\katpsqltipl.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqltipl = false;
                            exkatpsqltiplnew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqltigelb")
                    {
                        exkatpsqltigelb = true;
                        string name = sDataPath + "\\katpsqltigelb.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqltigelb = false;
                            exkatpsqltigelbnew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqltistga")
                    {
                        exkatpsqltistga = true;
                        string name = sDataPath + "\\katpsqltistga.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqltistga = false;
                            exkatpsqltistganew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqlraum")
                    {
                        exkatpsqlraum = true;
                        string name = sDataPath + "\\katpsqlraum.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqlraum = false;
                            exkatpsqlraumnew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqllabel")
                    {
                        exkatpsqllabel = true;
                        string name = sDataPath + "\\katpsqllabel.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqllabel = false;
                            exkatpsqllabelnew = true;
                        }
                    }
                    if (tName.ToLower() == "katpsqlbitm")
                    {
                        exkatpsqlbitm = true;
                        string name = sDataPath + "\\katpsqlbitm.mkd";
                        if (!File.Exists(name))
                        {
                            exkatpsqlbitm = false;
                            exkatpsqlbitmnew = true;
                        }
                    }
                    if (tName.ToLower() == "kazisql")
                    {
                        exkazisql = true;
                        string name = sDataPath + "\\kazisql.mkd";
                        if (!File.Exists(name))
                        {
                            exkazisql = false;
                            exkazisqlnew = true;
                        }
                    }
                    // The reservation tables karessql and karessqlsettings are checked separately.
                    // The comparison is exact, so "karessql" does not also match
                    // "karessqlsettings".
                    if (tName.ToLower() == "karessql")
                    {
                        exkaressql = true;
                        string name = sDataPath + "\\karessql.mkd";
                        if (!File.Exists(name))
                        {
                            exkaressql = false;
                            exkaressqlnew = true;
                        }
                    }
                    if (tName.ToLower() == "karessqlsettings")
                    {
                        exkaressqlsettings = true;
                        string name = sDataPath + "\\karessqlsettings.mkd";
                        if (!File.Exists(name))
                        {
                            exkaressqlsettings = false;
                            exkaressqlsettingsnew = true;
                        }
                    }
                    if (tName.ToLower() == "bondisplay")
                    {
                        exbondisplay = true;
                        string name = sDataPath + "\\bondisplay.mkd";
                        if (!File.Exists(name))
                        {
                            exbondisplay = false;
                            exbondisplaynew = true;
                        }
                    }
                    // Matched by exact name as well, so a row for "bondisplay" never sets this
                    // flag and the two display tables are judged independently.
                    if (tName.ToLower() == "bondisplayeinst")
                    {
                        exbondisplayeinst = true;
                        string name = sDataPath + "\\bondisplayeinst.mkd";
                        if (!File.Exists(name))
                        {
                            exbondisplayeinst = false;
                            exbondisplayeinstnew = true;
                        }
                    }
                } // Ende For Schleife über Alle Tabellen
                // The three supplier tables are handled first, because the early return below ends
                // the supplier-only pass right after them.
                if (!exkausql)
                {
                    // The constructor passes false for the main connection, so this call and the
                    // two after it also run on the main pass. In the two-database layout the
                    // supplier tables are therefore defined in the main dictionary too, using
                    // files found under sDataPathLi.
                    CreateDataTableLi(pCon, exkausqlnew);
                }
                if (!exkausqlfilter)
                {
                    CreateDataTableLiFilter(pCon, exkausqlfilternew);
                }
                if (!exkausqlopt)
                {
                    // On the supplier connection this is the last creation before the early
                    // return, so the options table is always attempted even if the two before it
                    // failed.
                    CreateDataTableLiOptionen(pCon, exkausqloptnew);
                }

                // On the supplier connection only the supplier tables are wanted. The remaining
                // tables belong to the main database.
                if (nurLieferanten == true)
                    return;

                // Each create call below catches its own failure. The order matters only for the
                // log and for _errorNumber, where the last failing call that sets a code is the
                // one that remains.
                if (!exkalocksql)
                {
                    CreateDataTableLock(pCon, exkalocksqlnew);
                }
                if (!exkaketisql)
                {
                    // Like every call here, it runs only when its flag is false, so a table whose
                    // dictionary entry and file both exist is never touched.
                    CreateDataTableKeTi(pCon, exkaketisqlnew);
                }

                if (!exkasqltitel)
                {
                    // The title, salutation and state lookups are created before kagasql. The
                    // statements shown declare no foreign keys, so this order is not required by
                    // the database.
                    CreateDataTableGaTitel(pCon, exkasqltitelnew);
                }
                if (!exkasqlanreden)
                {
                    CreateDataTableGaAnreden(pCon, exkasqlanredennew);
                }
                if (!exkasqlstaaten)
                {
                    CreateDataTableGaStaaten(pCon, exkasqlstaatennew);
                }
                if (!exkasql)
                {
                    // kagasql is created after its lookups and before its side tables kagamosql
                    // and kagarasql, which carry the same gasqlkurz key column.
                    CreateDataTableGa(pCon, exkasqlnew);
                }
                if (!exkasqlfilter)
                {
                    CreateDataTableGaFilter(pCon, exkasqlfilternew);
                }
                if (!exkasqlopt)
                {
                    CreateDataTableGaOptionen(pCon, exkasqloptnew);
                }
                if (!exkamosql)
                {
                    CreateDataTableGaMo(pCon, exkamosqlnew);
                }
                if (!exkarasql)
                {
                    CreateDataTableGaRa(pCon, exkarasqlnew);
                }
                if (!exkasqlmotive)
                {
                    CreateDataTableGaMotive(pCon, exkasqlmotivenew);
                }
                if (!exkasqlorte)
                {
                    CreateDataTableGaOrte(pCon, exkasqlortenew);
                }
                if (!exkatpsqlzizu)
                {
                    // From here on all creations belong to the table-plan, room, reservation and
                    // display group.
                    CreateDataTableZimmerzuordnung(pCon, exkatpsqlzizunew);
                }
                if (!exkatpsqlueke)
                {
                    CreateDataTableUebungskellner(pCon, exkatpsqluekenew);
                }
                if (!exkatpsqltizu)
                {
                    CreateDataTableTischZusammengelegt(pCon, exkatpsqltizunew);
                }
                if (!exkatpsqltipl)
                {
                    CreateDataTableTischplan(pCon, exkatpsqltiplnew);
                }
                if (!exkatpsqltigelb)
                {
                    CreateDataTableTischgelb(pCon, exkatpsqltigelbnew);
                }
                if (!exkatpsqltistga)
                {
                    CreateDataTableStammgaeste(pCon, exkatpsqltistganew);
                }
                if (!exkatpsqlraum)
                {
                    CreateDataTableRaum(pCon, exkatpsqlraumnew);
                }
                if (!exkatpsqllabel)
                {
                    CreateDataTableLabel(pCon, exkatpsqllabelnew);
                }
                if (!exkatpsqlbitm)
                {
                    CreateDataTableBitmaps(pCon, exkatpsqlbitmnew);
                }
                if (!exkazisql)
                {
                    // kazisql is the only table in this group that gets an extra non-unique index
                    // after the CREATE TABLE.
                    CreateDataTableEingecheckteZimmer(pCon, exkazisqlnew);
                }
                if (!exkaressql)
                {
                    CreateDataTablekaressql(pCon, exkaressqlnew);
                }
                if (!exkaressqlsettings)
                {
                    CreateDataTablekaressqlsettings(pCon, exkaressqlsettingsnew);
                }
                if (!exbondisplay)
                {
                    CreateDataTableBondisplay(pCon, exbondisplaynew);
                }
                if (!exbondisplayeinst)
                {
                    // This is the last call. Once it returns, the method ends normally, and flags
                    // of tables that failed are not rechecked.
                    CreateDataTableBondisplayEinst(pCon, exbondisplayeinstnew);
                }
            }
            catch (Exception ex)
            {
                // Setting -1 here replaces any per-table code that an earlier create call set
                // before the exception.
                _errorNumber = -1;
                // The line holds only the exception message after the fixed prefix written by
                // WriteLogFilePsql.
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Opens a schema-only reader on kali. CommandBehavior.SchemaOnly returns column metadata
        /// without fetching rows. Errors are ignored and nothing is returned.
        /// </summary>
        private void GetTableSchemaKali(PsqlConnection pCon)
        {
            // The metadata is read into this table and each column's name and type string is taken
            // from it per row. Nothing is returned to the caller.
            DataTable schemaTable = null;
            try
            {
                if (pCon.State == ConnectionState.Closed)
                    pCon.Open();
                PsqlDataReader myReader = null;
                PsqlCommand myCommand = new PsqlCommand("Select * from kali", pCon);
                // SchemaOnly asks the provider for column metadata without running the query for
                // rows, so an empty or large table costs the same.
                myReader = myCommand.ExecuteReader(CommandBehavior.SchemaOnly);
                schemaTable = myReader.GetSchemaTable();
                foreach (DataRow row in schemaTable.Rows)
                {
                    string colname = row["ColumnName"].ToString();
                    string datatype = row["DataType"].ToString();
                }
                // Clean up reader.
                myReader.Close();
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Creates the supplier table kalisql with a unique key on lisqlnr. With createfile true,
        /// the stale dictionary entry is dropped first. If the .mkd file exists under sDataPathLi,
        /// the table is defined over that file with IN DICTIONARY USING, so its rows are kept.
        /// Otherwise the engine creates a new, empty file. Failures set -11.
        /// </summary>
        private void CreateDataTableLi(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The file name uses sDataPathLi even when this runs on the main connection, so in
                // the two-database layout the test looks in the supplier folder.
                string name = sDataPathLi + "\\kalisql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                // The DROP only removes the dictionary definition, so CREATE TABLE can reuse the
                // name. If the drop fails, the catch skips the create as well.
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kalisql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                // The file check and the USING clause must name the same file. USING gives only
                // the file name, so the engine resolves it against the database's data path.
                if (File.Exists(name))
                {
                    // Column types and widths must match the record layout of an existing file
                    // exactly, because IN DICTIONARY only describes the file and does not convert
                    // it. The trailing filler column pads the record to its fixed length. Change
                    // both CREATE statements together.
                    sqltext = "CREATE TABLE kalisql IN DICTIONARY USING 'kalisql.mkd' " +
                              "(lisqlnr DECIMAL(3,0) NOT NULL, " +
                              "lisqlname char(25), "+
                              "lisqlname2 char(25), "+
                              "lisqlstr char(25), " +
                              "lisqlort char(25), " + 
                              "lisqltel char(25), " +
                              "lisqlbem char(240), " +
                              "lisqlziel DECIMAL(3,0), " +
                              "lisqlkunr char(15), " +
                              "lisqlfax char(25), " +
                              "lisqlemail char(30), " +
                              "lisqlminbest DECIMAL(9,2), " + 
                              "lisqldrnetto DECIMAL(1,0), " + 
                              "lisqlimportpfeiffer DECIMAL(1,0), " + 
                              "lisqlfiller char(38))";
                }
                else
                {
                    // No USING clause is given in this branch, so the choice of file name and
                    // location is left to the engine for the connected database.
                    sqltext = "CREATE TABLE kalisql (lisqlnr DECIMAL(3,0) NOT NULL, " +
                              "lisqlname char(25), "+
                              "lisqlname2 char(25), "+
                              "lisqlstr char(25), " +
                              "lisqlort char(25), " + 
                              "lisqltel char(25), " +
                              "lisqlbem char(240), " +
                              "lisqlziel DECIMAL(3,0), " +
                              "lisqlkunr char(15), " +
                              "lisqlfax char(25), " +
                              "lisqlemail char(30), " +
                              "lisqlminbest DECIMAL(9,2), " + 
                              "lisqldrnetto DECIMAL(1,0), " +
                              "lisqlimportpfeiffer DECIMAL(1,0), " + 
                              "lisqlfiller char(38))";
                }
                // One execution serves both branches, because the branches differ only in the
                // statement text.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // NOT MODIFIABLE means lisqlnr cannot be changed by an update once a row is
                // written, and UNIQUE rejects a second supplier with the same number.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kalisql (lisqlnr)";
                // The index is created after the table. If this step fails, the table stays
                // without key0, the failure is logged and -11 is set, and the next schema check
                // sees the table as present.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();

            }
            catch (PsqlException ex)
            {
                // -11 marks kalisql only. The filter and options tables set -12 and -13, so the
                // code tells which supplier table failed last.
                _errorNumber = -11;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -11;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the supplier filter table with thirteen operator/value/hidden column triples,
        /// keyed on FilterID. Failures set -12.
        /// </summary>
        private void CreateDataTableLiFilter(PsqlConnection pNew, bool createfile)
        {
            try
            {
                PsqlCommand pCommand = null;
                // name is set only after the optional drop, unlike the other create methods, which
                // build it first. The drop does not depend on it.
                string name = string.Empty;
                string sqltext = string.Empty;
                if (createfile == true)
                {
                    // If this drop fails, the catch skips both the create and the index, and -12
                    // is set.
                    sqltext = "DROP TABLE kalisqlfilter IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                name = sDataPathLi + "\\kalisqlfilter.mkd";
                // The same folder that the schema check used for this table, so the check and the
                // create agree on whether the file exists.
                if (File.Exists(name))
                {
                    // Every colhiddenN is a NOT NULL BIT with no default, so an insert must supply
                    // all thirteen. CASE marks the VARCHAR columns as case-insensitive for
                    // comparison and sorting.
                    sqltext = "CREATE TABLE kalisqlfilter IN DICTIONARY USING 'kalisqlfilter.mkd' " +
                              "( FilterID INTEGER NOT NULL , " +
                              "FilterName VARCHAR(25) NOT NULL  CASE ,"+
                              "coloperator0 VARCHAR(500) CASE ,"	+
                              "colvalue0 VARCHAR(500) CASE ,"		+
                              "colhidden0 BIT NOT NULL ,"		+
                              "coloperator1 VARCHAR(500) CASE ,"		+
                              "colvalue1 VARCHAR(500) CASE ,"		+
                              "colhidden1 BIT NOT NULL ,"		+
                              "coloperator2 VARCHAR(500) CASE ,"		+
                              "colvalue2 VARCHAR(500) CASE ,"		+
                              "colhidden2 BIT NOT NULL ,"		+
                              "coloperator3 VARCHAR(500) CASE ,"		+
                              "colvalue3 VARCHAR(500) CASE ,"		+
                              "colhidden3 BIT NOT NULL ,"		+
                              "coloperator4 VARCHAR(500) CASE ,"		+
                              "colvalue4 VARCHAR(500) CASE ,"		+
                              "colhidden4 BIT NOT NULL ,"		+
                              "coloperator5 VARCHAR(500) CASE ,"		+
                              "colvalue5 VARCHAR(500) CASE ,"		+
                              "colhidden5 BIT NOT NULL ,"		+
                              "coloperator6 VARCHAR(500) CASE ,"		+
                              "colvalue6 VARCHAR(500) CASE ,"		+
                              "colhidden6 BIT NOT NULL ,"		+
                              "coloperator7 VARCHAR(500) CASE ,"		+
                              "colvalue7 VARCHAR(500) CASE ,"		+
                              "colhidden7 BIT NOT NULL ,"		+
                              "coloperator8 VARCHAR(500) CASE ,"		+
                              "colvalue8 VARCHAR(500) CASE ,"		+
                              "colhidden8 BIT NOT NULL ,"		+
                              "coloperator9 VARCHAR(500) CASE ,"		+
                              "colvalue9 VARCHAR(500) CASE ,"		+
                              "colhidden9 BIT NOT NULL ,"		+
                              "coloperator10 VARCHAR(500) CASE ,"		+
                              "colvalue10 VARCHAR(500) CASE ,"		+
                              "colhidden10 BIT NOT NULL ,"		+
                              "coloperator11 VARCHAR(500) CASE ,"		+
                              "colvalue11 VARCHAR(500) CASE ,"		+
                              "colhidden11 BIT NOT NULL ,"		+
                              "coloperator12 VARCHAR(500) CASE ,"		+
                              "colvalue12 VARCHAR(500) CASE ,"		+
                              "colhidden12 BIT NOT NULL ,"		+ 
                              "PRIMARY KEY (FilterID))";
                    // The CREATE and the index run inside each branch here, while most other
                    // create methods run them once after the if/else.
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                    // The unique index is created in both branches, in addition to the primary key
                    // on the same column.
                    sqltext = "CREATE UNIQUE INDEX key0 ON kalisqlfilter(FilterID)";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                else
                {
                    // Forty-one columns in all: FilterID, FilterName and thirteen
                    // operator/value/hidden triples numbered 0 to 12. The linking branch above
                    // lists the same columns.
                    sqltext = "CREATE TABLE kalisqlfilter ( FilterID INTEGER NOT NULL , " +
                              "FilterName VARCHAR(25) NOT NULL  CASE ,"	+
                              "coloperator0 VARCHAR(500) CASE ,"	+
                              "colvalue0 VARCHAR(500) CASE ,"	+
                              "colhidden0 BIT NOT NULL ,"	+
                              "coloperator1 VARCHAR(500) CASE ,"	+
                              "colvalue1 VARCHAR(500) CASE ,"	+
                              "colhidden1 BIT NOT NULL ,"	+
                              "coloperator2 VARCHAR(500) CASE ,"	+
                              "colvalue2 VARCHAR(500) CASE ,"	+
                              "colhidden2 BIT NOT NULL ,"	+
                              "coloperator3 VARCHAR(500) CASE ,"	+
                              "colvalue3 VARCHAR(500) CASE ,"	+
                              "colhidden3 BIT NOT NULL ,"	+
                              "coloperator4 VARCHAR(500) CASE ,"	+
                              "colvalue4 VARCHAR(500) CASE ,"	+
                              "colhidden4 BIT NOT NULL ,"	+
                              "coloperator5 VARCHAR(500) CASE ,"	+
                              "colvalue5 VARCHAR(500) CASE ,"	+
                              "colhidden5 BIT NOT NULL ,"	+
                              "coloperator6 VARCHAR(500) CASE ,"	+
                              "colvalue6 VARCHAR(500) CASE ,"	+
                              "colhidden6 BIT NOT NULL ,"	+
                              "coloperator7 VARCHAR(500) CASE ,"	+
                              "colvalue7 VARCHAR(500) CASE ,"	+
                              "colhidden7 BIT NOT NULL ,"	+
                              "coloperator8 VARCHAR(500) CASE ,"	+
                              "colvalue8 VARCHAR(500) CASE ,"	+
                              "colhidden8 BIT NOT NULL ,"	+
                              "coloperator9 VARCHAR(500) CASE ,"	+
                              "colvalue9 VARCHAR(500) CASE ,"	+
                              "colhidden9 BIT NOT NULL ,"	+
                              "coloperator10 VARCHAR(500) CASE ,"	+
                              "colvalue10 VARCHAR(500) CASE ,"	+
                              "colhidden10 BIT NOT NULL ,"	+
                              "coloperator11 VARCHAR(500) CASE ,"	+
                              "colvalue11 VARCHAR(500) CASE ,"	+
                              "colhidden11 BIT NOT NULL ,"	+
                              "coloperator12 VARCHAR(500) CASE ,"	+
                              "colvalue12 VARCHAR(500) CASE ,"	+
                              "colhidden12 BIT NOT NULL ,"	+ 
                              "PRIMARY KEY (FilterID))";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                    sqltext = "CREATE UNIQUE INDEX key0 ON kalisqlfilter(FilterID)";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
            }
            catch (PsqlException ex)
            {
                // -12 identifies the supplier filter table in the error code.
                _errorNumber = -12;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -12;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the supplier options table: one ID and the StartFilter to preselect. Failures
        /// set -13.
        /// </summary>
        private void CreateDataTableLiOptionen(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This first value of name is replaced before use. The file tested is
                // kalisqloptionen.mkd.
                string name = sDataPathLi + "\\kalisql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = new PsqlCommand(sqltext, pNew);
                if (createfile == true)
                {
                    // The drop removes the dictionary definition only. Whether the file is
                    // re-linked or recreated is decided next by the File.Exists test on
                    // kalisqloptionen.mkd.
                    sqltext = "DROP TABLE kalisqloptionen IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                name = sDataPathLi + "\\kalisqloptionen.mkd";
                if (File.Exists(name))
                {
                    // Two columns: the integer ID key and StartFilter, which may be null because
                    // it has no NOT NULL constraint.
                    sqltext = "CREATE TABLE kalisqloptionen IN DICTIONARY USING 'kalisqloptionen.mkd' " +
                              "(ID INTEGER NOT NULL ," +
                              "StartFilter INTEGER ," +
                              "PRIMARY KEY (ID))";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                    sqltext = "CREATE UNIQUE INDEX key0 ON kalisqloptionen (ID, ID)";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                else
                {
                    // The same two columns for a new file, written as one literal.
                    sqltext = "CREATE TABLE kalisqloptionen(ID INTEGER NOT NULL ,StartFilter INTEGER ,PRIMARY KEY (ID))";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                    sqltext = "CREATE UNIQUE INDEX key0 ON kalisqloptionen (ID, ID)";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
            }
            catch (PsqlException ex)
            {
                // -13 is the last supplier code. In the supplier-only pass, when this table fails,
                // it is the value _errorNumber keeps.
                _errorNumber = -13;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -13;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the lock table in the main database. locksqlkey is unique and cannot be
        /// modified, and a second, non-unique index on the workstation number allows lookups of all
        /// locks held by one workstation. Failures set -14.
        /// </summary>
        private void CreateDataTableLock(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // kalocksql belongs to the main data folder. It is created only on the main pass,
                // after the early return for supplier-only calls.
                string name = sDataPath + "\\kalocksql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kalocksql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The filler column completes the fixed record of an existing lock file, so
                    // its width must stay in step with the columns before it.
                    sqltext = "CREATE TABLE kalocksql IN DICTIONARY USING 'kalocksql.mkd' " +
                              "(locksqlkey char(32) not null, " +
                              "locksqlwsnr DECIMAL(3,0), " +
                              "locksqlwsname char(20), " +
                              "locksqlhostname char(128), " +
                              "locksqlFiller char(312))";
                }
                else
                {
                    sqltext = "CREATE TABLE kalocksql (locksqlkey char(32) not null, " +
                              "locksqlwsnr DECIMAL(3,0), " +
                              "locksqlwsname char(20), " +
                              "locksqlhostname char(128), " +
                              "locksqlFiller char(312))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Unique key: a second row with the same locksqlkey is rejected, so a given key
                // can be held by only one row at a time.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kalocksql (locksqlkey)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // key1 is attempted only after key0 succeeded. If key0 fails, the exception skips
                // key1 and -14 is set.
                sqltext = "CREATE INDEX key1 ON kalocksql (locksqlwsnr)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                // -14 is shared with the title, salutation, state, motive and place tables, so the
                // code alone does not tell which of them failed.
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the waiter-table table, keyed uniquely on the pair ketisqlke + ketisqltinr. The
        /// same table number can exist once per ketisqlke value. Failures set -15.
        /// </summary>
        private void CreateDataTableKeTi(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // kaketisql is created right after the lock table on the main pass and before any
                // guest tables.
                string name = sDataPath + "\\kaketisql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kaketisql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // ketisqltinr is DECIMAL(16,2), so table values carry two decimal places, for
                    // example 12.50. ketisqldatum and ketisqluhrz hold at most six and four
                    // digits.
                    sqltext = "CREATE TABLE kaketisql IN DICTIONARY USING 'kaketisql.mkd' "+
                              "(ketisqlke CHAR(2) NOT NULL ," +
                              "ketisqltinr DECIMAL(16,2) NOT NULL ," +
                              "ketisqlsutisch DECIMAL(9,2)," +
                              "ketisqlzei DECIMAL(1,0)," +
                              "ketisqlname CHAR(8)," +
                              "ketisqlwsnr DECIMAL(3,0)," +
                              "ketisqldatum DECIMAL(6,0)," +
                              "ketisqluhrz DECIMAL(4,0)," +
                              "ketisqlsperrereko DECIMAL(1,0)," +
                              "ketisqleroeffvonke CHAR(2)," +
                              "ketisqlreart CHAR(6)," +
                              "ketisqldboxretr DECIMAL(1,0)," +
                              "ketisqluebung DECIMAL(1,0)," +
                              "ketifiller CHAR(198))";
                }
                else
                {
                    sqltext = "CREATE TABLE kaketisql (ketisqlke CHAR(2) NOT NULL ," +
                              "ketisqltinr DECIMAL(16,2) NOT NULL ," +
                              "ketisqlsutisch DECIMAL(9,2)," +
                              "ketisqlzei DECIMAL(1,0)," +
                              "ketisqlname CHAR(8)," +
                              "ketisqlwsnr DECIMAL(3,0)," +
                              "ketisqldatum DECIMAL(6,0)," +
                              "ketisqluhrz DECIMAL(4,0)," +
                              "ketisqlsperrereko DECIMAL(1,0)," +
                              "ketisqleroeffvonke CHAR(2)," +
                              "ketisqlreart CHAR(6)," +
                              "ketisqldboxretr DECIMAL(1,0)," +
                              "ketisqluebung DECIMAL(1,0)," +
                              "ketifiller CHAR(198))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Uniqueness is on the pair. Inserting ('01', 5) twice fails, while ('01', 5) and
                // ('02', 5) can coexist. Neither part can be changed by an update afterwards.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX Key1 ON kaketisql (ketisqlke, ketisqltinr)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                // -15 belongs to kaketisql alone.
                _errorNumber = -15;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -15;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the guest table with three indexes: unique, unmodifiable gasqlkurz, plus
        /// non-unique lookups by ketisqlke/table (key1) and by card number (key2). Failures here
        /// are only logged; _errorNumber keeps its previous value.
        /// </summary>
        private void CreateDataTableGa(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // kagasql is the main guest table. Its file, like those of its lookups and side
                // tables, sits under sDataPath.
                string name = sDataPath + "\\kagasql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // DEFAULT '0' fills the numeric money and flag columns when an insert omits
                    // them. gasqlke, gasqltinrka and gasqlkartennr are NOT NULL without a default
                    // and must always be supplied.
                    sqltext = "CREATE TABLE kagasql IN DICTIONARY USING 'kagasql.mkd' "+
                              "(gasqlkurz CHAR(8) NOT NULL, " +
                              "gasqlanrede CHAR(2)," +
                              "gasqltitel CHAR(2) ," +
                              "gasqlnachname CHAR(60) ," +
                              "gasqlvorname CHAR(60)," +
                              "gasqlname2 CHAR(60)," +
                              "gasqlname3 CHAR(60)," +
                              "gasqlstr CHAR(60)," +
                              "gasqlstr2 CHAR(60)," +
                              "gasqlpostfach CHAR(60)," +
                              "gasqlstaat CHAR(4)," +
                              "gasqlplz CHAR(6)," +
                              "gasqlort CHAR(30)," +
                              "gasqltel CHAR(16)," +
                              "gasqlfax CHAR(16)," +
                              "gasqlemail CHAR(50)," +
                              "gasqlkundennr CHAR(20)," +
                              "gasqluid CHAR(20)," +
                              "gasqlbem CHAR(120)," +
                              "gasqlbem2 CHAR(120)," +
                              "gasqlkonto DECIMAL(8,0)," +
                              "gasqlke CHAR(2) NOT NULL," +
                              "gasqltinrka DECIMAL(16,2) NOT NULL," +
                              "gasqlverrechnet DECIMAL(9,2)," +
                              "gasqlkartennr CHAR(15) NOT NULL," +
                              "gasqlkarteauf DECIMAL(9,2) DEFAULT '0'," +
                              "gasqlkarteab DECIMAL(9,2) DEFAULT '0'," +
                              "gasqlpreisebene DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlmwebene DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlrabbetr DECIMAL(7,2) DEFAULT '0'," +
                              "gasqlrabstandard DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlstammga DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlgesperrt DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlakonto DECIMAL(6,2) DEFAULT '0'," +
                              "gasqlrahmen DECIMAL(6,2) DEFAULT '0'," +
                              "gasqlliform DECIMAL(1,0) DEFAULT '0'," +
                              "Filler char(3066))";
                }
                else
                {
                    // Thirty-seven columns, identical to the linking branch. Eleven of them carry
                    // DEFAULT '0', from gasqlkarteauf to gasqlliform.
                    sqltext = "CREATE TABLE kagasql (gasqlkurz CHAR(8) NOT NULL, " +
                              "gasqlanrede CHAR(2)," +
                              "gasqltitel CHAR(2) ," +
                              "gasqlnachname CHAR(60) ," +
                              "gasqlvorname CHAR(60)," +
                              "gasqlname2 CHAR(60)," +
                              "gasqlname3 CHAR(60)," +
                              "gasqlstr CHAR(60)," +
                              "gasqlstr2 CHAR(60)," +
                              "gasqlpostfach CHAR(60)," +
                              "gasqlstaat CHAR(4)," +
                              "gasqlplz CHAR(6)," +
                              "gasqlort CHAR(30)," +
                              "gasqltel CHAR(16)," +
                              "gasqlfax CHAR(16)," +
                              "gasqlemail CHAR(50)," +
                              "gasqlkundennr CHAR(20)," +
                              "gasqluid CHAR(20)," +
                              "gasqlbem CHAR(120)," +
                              "gasqlbem2 CHAR(120)," +
                              "gasqlkonto DECIMAL(8,0)," +
                              "gasqlke CHAR(2) NOT NULL," +
                              "gasqltinrka DECIMAL(16,2) NOT NULL," +
                              "gasqlverrechnet DECIMAL(9,2)," +
                              "gasqlkartennr CHAR(15) NOT NULL," +
                              "gasqlkarteauf DECIMAL(9,2) DEFAULT '0'," +
                              "gasqlkarteab DECIMAL(9,2) DEFAULT '0'," +
                              "gasqlpreisebene DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlmwebene DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlrabbetr DECIMAL(7,2) DEFAULT '0'," +
                              "gasqlrabstandard DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlstammga DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlgesperrt DECIMAL(1,0) DEFAULT '0'," +
                              "gasqlakonto DECIMAL(6,2) DEFAULT '0'," +
                              "gasqlrahmen DECIMAL(6,2) DEFAULT '0'," +
                              "gasqlliform DECIMAL(1,0) DEFAULT '0'," +
                              "Filler char(3066))";
                }
                // Both branches run this single CREATE. The three index statements follow only if
                // it succeeds.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // gasqlkurz is unique and cannot be updated. kagamosql and kagarasql use the same
                // eight-character column as their own key.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kagasql (gasqlkurz)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Non-unique, so several guests may share one gasqlke and gasqltinrka pair.
                sqltext = "CREATE INDEX key1 ON kagasql (gasqlke, gasqltinrka)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Non-unique as well, so the database does not stop two guests from having the
                // same card number.
                sqltext = "CREATE INDEX key2 ON kagasql (gasqlkartennr)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                // Unlike most create methods, this one sets no error code. A failure of the guest
                // table shows up only in the log.
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the guest filter table with fifty column slots, 0 to 49. Each slot has an
        /// operator, a logical operator of up to three characters, a value and a NOT NULL hidden
        /// flag. Only the primary key on FilterID is created, with no separate key0. Failures are
        /// only logged.
        /// </summary>
        private void CreateDataTableGaFilter(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The guest filter table is built on the same pattern as the supplier filter
                // table, with a logical-operator column added to each slot and a colsort column.
                string name = sDataPath + "\\kagasqlfilter.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqlfilter IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The layout is FilterID, FilterName and colsort, then fifty four-column slots
                    // numbered 0 to 49, 203 columns in total. Every colhiddenN must be given on
                    // insert.
                    sqltext = "CREATE TABLE kagasqlfilter IN DICTIONARY USING 'kagasqlfilter.mkd' "+
                              "(FilterID INTEGER NOT NULL ," +
                              "FilterName VARCHAR(25) CASE ," +
                              "colsort VARCHAR(50) CASE ,"+
                              " coloperator0 VARCHAR(500) CASE ,"+
                              "collogicaloperator0 VARCHAR(3) CASE ,"+
                              "colvalue0 VARCHAR(500) CASE ,"+
                              "colhidden0 BIT NOT NULL ,"+
                              "coloperator1 VARCHAR(500) CASE ,"+
                              "collogicaloperator1 VARCHAR(3) CASE ,"+
                              "colvalue1 VARCHAR(500) CASE ,"+
                              "colhidden1 BIT NOT NULL ,"+
                              "coloperator2 VARCHAR(500) CASE ,"+
                              "collogicaloperator2 VARCHAR(3) CASE ,"+
                              "colvalue2 VARCHAR(500) CASE ,"+
                              "colhidden2 BIT NOT NULL ,"+
                              "coloperator3 VARCHAR(500) CASE ,"+
                              "collogicaloperator3 VARCHAR(3) CASE ,"+
                              "colvalue3 VARCHAR(500) CASE ,"+
                              "colhidden3 BIT NOT NULL ,"+
                              "coloperator4 VARCHAR(500) CASE ,"+
                              "collogicaloperator4 VARCHAR(3) CASE ,"+
                              "colvalue4 VARCHAR(500) CASE ,"+
                              "colhidden4 BIT NOT NULL ,"+
                              "coloperator5 VARCHAR(500) CASE ,"+
                              "collogicaloperator5 VARCHAR(3) CASE ,"+
                              "colvalue5 VARCHAR(500) CASE ,"+
                              "colhidden5 BIT NOT NULL ,"+
                              "coloperator6 VARCHAR(500) CASE ,"+
                              "collogicaloperator6 VARCHAR(3) CASE ,"+
                              "colvalue6 VARCHAR(500) CASE ,"+
                              "colhidden6 BIT NOT NULL ,"+
                              "coloperator7 VARCHAR(500) CASE ,"+
                              "collogicaloperator7 VARCHAR(3) CASE ,"+
                              "colvalue7 VARCHAR(500) CASE ,"+
                              "colhidden7 BIT NOT NULL ,"+
                              "coloperator8 VARCHAR(500) CASE ,"+
                              "collogicaloperator8 VARCHAR(3) CASE ,"+
                              "colvalue8 VARCHAR(500) CASE ,"+
                              "colhidden8 BIT NOT NULL ,"+
                              "coloperator9 VARCHAR(500) CASE ,"+
                              "collogicaloperator9 VARCHAR(3) CASE ,"+
                              "colvalue9 VARCHAR(500) CASE ,"+
                              "colhidden9 BIT NOT NULL ,"+
                              "coloperator10 VARCHAR(500) CASE ,"+
                              "collogicaloperator10 VARCHAR(3) CASE ,"+
                              "colvalue10 VARCHAR(500) CASE ,"+
                              "colhidden10 BIT NOT NULL ,"+
                              "coloperator11 VARCHAR(500) CASE ,"+
                              "collogicaloperator11 VARCHAR(3) CASE ,"+
                              "colvalue11 VARCHAR(500) CASE ,"+
                              "colhidden11 BIT NOT NULL ,"+
                              "coloperator12 VARCHAR(500) CASE ,"+
                              "collogicaloperator12 VARCHAR(3) CASE ,"+
                              "colvalue12 VARCHAR(500) CASE ,"+
                              "colhidden12 BIT NOT NULL ,"+
                              "coloperator13 VARCHAR(500) CASE ,"+
                              "collogicaloperator13 VARCHAR(3) CASE ,"+
                              "colvalue13 VARCHAR(500) CASE ,"+
                              "colhidden13 BIT NOT NULL ,"+
                              "coloperator14 VARCHAR(500) CASE ,"+
                              "collogicaloperator14 VARCHAR(3) CASE ,"+
                              "colvalue14 VARCHAR(500) CASE ,"+
                              "colhidden14 BIT NOT NULL ,"+
                              "coloperator15 VARCHAR(500) CASE ,"+
                              "collogicaloperator15 VARCHAR(3) CASE ,"+
                              "colvalue15 VARCHAR(500) CASE ,"+
                              "colhidden15 BIT NOT NULL ,"+
                              "coloperator16 VARCHAR(500) CASE ,"+
                              "collogicaloperator16 VARCHAR(3) CASE ,"+
                              "colvalue16 VARCHAR(500) CASE ,"+
                              "colhidden16 BIT NOT NULL ,"+
                              "coloperator17 VARCHAR(500) CASE ,"+
                              "collogicaloperator17 VARCHAR(3) CASE ,"+
                              "colvalue17 VARCHAR(500) CASE ,"+
                              "colhidden17 BIT NOT NULL ,"+
                              "coloperator18 VARCHAR(500) CASE ,"+
                              "collogicaloperator18 VARCHAR(3) CASE ,"+
                              "colvalue18 VARCHAR(500) CASE ,"+
                              "colhidden18 BIT NOT NULL ,"+
                              "coloperator19 VARCHAR(500) CASE ,"+
                              "collogicaloperator19 VARCHAR(3) CASE ,"+
                              "colvalue19 VARCHAR(500) CASE ,"+
                              "colhidden19 BIT NOT NULL ,"+
                              "coloperator20 VARCHAR(500) CASE ,"+
                              "collogicaloperator20 VARCHAR(3) CASE ,"+
                              "colvalue20 VARCHAR(500) CASE ,"+
                              "colhidden20 BIT NOT NULL ,"+
                              "coloperator21 VARCHAR(500) CASE ,"+
                              "collogicaloperator21 VARCHAR(3) CASE ,"+
                              "colvalue21 VARCHAR(500) CASE ,"+
                              "colhidden21 BIT NOT NULL ,"+
                              "coloperator22 VARCHAR(500) CASE ,"+
                              "collogicaloperator22 VARCHAR(3) CASE ,"+
                              "colvalue22 VARCHAR(500) CASE ,"+
                              "colhidden22 BIT NOT NULL ,"+
                              "coloperator23 VARCHAR(500) CASE ,"+
                              "collogicaloperator23 VARCHAR(3) CASE ,"+
                              "colvalue23 VARCHAR(500) CASE ,"+
                              "colhidden23 BIT NOT NULL ,"+
                              "coloperator24 VARCHAR(500) CASE ,"+
                              "collogicaloperator24 VARCHAR(3) CASE ,"+
                              "colvalue24 VARCHAR(500) CASE ,"+
                              "colhidden24 BIT NOT NULL ,"+
                              "coloperator25 VARCHAR(500) CASE ,"+
                              "collogicaloperator25 VARCHAR(3) CASE ,"+
                              "colvalue25 VARCHAR(500) CASE ,"+
                              "colhidden25 BIT NOT NULL ,"+
                              "coloperator26 VARCHAR(500) CASE ,"+
                              "collogicaloperator26 VARCHAR(3) CASE ,"+
                              "colvalue26 VARCHAR(500) CASE ,"+
                              "colhidden26 BIT NOT NULL ,"+
                              "coloperator27 VARCHAR(500) CASE ,"+
                              "collogicaloperator27 VARCHAR(3) CASE ,"+
                              "colvalue27 VARCHAR(500) CASE ,"+
                              "colhidden27 BIT NOT NULL ,"+
                              "coloperator28 VARCHAR(500) CASE ,"+
                              "collogicaloperator28 VARCHAR(3) CASE ,"+
                              "colvalue28 VARCHAR(500) CASE ,"+
                              "colhidden28 BIT NOT NULL ,"+
                              "coloperator29 VARCHAR(500) CASE ,"+
                              "collogicaloperator29 VARCHAR(3) CASE ,"+
                              "colvalue29 VARCHAR(500) CASE ,"+
                              "colhidden29 BIT NOT NULL ,"+
                              "coloperator30 VARCHAR(500) CASE ,"+
                              "collogicaloperator30 VARCHAR(3) CASE ,"+
                              "colvalue30 VARCHAR(500) CASE ,"+
                              "colhidden30 BIT NOT NULL ,"+
                              "coloperator31 VARCHAR(500) CASE ,"+
                              "collogicaloperator31 VARCHAR(3) CASE ,"+
                              "colvalue31 VARCHAR(500) CASE ,"+
                              "colhidden31 BIT NOT NULL ,"+
                              "coloperator32 VARCHAR(500) CASE ,"+
                              "collogicaloperator32 VARCHAR(3) CASE ,"+
                              "colvalue32 VARCHAR(500) CASE ,"+
                              "colhidden32 BIT NOT NULL ,"+
                              "coloperator33 VARCHAR(500) CASE ,"+
                              "collogicaloperator33 VARCHAR(3) CASE ,"+
                              "colvalue33 VARCHAR(500) CASE ,"+
                              "colhidden33 BIT NOT NULL ,"+
                              "coloperator34 VARCHAR(500) CASE ,"+
                              "collogicaloperator34 VARCHAR(3) CASE ,"+
                              "colvalue34 VARCHAR(500) CASE ,"+
                              "colhidden34 BIT NOT NULL ,"+
                              "coloperator35 VARCHAR(500) CASE ,"+
                              "collogicaloperator35 VARCHAR(3) CASE ,"+
                              "colvalue35 VARCHAR(500) CASE ,"+
                              "colhidden35 BIT NOT NULL ,"+
                              "coloperator36 VARCHAR(500) CASE ,"+
                              "collogicaloperator36 VARCHAR(3) CASE ,"+
                              "colvalue36 VARCHAR(500) CASE ,"+
                              "colhidden36 BIT NOT NULL ,"+
                              "coloperator37 VARCHAR(500) CASE ,"+
                              "collogicaloperator37 VARCHAR(3) CASE ,"+
                              "colvalue37 VARCHAR(500) CASE ,"+
                              "colhidden37 BIT NOT NULL ,"+
                              "coloperator38 VARCHAR(500) CASE ,"+
                              "collogicaloperator38 VARCHAR(3) CASE ,"+
                              "colvalue38 VARCHAR(500) CASE ,"+
                              "colhidden38 BIT NOT NULL ,"+
                              "coloperator39 VARCHAR(500) CASE ,"+
                              "collogicaloperator39 VARCHAR(3) CASE ,"+
                              "colvalue39 VARCHAR(500) CASE ,"+
                              "colhidden39 BIT NOT NULL ,"+
                              "coloperator40 VARCHAR(500) CASE ,"+
                              "collogicaloperator40 VARCHAR(3) CASE ,"+
                              "colvalue40 VARCHAR(500) CASE ,"+
                              "colhidden40 BIT NOT NULL ,"+
                              "coloperator41 VARCHAR(500) CASE ,"+
                              "collogicaloperator41 VARCHAR(3) CASE ,"+
                              "colvalue41 VARCHAR(500) CASE ,"+
                              "colhidden41 BIT NOT NULL ,"+
                              "coloperator42 VARCHAR(500) CASE ,"+
                              "collogicaloperator42 VARCHAR(3) CASE ,"+
                              "colvalue42 VARCHAR(500) CASE ,"+
                              "colhidden42 BIT NOT NULL ,"+
                              "coloperator43 VARCHAR(500) CASE ,"+
                              "collogicaloperator43 VARCHAR(3) CASE ,"+
                              "colvalue43 VARCHAR(500) CASE ,"+
                              "colhidden43 BIT NOT NULL ,"+
                              "coloperator44 VARCHAR(500) CASE ,"+
                              "collogicaloperator44 VARCHAR(3) CASE ,"+
                              "colvalue44 VARCHAR(500) CASE ,"+
                              "colhidden44 BIT NOT NULL ,"+
                              "coloperator45 VARCHAR(500) CASE ,"+
                              "collogicaloperator45 VARCHAR(3) CASE ,"+
                              "colvalue45 VARCHAR(500) CASE ,"+
                              "colhidden45 BIT NOT NULL ,"+
                              "coloperator46 VARCHAR(500) CASE ,"+
                              "collogicaloperator46 VARCHAR(3) CASE ,"+
                              "colvalue46 VARCHAR(500) CASE ,"+
                              "colhidden46 BIT NOT NULL ,"+
                              "coloperator47 VARCHAR(500) CASE ,"+
                              "collogicaloperator47 VARCHAR(3) CASE ,"+
                              "colvalue47 VARCHAR(500) CASE ,"+
                              "colhidden47 BIT NOT NULL ,"+
                              "coloperator48 VARCHAR(500) CASE ,"+
                              "collogicaloperator48 VARCHAR(3) CASE ,"+
                              "colvalue48 VARCHAR(500) CASE ,"+
                              "colhidden48 BIT NOT NULL ,"+
                              "coloperator49 VARCHAR(500) CASE ,"+
                              "collogicaloperator49 VARCHAR(3) CASE ,"+
                              "colvalue49 VARCHAR(500) CASE ,"+
                              "colhidden49 BIT NOT NULL ,"+
                              "PRIMARY KEY (FilterID))";
                }
                else
                {
                    // Same 203 columns for a new file. Any change to a slot must be made in both
                    // branches.
                    sqltext = "CREATE TABLE kagasqlfilter (FilterID INTEGER NOT NULL ,"+
                              "FilterName VARCHAR(25) CASE ,"+
                              "colsort VARCHAR(50) CASE ,"+
                              " coloperator0 VARCHAR(500) CASE ,"+
                              "collogicaloperator0 VARCHAR(3) CASE ,"+
                              "colvalue0 VARCHAR(500) CASE ,"+
                              "colhidden0 BIT NOT NULL ,"+
                              "coloperator1 VARCHAR(500) CASE ,"+
                              "collogicaloperator1 VARCHAR(3) CASE ,"+
                              "colvalue1 VARCHAR(500) CASE ,"+
                              "colhidden1 BIT NOT NULL ,"+
                              "coloperator2 VARCHAR(500) CASE ,"+
                              "collogicaloperator2 VARCHAR(3) CASE ,"+
                              "colvalue2 VARCHAR(500) CASE ,"+
                              "colhidden2 BIT NOT NULL ,"+
                              "coloperator3 VARCHAR(500) CASE ,"+
                              "collogicaloperator3 VARCHAR(3) CASE ,"+
                              "colvalue3 VARCHAR(500) CASE ,"+
                              "colhidden3 BIT NOT NULL ,"+
                              "coloperator4 VARCHAR(500) CASE ,"+
                              "collogicaloperator4 VARCHAR(3) CASE ,"+
                              "colvalue4 VARCHAR(500) CASE ,"+
                              "colhidden4 BIT NOT NULL ,"+
                              "coloperator5 VARCHAR(500) CASE ,"+
                              "collogicaloperator5 VARCHAR(3) CASE ,"+
                              "colvalue5 VARCHAR(500) CASE ,"+
                              "colhidden5 BIT NOT NULL ,"+
                              "coloperator6 VARCHAR(500) CASE ,"+
                              "collogicaloperator6 VARCHAR(3) CASE ,"+
                              "colvalue6 VARCHAR(500) CASE ,"+
                              "colhidden6 BIT NOT NULL ,"+
                              "coloperator7 VARCHAR(500) CASE ,"+
                              "collogicaloperator7 VARCHAR(3) CASE ,"+
                              "colvalue7 VARCHAR(500) CASE ,"+
                              "colhidden7 BIT NOT NULL ,"+
                              "coloperator8 VARCHAR(500) CASE ,"+
                              "collogicaloperator8 VARCHAR(3) CASE ,"+
                              "colvalue8 VARCHAR(500) CASE ,"+
                              "colhidden8 BIT NOT NULL ,"+
                              "coloperator9 VARCHAR(500) CASE ,"+
                              "collogicaloperator9 VARCHAR(3) CASE ,"+
                              "colvalue9 VARCHAR(500) CASE ,"+
                              "colhidden9 BIT NOT NULL ,"+
                              "coloperator10 VARCHAR(500) CASE ,"+
                              "collogicaloperator10 VARCHAR(3) CASE ,"+
                              "colvalue10 VARCHAR(500) CASE ,"+
                              "colhidden10 BIT NOT NULL ,"+
                              "coloperator11 VARCHAR(500) CASE ,"+
                              "collogicaloperator11 VARCHAR(3) CASE ,"+
                              "colvalue11 VARCHAR(500) CASE ,"+
                              "colhidden11 BIT NOT NULL ,"+
                              "coloperator12 VARCHAR(500) CASE ,"+
                              "collogicaloperator12 VARCHAR(3) CASE ,"+
                              "colvalue12 VARCHAR(500) CASE ,"+
                              "colhidden12 BIT NOT NULL ,"+
                              "coloperator13 VARCHAR(500) CASE ,"+
                              "collogicaloperator13 VARCHAR(3) CASE ,"+
                              "colvalue13 VARCHAR(500) CASE ,"+
                              "colhidden13 BIT NOT NULL ,"+
                              "coloperator14 VARCHAR(500) CASE ,"+
                              "collogicaloperator14 VARCHAR(3) CASE ,"+
                              "colvalue14 VARCHAR(500) CASE ,"+
                              "colhidden14 BIT NOT NULL ,"+
                              "coloperator15 VARCHAR(500) CASE ,"+
                              "collogicaloperator15 VARCHAR(3) CASE ,"+
                              "colvalue15 VARCHAR(500) CASE ,"+
                              "colhidden15 BIT NOT NULL ,"+
                              "coloperator16 VARCHAR(500) CASE ,"+
                              "collogicaloperator16 VARCHAR(3) CASE ,"+
                              "colvalue16 VARCHAR(500) CASE ,"+
                              "colhidden16 BIT NOT NULL ,"+
                              "coloperator17 VARCHAR(500) CASE ,"+
                              "collogicaloperator17 VARCHAR(3) CASE ,"+
                              "colvalue17 VARCHAR(500) CASE ,"+
                              "colhidden17 BIT NOT NULL ,"+
                              "coloperator18 VARCHAR(500) CASE ,"+
                              "collogicaloperator18 VARCHAR(3) CASE ,"+
                              "colvalue18 VARCHAR(500) CASE ,"+
                              "colhidden18 BIT NOT NULL ,"+
                              "coloperator19 VARCHAR(500) CASE ,"+
                              "collogicaloperator19 VARCHAR(3) CASE ,"+
                              "colvalue19 VARCHAR(500) CASE ,"+
                              "colhidden19 BIT NOT NULL ,"+
                              "coloperator20 VARCHAR(500) CASE ,"+
                              "collogicaloperator20 VARCHAR(3) CASE ,"+
                              "colvalue20 VARCHAR(500) CASE ,"+
                              "colhidden20 BIT NOT NULL ,"+
                              "coloperator21 VARCHAR(500) CASE ,"+
                              "collogicaloperator21 VARCHAR(3) CASE ,"+
                              "colvalue21 VARCHAR(500) CASE ,"+
                              "colhidden21 BIT NOT NULL ,"+
                              "coloperator22 VARCHAR(500) CASE ,"+
                              "collogicaloperator22 VARCHAR(3) CASE ,"+
                              "colvalue22 VARCHAR(500) CASE ,"+
                              "colhidden22 BIT NOT NULL ,"+
                              "coloperator23 VARCHAR(500) CASE ,"+
                              "collogicaloperator23 VARCHAR(3) CASE ,"+
                              "colvalue23 VARCHAR(500) CASE ,"+
                              "colhidden23 BIT NOT NULL ,"+
                              "coloperator24 VARCHAR(500) CASE ,"+
                              "collogicaloperator24 VARCHAR(3) CASE ,"+
                              "colvalue24 VARCHAR(500) CASE ,"+
                              "colhidden24 BIT NOT NULL ,"+
                              "coloperator25 VARCHAR(500) CASE ,"+
                              "collogicaloperator25 VARCHAR(3) CASE ,"+
                              "colvalue25 VARCHAR(500) CASE ,"+
                              "colhidden25 BIT NOT NULL ,"+
                              "coloperator26 VARCHAR(500) CASE ,"+
                              "collogicaloperator26 VARCHAR(3) CASE ,"+
                              "colvalue26 VARCHAR(500) CASE ,"+
                              "colhidden26 BIT NOT NULL ,"+
                              "coloperator27 VARCHAR(500) CASE ,"+
                              "collogicaloperator27 VARCHAR(3) CASE ,"+
                              "colvalue27 VARCHAR(500) CASE ,"+
                              "colhidden27 BIT NOT NULL ,"+
                              "coloperator28 VARCHAR(500) CASE ,"+
                              "collogicaloperator28 VARCHAR(3) CASE ,"+
                              "colvalue28 VARCHAR(500) CASE ,"+
                              "colhidden28 BIT NOT NULL ,"+
                              "coloperator29 VARCHAR(500) CASE ,"+
                              "collogicaloperator29 VARCHAR(3) CASE ,"+
                              "colvalue29 VARCHAR(500) CASE ,"+
                              "colhidden29 BIT NOT NULL ,"+
                              "coloperator30 VARCHAR(500) CASE ,"+
                              "collogicaloperator30 VARCHAR(3) CASE ,"+
                              "colvalue30 VARCHAR(500) CASE ,"+
                              "colhidden30 BIT NOT NULL ,"+
                              "coloperator31 VARCHAR(500) CASE ,"+
                              "collogicaloperator31 VARCHAR(3) CASE ,"+
                              "colvalue31 VARCHAR(500) CASE ,"+
                              "colhidden31 BIT NOT NULL ,"+
                              "coloperator32 VARCHAR(500) CASE ,"+
                              "collogicaloperator32 VARCHAR(3) CASE ,"+
                              "colvalue32 VARCHAR(500) CASE ,"+
                              "colhidden32 BIT NOT NULL ,"+
                              "coloperator33 VARCHAR(500) CASE ,"+
                              "collogicaloperator33 VARCHAR(3) CASE ,"+
                              "colvalue33 VARCHAR(500) CASE ,"+
                              "colhidden33 BIT NOT NULL ,"+
                              "coloperator34 VARCHAR(500) CASE ,"+
                              "collogicaloperator34 VARCHAR(3) CASE ,"+
                              "colvalue34 VARCHAR(500) CASE ,"+
                              "colhidden34 BIT NOT NULL ,"+
                              "coloperator35 VARCHAR(500) CASE ,"+
                              "collogicaloperator35 VARCHAR(3) CASE ,"+
                              "colvalue35 VARCHAR(500) CASE ,"+
                              "colhidden35 BIT NOT NULL ,"+
                              "coloperator36 VARCHAR(500) CASE ,"+
                              "collogicaloperator36 VARCHAR(3) CASE ,"+
                              "colvalue36 VARCHAR(500) CASE ,"+
                              "colhidden36 BIT NOT NULL ,"+
                              "coloperator37 VARCHAR(500) CASE ,"+
                              "collogicaloperator37 VARCHAR(3) CASE ,"+
                              "colvalue37 VARCHAR(500) CASE ,"+
                              "colhidden37 BIT NOT NULL ,"+
                              "coloperator38 VARCHAR(500) CASE ,"+
                              "collogicaloperator38 VARCHAR(3) CASE ,"+
                              "colvalue38 VARCHAR(500) CASE ,"+
                              "colhidden38 BIT NOT NULL ,"+
                              "coloperator39 VARCHAR(500) CASE ,"+
                              "collogicaloperator39 VARCHAR(3) CASE ,"+
                              "colvalue39 VARCHAR(500) CASE ,"+
                              "colhidden39 BIT NOT NULL ,"+
                              "coloperator40 VARCHAR(500) CASE ,"+
                              "collogicaloperator40 VARCHAR(3) CASE ,"+
                              "colvalue40 VARCHAR(500) CASE ,"+
                              "colhidden40 BIT NOT NULL ,"+
                              "coloperator41 VARCHAR(500) CASE ,"+
                              "collogicaloperator41 VARCHAR(3) CASE ,"+
                              "colvalue41 VARCHAR(500) CASE ,"+
                              "colhidden41 BIT NOT NULL ,"+
                              "coloperator42 VARCHAR(500) CASE ,"+
                              "collogicaloperator42 VARCHAR(3) CASE ,"+
                              "colvalue42 VARCHAR(500) CASE ,"+
                              "colhidden42 BIT NOT NULL ,"+
                              "coloperator43 VARCHAR(500) CASE ,"+
                              "collogicaloperator43 VARCHAR(3) CASE ,"+
                              "colvalue43 VARCHAR(500) CASE ,"+
                              "colhidden43 BIT NOT NULL ,"+
                              "coloperator44 VARCHAR(500) CASE ,"+
                              "collogicaloperator44 VARCHAR(3) CASE ,"+
                              "colvalue44 VARCHAR(500) CASE ,"+
                              "colhidden44 BIT NOT NULL ,"+
                              "coloperator45 VARCHAR(500) CASE ,"+
                              "collogicaloperator45 VARCHAR(3) CASE ,"+
                              "colvalue45 VARCHAR(500) CASE ,"+
                              "colhidden45 BIT NOT NULL ,"+
                              "coloperator46 VARCHAR(500) CASE ,"+
                              "collogicaloperator46 VARCHAR(3) CASE ,"+
                              "colvalue46 VARCHAR(500) CASE ,"+
                              "colhidden46 BIT NOT NULL ,"+
                              "coloperator47 VARCHAR(500) CASE ,"+
                              "collogicaloperator47 VARCHAR(3) CASE ,"+
                              "colvalue47 VARCHAR(500) CASE ,"+
                              "colhidden47 BIT NOT NULL ,"+
                              "coloperator48 VARCHAR(500) CASE ,"+
                              "collogicaloperator48 VARCHAR(3) CASE ,"+
                              "colvalue48 VARCHAR(500) CASE ,"+
                              "colhidden48 BIT NOT NULL ,"+
                              "coloperator49 VARCHAR(500) CASE ,"+
                              "collogicaloperator49 VARCHAR(3) CASE ,"+
                              "colvalue49 VARCHAR(500) CASE ,"+
                              "colhidden49 BIT NOT NULL ,"+
                              "PRIMARY KEY (FilterID))";
                }
                // A failure here leaves the table undefined, and the next schema check finds it
                // missing and tries again.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the guest options table, keyed on ID by its primary key only. Failures are only
        /// logged.
        /// </summary>
        private void CreateDataTableGaOptionen(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // Both columns are optional apart from ID. The options tables of guests and
                // suppliers have the same two-column shape.
                string name = sDataPath + "\\kagasqloptionen.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqloptionen IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Linking branch for an existing file. It differs from the else branch only by
                    // the IN DICTIONARY USING part.
                    sqltext = "CREATE TABLE kagasqloptionen IN DICTIONARY USING 'kagasqloptionen.mkd'"+
                              "(ID INTEGER NOT NULL ," +
                              "StartFilter INTEGER,"+
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqloptionen (ID INTEGER NOT NULL ," +
                              "StartFilter INTEGER,"+
                              "PRIMARY KEY (ID))";

                }
                // No index statement follows in this method, so the primary key on ID is the only
                // key of this table.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the table holding up to ten two-character codes, m1 to m10, per guest short
        /// name. The unique, unmodifiable Key1 allows one row per guest. Failures are only logged.
        /// </summary>
        private void CreateDataTableGaMo(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // kagamosql holds one row per guest short name.
                string name = sDataPath + "\\kagamosql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagamosql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Each m column holds two characters, ten columns from m1 to m10. None of them
                    // has an index of its own.
                    sqltext = "CREATE TABLE kagamosql IN DICTIONARY USING 'kagamosql.mkd' "+
                              "(gasqlkurz CHAR(8) NOT NULL ," +
                              "m1 CHAR(2)," +
                              "m2 CHAR(2)," +
                              "m3 CHAR(2)," +
                              "m4 CHAR(2)," +
                              "m5 CHAR(2)," +
                              "m6 CHAR(2)," +
                              "m7 CHAR(2)," +
                              "m8 CHAR(2)," +
                              "m9 CHAR(2)," +
                              "m10 CHAR(2)," +
                              "filler CHAR(459))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagamosql (gasqlkurz CHAR(8) NOT NULL ," +
                              "m1 CHAR(2)," +
                              "m2 CHAR(2)," +
                              "m3 CHAR(2)," +
                              "m4 CHAR(2)," +
                              "m5 CHAR(2)," +
                              "m6 CHAR(2)," +
                              "m7 CHAR(2)," +
                              "m8 CHAR(2)," +
                              "m9 CHAR(2)," +
                              "m10 CHAR(2)," +
                              "filler CHAR(459))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Key1 is created only when the CREATE succeeded. Without it, nothing in the
                // database stops two rows for one guest.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX Key1 ON kagamosql (gasqlkurz)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the per-guest table of ten pairs: a two-digit group in gasqlrabwgN and a
        /// DECIMAL(5,2) rate in gasqlrabN. DECIMAL(5,2) holds at most 999.99. All pairs default to
        /// 0, and the unique key1 allows one row per guest. Failures are only logged.
        /// </summary>
        private void CreateDataTableGaRa(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // kagarasql holds one row per guest short name.
                string name = sDataPath + "\\kagarasql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagarasql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The pairs are numbered 1 to 10, not from 0 like the filter slots.
                    // gasqlrabwgN is DECIMAL(2,0) and so holds at most 99.
                    sqltext = "CREATE TABLE kagarasql IN DICTIONARY USING 'kagarasql.mkd' "+
                              "(gasqlkurz CHAR(8) NOT NULL ," +
                              "gasqlrabwg1 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab1 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg2 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab2 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg3 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab3 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg4 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab4 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg5 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab5 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg6 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab6 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg7 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab7 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg8 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab8 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg9 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab9 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg10 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab10 DECIMAL(5,2) DEFAULT '0'," +
                              "filler CHAR(419))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagarasql (gasqlkurz CHAR(8) NOT NULL ," +
                              "gasqlrabwg1 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab1 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg2 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab2 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg3 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab3 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg4 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab4 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg5 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab5 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg6 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab6 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg7 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab7 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg8 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab8 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg9 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab9 DECIMAL(5,2) DEFAULT '0'," +
                              "gasqlrabwg10 DECIMAL(2,0) DEFAULT '0'," +
                              "gasqlrab10 DECIMAL(5,2) DEFAULT '0'," +
                              "filler CHAR(419))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Same unique, unmodifiable key on gasqlkurz as kagamosql, so each guest has at
                // most one row in each side table.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key1 ON kagarasql (gasqlkurz)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the lookup of two-character motivID codes with their text, unique and
        /// unmodifiable on motivID. Failures set -14, the same number used by the lock, title,
        /// salutation, state and place tables.
        /// </summary>
        private void CreateDataTableGaMotive(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The motive lookup sits under sDataPath and is created on the main pass only.
                string name = sDataPath + "\\kagasqlmotive.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqlmotive IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // motivID is two characters wide, the same width as the m1 to m10 columns in
                    // kagamosql.
                    sqltext = "CREATE TABLE kagasqlmotive IN DICTIONARY USING 'kagasqlmotive.mkd'"+
                              "(motivID CHAR(2) NOT NULL ," +
                              "motiv CHAR(60),"+
                              "filler CHAR(191))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqlmotive (motivID CHAR(2) NOT NULL ," +
                              "motiv CHAR(60),"+
                              "filler CHAR(191))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // The unique key rejects a second entry with the same two-character code.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key1 ON kagasqlmotive (motivID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the place lookup. ortID is an IDENTITY column. Inserting 0, which is also the
        /// default, lets the engine assign the next number. The primary key is the only index.
        /// </summary>
        private void CreateDataTableGaOrte(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The place lookup sits under sDataPath and is created on the main pass only.
                string name = sDataPath + "\\kagasqlorte.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqlorte IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // staat is four characters and plz six, the same widths as gasqlstaat and
                    // gasqlplz in kagasql.
                    sqltext = "CREATE TABLE kagasqlorte IN DICTIONARY USING 'kagasqlorte.mkd' " +
                              "(ortID IDENTITY DEFAULT '0'," +
                              "staat CHAR(4)," +
                              "plz CHAR(6)," +
                              "ortsname CHAR(30)," +
                              "PRIMARY KEY (ortID))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqlorte (ortID IDENTITY DEFAULT '0'," +
                              "staat CHAR(4)," +
                              "plz CHAR(6)," +
                              "ortsname CHAR(30)," +
                              "PRIMARY KEY (ortID))";

                }
                // Only the CREATE runs here, because the primary key clause already provides the
                // key on ortID.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the title lookup: a two-character ID with letterhead and letter-salutation text,
        /// unique on titelID.
        /// </summary>
        private void CreateDataTableGaTitel(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The title lookup sits under sDataPath and is created before kagasql on the main
                // pass.
                string name = sDataPath + "\\kagasqltitel.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqltitel IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // titelID is two characters, the width of gasqltitel in kagasql. Both text
                    // columns are sixty characters.
                    sqltext = "CREATE TABLE kagasqltitel IN DICTIONARY USING 'kagasqltitel.mkd' " +
                              "(titelID CHAR(2) NOT NULL ," +
                              "briefkopf CHAR(60)," +
                              "briefanrede CHAR(60)," + 
                              "Filler CHAR(130))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqltitel (titelID CHAR(2) NOT NULL ," +
                              "briefkopf CHAR(60)," +
                              "briefanrede CHAR(60)," +
                              "Filler CHAR(130))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Unique and unmodifiable, so a title code cannot be renamed by an update once
                // stored.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kagasqltitel (titelID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Same layout as the title table, keyed on anredeID instead.
        /// </summary>
        private void CreateDataTableGaAnreden(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The salutation lookup sits under sDataPath and is created right after the title
                // lookup.
                string name = sDataPath + "\\kagasqlanreden.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqlanreden IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // anredeID is two characters, the width of gasqlanrede in kagasql.
                    sqltext = "CREATE TABLE kagasqlanreden IN DICTIONARY USING 'kagasqlanreden.mkd' " +
                              "(anredeID CHAR(2) NOT NULL ," +
                              "briefkopf CHAR(60)," +
                              "briefanrede CHAR(60)," +
                              "Filler CHAR(130))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqlanreden (anredeID CHAR(2) NOT NULL ," +
                              "briefkopf CHAR(60)," +
                              "briefanrede CHAR(60)," +
                              "Filler CHAR(130))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Unique and unmodifiable, so a salutation code cannot be renamed by an update
                // once stored.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kagasqlanreden (anredeID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the state lookup with four-character staatID codes, matching the width of
        /// gasqlstaat in the guest table.
        /// </summary>
        private void CreateDataTableGaStaaten(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The state lookup sits under sDataPath and is the last lookup created before
                // kagasql.
                string name = sDataPath + "\\kagasqlstaaten.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kagasqlstaaten IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The state name column is sixty characters. The filler completes the record
                    // of an existing file.
                    sqltext = "CREATE TABLE kagasqlstaaten IN DICTIONARY USING 'kagasqlstaaten.mkd' " +
                              "(staatID CHAR(4) NOT NULL, " +
                              "staat CHAR(60)," +
                              "filler CHAR (189))";
                }
                else
                {
                    sqltext = "CREATE TABLE kagasqlstaaten (staatID CHAR(4) NOT NULL, " +
                              "staat CHAR(60)," +
                              "filler CHAR (189))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Unique and unmodifiable on the four-character code.
                sqltext = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kagasqlstaaten (staatID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -14;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the table-to-room assignment. The primary key on Tischnummer allows only one
        /// room and operator per table. Failures set -16, shared by all table-plan, room,
        /// reservation and display tables.
        /// </summary>
        private void CreateDataTableZimmerzuordnung(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // First of the table-plan group in the creation order.
                string name = sDataPath + "\\katpsqlzizu.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqlzizu IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Tischnummer and Zimmernummer are BIGINT here, while kaketisql stores table
                    // values as DECIMAL(16,2). All three columns are NOT NULL.
                    sqltext = "CREATE TABLE katpsqlzizu IN DICTIONARY USING 'katpsqlzizu.mkd' "+
                              "(Tischnummer BIGINT NOT NULL ," +
                              "Zimmernummer BIGINT NOT NULL ," +
                              "Bediener CHAR(2) NOT NULL, " +
                              "PRIMARY KEY (Tischnummer))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqlzizu (Tischnummer BIGINT NOT NULL ," +
                              "Zimmernummer BIGINT NOT NULL ," +
                              "Bediener CHAR(2) NOT NULL, " +
                              "PRIMARY KEY (Tischnummer))";
                }
                // The primary key in the CREATE statement is the only key, so no index statement
                // follows.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates a single-column list of two-character operator codes. It has no key, so
        /// duplicates are not rejected by the database.
        /// </summary>
        private void CreateDataTableUebungskellner(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The operator list sits under sDataPath with the other table-plan files.
                string name = sDataPath + "\\katpsqlueke.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqlueke IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // One NOT NULL column of two characters, the width used for Bediener in
                    // katpsqlzizu and katpsqltigelb.
                    sqltext = "CREATE TABLE katpsqlueke IN DICTIONARY USING 'katpsqlueke.mkd' "+
                              " (Bedienerkurzbez CHAR(2) NOT NULL)";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqlueke (Bedienerkurzbez CHAR(2) NOT NULL)";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the table that records which tables are joined, per room, keyed on ID. Table
        /// numbers are stored as VARCHAR(20) here, whereas other tables use BIGINT.
        /// </summary>
        private void CreateDataTableTischZusammengelegt(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The joined-tables file sits under sDataPath.
                string name = sDataPath + "\\katpsqltizu.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqltizu IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // All four columns are NOT NULL with no defaults, so every insert must supply
                    // ID, both table values and Raum.
                    sqltext = "CREATE TABLE katpsqltizu IN DICTIONARY USING 'katpsqltizu.mkd' " +
                              " (ID INTEGER NOT NULL , " +
                              "Tischnummer VARCHAR(20) NOT NULL , " +
                              "Zusammengelegt VARCHAR(20) NOT NULL , "+
                              "Raum INTEGER NOT NULL, "+
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqltizu (ID INTEGER NOT NULL , " +
                              "Tischnummer VARCHAR(20) NOT NULL , " +
                              "Zusammengelegt VARCHAR(20) NOT NULL , "+
                              "Raum INTEGER NOT NULL, "+
                              "PRIMARY KEY (ID))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the table-plan layout: position, size, colours, font, visibility and rotation
        /// per button. Tischnummer and Personen default to 0. Every NOT NULL column without a
        /// default must be given on insert.
        /// </summary>
        private void CreateDataTableTischplan(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The table-plan layout file sits under sDataPath.
                string name = sDataPath + "\\katpsqltipl.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqltipl IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Twenty columns. Only Schriftgroesse, Schriftfarbe and Schriftart may be
                    // null, and Raum is an INTEGER like RaumIndex and RaumNummer in katpsqlraum.
                    sqltext = "CREATE TABLE katpsqltipl IN DICTIONARY USING 'katpsqltipl.mkd'" +
                              "(ID INTEGER NOT NULL ," +
                              "Bezeichnung VARCHAR(10) NOT NULL ," +
                              "ButtonX INTEGER NOT NULL ," +
                              "ButtonY INTEGER NOT NULL ," +
                              "SizeW INTEGER NOT NULL ," +
                              "SizeH INTEGER NOT NULL ," +
                              "ButtonTag VARCHAR(20) NOT NULL ," +
                              "TischFarbe BIGINT NOT NULL ," +
                              "TischRund TINYINT NOT NULL ," +
                              "TischFarbe2 BIGINT NOT NULL ," +
                              "TischButton TINYINT NOT NULL ," +
                              "Raum INTEGER NOT NULL ," +
                              "Schriftgroesse DOUBLE,"+
                              "Schriftfarbe BIGINT,"+
                              "Schriftart VARCHAR(20),"+
                              "Sichtbar TINYINT NOT NULL ,"+
                              "Tischkomma TINYINT NOT NULL ,"+
                              "Winkel SMALLINT NOT NULL ,"+
                              "Tischnummer BIGINT DEFAULT '0' NOT NULL ," +
                              "Personen BIGINT DEFAULT '0' NOT NULL, " +
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    // Same twenty columns for a new file. The two lists must stay identical for
                    // re-linked files to be read correctly.
                    sqltext = "CREATE TABLE katpsqltipl (ID INTEGER NOT NULL ," +
                              "Bezeichnung VARCHAR(10) NOT NULL ," +
                              "ButtonX INTEGER NOT NULL ," +
                              "ButtonY INTEGER NOT NULL ," +
                              "SizeW INTEGER NOT NULL ," +
                              "SizeH INTEGER NOT NULL ," +
                              "ButtonTag VARCHAR(20) NOT NULL ," +
                              "TischFarbe BIGINT NOT NULL ," +
                              "TischRund TINYINT NOT NULL ," +
                              "TischFarbe2 BIGINT NOT NULL ," +
                              "TischButton TINYINT NOT NULL ," +
                              "Raum INTEGER NOT NULL ," +
                              "Schriftgroesse DOUBLE," +
                              "Schriftfarbe BIGINT," +
                              "Schriftart VARCHAR(20)," +
                              "Sichtbar TINYINT NOT NULL ," +
                              "Tischkomma TINYINT NOT NULL ," +
                              "Winkel SMALLINT NOT NULL ," +
                              "Tischnummer BIGINT DEFAULT '0' NOT NULL ," +
                              "Personen BIGINT DEFAULT '0' NOT NULL, " +
                              "PRIMARY KEY (ID))";

                }
                // Only the CREATE runs, and the primary key on ID is the only key.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates a table of table number, time and operator. It has no key, so several rows per
        /// table are possible.
        /// </summary>
        private void CreateDataTableTischgelb(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\katpsqltigelb.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqltigelb IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Zeit is DATETIME NOT NULL, so every row must carry a time as well as a table
                    // value and an operator code.
                    sqltext = "CREATE TABLE katpsqltigelb IN DICTIONARY USING 'katpsqltigelb.mkd' " +
                              "(Tischnummer BIGINT NOT NULL ," +
                              "Zeit DATETIME NOT NULL ," +
                              "Bediener CHAR(2) NOT NULL)";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqltigelb (Tischnummer BIGINT NOT NULL ," +
                              "Zeit DATETIME NOT NULL ," +
                              "Bediener CHAR(2) NOT NULL)";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates up to two guest names per table number. It has no key and no uniqueness on
        /// Tischnummer.
        /// </summary>
        private void CreateDataTableStammgaeste(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\katpsqltistga.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqltistga IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Only Tischnummer is required. Both name columns are VARCHAR(60) and may be
                    // null.
                    sqltext = "CREATE TABLE katpsqltistga IN DICTIONARY USING 'katpsqltistga.mkd' " +
                              "(Tischnummer BIGINT NOT NULL ," +
                              "Gastname VARCHAR(60)," +
                              "Gastname2 VARCHAR(60))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqltistga (Tischnummer BIGINT NOT NULL ," +
                              "Gastname VARCHAR(60)," +
                              "Gastname2 VARCHAR(60))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the room list keyed on RaumIndex. Raucher defaults to 0 when omitted.
        /// </summary>
        private void CreateDataTableRaum(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The room list file sits under sDataPath.
                string name = sDataPath + "\\katpsqlraum.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqlraum IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // RaumIndex is the key. RaumNummer is a separate NOT NULL value that is not
                    // unique, so two rooms could share a number.
                    sqltext = "CREATE TABLE katpsqlraum IN DICTIONARY USING 'katpsqlraum.mkd' " +
                              "(RaumIndex INTEGER NOT NULL ,"+
                              "RaumNummer INTEGER NOT NULL ,"+
                              "RaumBezeichnung VARCHAR(25),"+
                              "RaumFarbe BIGINT,"+
                              "RaumSchriftart VARCHAR(20),"+
                              "SchriftGroesse DOUBLE,"+
                              "SchriftFarbe BIGINT,"+
                              "Raucher BIT DEFAULT '0' NOT NULL, "+
                              "PRIMARY KEY (RaumIndex))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqlraum (RaumIndex INTEGER NOT NULL ," +
                              "RaumNummer INTEGER NOT NULL ," +
                              "RaumBezeichnung VARCHAR(25)," +
                              "RaumFarbe BIGINT," +
                              "RaumSchriftart VARCHAR(20)," +
                              "SchriftGroesse DOUBLE," +
                              "SchriftFarbe BIGINT," +
                              "Raucher BIT DEFAULT '0' NOT NULL, " +
                              "PRIMARY KEY (RaumIndex))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the free-text labels placed on a room's plan, keyed on ID and tied to a room by
        /// the Raum column.
        /// </summary>
        private void CreateDataTableLabel(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The label file sits under sDataPath.
                string name = sDataPath + "\\katpsqllabel.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqllabel IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Twelve columns, all NOT NULL with no defaults, so every insert must give a
                    // value for each of them.
                    sqltext = "CREATE TABLE katpsqllabel IN DICTIONARY USING 'katpsqllabel.mkd' " +
                              "(ID INTEGER NOT NULL ," +
                              "Bezeichnung VARCHAR(20) NOT NULL ," +
                              "ButtonX INTEGER NOT NULL ," +
                              "ButtonY INTEGER NOT NULL ," +
                              "SizeW INTEGER NOT NULL ," +
                              "SizeH INTEGER NOT NULL ," +
                              "Labelfarbe BIGINT NOT NULL ," +
                              "Labelkursiv TINYINT NOT NULL ," +
                              "Labelfett TINYINT NOT NULL ," +
                              "LabelTag VARCHAR(20) NOT NULL ," +
                              "Raum INTEGER NOT NULL ," +
                              "Gedreht TINYINT NOT NULL, " +
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqllabel (ID INTEGER NOT NULL ," +
                              "Bezeichnung VARCHAR(20) NOT NULL ," +
                              "ButtonX INTEGER NOT NULL ," +
                              "ButtonY INTEGER NOT NULL ," +
                              "SizeW INTEGER NOT NULL ," +
                              "SizeH INTEGER NOT NULL ," +
                              "Labelfarbe BIGINT NOT NULL ," +
                              "Labelkursiv TINYINT NOT NULL ," +
                              "Labelfett TINYINT NOT NULL ," +
                              "LabelTag VARCHAR(20) NOT NULL ," +
                              "Raum INTEGER NOT NULL ," +
                              "Gedreht TINYINT NOT NULL, " +
                              "PRIMARY KEY (ID))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the bitmaps placed on a room's plan, keyed on ID. Bezeichnung holds up to fifty
        /// characters.
        /// </summary>
        private void CreateDataTableBitmaps(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // The bitmap file sits under sDataPath.
                string name = sDataPath + "\\katpsqlbitm.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE katpsqlbitm IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The size columns here are ButtonW and ButtonH, while katpsqltipl and
                    // katpsqllabel call theirs SizeW and SizeH.
                    sqltext = "CREATE TABLE katpsqlbitm IN DICTIONARY USING 'katpsqlbitm.mkd' " +
                              "(ID INTEGER NOT NULL ,"+
                              "Bezeichnung VARCHAR(50) NOT NULL ,"+
                              "ButtonX INTEGER NOT NULL ,"+
                              "ButtonY INTEGER NOT NULL ,"+
                              "ButtonW INTEGER NOT NULL ,"+
                              "ButtonH INTEGER NOT NULL ,"+
                              "ButtonTag VARCHAR(20) NOT NULL ,"+
                              "Raum INTEGER NOT NULL, "+
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    sqltext = "CREATE TABLE katpsqlbitm (ID INTEGER NOT NULL ," +
                              "Bezeichnung VARCHAR(50) NOT NULL ," +
                              "ButtonX INTEGER NOT NULL ," +
                              "ButtonY INTEGER NOT NULL ," +
                              "ButtonW INTEGER NOT NULL ," +
                              "ButtonH INTEGER NOT NULL ," +
                              "ButtonTag VARCHAR(20) NOT NULL ," +
                              "Raum INTEGER NOT NULL, " +
                              "PRIMARY KEY (ID))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the checked-in-room table. key1 on Zimmernummer is not unique, so the same room
        /// number can appear in several rows.
        /// </summary>
        private void CreateDataTableEingecheckteZimmer(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\kazisql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE kazisql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Ankunft and Abreise are DECIMAL(6,0), so each holds at most six digits.
                    sqltext = "CREATE TABLE kazisql IN DICTIONARY USING 'kazisql.mkd' "+
                              "(Zimmernummer decimal(4,0) NOT NULL ," +
                              "Gastname CHAR(30)," +
                              "Tischnummer decimal(16,2)," +
                              "Gastinfo CHAR(250)," +
                              "ZimmerMitBett decimal(5,0), "+
                              "Ankunft decimal(6,0)," +
                              "Abreise decimal(6,0)," +
                              "Filler CHAR(188))";
                }
                else
                {
                    // Zimmernummer is DECIMAL(4,0), so room numbers go up to 9999. Tischnummer
                    // uses the DECIMAL(16,2) form of kaketisql and not the BIGINT of the
                    // table-plan tables.
                    sqltext = "CREATE TABLE kazisql (Zimmernummer decimal(4,0) NOT NULL ," +
                              "Gastname CHAR(30)," +
                              "Tischnummer decimal(16,2)," +
                              "Gastinfo CHAR(250)," +
                              "ZimmerMitBett decimal(5,0), " +
                              "Ankunft decimal(6,0)," +
                              "Abreise decimal(6,0)," +
                              "Filler CHAR(188))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                // Created only if the CREATE succeeded. Being non-unique, it speeds lookups by
                // room without limiting rows per room.
                sqltext = "CREATE INDEX key1 ON kazisql (zimmernummer)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }            
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the reservation table keyed on a VARCHAR(50) ID. Raucher is NOT NULL without a
        /// default, so every insert must set it.
        /// </summary>
        private void CreateDataTablekaressql(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\karessql.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE karessql IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Twenty-three columns. ID, ART, Status and Raucher are NOT NULL, and GuestID
                    // is eight characters, the width of gasqlkurz in kagasql.
                    sqltext = "CREATE TABLE karessql IN DICTIONARY USING 'karessql.mkd' "+
                              "(ID VARCHAR(50) NOT NULL ,"+
                              "ART CHAR(1) NOT NULL ,"+
                              "Status CHAR(1) NOT NULL ,"+
                              "DateFrom DATETIME,"+
                              "DateTo DATETIME,"+
                              "TimeFrom DATETIME,"+
                              "TimeTo DATETIME,"+
                              "TableNr BIGINT,"+
                              "RoomNumber BIGINT,"+
                              "GuestID VARCHAR(8),"+
                              "Titel VARCHAR(25),"+
                              "Anrede VARCHAR(25),"+
                              "Name VARCHAR(30),"+
                              "Vorname VARCHAR(30),"+
                              "Telefon VARCHAR(25),"+
                              "Email VARCHAR(30),"+
                              "Personen BIGINT,"+
                              "Kinder BIGINT,"+
                              "KlKinder BIGINT,"+
                              "Notiz VARCHAR(200),"+
                              "Notizs VARCHAR(200),"+
                              "Raucher BIT NOT NULL ,"+
                              "StatusBez VARCHAR(20),"+
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    // Same twenty-three columns for a new file, in the same order as the linking
                    // branch.
                    sqltext = "CREATE TABLE karessql (ID VARCHAR(50) NOT NULL ," +
                              "ART CHAR(1) NOT NULL ," +
                              "Status CHAR(1) NOT NULL ," +
                              "DateFrom DATETIME," +
                              "DateTo DATETIME," +
                              "TimeFrom DATETIME," +
                              "TimeTo DATETIME," +
                              "TableNr BIGINT," +
                              "RoomNumber BIGINT," +
                              "GuestID VARCHAR(8)," +
                              "Titel VARCHAR(25)," +
                              "Anrede VARCHAR(25)," +
                              "Name VARCHAR(30)," +
                              "Vorname VARCHAR(30)," +
                              "Telefon VARCHAR(25)," +
                              "Email VARCHAR(30)," +
                              "Personen BIGINT," +
                              "Kinder BIGINT," +
                              "KlKinder BIGINT," +
                              "Notiz VARCHAR(200)," +
                              "Notizs VARCHAR(200)," +
                              "Raucher BIT NOT NULL ," +
                              "StatusBez VARCHAR(20)," +
                              "PRIMARY KEY (ID))";
                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                sqltext = "CREATE UNIQUE INDEX key0 ON karessql (ID, ID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the reservation settings: display colours, fonts and mail settings, keyed on ID.
        /// emailsettings is NOT NULL without a default.
        /// </summary>
        private void CreateDataTablekaressqlsettings(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\karessqlsettings.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE karessqlsettings IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // Twenty-three columns. mailtext2 is VARCHAR(500), while the other five
                    // mailtext columns are VARCHAR(50).
                    sqltext = "CREATE TABLE karessqlsettings IN DICTIONARY USING 'karessqlsettings.mkd' " +
                              "(ID BIGINT NOT NULL ,"+
                              "RoundTime BIGINT,"+
                              "ColorA BIGINT,"+
                              "ColorE BIGINT,"+
                              "ColorU BIGINT,"+
                              "ColorV BIGINT,"+
                              "ColorN BIGINT,"+
                              "FontTimeBarBez VARCHAR(50),"+
                              "FontTimeBarSize DOUBLE,"+
                              "FontTischListBez VARCHAR(50),"+
                              "FontTischListSize DOUBLE,"+
                              "mailFrom VARCHAR(50),"+
                              "mailsmtp VARCHAR(50),"+
                              "mailport BIGINT,"+
                              "mailtext1 VARCHAR(50),"+
                              "mailtext2 VARCHAR(500),"+
                              "mailtext3 VARCHAR(50),"+
                              "mailtext4 VARCHAR(50),"+
                              "mailtext5 VARCHAR(50),"+
                              "mailtext6 VARCHAR(50),"+
                              "mailuser VARCHAR(50),"+
                              "mailpw VARCHAR(50),"+
                              "emailsettings BIT NOT NULL ,"+
                              "PRIMARY KEY (ID))";
                }
                else
                {
                    // Same twenty-three columns for a new file, in the same order as the linking
                    // branch.
                    sqltext = "CREATE TABLE karessqlsettings (ID BIGINT NOT NULL ," +
                              "RoundTime BIGINT," +
                              "ColorA BIGINT," +
                              "ColorE BIGINT," +
                              "ColorU BIGINT," +
                              "ColorV BIGINT," +
                              "ColorN BIGINT," +
                              "FontTimeBarBez VARCHAR(50)," +
                              "FontTimeBarSize DOUBLE," +
                              "FontTischListBez VARCHAR(50)," +
                              "FontTischListSize DOUBLE," +
                              "mailFrom VARCHAR(50)," +
                              "mailsmtp VARCHAR(50)," +
                              "mailport BIGINT," +
                              "mailtext1 VARCHAR(50)," +
                              "mailtext2 VARCHAR(500)," +
                              "mailtext3 VARCHAR(50)," +
                              "mailtext4 VARCHAR(50)," +
                              "mailtext5 VARCHAR(50)," +
                              "mailtext6 VARCHAR(50)," +
                              "mailuser VARCHAR(50)," +
                              "mailpw VARCHAR(50)," +
                              "emailsettings BIT NOT NULL ," +
                              "PRIMARY KEY (ID))";

                }
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
                sqltext = "CREATE UNIQUE INDEX key0 ON karessqlsettings (ID, ID)";
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the kitchen display table. It has no primary key. nummer is an IDENTITY column,
        /// so inserting 0 lets the engine number each row.
        /// </summary>
        private void CreateDataTableBondisplay(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\bondisplay.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE bondisplay IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The table is created as BonDisplay but checked and dropped in lower case.
                    // That works because the schema check compares names in lower case.
                    sqltext = "CREATE TABLE BonDisplay IN DICTIONARY USING 'bondisplay.mkd' "+
                              "(ID VARCHAR(50),"+
                              "DatumVon DATETIME,"+
                              "DatumBis DATETIME,"+
                              "Artikelnr CHAR(10),"+
                              "Artikelbez VARCHAR(50),"+
                              "Preis DOUBLE,"+
                              "Kellner CHAR(10),"+
                              "Kellnername VARCHAR(50),"+
                              "Tisch BIGINT,"+
                              "Bon BIGINT,"+
                              "Status VARCHAR(1),"+
                              "Beilage CHAR(1),"+
                              "BeilageID VARCHAR(50),"+
                              "Menge BIGINT,"+
                              "BeilReihe BIGINT,"+
                              "BonReihe BIGINT,"+
                              "FertigZeitMin BIGINT,"+
                              "knz CHAR(1),"+
                              "nummer IDENTITY DEFAULT '0')";
                }
                else
                {
                    // The new-file branch also uses the mixed-case name BonDisplay. All nineteen
                    // columns may be null except that nummer is filled by the engine.
                    sqltext = "CREATE TABLE BonDisplay " +
                              "(ID VARCHAR(50)," +
                              "DatumVon DATETIME," +
                              "DatumBis DATETIME," +
                              "Artikelnr CHAR(10)," +
                              "Artikelbez VARCHAR(50)," +
                              "Preis DOUBLE," +
                              "Kellner CHAR(10)," +
                              "Kellnername VARCHAR(50)," +
                              "Tisch BIGINT," +
                              "Bon BIGINT," +
                              "Status VARCHAR(1)," +
                              "Beilage CHAR(1)," +
                              "BeilageID VARCHAR(50)," +
                              "Menge BIGINT," +
                              "BeilReihe BIGINT," +
                              "BonReihe BIGINT," +
                              "FertigZeitMin BIGINT," +
                              "knz CHAR(1)," +
                              "nummer IDENTITY DEFAULT '0')";

                }
                // No index statement follows, so nummer is numbered by the engine but no key is
                // declared on it.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Creates the kitchen display settings: message path, colour pairs per state, wait time
        /// and font. It has no key. DispFontBold must always be supplied.
        /// </summary>
        private void CreateDataTableBondisplayEinst(PsqlConnection pNew, bool createfile)
        {
            try
            {
                // This file sits under sDataPath.
                string name = sDataPath + "\\bondisplayeinst.mkd";
                string sqltext = string.Empty;
                PsqlCommand pCommand = null;
                if (createfile == true)
                {
                    sqltext = "DROP TABLE bondisplayeinst IN DICTIONARY";
                    pCommand = new PsqlCommand(sqltext, pNew);
                    pCommand.ExecuteNonQuery();
                }
                if (File.Exists(name))
                {
                    // The colour columns come in pairs, an H and a V column for each of Offen,
                    // Fertig, Storno and Wait, all BIGINT. tTimeWait is a plain BIGINT as well.
                    sqltext = "CREATE TABLE BonDisplayEinst IN DICTIONARY USING 'bondisplayeinst.mkd' " +
                              "(MessagePath VARCHAR(100)," +
                              "cOffenH BIGINT," +
                              "cOffenV BIGINT," +
                              "cFertigH BIGINT," +
                              "cFertigV BIGINT," +
                              "cStornoH BIGINT," +
                              "cStornoV BIGINT," +
                              "cWaitH BIGINT," +
                              "cWaitV BIGINT," +
                              "tTimeWait BIGINT," +
                              "DispFontFamily VARCHAR(50)," +
                              "DispFontSize DOUBLE," +
                              "DispFontBold BIT NOT NULL)";
                }
                else
                {
                    sqltext = "CREATE TABLE BonDisplayEinst (MessagePath VARCHAR(100)," +
                              "cOffenH BIGINT," +
                              "cOffenV BIGINT," +
                              "cFertigH BIGINT," +
                              "cFertigV BIGINT," +
                              "cStornoH BIGINT," +
                              "cStornoV BIGINT," +
                              "cWaitH BIGINT," +
                              "cWaitV BIGINT," +
                              "tTimeWait BIGINT," +
                              "DispFontFamily VARCHAR(50)," +
                              "DispFontSize DOUBLE," +
                              "DispFontBold BIT NOT NULL)";

                }
                // This is the last table of the schema check. A failure here sets -16, which is
                // then the code the caller sees unless something later overwrites it.
                pCommand = new PsqlCommand(sqltext, pNew);
                pCommand.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
            catch (Exception ex)
            {
                _errorNumber = -16;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted SQL literal. For example,
        /// D:\\O'Neil becomes D:\\O''Neil. Null is returned as null, which concatenates as an empty
        /// string.
        /// </summary>
        private static string EscapeSqlLiteral(string value)
        {
            // Only single quotes are changed. For example, a path without quotes comes back
            // unchanged and goes into the CREATE DATABASE literal as it is.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Creates the main database on the server, then writes its ODBC DSN under
        /// HKEY_LOCAL_MACHINE. Writing there needs administrative rights. Any failure, including
        /// the registry write, is logged with -99 and not rethrown.
        /// </summary>
        private void CreateDatabase()
        {
            try
            {
                // A fresh connection is used, so _pCon, which failed to open, is left as it is.
                PsqlConnection con = new PsqlConnection();
                // The connection names only the server and no DSN, because the database it would
                // name does not exist yet.
                con.ConnectionString = "ServerName=" + sServer;
                // If Open throws, the catch below logs it with -99, and neither the database nor
                // the DSN entry is created.
                con.Open();
                // Reached only after Open returned. The state test then decides whether the
                // creation statements run.
                if (con.State == System.Data.ConnectionState.Open)
                {
                    // IF NOT EXISTS makes a repeated call harmless. The dictionary and the data
                    // files share the same path, the one the schema check later searches for .mkd
                    // files.
                    string sqltext = "CREATE DATABASE IF NOT EXISTS " + sDatabase + " DICTIONARY_PATH '" + EscapeSqlLiteral(sDataPath) + "' DATA_PATH '" + EscapeSqlLiteral(sDataPath) + "'";
                    PsqlCommand pCommand = new PsqlCommand(sqltext, con);
                    // The database name is placed into the statement unquoted and only the two
                    // paths are escaped, so the name from the INI must be a plain identifier.
                    pCommand.ExecuteNonQuery();
                    // Switching to the new database checks that it can be opened before the DSN
                    // entry pointing at it is written.
                    con.ChangeDatabase(sDatabase);
                    // The key name under ODBC.INI is the DSN name, the same value
                    // setConnectionStringPVSW passes as ServerDSN. DBQ names the engine database
                    // it maps to.
                    RegistryKey Kali = Registry.LocalMachine.CreateSubKey("SOFTWARE\\ODBC\\ODBC.INI\\" +sDatabase);
                    // Description and DBQ both take the database name, so the DSN, its description
                    // and the engine database all share that one name.
                    Kali.SetValue("Description", sDatabase);
                    Kali.SetValue("DBQ", sDatabase);
                    // The driver path is a fixed location, written under both Driver and Original
                    // Driver.
                    Kali.SetValue("Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll");
                    Kali.SetValue("OpenMode", "0");
                    Kali.SetValue("Original Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll");
                    // Closing the key writes nothing further. All values above were set by
                    // SetValue as they ran.
                    Kali.Close();
                }
                con.Close();
            }
            catch (Exception ex)
            {
                // The constructor sets -2 right after this returns, so the caller never sees -99
                // from this path. Only the log keeps the creation error.
                _errorNumber = -99;
                WriteLogFilePsql(ex.Message);
            }
        }

        /// <summary>
        /// Same steps as CreateDatabase, for the supplier database, path and server. It has no try
        /// block, so any failure propagates to the caller.
        /// </summary>
        private void CreateDatabaseLi()
        {
            PsqlConnection con = new PsqlConnection();
            // In the two-database layout sServerLi holds the main SQL server name, so the supplier
            // database is created on that same server.
            con.ConnectionString = "ServerName=" + sServerLi;
            con.Open();
            if (con.State == System.Data.ConnectionState.Open)
            {
                // The supplier path is used as both dictionary and data path, the same folder the
                // schema check searches for the supplier files.
                string sqltext = "CREATE DATABASE IF NOT EXISTS " + sDatabaseLi + " DICTIONARY_PATH '" + EscapeSqlLiteral(sDataPathLi) + "' DATA_PATH '" + EscapeSqlLiteral(sDataPathLi) + "'";
                PsqlCommand pCommand = new PsqlCommand(sqltext, con);
                // A failure here or later, including the registry write, leaves this method at
                // once, and the connection opened above is not closed on that path.
                pCommand.ExecuteNonQuery();
                con.ChangeDatabase(sDatabaseLi);
                // Writes a second DSN entry, named after the supplier database, alongside the main
                // one.
                RegistryKey Kali = Registry.LocalMachine.CreateSubKey("SOFTWARE\\ODBC\\ODBC.INI\\" + sDatabaseLi);
                Kali.SetValue("Description", sDatabaseLi);
                Kali.SetValue("DBQ", sDatabaseLi);
                Kali.SetValue("Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll");
                Kali.SetValue("OpenMode", "0");
                Kali.SetValue("Original Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll");
                Kali.Close();
            }
            con.Close();
        }

        /// <summary>
        /// Closes both connections if they are open. A shared connection is closed only once,
        /// because the second check sees it already closed. hmode is not read, and the result is
        /// always 0.
        /// </summary>
        public int CloseDatabase(int hmode)
        {
            // The null check covers a constructor whose main connection never got created. The
            // state check skips a connection that is already closed.
            if (_pCon != null && _pCon.State == ConnectionState.Open)
            {
                _pCon.Close();
            }
            // When _pConLi is the same object as _pCon, the first block has already closed it and
            // this test finds it closed.
            if(_pConLi != null && _pConLi.State == ConnectionState.Open)
                _pConLi.Close();
            // The result does not depend on whether any connection was open, so 0 carries no
            // information about the close.
            return (0);
        }

        #endregion

        /// <summary>
        /// Returns the same value as the ErrorNumber getter, whatever the last failing step wrote.
        /// </summary>
        public int GetErrorCode()
        {
            return _errorNumber;
        }

        #region help
        /// <summary>
        /// Appends one line to kalog&lt;workstation&gt;.log in the current working directory, so
        /// each workstation writes its own file. Errors while logging are swallowed, so logging
        /// never throws out of the handlers that call it.
        /// </summary>
        private void WriteLogFilePsql(String message)
        {
            try
            {
                // For workstation 3 the file is kalog3.log. The name carries no folder, so it ends
                // up in the current working directory.
                string LogFilefilename = "kalog" + _ws + ".log";
                // Opening with append set to true creates the file on first use and keeps earlier
                // entries.
                StreamWriter sw = new StreamWriter(LogFilefilename, true);
                // The local time is read once, so every field of the prefix comes from the same
                // moment.
                DateTime DTim = System.DateTime.Now;
                // Builds a fixed prefix: day and month as two digits, the last two digits of the
                // year, then hour, minute and second as two digits. For example, 9:05:03 on the
                // 7th of month 4 in a year ending 31 gives "CD:07.04.31 KD:00.00.00 09:05:03,00
                // PW:0 ". The KD and PW fields are always written as zeros.
                string aktdata = "CD:" + String.Format("{0:D2}", DTim.Day) + "." + String.Format("{0:D2}", DTim.Month) + "." + DTim.Year.ToString().Substring(2, 2) + " KD:00.00.00 " + String.Format("{0:D2}", DTim.Hour) + ":" + String.Format("{0:D2}", DTim.Minute) + ":" + String.Format("{0:D2}", DTim.Second) + ",00 PW:0 ";
                // Every line from this class carries the PsqlCreateDatabase: tag after the date
                // prefix, whichever method logged it.
                sw.WriteLine(aktdata + "PsqlCreateDatabase: " + message);
                // Closing flushes the line to disk and releases the file, so the next call can
                // open it again in append mode.
                sw.Close();
            }
            catch (Exception)
            { }
        }
        #endregion
    }
}
