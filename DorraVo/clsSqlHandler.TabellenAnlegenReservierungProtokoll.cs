/*
 * Creates PSQL tables and their keys for a set of tables, with one private method per table, and
 * every method follows the same steps. A method chooses a connection into _conExec from its Online
 * flag, points the shared cmd at it, resets the shared fields sTable, sDictionaryTable and
 * sDictionaryIndex, and then uses Status to decide whether to drop the dictionary entry first or
 * to write only dictionary definitions. Get_SQL_stringForCreateTable finishes each CREATE TABLE
 * statement from a column array. Keys follow either as inline CREATE INDEX statements or through a
 * CreateIndexes helper that gets the same connection and index clause. Any exception is logged
 * with the table name, sets _errorNumber to -3 and becomes a false return, so true means every
 * statement of that method ran.
 */
using System;
using kalog;
using Infragistics.Win.UltraWinListView;
using Pervasive.Data.SqlClient;

namespace DorraVo
{
    /// <summary>
    /// Stellt die Daten- oder Objektzugriffsmethoden der IFSql-Datenbank zur Verfuegung.
    /// </summary>
    public partial class clsSqlHandler
    {
        /// <summary>
        /// Creates kazi3sql, then key0 on zizinr and key1 on zitinr, as three separate statements
        /// run in that order. Status 0, or any value other than 1 and 2, creates everything
        /// directly. Status 1 drops the dictionary entry first. Status 2 puts an IN DICTIONARY
        /// clause into every statement.
        /// </summary>
        private bool CreateTableKazi3sql(int Status, bool Online)
        {
            // When Online is true, bDB_extern_ZI chooses between _conEX and _con, and offline
            // always uses _conOFF. This is the only method in the file that reads bDB_extern_ZI;
            // all the others use _con whenever Online is true.
            if (Online)
            {
                if (bDB_extern_ZI)
                    _conExec = _conEX;
                else
                    _conExec = _con;
            }
            else
                _conExec = _conOFF;

            // cmd is shared by every method here, so its connection is reassigned on each call.
            // Nothing in this method opens the connection, so it must already be usable when
            // ExecuteNonQuery runs.
            cmd.Connection = _conExec;
            // The statements below are plain concatenated text without parameters. Clearing stops
            // any parameters left on the shared cmd by an earlier use from being sent with them.
            cmd.Parameters.Clear();

            // sTable feeds every statement and the error log text, and it still holds this name
            // after the method returns.
            sTable = "kazi3sql";
            // Both clause fields are reset to empty, so a clause left by an earlier call with
            // Status 2 cannot carry over into this table's statements.
            sDictionaryTable = "";
            sDictionaryIndex = "";

            try
            {
                // A Status outside 0, 1 and 2 matches no case, so it runs the same path as 0.
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // After this drop, the CREATE TABLE below runs without any IN DICTIONARY
                        // clause, because both clause fields are still empty. Example: DROP TABLE
                        // kazi3sql IN DICTIONARY, followed by CREATE TABLE kazi3sql (...).
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    case 2:
                        // With Status 2 the table statement becomes CREATE TABLE kazi3sql IN
                        // DICTIONARY USING 'kazi3sql.mkd' (...), naming a file after the table.
                        // Each index statement gets IN DICTIONARY before ON. Nothing is dropped in
                        // this case.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // The trailing spaces inside the clause strings keep the words apart. With empty
                // clauses the text is CREATE TABLE kazi3sql ( and Get_SQL_stringForCreateTable
                // adds the rest from sArrayKazi with an empty second argument.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKazi, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key0 is NOT MODIFIABLE but not UNIQUE, so several rows may share one zizinr. It
                // is created only after the table exists, so if this statement fails the table
                // stays in place without keys.
                sSQL = "CREATE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (zizinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 on zitinr carries neither UNIQUE nor NOT MODIFIABLE. If this statement
                // fails, the table keeps key0 and the method still returns false.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (zitinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                // Statements not yet run are skipped by the early return, and statements already
                // executed, including a drop, stay in effect. -3 is the code every method in this
                // file sets on any failure.
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                // Exceptions that are not PsqlException, for example one raised while the column
                // text is built, take exactly the same path.
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            // Reached only when every statement above ran without an exception.
            return true;
        }

        /// <summary>
        /// Creates karessql with a single CREATE TABLE and no CREATE INDEX afterwards.
        /// sDictionaryIndex is still set for Status 2 but nothing here reads it.
        /// </summary>
        private bool CreateTableKaressql(int Status, bool Online)
        {
            if (Online)
            {
                // Unlike kazi3sql, the online branch always takes _con and does not consult
                // bDB_extern_ZI.
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            // Overwrites whatever table name the previous call left in the shared field, so the
            // log text below names karessql.
            sTable = "karessql";
            sDictionaryTable = "";
            sDictionaryIndex = "";
            try
            {
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // If this drop succeeds but the CREATE TABLE below fails, the dictionary
                        // entry stays removed and the method returns false.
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
                // The second argument here is "id". Tables that build their own unique key0 on id,
                // such as bondisplay, pass an empty string instead.
                sSQL += Get_SQL_stringForCreateTable(sArrayKares, "id");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                // Same handling as every other method: the error is logged under karessql,
                // _errorNumber is set to -3, and the method returns false.
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates karessqlsettings using the karessql pattern: one CREATE TABLE from
        /// sArrayKaressqlsettings with "id" as the second argument, and no separate index
        /// statement.
        /// </summary>
        private bool CreateTableKaressqlsettings(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            // Uses the connection chosen just above; the Online flag alone decides between _con
            // and _conOFF.
            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "karessqlsettings";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                        // Example: with Status 2 the statement becomes CREATE TABLE
                        // karessqlsettings IN DICTIONARY USING 'karessqlsettings.mkd' (...).
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // The whole layout of this table, apart from its name, comes from
                // sArrayKaressqlsettings and the helper.
                sSQL += Get_SQL_stringForCreateTable(sArrayKaressqlsettings, "id");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates karessqlgainfo with the same steps as karessql; only the table name and the
        /// column array, sArrayKaressqlgainfo, differ.
        /// </summary>
        private bool CreateTableKaressqlgainfo(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "karessqlgainfo";
            sDictionaryTable = "";
            sDictionaryIndex = "";

            try
            {
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // As in the other methods, Status 1 drops the dictionary entry and then
                        // recreates the table without an IN DICTIONARY clause.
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
                // Passes "id" like the other kares tables, and no index statement follows.
                sSQL += Get_SQL_stringForCreateTable(sArrayKaressqlgainfo, "id");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates bondisplay from sArrayBondisplay and then adds a unique, non-modifiable key0 on
        /// id.
        /// </summary>
        private bool CreateTableBondisplay(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "bondisplay";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                // An empty second argument here goes together with the explicit key0 on id below.
                sSQL += Get_SQL_stringForCreateTable(sArrayBondisplay, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // UNIQUE makes a later insert fail when its id is already present. If this
                // statement fails, the table exists without key0 and the method returns false.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (id)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates bondisplayarchiv with the same column array as bondisplay, sArrayBondisplay, and
        /// the same unique key0 on id, so the two tables share one layout.
        /// </summary>
        private bool CreateTableBondisplayArchiv(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "bondisplayarchiv";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                // Any change to sArrayBondisplay changes both bondisplay and bondisplayarchiv.
                sSQL += Get_SQL_stringForCreateTable(sArrayBondisplay, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The index name key0 is the same as in bondisplay, but it applies only to the
                // table named in sTable, here bondisplayarchiv.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (id)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates bondisplayeinst from sArrayBonDisplayEinst with an empty second argument and no
        /// index statement of any kind.
        /// </summary>
        private bool CreateTableBondisplayEinst(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "bondisplayeinst";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                // Note the different capitalisation of the array name compared with
                // sArrayBondisplay; the two arrays are distinct fields.
                sSQL += Get_SQL_stringForCreateTable(sArrayBonDisplayEinst, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates zenlavio. Its indexes are built by CreateIndexesKapr after the table.
        /// </summary>
        private bool CreateTableZenlavio(int Status, bool Online)
        {
            // Chooses the connection the same way as the other methods. Whatever is stored in
            // _conExec here is what CreateIndexesKapr receives below.
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "zenlavio";
            sDictionaryTable = "";
            sDictionaryIndex = "";

            try
            {
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // With Status 1, only zenlavio's dictionary entry is dropped, and
                        // CreateIndexesKapr then receives an empty index clause.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;                        
                }
 
                sSQL = "CREATE TABLE " + sTable+ " " + sDictionaryTable + "(";
                // The column array used is sArrayKapr, not one named after zenlavio.
                sSQL += Get_SQL_stringForCreateTable(sArrayKapr, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Passes the connection and dictionary clause chosen above, so the helper works on
                // the same database as CREATE TABLE. An exception thrown by it is logged under
                // zenlavio like any other failure here.
                CreateIndexesKapr(_conExec, sDictionaryIndex);
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates kaprbosql from sArrayKaprbo and then a unique, non-modifiable key0 on prboguid.
        /// </summary>
        private bool CreateTableKaprbosql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaprbosql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKaprbo, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Each prboguid can appear in only one row. Creating this key fails if the table
                // already holds duplicate prboguid values.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (prboguid)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates kaprboxsql from sArrayKaprbox and then a unique key0 that spans two columns.
        /// </summary>
        private bool CreateTableKaprboxsql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaprboxsql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKaprbox, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                
                // Uniqueness applies to the pair of values. Example: rows (g, 1) and (g, 2) may
                // both exist, but a second (g, 1) is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (prboxguid, prboxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates kaprzlsql from sArrayKaprzl and then a unique, non-modifiable key0 on przlguid.
        /// </summary>
        private bool CreateTableKaprzlsql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaprzlsql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKaprzl, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Single-column key, like kaprbosql; a failure here leaves the table without key0.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (przlguid)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates kaprzlqusql from sArrayKaprzlqu, with a unique key0 over przlquguid and
        /// przlquzeilennr, following the kaprboxsql pattern.
        /// </summary>
        private bool CreateTableKaprzlqusql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaprzlqusql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKaprzlqu, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // As with kaprboxsql, przlquguid may repeat as long as przlquzeilennr differs
                // within it.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (przlquguid, przlquzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates karpsql from sArrayKarp and leaves all index creation to CreateIndexesKarp.
        /// </summary>
        private bool CreateTableKarpsql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "karpsql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKarp, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Receives the same connection and index clause that the CREATE TABLE above used,
                // so with Status 2 its statements also target the dictionary. An exception it
                // throws is logged under karpsql.
                CreateIndexesKarp(_conExec, sDictionaryIndex);
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates karpxsql from sArrayKarpx and then a unique key0 on the pair rpxguid and
        /// rpxzeilennr.
        /// </summary>
        private bool CreateTableKarpxsql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "karpxsql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKarpx, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Example: (r, 1) and (r, 2) can coexist, but inserting a second (r, 1) fails.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (rpxguid, rpxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Creates karzsql from sArrayKarz and leaves its indexes to CreateIndexesKarz, in the same
        /// way karpsql uses CreateIndexesKarp.
        /// </summary>
        private bool CreateTableKarzsql(int Status, bool Online)
        {
            if (Online)
            {
                _conExec = _con;
            }
            else
                _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "karzsql";
            sDictionaryTable = "";
            sDictionaryIndex = "";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKarz, "");
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Runs only after CREATE TABLE has succeeded. It gets _conExec and
                // sDictionaryIndex, and any exception from it ends in the catch blocks below with
                // _errorNumber set to -3.
                CreateIndexesKarz(_conExec, sDictionaryIndex);
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }
            catch (System.Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.etSQLErrorlog, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, clsKalog.enumLogModus.ProgrammFELog);
                _errorNumber = -3;
                return false;
            }

            // True here means both the CREATE TABLE and the CreateIndexesKarz call finished
            // without an exception.
            return true;
        }
    }
}
