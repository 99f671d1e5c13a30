/*
 * Creates a set of Pervasive SQL tables. Each method builds one table and its key indexes, taking
 * the column definitions from Get_SQL_stringForCreateTable and a column array. Every method
 * follows the same order: choose a connection into _conExec, bind the shared cmd to it, reset the
 * table name and dictionary clauses, act on Status, then run CREATE TABLE and one or two CREATE
 * INDEX statements. The fields cmd, sSQL, sTable, sDictionaryTable, sDictionaryIndex and _conExec
 * are shared by all methods, so two calls must not run at the same time. Success returns true; an
 * exception is logged and yields false with _errorNumber set to -3.
 */
using System;

using Pervasive.Data.SqlClient;

using readParam;


namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region kalocksql

        /// <summary>
        /// Builds kalocksql with a unique key0 on locksqlkey and a second, non-unique key1 on
        /// locksqlwsnr. This is the only method here that picks its connection from StatusDB rather
        /// than from Online alone. It returns true only after the create and both index statements
        /// have run.
        /// </summary>
        private bool CreateTableKalocksql(int Status, int StatusDB, bool Online)
        {
            // When Online is true, StatusDB chooses among the online connections. When Online is
            // false, _conOFF is used whatever StatusDB holds.
            if (Online == true)
            {
                // StatusDB 0 runs on _con, and both 1 and 2 run on _conEX. Any other value leaves
                // _conExec as an earlier call set it, so the statements go to that connection.
                if (StatusDB == 0)
                    _conExec = _con;

                if (StatusDB == 1)
                    _conExec = _conEX;

                if (StatusDB == 2)
                    _conExec = _conEX;
            }
            else
            {
                _conExec = _conOFF;
            }

            // Every statement below runs through this one shared command object, so it has to
            // point at the chosen connection before the first ExecuteNonQuery.
            cmd.Connection = _conExec;
            // Only literal SQL text is sent. Clearing removes parameters left on the shared
            // command by earlier use, so they are not sent with these statements.
            cmd.Parameters.Clear();

            sTable = "kalocksql";
            // These clauses are reset before the switch because the fields are shared. Without the
            // reset, a previous Status 2 call would leave its IN DICTIONARY text in place, and a
            // later plain create would inherit it.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;
            
            try
            {
                // Status 0 and any value outside 0 to 2 only create. Status 1 first drops the
                // existing dictionary definition and then creates. Status 2 adds dictionary
                // clauses to the create and index statements.
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        // The drop runs at once, before the create. If it throws, for example
                        // because no such table is defined, control jumps to the catch, so nothing
                        // is created and false is returned.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // The data file is named after the table, here kalocksql.mkd. The trailing
                        // space keeps the opening parenthesis that follows apart from the quoted
                        // name.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                // With Status 0 this yields "CREATE TABLE kalocksql (" followed by the column
                // text. With Status 2 it yields "CREATE TABLE kalocksql IN DICTIONARY USING
                // 'kalocksql.mkd' (" followed by the same text.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Appends the text produced from sArrayKalock after the opening parenthesis. The
                // second argument is an empty string here, as in every method of this file.
                sSQL += Get_SQL_stringForCreateTable(sArrayKalock, "");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key0 is created only after the table exists, and UNIQUE rejects a repeated
                // locksqlkey. With Status 2 the statement reads "CREATE UNIQUE NOT MODIFIABLE
                // INDEX key0 IN DICTIONARY ON kalocksql (locksqlkey)".
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (locksqlkey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 has no UNIQUE, so several rows may share the same locksqlwsnr. It runs
                // last, so a failure here leaves the table and key0 in place.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (locksqlwsnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                
                // Reached only when the optional drop, the create and both index statements all
                // succeeded.
                return true;
            }
            catch (PsqlException ex)
            {
                // PsqlException is caught before the general Exception, and both branches write
                // the same text to the DEB log file. The log therefore shows the table name and
                // the message, but not which of the statements failed.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            // Statements that already ran are not undone here. After a failed index, the table
            // stays. After Status 1, the drop stays in effect even if the create failed. The
            // caller sees only false and -3 in _errorNumber.
            _errorNumber = -3;
            return false;
        }

        #endregion kalock

        #region kafasql

        /// <summary>
        /// Builds kafasql with one unique key0 on fakey. The connection depends only on Online:
        /// _con when true, _conOFF when false.
        /// </summary>
        private bool CreateTableKafaSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            // The shared command must be rebound on each call, because the previous method may
            // have left it on another connection.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            // sTable is set before the try so the catch blocks can put the table name in the log
            // message.
            sTable = "kafasql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                // Status handling is the same as for kalocksql. Status 1 drops with IN DICTIONARY
                // before the create; Status 2 only fills the two clause fields.
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKafa supplies the columns. The index below names fakey, so that column
                // must come out of this array, or the index statement fails after the table
                // already exists.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafa, "");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 0, sDictionaryIndex is empty, so this reads "CREATE UNIQUE NOT
                // MODIFIABLE INDEX key0 ON kafasql (fakey)"; "key0 " is followed directly by "ON".
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fakey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            // Reached after either catch. A Status 1 drop that already ran is not restored.
            _errorNumber = -3;
            return false;
        }

        #endregion kafasql

        #region kafaxsql

        /// <summary>
        /// Builds kafaxsql with a single unique key0 on faxzeilennr. It runs on _con or _conOFF
        /// according to Online.
        /// </summary>
        private bool CreateTableKafaxSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafaxsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                // A Status value such as 3 falls to default and behaves like 0, so the plain
                // create is attempted.
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaX, and they must include faxzeilennr for the index
                // below.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaX, "");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A single-column unique key, so each faxzeilennr value may appear in only one
                // row.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (faxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafaxsql

        #region kafalwsql

        /// <summary>
        /// Builds kafalwsql with a unique key0 on falwkey. The connection follows Online only.
        /// </summary>
        private bool CreateTableKafaLwSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafalwsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaLw. The create is executed immediately after the
                // text is assembled, before the index.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaLw, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 2 this reads "CREATE UNIQUE NOT MODIFIABLE INDEX key0 IN DICTIONARY
                // ON kafalwsql (falwkey)".
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (falwkey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafalwsql

        #region kafaNrsql

        /// <summary>
        /// Builds kafanrsql with a unique key0 on fanrkey. The table name in the SQL is all
        /// lowercase.
        /// </summary>
        private bool CreateTableKafaNrSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafanrsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaNr.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaNr, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A repeated fanrkey is rejected by the UNIQUE index once it exists.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fanrkey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafaNrsql

        #region kafaesql

        /// <summary>
        /// Builds kafaesql, whose key0 spans two columns. The connection follows Online only.
        /// </summary>
        private bool CreateTableKafaESql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafaesql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaE, which must include both faeart and faenr.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaE, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Uniqueness applies to the pair, not to each column. For example, rows (1, 5) and
                // (1, 6) both fit, but a second (1, 5) is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (faeart, faenr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafaesql

        #region kafaupsql

        /// <summary>
        /// Builds kafaupsql with a unique key0 on faupsortnr. The connection follows Online only.
        /// </summary>
        private bool CreateTableKafaUpSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafaupsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaUp.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaUp, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A single-column unique key, so each faupsortnr may occur once.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (faupsortnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafaupsql

        #region kafastsql

        /// <summary>
        /// Builds kafastsql with a unique key0 on fastkey. The connection follows Online only.
        /// </summary>
        private bool CreateTableKafaStSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafastsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaSt.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaSt, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The index is the last statement, so a failure here returns false while kafastsql
                // itself already exists.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fastkey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafastsql

        #region kafawaesql

        /// <summary>
        /// Builds kafawaesql with a unique key0 on fawaekey. The connection follows Online only.
        /// </summary>
        private bool CreateTableKafaWaeSql(int Status, bool Online)
        {
            if (Online == true)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafawaesql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaWae.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaWae, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 0 this reads "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kafawaesql
                // (fawaekey)".
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fawaekey)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafawaesql

        #region kafapsql

        /// <summary>
        /// Builds kafapsql with a unique key0 on fapwsnr. Here the online connection also depends
        /// on the field bDB_extern_FAP.
        /// </summary>
        private bool CreateTableKafaPSql(int Status, bool Online)
        {
            if (Online == true)
            {
                // When online, bDB_extern_FAP true sends the statements to _conEX and false sends
                // them to _con; offline always uses _conOFF, whatever the flag holds. The three
                // methods after this one make the same choice, so these four tables end up on the
                // same connection for a given flag value.
                if (bDB_extern_FAP == true)
                    _conExec = _conEX;
                else
                    _conExec = _con;
            }
            else
            {
                _conExec = _conOFF;
            }

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafapsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaP.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaP, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A single-column unique key on fapwsnr.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fapwsnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafapsql

        #region kafapxsql

        /// <summary>
        /// Builds kafapxsql with a two-column unique key0. The connection is chosen with
        /// bDB_extern_FAP, as in CreateTableKafaPSql.
        /// </summary>
        private bool CreateTableKafaPxSql(int Status, bool Online)
        {
            if (Online == true)
            {
                if (bDB_extern_FAP == true)
                    _conExec = _conEX;
                else
                    _conExec = _con;
            }
            else
            {
                _conExec = _conOFF;
            }

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafapxsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaPx.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaPx, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The key combines fapxwsnr and fapxzeilennr. The same fapxwsnr may repeat as long
                // as fapxzeilennr differs, so (7, 1) and (7, 2) can both exist.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fapxwsnr, fapxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafapxsql

        #region kafapprsql

        /// <summary>
        /// Builds kafapprsql with a two-column unique key0. The connection is chosen with
        /// bDB_extern_FAP.
        /// </summary>
        private bool CreateTableKafaPprSql(int Status, bool Online)
        {
            if (Online == true)
            {
                if (bDB_extern_FAP == true)
                    _conExec = _conEX;
                else
                    _conExec = _con;
            }
            else
            {
                _conExec = _conOFF;
            }

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafapprsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaPpr.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaPpr, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Uniqueness holds for the pair fapprwsnr and fapprzeilennr taken together.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fapprwsnr, fapprzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion kafapprsql

        #region kafapbs

        /// <summary>
        /// Builds kafapbssql with a three-column unique key0. The connection is chosen with
        /// bDB_extern_FAP, like the other three methods whose column arrays start with KafaP.
        /// </summary>
        private bool CreateTableKafaPbsSql(int Status, bool Online)
        {
            if (Online == true)
            {
                if (bDB_extern_FAP == true)
                    _conExec = _conEX;
                else
                    _conExec = _con;
            }
            else
            {
                _conExec = _conOFF;
            }

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kafapbssql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                    default: break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // Columns come from sArrayKafaPbs, which must include all three key columns.
                sSQL += Get_SQL_stringForCreateTable(sArrayKafaPbs, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Only the full triple must be unique. For example, (7, 1, 1) and (7, 1, 2) may
                // both exist, but a second (7, 1, 1) is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fapbswsnr, fapbsnr, fapbszeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.DEB, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.TO_FILE);
            }

            // As in every method here, the failure path sets -3 and returns false, with only the
            // log entry to tell the tables apart.
            _errorNumber = -3;
            return false;
        }

        #endregion kafapbs
    }
}
