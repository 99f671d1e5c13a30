/*
 * Creates a set of database tables and their key0 index, one private method per table, each
 * sending its DDL through the shared cmd command and the shared sTable, sSQL, sDictionaryTable and
 * sDictionaryIndex fields. Each method first picks a connection: online or offline, or, for
 * kagssql and the kakb tables, an external one when a flag is set. It then acts on Status: 0 only
 * creates, 1 drops the dictionary entry before creating, and 2 creates the table and index IN
 * DICTIONARY over a .mkd file named after the table. The column text comes from
 * Get_SQL_stringForCreateTable with the table's field array. Every failure is logged and returns
 * false with _errorNumber set to -3, while DeleteIndexes drops key0, key1 and so on until the
 * server answers with error -1404.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;
using KAFAEAGSQL;
using KAFAEAPSQL;
using KAFANRSQL;
using KAFAUPSQL;
using KAFASTSQL;
using KAFAWAESQL;
using KAARSQL;
using KABDSQL;
using KABESQL;
using KACDSQL;
using KACGSQL;
using KAGASQL;
using KAKASQL;
using KAKISQL;
using KALASQL;
using KALISQL;
using KATGSQL;
using KAWGSQL;
using KAWHSQL;
using KAZASQL;
using ZENLAVIO;
using KAPRARSQL;
using KAPRWGSQL;
using KAPRSTSQL;
using KAPRTGSQL;
using KAPRZASQL;
using KAPRZESQL;
using KAPRBASQL;
using KAPRTASQL;
using TELDANIA;
using KAWEBASQL;
using KAWEBVSQL;
using KAWEIVSQL;
using Tischplan;
using KAGSSQL;
using KAKBSQL;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region Kassemethoden
        /// <summary>
        /// Builds karzxsql from sArrayKarzx with a key0 index over (rzxdatum, rzxrenr,
        /// rzxzeilennr), declared UNIQUE NOT MODIFIABLE. Returns true only when the optional drop,
        /// the table statement and the index statement all run without an exception.
        /// </summary>
        private bool CreateTableKarzxsql(int Status, bool Online)
        {
            // The chosen connection is stored in the shared _conExec field, so after the call it
            // reflects whichever table was handled last.
            if (Online)
                _conExec = _con;
            else
                _conExec = _conOFF;

            // cmd is reused by every method here, so it is pointed at the chosen connection and
            // cleared of parameters left over from earlier use. None of the DDL below uses
            // parameters.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "karzxsql";
            // Both clauses are fields, so they are reset on every call. Without this, a Status 2
            // call would leave its IN DICTIONARY text behind for a later Status 0 or 1 call.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                // A Status value other than 0, 1 or 2 matches no case and behaves like 0, creating
                // the table with no drop and no dictionary clauses.
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        // Status 1 drops the dictionary entry first. The dictionary clauses stay
                        // empty, so the table is then created without IN DICTIONARY. If the drop
                        // throws, control jumps to the catch blocks and nothing is created.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // Example for Status 2: the table statement starts "CREATE TABLE karzxsql
                        // IN DICTIONARY USING 'karzxsql.mkd' (" and the index statement gets "IN
                        // DICTIONARY " just before ON.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // With empty clauses this yields "CREATE TABLE karzxsql  (" with two spaces. The
                // statement stops at the open parenthesis, so the helper's returned text must
                // complete it.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKarzx, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The index runs only after the table statement succeeded. If it throws, the table
                // created above stays in place and the method still returns false.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (rzxdatum, rzxrenr, rzxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // On success _errorNumber is left as it was; only the failure path below changes
                // it.
                return true;
            }
            catch (PsqlException oException)
            {
                // Both catch blocks log the same text, the table name plus the exception message,
                // and neither rethrows, so the caller learns of the failure only from the return
                // value and _errorNumber.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            // Every method in this region uses -3 for a failed creation, whether the drop, the
            // table or the index statement failed.
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kazesql from sArrayKaze. Unlike the other tables, its indexes come from
        /// CreateIndexesKaze rather than a single key0 statement built here.
        /// </summary>
        private bool CreateTableKazesql(int Status, bool Online)
        {
            if (Online)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // The table name is set before the try block, so the log messages in both catch blocks
            // can name it.
            sTable = "kazesql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    // For Status 2 the same sDictionaryIndex text is handed on to
                    // CreateIndexesKaze below, so the kaze indexes follow the table's dictionary
                    // choice.
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKaze, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The current _conExec is passed in, so the indexes are built on the same
                // connection as the table. This method fails only if an exception escapes
                // CreateIndexesKaze.
                CreateIndexesKaze(_conExec, sDictionaryIndex);

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }

        /// <summary>
        /// Creates the table named zenlaviofilter, not a kapr-named table, from sArrayKaprFilter.
        /// Its key0 is UNIQUE on filterid, without NOT MODIFIABLE.
        /// </summary>
        private bool CreateTableKaprFilter(int Status, bool Online)
        {
            if (Online)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "zenlaviofilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // The .mkd file name follows sTable, so Status 2 gives "USING
                        // 'zenlaviofilter.mkd' ".
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKaprFilter, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Example with Status 0: "CREATE UNIQUE INDEX key0 ON zenlaviofilter (filterid)".
                // A second row with the same filterid would then be rejected by this index.
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (filterid)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kaweivsqlfilter from sArrayKaweivFilter, with the same single-column unique key
        /// on filterid as the zenlaviofilter table.
        /// </summary>
        private bool CreateTableKaweivFilter(int Status, bool Online)
        {
            if (Online)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            // This is the only place the name is set, and it drives the DROP, the .mkd file name,
            // both CREATE statements and the log text.
            sTable = "kaweivsqlfilter";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKaweivFilter, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (filterid)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kacctjsql from sArrayKaCctj. Its key0 is unique over the pair (cctjdatum,
        /// cctjsort), so the same cctjsort may appear again under a different cctjdatum.
        /// </summary>
        private bool CreateTableKaCctjsql(int Status, bool Online)
        {
            if (Online)
                _conExec = _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kacctjsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKaCctj, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 2 this reads "CREATE UNIQUE INDEX key0 IN DICTIONARY ON kacctjsql
                // (cctjdatum, cctjsort)".
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (cctjdatum, cctjsort)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kagssql from sArrayKags. Its key0 over (gsnr, gssort) is UNIQUE NOT MODIFIABLE.
        /// </summary>
        private bool CreateTableKagssql(int Status, bool Online)
        {
            // When online and bDB_extern_GS is false, the table goes to the online connection.
            if (Online)
                _conExec = (bDB_extern_GS) ? _conEX : _con;
            else
                _conExec = _conOFF;

            // Offline calls ignore bDB_extern_GS and always use _conOFF. Only an online call with
            // the flag set goes to _conEX.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kagssql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKags, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // NOT MODIFIABLE is used here as in karzxsql and kakbsql, while the filter, cctj
                // and kakb subtables use plain UNIQUE.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (gsnr, gssort)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kakbsql from sArrayKakb, with a single-column key0 on kbnr that is UNIQUE NOT
        /// MODIFIABLE.
        /// </summary>
        private bool CreateTableKakbsql(int Status, bool Online)
        {
            // Same rule as for kagssql, keyed on bDB_extern_KB. Without the flag, the table goes
            // to the online connection.
            if (Online)
                _conExec = (bDB_extern_KB) ? _conEX : _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kakbsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKakb, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Example with Status 0: "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kakbsql
                // (kbnr)".
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kbnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kakbxsql from sArrayKakbX. It uses the same bDB_extern_KB rule as kakbsql, so
        /// for a given flag value all kakb tables land on the same connection.
        /// </summary>
        private bool CreateTableKakbXsql(int Status, bool Online)
        {
            if (Online)
                _conExec = (bDB_extern_KB) ? _conEX : _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kakbxsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKakbX, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The unique key is the pair (kbxnr, kbxwaehrung), so one kbxnr may occur once per
                // kbxwaehrung value.
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kbxnr, kbxwaehrung)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kakbkosql from sArrayKakbKo. It follows the same bDB_extern_KB connection rule,
        /// with a plain unique key0 on kbkonr.
        /// </summary>
        private bool CreateTableKakbKosql(int Status, bool Online)
        {
            if (Online)
                _conExec = (bDB_extern_KB) ? _conEX : _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kakbkosql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKakbKo, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 2: "CREATE UNIQUE INDEX key0 IN DICTIONARY ON kakbkosql (kbkonr)".
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kbkonr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        /// <summary>
        /// Creates kakbbusql from sArrayKakbBu. It follows the same bDB_extern_KB connection rule,
        /// with a unique key0 over (kbbunr, kbbubelegnr).
        /// </summary>
        private bool CreateTableKakbBusql(int Status, bool Online)
        {
            if (Online)
                _conExec = (bDB_extern_KB) ? _conEX : _con;
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();
            sTable = "kakbbusql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKakbBu, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A kbbunr may repeat as long as each of its kbbubelegnr values is distinct.
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kbbunr, kbbubelegnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException oException)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + oException.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }
            _errorNumber = -3;
            return false;
        }
        #endregion
                                        #region Methoden
        /// <summary>
        /// Drops indexes named key0, key1 and so on from TableName on the given connection. Returns
        /// true when the loop ends on error -1404 or after all attempts, and false on any other
        /// error.
        /// </summary>
        private bool DeleteIndexes(string TableName, PsqlConnection _conIndex, string DictionaryIndex)
        {
            // This overwrites the shared cmd connection, so a create method called afterwards sets
            // its own connection again before use.
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            // At most 999 drops are tried, key0 through key998.
            for (int i = 0; i < 999; i++)
            {
                try
                {
                    // Example: TableName "kazesql" with "IN DICTIONARY " gives "DROP INDEX
                    // kazesql.key0 IN DICTIONARY ". With an empty clause it is "DROP INDEX
                    // kazesql.key0 " with a trailing space.
                    sSQL = "DROP INDEX " + TableName + ".key" + i + " " + DictionaryIndex;
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                }
                catch (PsqlException psqlException)
                {
                    // The first -1404 ends the loop with true, so key numbers above it are never
                    // tried. Indexes already dropped in earlier rounds stay dropped.
                    if (psqlException.Number == -1404)
                        return true;

                    // Any other server error is logged and returns false at once. Earlier drops
                    // are not undone, so the table may be left with only some of its indexes.
                    log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler beim Löschen von Index(es) Tabelle " + TableName + ": \n" + psqlException.Message);
                    return false;
                }
                catch (Exception ex)
                {
                    log.Logfiles_write(kalog.clsKalog.enumTabellen.Prog, "Fehler beim Löschen von Index(es) Tabelle " + TableName + ": \n" + ex.Message);
                    return false;
                }
            }
            // Reached only if all 999 drops ran without an exception.
            return true;
        }
                        #endregion

    }
}
