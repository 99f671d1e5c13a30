/*
 * Creates the tables of a Pervasive.SQL database by building DDL text and running it through the
 * class's shared command object, with one private method per table and fourteen in all. Each
 * method points cmd at a connection chosen from its Online flag and an external-database flag,
 * stores the table name in sTable and resets the two dictionary fragments. It then uses Status to
 * create the table plainly, to drop it from the dictionary first, or to register the table and its
 * indexes in the dictionary with a file named after the table. The column list comes from
 * Get_SQL_stringForCreateTable with a per-table array, and most methods then add indexes. Every
 * call overwrites the shared fields cmd, _conExec, sTable, sSQL, the fragments and _errorNumber,
 * so two calls must not run at the same time. Any exception is logged with the table name, sets
 * _errorNumber to -3 and makes the method return false.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using readParam;

namespace DorraVo {
    public partial class clsSqlHandler {

        #region Private Methods to implement DataBase structure within a Pervasive.SQL database
        /// <summary>
        /// Creates a new SQL table "kagasql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasql(int Status, bool Online) {
            // Online chooses between the two online connections, while offline always uses _conOFF
            // whatever bDB_extern_GA holds.
            if (Online) // If database is online
            {
                // When online, _conExec switches to _conEX only if bDB_extern_GA is true.
                // Otherwise it is the local online connection _con.
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            // Every statement below runs through the shared cmd, so it is bound to the chosen
            // connection before the first ExecuteNonQuery; the connection is not opened here.
            cmd.Connection = _conExec;
            // None of the statements here uses parameters; clearing drops any that an earlier use
            // of the shared command left behind.
            cmd.Parameters.Clear();
            // sTable feeds every statement below and the log text in both catch blocks, so it is
            // set before the try block and a failure is logged under this name.
            sTable = "kagasql";
            // Both fragments are fields and are reset on each call; otherwise "IN DICTIONARY" text
            // from an earlier Status 2 call would leak into a Status 0 or 1 create.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;
            try {
                // Status 0 and any value other than 1 or 2 lead straight to a plain create; 1
                // drops the table first; 2 only changes the text of the create and index
                // statements.
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // With Status 1 the table is removed from the dictionary before it is
                        // recreated; if the drop throws, the catch returns false and nothing is
                        // created.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Example for Status 2: sDictionaryTable becomes "IN DICTIONARY USING
                        // 'kagasql.mkd' " with a trailing space, so the create text starts "CREATE
                        // TABLE kagasql IN DICTIONARY USING 'kagasql.mkd' (".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }
                // The prefix ends with an opening parenthesis, so the helper's text must supply
                // everything after it; with Status 0 or 1 the prefix is "CREATE TABLE kagasql (".
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKaga describes the columns, and the second argument is empty here
                        // as in most of these methods.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKaga, string.Empty);
                        cmd.CommandText = sSQL;
                        // The table has to exist before any index on it can be created, so this
                        // runs first; if it throws, none of the three indexes is attempted.
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (gasqlkurz)";
                        // key0 is unique on gasqlkurz; with Status 2 the text reads "CREATE UNIQUE
                        // NOT MODIFIABLE INDEX key0 IN DICTIONARY ON kagasql (gasqlkurz)",
                        // otherwise the fragment is empty and it reads "... key0 ON kagasql
                        // (gasqlkurz)".
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + this.sTable + " (gasqlke, gasqltinrka)";
                        // key1 is not unique, so several rows may share the same gasqlke and
                        // gasqltinrka pair.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        sSQL = "CREATE INDEX key2 " + sDictionaryIndex + "ON " + this.sTable + " (gasqlkartennr)";
                        // key2 covers gasqlkartennr alone, again without a uniqueness rule.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // True is returned only after the table and all three indexes were
                        // created; if an index statement throws, the table made above stays in
                        // place and false is returned.
                        return true;
            } catch (PsqlException exSQL) {
                  // Pervasive errors are caught first; the log line joins the table name with the
                  // provider's message.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  // -3 is the code both catch blocks leave in _errorNumber for a failed table
                  // creation, so a caller can read it after a false return.
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Any other exception, for example from the column helper or from an unusable
                // connection, ends the same way as a Pervasive error.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagamosql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagamosql(int Status, bool Online)
        {
            // The connection choice is the same as for kagasql and is driven by bDB_extern_GA.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            // cmd is shared by all these methods, so it is rebound on every call rather than
            // relying on where the last call left it.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // From here on, log messages from this method name kagamosql.
            sTable = "kagamosql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The drop also uses the dictionary form, while the create that follows
                        // uses the plain form because both fragments stay empty for Status 1.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 the dictionary file named in the create statement is
                        // 'kagamosql.mkd'.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKagamo supplies the column definitions that follow the opening
                        // parenthesis.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagamo, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // --- create INDEX 
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (gamosqlkurz, gamosqlzeilennr)";
                // key0 is unique over the pair gamosqlkurz and gamosqlzeilennr, so the same
                // gamosqlkurz may repeat with different gamosqlzeilennr values: rows (A,1) and
                // (A,2) are accepted, while a second (A,1) is rejected.
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // This table gets only the one index, so true follows directly after it.
                return true;
            } catch (PsqlException exSQL) {
                  // The same log-and-return path as in the other methods, with sTable already set
                  // to kagamosql.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // A non-Pervasive failure also sets -3, so the error code does not tell the two
                // kinds of exception apart.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagarasql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagarasql(int Status, bool Online) {
            // Guest-table flag bDB_extern_GA decides between _con and _conEX when online.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagarasql is the name used in every statement and in the error log below.
            sTable = "kagarasql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // If the drop succeeds but the create below throws, the method returns
                        // false with the table gone.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 the fragments produce "CREATE TABLE kagarasql IN DICTIONARY
                        // USING 'kagarasql.mkd' (" and an index text containing "IN DICTIONARY ON
                        // kagarasql".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                        // sArrayKagara supplies the columns for this table.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagara, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (garasqlkurz, garasqlzeilennr)";
                        // key0 is unique over the pair garasqlkurz and garasqlzeilennr, following
                        // the same two-part pattern as kagamosql.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // True means the table and its single unique index both exist.
                        return true;
            } catch (PsqlException exSQL) {
                  // The catch blocks are the only place _errorNumber is set in this method; a
                  // successful call leaves it unchanged.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Any other exception is logged and reported with the same -3 code.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqlmotive"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlMotive(int Status, bool Online) {
            // bDB_extern_GA routes this table to the same connection as the other guest tables
            // when online.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqlmotive is stored before the try block so that a failure in the drop is logged
            // under this name too.
            sTable = "kagasqlmotive";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The drop runs only for Status 1; for Status 2 no drop happens, so the
                        // table must not already exist for the create to succeed.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Status 2 example: the create names 'kagasqlmotive.mkd' and the index
                        // text becomes "CREATE UNIQUE NOT MODIFIABLE INDEX key0 IN DICTIONARY ON
                        // kagasqlmotive (motivid)".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKagamotive supplies the column list.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagamotive, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (motivid)";
                        // key0 makes motivid unique, so a second row with an existing motivid is
                        // rejected.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // Only one index is created for this table.
                        return true;
            } catch (PsqlException exSQL) {
                  // Logs to the error log in all files and leaves -3 for the caller.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Same handling for non-Pervasive exceptions.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqlorte"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlOrte(int Status, bool Online) {
            // Also follows bDB_extern_GA when online.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqlorte is used for the create statement and the log text; no index statement
            // refers to it.
            sTable = "kagasqlorte";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // For Status 1 the table is dropped and then recreated without dictionary
                        // fragments.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 sDictionaryIndex is set but never read, because no index is
                        // created for this table.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                // This is the only method here that passes a non-empty second argument, "ortid",
                // to the column helper, and no CREATE INDEX follows.
                sSQL += Get_SQL_stringForCreateTable(sArrayKagaorte, "ortid");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // True as soon as the single create statement has run.
                return true;
            }
            catch (PsqlException exSQL)
            {
                  // A failed create is logged under kagasqlorte and reported with -3.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Other exceptions take the same path.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqltitel"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlTitel(int Status, bool Online)
        {
            // Connection choice again depends on bDB_extern_GA when online and on _conOFF when
            // offline.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqltitel is the table name for all statements below.
            sTable = "kagasqltitel";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The drop uses the same dictionary clause as every other method here.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Status 2 yields "CREATE TABLE kagasqltitel IN DICTIONARY USING
                        // 'kagasqltitel.mkd' (" followed by the helper's text.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                // sArrayKagatitel supplies the columns.
                sSQL += Get_SQL_stringForCreateTable(sArrayKagatitel, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // --- create INDEX 
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (titelid)";
                // key0 is unique on titelid.
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // True only after both the table and its index were created.
                return true;
            }
            catch (PsqlException exSQL)
            {
                // Logs the provider message with the table name and sets -3.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
            catch (Exception ex)
            {
                // Non-Pervasive exceptions are reported the same way.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqlanreden"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlAnreden(int Status, bool Online) {
            // When online, bDB_extern_GA selects _conEX, and otherwise _con is used.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqlanreden is the table name used below and in the log.
            sTable = "kagasqlanreden";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // If this drop fails, the create is skipped and false is returned.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 the dictionary file is 'kagasqlanreden.mkd'.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKagaanreden supplies the columns.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagaanreden, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (anredeid)";
                        // key0 makes anredeid unique.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // Returns true after its one index.
                        return true;
            } catch (PsqlException exSQL) {
                  // The Pervasive error path sets -3 and returns false.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // The general exception path matches it.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqlstaaten"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlStaaten(int Status, bool Online)
        {
            // The guest-table flag bDB_extern_GA also governs this table.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqlstaaten is the name for all statements and log lines below.
            sTable = "kagasqlstaaten";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The Status 1 drop runs before the create on the same connection.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Status 2 produces an index text "CREATE UNIQUE NOT MODIFIABLE INDEX key0
                        // IN DICTIONARY ON kagasqlstaaten (staatid)".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                // sArrayKagastaaten supplies the columns.
                sSQL += Get_SQL_stringForCreateTable(sArrayKagastaaten, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // --- create INDEX 
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (staatid)";
                // key0 is unique on staatid.
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // True after the table and its index exist.
                return true;
            }
            catch (PsqlException exSQL)
            {
                // Logged with the table name, code -3.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
            catch (Exception ex)
            {
                // Same for any other exception.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
        }

        /// <summary>
        /// Creates a new SQL table "kagabemsql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagabemsql(int Status, bool Online) {
            // bDB_extern_GA decides the online connection here as well.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagabemsql is set before the try block so every log line names it.
            sTable = "kagabemsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The Status 1 drop is the only statement in the switch that touches the
                        // database.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 the file is 'kagabemsql.mkd' and both statements gain the
                        // dictionary clause.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKagabem supplies the columns.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagabem, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (gabemsqlkurz)";
                        // key0 is unique on gabemsqlkurz alone.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // True after the single index.
                        return true;
            } catch (PsqlException exSQL) {
                  // Pervasive errors set -3 and return false.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Other exceptions are handled identically.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kagabmsql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagabmsql(int Status, bool Online) {
            // Online routing follows bDB_extern_GA.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagabmsql is the name for the statements below.
            sTable = "kagabmsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // Status 1 removes the old table before creating it again.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Status 2 example: "CREATE TABLE kagabmsql IN DICTIONARY USING
                        // 'kagabmsql.mkd' (".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }
                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKagabm supplies the columns.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKagabm, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (gabmkurz, gabmarnr)";
                        // key0 is unique over the pair gabmkurz and gabmarnr, so gabmkurz alone
                        // may repeat.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // True after the table and its index exist.
                        return true;
            } catch (PsqlException exSQL) {
                  // Logged under kagabmsql with code -3.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Any other exception ends the same way.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;
            }
        }

        /// <summary>
        /// Creates a new SQL table "kagasqlfilter"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKagasqlFilter(int Status, bool Online) {
            // bDB_extern_GA picks the online connection, like the other guest tables.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_GA != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // kagasqlfilter is the name used for the create and the log.
            sTable = "kagasqlfilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // With Status 1 the drop runs first; a failure stops the method before the
                        // create.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // sDictionaryIndex is set for Status 2 but unused, since no index follows.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                // sArrayFilterDetails supplies the columns, and there is no index statement
                // afterwards.
                sSQL += Get_SQL_stringForCreateTable(sArrayFilterDetails, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            // True once the create statement has run.
            return true;
            } catch (PsqlException exSQL) {
                  // The failed create is logged and -3 is set.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Other exceptions share the same result.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kakisql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKakisql(int Status, bool Online) {
            if (Online) // If database is online
            {
                // The external switch depends on bDB_extern_KI, so this table can sit on a
                // different connection than the guest tables. If the flag is false, _con is
                // used.
                _conExec = bDB_extern_KI != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            // Because the flag differs from the guest tables, cmd may end up on a different
            // connection than the previous method call left it.
            cmd.Connection = _conExec;
           cmd.Parameters.Clear();
            // kakisql is the table name for the statements below.
            sTable = "kakisql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // For Status 1 the drop runs on the connection chosen through
                        // bDB_extern_KI.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Status 2 names 'kakisql.mkd' as the dictionary file.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKaki supplies the columns.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKaki, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (kikurz)";
                        // key0 makes kikurz unique.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // True after the table and its single index.
                        return true;
            } catch (PsqlException exSQL) {
                  // Logged under kakisql with code -3.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Same outcome for other exceptions.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kalisql"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKalisql(int Status, bool Online) {
            if (Online) // If database is online
            {
                // The external switch depends on bDB_extern_LI, the same flag used for
                // kalisqlfilter. If it is false, _con is used.
                _conExec = bDB_extern_LI != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            // Both kalisql and kalisqlfilter are bound here through the same flag, so online they
            // always share one connection.
            cmd.Connection = _conExec;
           cmd.Parameters.Clear();
            // kalisql is used in every statement and log line below.
            sTable = "kalisql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The Status 1 drop runs before the create.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 the create text becomes "CREATE TABLE kalisql IN DICTIONARY
                        // USING 'kalisql.mkd' (".
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayKali supplies the columns.
                        sSQL += Get_SQL_stringForCreateTable(sArrayKali, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // --- create INDEX 
                        sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + this.sTable + " (lisqlnr)";
                        // key0 is unique on lisqlnr.
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
            // True after the table and its index exist.
            return true;
            } catch (PsqlException exSQL) {
                  // Pervasive errors are logged under kalisql and set -3.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Other exceptions are handled the same way.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }

        /// <summary>
        /// Creates a new SQL table "kalisqlfilter"
        /// </summary>
        /// <param name="Status"></param>
        /// <param name="Online"></param>
        /// <returns></returns>
        private bool CreateTableKalisqlFilter(int Status, bool Online) {
            // bDB_extern_LI, the same flag as for kalisql, picks _conEX when online, and otherwise
            // _con is used.
            if (Online) // If database is online
            {
                _conExec = bDB_extern_LI != true ? _con : _conEX;
            }
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
           cmd.Parameters.Clear();
            // kalisqlfilter is the table name for the statements below.
            sTable = "kalisqlfilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try {
                switch (Status) {
                    case 0:
                        // nothing...
                        break;
                    case 1:
                        // The Status 1 drop runs first; if it fails, nothing is created.
                        sSQL = "DROP TABLE " + this.sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For Status 2 only the table fragment matters, because no index statement
                        // follows.
                        sDictionaryTable = "IN DICTIONARY USING '" + this.sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // build SQL create table command
                sSQL = "CREATE TABLE " + this.sTable + " " + this.sDictionaryTable + "(";
                        // sArrayFilter supplies the columns, a different array from the one used
                        // for kagasqlfilter.
                        sSQL += Get_SQL_stringForCreateTable(sArrayFilter, string.Empty);
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
            // True once the create statement has run.
            return true;
            } catch (PsqlException exSQL) {
                  // Logged under kalisqlfilter with code -3.
                  log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + exSQL.Message, kalog.clsKalog.enumLogModus.All_files);
                  _errorNumber = -3;
                  return false;
            }
            catch (Exception ex)
            {
                // Non-Pervasive exceptions lead to the same false result.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Error_log, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.All_files);
                _errorNumber = -3;
                return false;            }
        }
        #endregion

    }
}
