/*
 * Opens the Pervasive PSQL connections for the online, offline and external databases, guarded by
 * a lockfile that marks a database check in progress. OpenDatabase claims the lockfile, calls
 * TryOpenDB to open the connections, runs CheckTablesAndFiles for modes 1 and 2, releases the
 * lockfile, then points _conExec and sDataPath at the active side and builds or reopens the helper
 * and the log. TryOpenDB creates a missing database through CreateDatabase, CreateDatabaseOFF or
 * CreateDatabaseEX and retries the open once. Failures are not thrown; they are reported through
 * the shared _errorNumber field, which callers must read after OpenDatabase returns. The create
 * methods also reuse the shared _conExec, cmd and sSQL fields.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using System.IO;
using System.Data;
using readParam;
using kalog;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region public Sub/Function

        /// <summary>
        /// Runs in mode 0, 1 or 2; mode 0 is handled in the code but not in the German notes below.
        /// On success _errorNumber stays 0. Otherwise it is -1 (no lockfile path, an online failure
        /// or any failed create), -3 (offline or external failure), -6 (lockfile held elsewhere),
        /// -8 (server connection limit) or whatever CheckTablesAndFiles sets.
        /// </summary>
        public void OpenDatabase(int Modus)
        {
            iModusOpenDB = Modus;
            //Modus
            // 1 - allgemeines DB-Öffnen
            // 2 - DB-Öffnen beim Reorganisieren
            _errorNumber = 0;

            // A null or empty lockfile path stops the open with -1 before any file or connection
            // is touched.
            if (string.IsNullOrEmpty(sLockfile))
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "Fehler beim Auslesen der Datei " + sParam);
                _errorNumber = -1;
                return;
            }
            //In Lockfile die WS-Nummer eintragen. Wenn die Datei schon vorhanden ist - Fehler ausgeben!
            //Erst bei allen Stationen sw.Close() - bis jetzt waren immer gleichzeitige Zugriffe möglich!
            try
            {
                // Passing false for append truncates the file and keeps it open for writing. While
                // one writer holds it, a second StreamWriter on the same path throws, and the
                // catch below turns that throw into -6.
                sw = new StreamWriter(sLockfile, false);
            }
            catch
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB Check wird gerade an einer anderen Arbeitsstation durchgeführt");
                _errorNumber = -6;
                return;
            }
            // In mode 0 the lock only checks whether a check is running elsewhere and is released
            // at once. Modes 1 and 2 hold it until their table checks are done.
            if (Modus == 0)
                sw.Close();

            // Mode 2 opens only the offline connection. Modes 0 and 1 open either the online
            // connection (plus the external one) or the offline connection, depending on bOffline.
            TryOpenDB(Modus == 2);
            if (_errorNumber != 0)
            {
                // sw is already closed in mode 0, so only modes 1 and 2 release it here. Every
                // exit in these modes must close it, or other workstations keep getting -6.
                if (Modus > 0)
                    sw.Close();
                //Programm beenden kommt vom Optionen-Formular
                return;
            }

            if (Modus == 1)
            {
                // Mode 1 passes true only when running online. Mode 2 always passes false because
                // it opened only the offline side.
                CheckTablesAndFiles(!bOffline);
                if (_errorNumber != 0)
                {
                    if (Modus > 0)
                        sw.Close();
                    //Programm beenden kommt vom Optionen-Formular
                    return;
                }
            }
            if (Modus == 2)
            {
                CheckTablesAndFiles(false);
                if (_errorNumber != 0)
                {
                    if (Modus > 0)
                        sw.Close();
                    //Programm beenden kommt vom Optionen-Formular
                    return;
                }
            }

            // The success path releases the lock before the connections are switched over.
            if (Modus > 0)
                sw.Close();

            // The connection chosen here is the one handed to the helper below. Offline mode also
            // switches sDataPath to the offline data path.
            if (bOffline)
            {
                _conExec = _conOFF;
                sDataPath = sDataPathOFF;
            }
            else
            {
                _conExec = _con;
                //Wenn am offlinemodus gearbeitet wird, kann keine online-Verbindung zu SQL bestehen
                //Am BELIEFERNDEN Supermarkt wird von extern zugegriffen - Sowohl online als auch offline
                if (_conOFF != null && _conOFF.State == System.Data.ConnectionState.Open)
                    _conOFF.Close();
            }

            // Mode 2 ends here and leaves the helper and the log untouched.
            if (Modus != 2)
            {
                // The helper is built once from the active connection, the external connection,
                // both data paths and the per-table bDB_extern flags. On later calls only
                // OpenBtrieve is called on the existing instance.
                if (help == null)
                    help = new kahelp.clsKahelp(_conExec, _conEX, sDataPath, sDataPathEX, bDB_extern_AR, bDB_extern_BD, bDB_extern_CD, bDB_extern_GA, bDB_extern_GS, bDB_extern_KB, bDB_extern_KI, bDB_extern_LI, bDB_extern_ZI, bDB_extern_FAP, sPRSTART, sWSNR, log);
                else
                    help.OpenBtrieve();

                //jetzt erst Log initialisieren - vorher darf kein Schreibvorgang erfolgen!
                log = null;
                // The new log needs a record from the helper's IK table, so it can only be built
                // after the helper exists. It is then handed back to the helper so that both write
                // to the same log.
                log = new kalog.clsKalog(sWSNR, sWorkingDirectory, help.BtrvRec[kahelp.clsKahelp.Table.IK]);
                help.log = log;
                help.WG_dreistellig = param.WG_dreistellig;
                help.TelveVexStammgaesteText = param.TelveVexStammgaesteText;
                
            }

        }

        #endregion

        #region private Sub/Function

        /// <summary>
        /// Opens the online connection _con, plus _conEX when bDB_extern is set, if neither
        /// NurOffline nor bOffline is true; otherwise it opens only _conOFF. Existing connection
        /// objects are reused and are opened only when their state is Closed. When the online open
        /// fails with a PsqlException, the external block still runs and may overwrite the error
        /// code set earlier.
        /// </summary>
        private void TryOpenDB(bool NurOffline)
        {
            //Verbindung ÖFFNEN
            if (!NurOffline && !bOffline)
            {
                try
                {
                    if (_con == null)
                        _con = new PsqlConnection(sConnectionString);
                    if (_con.State == System.Data.ConnectionState.Closed)
                    {
                        _con.Open();
                    }
                }
                catch (PsqlException ex)
                {
                    // Codes -1206 and -3398 are treated as database not found. The database is
                    // created on the server and the open is retried once; a failed create or a
                    // failed retry both give -1.
                    if (ex.Number == -1206 | ex.Number == -3398)
                    { //SQL_SPECIFIED_DATABASE_NOT_FOUND -> CreateDatabase
                        if (!CreateDatabase())
                            _errorNumber = -1;
                        else
                        {
                            try
                            {
                                _con.Open();
                            }
                            catch (Exception ex2)
                            {
                                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Online: " + ex2.Message);
                                _errorNumber = -1;
                            }
                        }
                    }
                    else
                    {
                        // Code -1903 (connection limit reached) is reported as -8 without a log
                        // entry.
                        if (ex.Number == -1903) //SQL_MAXIMUM_CONNECTION_COUNT_exceeded
                            _errorNumber = -8;
                        else
                        {
                            log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Online: " + ex.Message);
                            _errorNumber = -1;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any non-PSQL failure returns at once, so the external connection is not
                    // attempted.
                    log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Online: " + ex.Message);
                    _errorNumber = -1;
                    return;
                }
            }
            // Reduces to NurOffline || bOffline, so exactly one of the online and offline blocks
            // runs on each call.
            if (!NurOffline && bOffline || NurOffline)
            {
                try
                {
                    if (_conOFF == null)
                        _conOFF = new PsqlConnection(sConnectionStringOFF);
                    if (_conOFF.State == System.Data.ConnectionState.Closed)
                        _conOFF.Open();
                }
                catch (PsqlException ex)
                {
                    if (ex.Number == -1206 | ex.Number == -3398) //SQL_SPECIFIED_DATABASE_NOT_FOUND -> CreateDatabase
                    {
                        // A failed offline create gives -1, while a failed retry or any other
                        // offline error gives -3.
                        if (!CreateDatabaseOFF())
                            _errorNumber = -1;
                        else
                        {
                            try
                            {
                                _conOFF.Open();
                            }
                            catch (Exception ex2)
                            {
                                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Offline: " + ex2.Message);
                                _errorNumber = -3;
                            }
                        }
                    }
                    else
                    {
                        if (ex.Number == -1903) //SQL_MAXIMUM_CONNECTION_COUNT_exceeded
                            _errorNumber = -8;
                        else
                        {
                            log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Offline: " + ex.Message);
                            _errorNumber = -3;
                        }
                    }
                }
                catch (Exception ex)
                {
                    log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Offline: " + ex.Message);
                    _errorNumber = -3;
                    return;
                }
            }
            // The external database is opened only on the online path and only when bDB_extern is
            // set.
            if (!NurOffline && !bOffline && bDB_extern)
            {
                try
                {
                    if (_conEX == null)
                        _conEX = new PsqlConnection(sConnectionStringEX);

                    if (_conEX.State == System.Data.ConnectionState.Closed)
                        _conEX.Open();
                }
                catch (PsqlException ex)
                {
                    if (ex.Number == -1206 | ex.Number == -3398) //SQL_SPECIFIED_DATABASE_NOT_FOUND -> CreateDatabase
                    {
                        // Follows the online pattern, but a failed retry or other error gives -3
                        // while a failed create still gives -1.
                        if (!CreateDatabaseEX())
                            _errorNumber = -1;
                        else
                        {
                            try
                            {
                                _conEX.Open();
                            }
                            catch (Exception ex2)
                            {
                                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Artikel: " + ex2.Message);
                                _errorNumber = -3;
                            }
                        }
                    }
                    else
                    {
                        if (ex.Number == -1903) //SQL_MAXIMUM_CONNECTION_COUNT_exceeded
                            _errorNumber = -8;
                        else
                        {
                            log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Artikel: " + ex.Message);
                            _errorNumber = -3;
                        }
                    }
                }
                catch (Exception ex)
                {
                    log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Artikel: " + ex.Message);
                    _errorNumber = -3;
                }
            }
        }
        /// <summary>
        /// Creates the online database sDatabase on sServer and registers it as an ODBC data
        /// source. It logs any exception and returns false. It connects with only a server name
        /// because the target database does not exist yet, and it replaces _conExec with this
        /// temporary connection.
        /// </summary>
        private bool CreateDatabase()
        {
            Microsoft.Win32.RegistryKey Key;
            try
            {
                _conExec = new PsqlConnection();
                _conExec.ConnectionString = "Server Name=" + sServer;
                _conExec.Open();

                // Dictionary and data files share one directory, and text uses Windows code page
                // 1252. IF NOT EXISTS leaves an existing database in place, so a retry after a
                // partial earlier run does not fail on this statement.
                sSQL = "CREATE DATABASE IF NOT EXISTS " + sDatabase + " DICTIONARY_PATH '" + sDataPath + "' DATA_PATH '" + sDataPath + "' ENCODING 'CP1252'";
                cmd.Connection = _conExec;
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.ExecuteNonQuery();

                // Switching into the new database checks that it can be opened before the DSN is
                // written. If this throws, no registry entry is made.
                _conExec.ChangeDatabase(sDatabase);

                // Writes the DSN under HKLM\SOFTWARE\ODBC\ODBC.INI, using the database name as the
                // key name, Description and DBQ, and points it at the PSQL client ODBC driver at a
                // fixed install path. Without write access to HKLM the exception is caught and
                // false is returned.
                Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBC.INI\" + sDatabase, Microsoft.Win32.RegistryKeyPermissionCheck.Default);
                Key.SetValue("Description", sDatabase, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("DBQ", sDatabase, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("OpenMode", "0", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Original Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.Close();

                // On success the temporary server connection is closed; OpenDatabase assigns
                // _conExec again afterwards.
                _conExec.Close();
                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Online: " + ex.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Online: " + ex.Message);
            }
            return false;
        }
        /// <summary>
        /// Offline counterpart of CreateDatabase. It uses sServerOFF, sDatabaseOFF and sDataPathOFF
        /// and logs with the DB-Offline prefix.
        /// </summary>
        private bool CreateDatabaseOFF()
        {
            Microsoft.Win32.RegistryKey Key;
            try
            {
                _conExec = new PsqlConnection();
                _conExec.ConnectionString = "Server Name=" + sServerOFF;
                _conExec.Open();

                sSQL = "CREATE DATABASE IF NOT EXISTS " + sDatabaseOFF + " DICTIONARY_PATH '" + sDataPathOFF + "' DATA_PATH '" + sDataPathOFF + "' ENCODING 'CP1252'";
                cmd.Connection = _conExec;
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.ExecuteNonQuery();

                _conExec.ChangeDatabase(sDatabaseOFF);

                Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBC.INI\" + sDatabaseOFF, Microsoft.Win32.RegistryKeyPermissionCheck.Default);
                Key.SetValue("Description", sDatabaseOFF, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("DBQ", sDatabaseOFF, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("OpenMode", "0", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Original Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.Close();

                _conExec.Close();
                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Offline: " + ex.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Offline: " + ex.Message);
            }
            return false;
        }
        /// <summary>
        /// External counterpart of CreateDatabase. It creates sDatabaseEX in sDataPathEX on the
        /// online server sServer and logs with the DB-Extern prefix.
        /// </summary>
        private bool CreateDatabaseEX()
        {
            Microsoft.Win32.RegistryKey Key;
            try
            {
                _conExec = new PsqlConnection();
                _conExec.ConnectionString = "Server Name=" + sServer;
                _conExec.Open();

                sSQL = "CREATE DATABASE IF NOT EXISTS " + sDatabaseEX + " DICTIONARY_PATH '" + sDataPathEX + "' DATA_PATH '" + sDataPathEX + "' ENCODING 'CP1252'";
                cmd.Connection = _conExec;
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.ExecuteNonQuery();

                _conExec.ChangeDatabase(sDatabaseEX);

                Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBC.INI\" + sDatabaseEX, Microsoft.Win32.RegistryKeyPermissionCheck.Default);
                Key.SetValue("Description", sDatabaseEX, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("DBQ", sDatabaseEX, Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("OpenMode", "0", Microsoft.Win32.RegistryValueKind.String);
                Key.SetValue("Original Driver", @"C:\Program Files\Pervasive Software\PSQL\bin\w3odbcci.dll", Microsoft.Win32.RegistryValueKind.String);
                Key.Close();

                _conExec.Close();
                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Extern: " + ex.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.Keiner, "DB-Extern: " + ex.Message);
            }
            return false;
        }
        #endregion
    }

}
