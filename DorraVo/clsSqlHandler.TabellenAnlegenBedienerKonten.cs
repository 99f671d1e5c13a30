/*
 * Builds and runs the Pervasive SQL statements that create a set of tables, one private method per
 * table, each returning true only when every statement succeeded. Every method takes the same
 * path. It picks a connection from the Online flag, and for some tables also from bDB_extern_BD or
 * bDB_extern_CD, then points the shared command at it. Depending on Status it either drops the
 * table first or adds IN DICTIONARY clauses, creates the table from a column array through
 * Get_SQL_stringForCreateTable, and adds its indexes inline or through a CreateIndexes helper. The
 * methods share the instance fields cmd, _conExec, sSQL, sTable, sDictionaryTable and
 * sDictionaryIndex and reset the table-specific ones on entry. Any exception is logged with the
 * table name, sets _errorNumber to -3 and yields false.
 */
using System;
using readParam;
using kalog;
using System.Windows.Forms;
using kahelp;
using Pervasive.Data.SqlClient;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region CreateTable methods

        /// <summary>
        /// Erstellung von Tabelle 'kaarbxsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKaarBxsql(int Status, bool Online)
        {

            // Online selects the live connection _con, otherwise the offline connection _conOFF;
            // for kaarbxsql the external connection _conEX is never a candidate. _conExec is a
            // shared field, so the choice stays set after the method returns.
            _conExec = Online ? _con : _conOFF;
            // All statements below run through the shared cmd, so it must be pointed at the chosen
            // connection before the first ExecuteNonQuery; otherwise it would still target
            // whatever connection an earlier call left on it.
            cmd.Connection = _conExec;
            // The statements here are built as plain text without parameters, so any parameters an
            // earlier call left on the shared command are removed before it is reused.
            cmd.Parameters.Clear();

            // sTable feeds the DROP, the CREATE TABLE, the index statement, the .mkd file name and
            // the log message; it is set before the try block so the catch handlers can use it
            // too.
            sTable = "kaarbxsql";
            // Both clauses are reset to empty so that Status 0, 1 or any unlisted value builds
            // statements without IN DICTIONARY, whatever another create method left in these
            // shared fields.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                // Status only affects what happens before the CREATE; a value other than 0, 1 or 2
                // matches no case and behaves like 0.
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: for this table the statement reads DROP TABLE kaarbxsql IN
                        // DICTIONARY. If it throws, control jumps to the catch handlers and no
                        // CREATE statement runs, so the method returns false.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        // After the drop both clauses are still empty, so with Status 1 the table
                        // and its index are created without any IN DICTIONARY clause.
                        break;

                    //im Dictionary erstellen
                    case 2:
                        // Example: with Status 2 the table clause becomes IN DICTIONARY USING
                        // 'kaarbxsql.mkd', which names the data file explicitly, and the index
                        // statement gets IN DICTIONARY before ON. Both values end in a space so
                        // the concatenations below stay well formed.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // Traced: Status 0 gives CREATE TABLE kaarbxsql ( and Status 2 gives CREATE TABLE
                // kaarbxsql IN DICTIONARY USING 'kaarbxsql.mkd' (. The opening parenthesis is
                // written here, and the text after it comes from Get_SQL_stringForCreateTable.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKaarBx supplies the column definitions for this table, and the second
                // argument is an empty string.
                sSQL += Get_SQL_stringForCreateTable(sArrayKaarBx, string.Empty);

                cmd.CommandText = sSQL;
                // The table must exist before its index can be created, so the CREATE TABLE runs
                // as its own statement first.
                cmd.ExecuteNonQuery();

                // key0 is unique over arbxnr, arbxbenr and arbxzeilennr, so an insert that repeats
                // that combination fails, and NOT MODIFIABLE keeps these key columns from being
                // changed once a row is stored. With Status 2 the statement reads CREATE UNIQUE
                // NOT MODIFIABLE INDEX key0 IN DICTIONARY ON kaarbxsql (...).
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (arbxnr, arbxbenr, arbxzeilennr)";

                cmd.CommandText = sSQL;
                // If this index fails, the table created above stays in place without key0 while
                // the method reports false.
                cmd.ExecuteNonQuery();

                // This point is reached only when every ExecuteNonQuery in the try block completed
                // without throwing.
                return true;
            }
            catch (PsqlException pE)
            {
                // Driver errors and all other exceptions are logged the same way, to the kalog log
                // in Nachricht mode with the table name and the message; neither is rethrown.
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            // Both catch paths fall through to here, leaving -3 in _errorNumber for the caller. On
            // success the field is not touched, so a value left by an earlier failure remains.
            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kawzsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKawzsql(int Status, bool Online)
        {
            // Same choice as for kaarbxsql: only _con or _conOFF, never _conEX.
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            // kawzsql is the name used in every statement below and, with Status 2, in the .mkd
            // file name.
            sTable = "kawzsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kawzsql IN DICTIONARY; a failure here ends the
                        // method with false before anything is created.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // With Status 0 this gives CREATE TABLE kawzsql ( followed by the text
                // Get_SQL_stringForCreateTable builds from sArrayKawz.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKawz, string.Empty);

                cmd.CommandText = sSQL;
                // The table is created before either index, and each later statement runs only if
                // the one before it succeeded.
                cmd.ExecuteNonQuery();

                // requirement and reason of creation: no duplicates
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (wzbenr, wzdatum, wzart, wzbelegnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 has no UNIQUE, so several rows may share wzbenr1, wzlinr and wzdatum1. It
                // runs after key0, so if key0 fails key1 is never attempted and the table is left
                // with neither index.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (wzbenr1, wzlinr, wzdatum1)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            // On failure the table may already exist with only some of its indexes, because
            // nothing created before the exception is undone.
            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kawpsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKawpsql(int Status, bool Online)
        {
            // Again only the live or offline connection; no external-database flag applies to
            // kawpsql.
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kawpsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kawpsql IN DICTIONARY; if it throws, the method logs
                        // and returns false without creating anything.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKawp supplies the column definitions; the opening parenthesis comes from
                // the line above.
                sSQL += Get_SQL_stringForCreateTable(sArrayKawp, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // no unique index, duplicates allowed
                sSQL = "CREATE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (wpbenr, wpdatum, wpart, wpbelegnr, wparnr)";

                // With Status 2 this runs as CREATE INDEX key0 IN DICTIONARY ON kawpsql (wpbenr,
                // wpdatum, wpart, wpbelegnr, wparnr); with Status 0 or 1 the IN DICTIONARY part is
                // absent.
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 covers a second set of columns, wpbenr1, wpart1, wparnr1 and wpdatum1, also
                // without UNIQUE, and runs only after key0 succeeded.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (wpbenr1, wpart1, wparnr1, wpdatum1)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kaketisql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKaketisql(int Status, bool Online)
        {
            // kaketisql uses the same live-or-offline choice as the tables above.
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaketisql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kaketisql IN DICTIONARY; a failure skips both the
                        // CREATE and the index helper.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKaketi supplies the column definitions for this table.
                sSQL += Get_SQL_stringForCreateTable(sArrayKaketi, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Unlike the tables above, kaketisql gets its indexes from CreateIndexesKaketi.
                // The helper receives the connection chosen here and the sDictionaryIndex clause,
                // so its statements target the same database and dictionary mode as the table. Any
                // exception it lets through ends up in the catch handlers below.
                CreateIndexesKaketi(_conExec, sDictionaryIndex);

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabdsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabdsql(int Status, bool Online)
        {
            // When online without bDB_extern_BD, the online connection _con is used.
            _conExec = Online ? (bDB_extern_BD ? _conEX : _con) : _conOFF;
            // cmd follows _conExec, so with Online and bDB_extern_BD set the CREATE TABLE runs on
            // the external connection _conEX.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabdsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabdsql IN DICTIONARY, executed on the connection
                        // chosen above, which may be _conEX.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (kabe, kacg, kacd, wawg...
                        //und ein KONZEPT mit oder vorgebuchten Leistungen gibt. Es kann also niemals unabhängige Dateien geben.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        // This clause is also passed to CreateIndexesKabd below, so Status 2 also
                        // decides the dictionary mode of the indexes created there.
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKabd supplies the column definitions for kabdsql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKabd, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Index creation is handed to CreateIndexesKabd with the same connection. The
                // table has already been created at this point, so a failure in the helper leaves
                // it in place while the method returns false.
                CreateIndexesKabd(_conExec, sDictionaryIndex);

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabdtisql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabdtisql(int Status, bool Online)
        {
            // kabdtisql uses exactly the same expression as kabdsql, so in every mode both tables
            // land on the same connection.
            _conExec = Online ? (bDB_extern_BD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabdtisql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabdtisql IN DICTIONARY; a failure here skips the
                        // CREATE and CreateIndexesKabdTi.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (bdtinr>bdnr...
                        //und ein KONZEPT mit Zeitinformationen gibt. 
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKabdti supplies the column definitions for kabdtisql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKabdti, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // CreateIndexesKabdTi receives the same connection and dictionary clause as the
                // table statement, so the indexes go to the same database as the table.
                CreateIndexesKabdTi(_conExec, sDictionaryIndex);

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabdrasql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabdrasql(int Status, bool Online)
        {
            // Same selection as kabdsql and kabdtisql; when offline the bDB_extern_BD flag is
            // ignored and _conOFF is used.
            _conExec = Online ? (bDB_extern_BD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabdrasql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabdrasql IN DICTIONARY on the chosen connection.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (bdrabdti...
                        //und ein KONZEPT mit Zeitinformationen (ti) gibt. 
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKabdra supplies the column definitions for kabdrasql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKabdra, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The indexes for kabdrasql come from CreateIndexesKabdRa, which gets the
                // connection and dictionary clause; the table already exists when it runs.
                CreateIndexesKabdRa(_conExec, sDictionaryIndex);

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabdsqlfilter'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabdsqlFilter(int Status, bool Online)
        {
            // The filter table for the kabd group follows bDB_extern_BD, like kabdsql itself.
            _conExec = Online ? (bDB_extern_BD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabdsqlfilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabdsqlfilter IN DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayFilter is also used for kacdsqlfilter, so both filter tables get the same
                // column definitions, and changing the array changes both.
                sSQL += Get_SQL_stringForCreateTable(sArrayFilter, string.Empty);

                cmd.CommandText = sSQL;
                // No index statement follows, so for this table the success of the CREATE TABLE
                // alone decides the result.
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabdbxsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabdBxsql(int Status, bool Online)
        {
            // kabdbxsql ignores bDB_extern_BD and is created on _con or _conOFF only, unlike
            // kabdsql, kabdtisql and kabdrasql.
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabdbxsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabdbxsql IN DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKabdBx supplies the column definitions for kabdbxsql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKabdBx, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key0 is unique and not modifiable over bdbxnr, bdbxbenr and bdbxzeilennr, the
                // same shape as key0 of kaarbxsql. With Status 2 it reads CREATE UNIQUE NOT
                // MODIFIABLE INDEX key0 IN DICTIONARY ON kabdbxsql (...).
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (bdbxnr, bdbxbenr, bdbxzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kabesql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKabesql(int Status, bool Online)
        {
            // kabesql also uses only the live or offline connection, with no external-database
            // flag.
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kabesql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kabesql IN DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKabe supplies the column definitions for kabesql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKabe, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // This is a single-column unique key: each besqlnr may occur only once, so
                // inserting a second row with an existing besqlnr is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (besqlnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kacgsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKacgsql(int Status, bool Online)
        {
            // When online without bDB_extern_CD, _con is used. The
            // customer-group and contact tables follow the CD flag, while the booking tables
            // follow the BD flag.
            _conExec = Online ? (bDB_extern_CD ? _conEX : _con) : _conOFF;
            // From here on every statement of this method runs on the connection picked by
            // bDB_extern_CD.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kacgsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (cgnr>cdfcgnr...
                        //gibt. Es kann also niemals unabhängige Dateien geben.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        // The same empty-or-IN DICTIONARY rule applies to the cgnr index below.
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKacg supplies the column definitions for kacgsql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKacg, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // This is a unique, not modifiable key on cgnr alone; with Status 0 it reads
                // CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kacgsql (cgnr).
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (cgnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kacdsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKacdsql(int Status, bool Online)
        {
            // kacdsql, kacdarsql and kacdsqlfilter use the same expression as kacgsql, so in each
            // mode all four share one connection.
            _conExec = Online ? (bDB_extern_CD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kacdsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kacdsql IN DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (cdnr>cdarcdnr, karcdnr...
                        //gibt. Es kann also niemals unabhängige Dateien geben.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKacd supplies the column definitions for kacdsql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKacd, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key0 makes cdnr unique and not modifiable.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (cdnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 on cdpersonalnr is not unique, so several rows may carry the same value. It
                // is created only after key0 succeeded.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (cdpersonalnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kacdarsql'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKacdarsql(int Status, bool Online)
        {
            // The same CD-flag selection as kacgsql and kacdsql.
            _conExec = Online ? (bDB_extern_CD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kacdarsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        //immer im Standard-Dictionary, da es Verknüpfungen zu ANDEREN Dateien (cdarcdnr>kacdnr
                        //gibt. Es kann also niemals unabhängige Dateien geben.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // sArrayKacdar supplies the column definitions for kacdarsql.
                sSQL += Get_SQL_stringForCreateTable(sArrayKacdar, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // This composite unique key lets one cdarnr appear on several rows as long as
                // cdarzeilennr differs. For example, (5,1) and (5,2) are accepted, but a second
                // (5,1) is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (cdarnr, cdarzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Erstellung von Tabelle 'kacdsqlfilter'
        /// </summary>
        /// <param name="Status">0 = nur Erstellung, 1 = vorher Löschen, 2 = im Dictionary erstellen</param>
        /// <returns>true = alles okay</returns>
        private bool CreateTableKacdsqlFilter(int Status, bool Online)
        {
            // The filter table for the kacd group follows bDB_extern_CD, while its kabd
            // counterpart follows bDB_extern_BD.
            _conExec = Online ? (bDB_extern_CD ? _conEX : _con) : _conOFF;
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kacdsqlfilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    //nichts machen
                    case 0:
                        break;

                    //vorher Löschen
                    case 1:
                        // Example: DROP TABLE kacdsqlfilter IN DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    //im Dictionary erstellen
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // This uses the same sArrayFilter as kabdsqlfilter, so both filter tables share
                // one set of column definitions.
                sSQL += Get_SQL_stringForCreateTable(sArrayFilter, string.Empty);

                cmd.CommandText = sSQL;
                // As with kabdsqlfilter, no index follows; the result depends only on this CREATE
                // TABLE.
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException pE)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + pE.Message, clsKalog.enumLogModus.Nachricht);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kalog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.Nachricht);
            }

            // As in every method here, -3 is the single error code set for any failure, whichever
            // statement threw.
            _errorNumber = -3;
            return false;
        }

        #endregion
    }
}
