/*
 * Creates the thirteen Pervasive PSQL tables named in the methods below. Every method runs the
 * same sequence. It picks a connection from Online and bDB_extern_AR and binds the shared command
 * to it. Status may then drop the old definition or switch to dictionary-only mode. It then sends
 * a CREATE TABLE whose column list comes from Get_SQL_stringForCreateTable and a field array, and
 * adds unique indexes where the table has a key. The methods share class fields (cmd, sSQL,
 * sTable, the two dictionary clause strings, _conExec, _errorNumber), so each call overwrites what
 * the previous one left. Any exception is logged and reported as false with _errorNumber set to
 * -3; statements that already ran are not undone.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region CreateTableKaarsgsql
        /// <summary>
        /// Builds kaarsgsql from sArrayKaarSg with a unique, non-modifiable key on arsgzeilennr,
        /// and returns true only when every statement ran. Status 0, or any value other than 1 and
        /// 2, creates the table directly. Status 1 first removes the dictionary definition, then
        /// creates the table normally. Status 2 writes only dictionary definitions, bound to the
        /// existing file kaarsgsql.mkd.
        /// </summary>
        private bool CreateTableKaarsgsql(int Status, bool Online)
        {
            // When Online is set but bDB_extern_AR is false, the statements run on the online
            // connection _con.
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            // The command object is a field used by every method of the class, so its connection
            // is reassigned on each call rather than set once.
            cmd.Connection = _conExec;
            // None of these statements use parameters; clearing removes any an earlier query left
            // on the shared command so they are not sent along with the DDL.
            cmd.Parameters.Clear();

            sTable = "kaarsgsql";

            // Both clause strings are fields and are reset before the switch; otherwise a Status 2
            // call for an earlier table would leave IN DICTIONARY in force for a later Status 0 or
            // 1 call.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        // IN DICTIONARY limits the drop to the table's dictionary entries, leaving
                        // the data file on disk. If no such definition exists this throws, and the
                        // method returns false without attempting the create.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        // For this table the statement becomes CREATE TABLE kaarsgsql IN
                        // DICTIONARY USING 'kaarsgsql.mkd' (, so the definition is attached to
                        // that file name. The trailing space keeps the clause apart from the
                        // opening parenthesis.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // Only the opening parenthesis is written here and nothing is appended after the
                // helper's result, so that text must supply the column definitions and close the
                // statement.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayKaarSg, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Must follow the CREATE TABLE because it refers to the table. A second row with
                // the same arsgzeilennr is refused, and NOT MODIFIABLE stops a stored key value
                // from being changed. With Status 2 the index is also defined in the dictionary
                // only.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (arsgzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                // PsqlException and any other exception are logged the same way, with the table
                // name from sTable, and both fall through to the failure code below.
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            // Reached only from a catch block, since the try returns on success. If CREATE TABLE
            // succeeded but the index failed, the table remains without key0 and the result is
            // still false.
            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKaarsqlFilter
        /// <summary>
        /// Same sequence for kaarsqlfilter with columns from sArrayFilterArtikel, but no index is
        /// created. Success therefore means only that the optional drop and the CREATE TABLE ran.
        /// </summary>
        private bool CreateTableKaarsqlFilter(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            // Cleared for the same reason as in the other methods: the command is shared and this
            // DDL carries no parameters.
            cmd.Parameters.Clear();

            sTable = "kaarsqlfilter";

            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;
                    case 1:
                        // A failing drop skips the create. With no index step, the drop and the
                        // create are the only statements that can make this method return false.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;
                    case 2:
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // With Status 0 this starts as CREATE TABLE kaarsqlfilter ( and the helper's text
                // follows directly.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                sSQL += Get_SQL_stringForCreateTable(sArrayFilterArtikel, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // _errorNumber is written only on failure, so a successful call leaves whatever
                // value was there before.
                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKawgsql
        /// <summary>
        /// Creates kawgsql from sArrayKawg, keyed uniquely on wgnr, following the same Status rules
        /// as the other create methods.
        /// </summary>
        private bool CreateTableKawgsql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kawgsql";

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
                        // Example: Status 2 gives CREATE TABLE kawgsql IN DICTIONARY USING
                        // 'kawgsql.mkd' ( and, further down, CREATE UNIQUE NOT MODIFIABLE INDEX
                        // key0 IN DICTIONARY ON kawgsql (wgnr).
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // The field array chosen here decides the columns; the index below names wgnr, so
                // that column must be among them or the index statement fails.
                sSQL += Get_SQL_stringForCreateTable(sArrayKawg, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Single-column key: each wgnr value can occur in one row only.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (wgnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            // Every method here uses the same -3, so the number alone does not say which table
            // failed; the log line written in the catch names it.
            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKawgxsql
        /// <summary>
        /// Creates kawgxsql from sArrayKawgX with a composite unique key on wgxnr and wgxzeilennr.
        /// </summary>
        private bool CreateTableKawgxsql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kawgxsql";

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
                // The index below needs both wgxnr and wgxzeilennr among the columns produced from
                // sArrayKawgX.
                sSQL += Get_SQL_stringForCreateTable(sArrayKawgX, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Uniqueness applies to the pair. For example, wgxnr 5 may appear with wgxzeilennr
                // 1 and with 2, but a second row with (5, 1) is refused.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (wgxnr, wgxzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKawgsqlFilter
        /// <summary>
        /// Creates kawgsqlfilter from sArrayFilter with no index, so rows are not constrained to be
        /// unique by this code.
        /// </summary>
        private bool CreateTableKawgsqlFilter(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kawgsqlfilter";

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
                        // Status 2 ties the definition to kawgsqlfilter.mkd; with no index step,
                        // this clause alone carries the dictionary-only mode.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";
                // The table name and the array differ from kaarsqlfilter, which follows the same
                // no-index pattern.
                sSQL += Get_SQL_stringForCreateTable(sArrayFilter, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKawhsql
        /// <summary>
        /// Creates kawhsql from sArrayKawh, keyed uniquely and non-modifiably on whnr.
        /// </summary>
        private bool CreateTableKawhsql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kawhsql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKawh, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // One row per whnr; an update that changes whnr is refused because of NOT
                // MODIFIABLE.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (whnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKakasql
        /// <summary>
        /// Creates kakasql from sArrayKaka, keyed uniquely on kakurz.
        /// </summary>
        private bool CreateTableKakasql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kakasql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKaka, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // kakurz is the only key column, so it alone identifies a row in this table.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kakurz)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKakaeksql
        /// <summary>
        /// Creates kakaeksql from sArrayKakaek with a two-column unique key on kaekkurz and
        /// kaekzeilennr.
        /// </summary>
        private bool CreateTableKakaeksql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kakaeksql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKakaek, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Several rows may share a kaekkurz as long as each has a different kaekzeilennr.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kaekkurz, kaekzeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKakakusql
        /// <summary>
        /// Creates kakakusql from sArrayKakaku with a three-column unique key.
        /// </summary>
        private bool CreateTableKakakusql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kakakusql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKakaku, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Uniqueness is over all three columns together. For example, rows (A, 1, 0) and
                // (A, 1, 1) can coexist, but a second (A, 1, 0) is refused.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kakukurz, kakuindex, kakuindexug)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKakasqlfarben
        /// <summary>
        /// Creates kakasqlfarben from sArrayKakafarben, keyed uniquely on id.
        /// </summary>
        private bool CreateTableKakasqlfarben(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kakasqlfarben";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKakafarben, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // The key is the id column alone, so the array must define a column named id.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (id)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKakabssql
        /// <summary>
        /// Creates kakabssql from sArrayKakabs with a composite unique key on kabskurz and
        /// kabswsnr.
        /// </summary>
        private bool CreateTableKakabssql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kakabssql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKakabs, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // One row per combination of kabskurz and kabswsnr; either value may repeat on its
                // own.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (kabskurz, kabswsnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKalasql
        /// <summary>
        /// Creates kalasql from sArrayKala, keyed uniquely on lasqlnr.
        /// </summary>
        private bool CreateTableKalasql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kalasql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKala, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Same non-modifiable single-column key pattern as kawgsql and kawhsql, here on
                // lasqlnr.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (lasqlnr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            _errorNumber = -3;
            return false;
        }

        #endregion

        #region CreateTableKalksql
        /// <summary>
        /// Creates kalksql from sArrayKalk and then four unique indexes, key0 to key3, each over a
        /// different column group. The result is true only if all five statements succeed.
        /// </summary>
        private bool CreateTableKalksql(int Status, bool Online)
        {
            if (Online) _conExec = bDB_extern_AR ? _conEX : _con;
            else _conExec = _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kalksql";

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
                sSQL += Get_SQL_stringForCreateTable(sArrayKalk, string.Empty);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // These four statements write the table name as the literal kalksql instead of
                // using sTable, so both places would have to change together. Unlike key0 on the
                // other tables, none of these indexes is NOT MODIFIABLE, so key columns may be
                // updated as long as uniqueness holds.
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON kalksql (lkdatum, lksortierung, lkekarnr, lksort)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 uses its own set of columns with the suffix 1, so uniqueness is checked
                // there independently of key0.
                sSQL = "CREATE UNIQUE INDEX key1 " + sDictionaryIndex + "ON kalksql (lkart1, lkekarnr1, lkdatum1, lksort1)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key2 leads with lklagernrnum2, giving a second unique ordering over separate
                // columns.
                sSQL = "CREATE UNIQUE INDEX key2 " + sDictionaryIndex + "ON kalksql (lklagernrnum2, lkekarnr2, lkdatum2, lksort2)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key3 spans five columns. A duplicate is refused only if all five values match an
                // existing row.
                sSQL = "CREATE UNIQUE INDEX key3 " + sDictionaryIndex + "ON kalksql (lkekarnr3, lklagernrnum3, lkdatum3, lksortierung3, lksort3)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Reached only after all four indexes exist.
                return true;
            }
            catch (PsqlException psql_ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + psql_ex.Message, kalog.clsKalog.enumLogModus.file);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(kalog.clsKalog.enumTabellen.kamanagerErr, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message, kalog.clsKalog.enumLogModus.file);
            }

            // Index creation is sequential. If key2 fails, key0 and key1 already exist, key3 is
            // never created, and the method still reports false.
            _errorNumber = -3;
            return false;
        }

        #endregion
    }
}
