/*
 * Creates a series of database tables, one private method per table, each following the same
 * steps. First it picks a connection from the Online flag and an external-database flag, and
 * points the shared cmd at it. Then Status decides whether to drop the table's dictionary entry,
 * add IN DICTIONARY clauses, or do neither. Next it runs CREATE TABLE with a column list built
 * from a per-table array, and finally creates the key0 index. All methods write the same class
 * fields (_conExec, cmd, sTable, sSQL, sDictionaryTable, sDictionaryIndex), so those fields keep
 * the last table's values afterwards, and overlapping calls on one instance would overwrite each
 * other's statement. Any exception is logged under KaSQL, sets _errorNumber to -3 and makes the
 * method return false instead of propagating.
 */
using System;
using System.Data.Odbc;

using Pervasive.Data.SqlClient;
using kalog;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Data.OleDb;

namespace DorraVo
{
    #region clsSqlHandler
	public partial class clsSqlHandler
	{


		#region CreateTable
        #region CreateTableKafaPcomSql
        /// <summary>
        /// Status selects the mode. 0 creates the table and its index as plain statements. 1 first
        /// drops the table's dictionary entry and then creates it the same way as 0. 2 adds IN
        /// DICTIONARY clauses and binds the table to kafapcomsql.mkd. Any other value takes no
        /// switch branch and behaves like 0. Returns true only after both CREATE statements have
        /// run, and false after any exception.
        /// </summary>
        private bool CreateTableKafaPcomSql(int Status, bool Online)
        {
            // Offline always uses _conOFF. Online uses _conEX only when bDB_extern_FAP is set;
            // otherwise the online connection _con.
            _conExec = Online ? ((bDB_extern_FAP) ? _conEX : _con) : _conOFF;

            // cmd is shared by every creator, so its connection is set again on each call;
            // otherwise the statement would run on whatever connection the previous creator chose.
            cmd.Connection = _conExec;
            // Removes any parameters left on the shared cmd by earlier use; every statement here
            // is plain text without parameters.
            cmd.Parameters.Clear();

            sTable = "kafapcomsql";
            // Both clauses are reset to empty on every call so that a Status 2 value from a
            // previous creator cannot leak into this one; only case 2 fills them.
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // The drop runs at once. If it throws, control goes straight to the catch
                        // blocks and CREATE TABLE is never attempted. After a successful drop both
                        // clauses are still empty, so the table is recreated without IN
                        // DICTIONARY.
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    case 2:
                        // With Status 2 the statement starts "CREATE TABLE kafapcomsql IN
                        // DICTIONARY USING 'kafapcomsql.mkd' (", and the index statement gets "IN
                        // DICTIONARY " before ON. The trailing spaces keep the concatenated words
                        // apart.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                // With Status 0 or 1 the empty clause gives "CREATE TABLE kafapcomsql (".
                // Get_SQL_stringForCreateTable then appends the remainder of the statement built
                // from sArrayKafaPcom, with string.Empty as its second argument.
                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

                sSQL += Get_SQL_stringForCreateTable(sArrayKafaPcom, string.Empty);

                cmd.CommandText = sSQL;
                // If the table statement throws, the index is never created and the method returns
                // false.
                cmd.ExecuteNonQuery();

                // key0 is unique over the pair (fapcomwsnr, fapcomzeilennr), so rows may share
                // fapcomwsnr only with different fapcomzeilennr. NOT MODIFIABLE stops updates from
                // changing these key columns. The text reads "key0 ON" or "key0 IN DICTIONARY ON"
                // depending on sDictionaryIndex.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (fapcomwsnr, fapcomzeilennr)";

                cmd.CommandText = sSQL;
                // If only this statement fails, the table created just before stays in place even
                // though the method returns false.
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                // PsqlException is caught first but handled exactly like any other exception. The
                // table name and message are logged to the KaSQL log in NichtOefnenErstellen mode,
                // and _errorNumber becomes -3.
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                // Catches every other exception type with the same outcome, so a caller sees -3
                // and false no matter which statement or which kind of error stopped the method.
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKafaPcomSql

        #region CreateTableKaarsql
        /// <summary>
        /// Same steps as the other creators, with columns from sArrayKaar. The connection choice
        /// uses bDB_extern_AR instead of bDB_extern_FAP. Unlike the others it does not build key0
        /// inline; it hands index creation to CreateIndexesKaar.
        /// </summary>
        private bool CreateTableKaarsql(int Status, bool Online)
        {
            // From here on every creator uses bDB_extern_AR, so all of these tables go to _conEX
            // together when that flag is set and Online is true, and to _con otherwise.
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarsql";
            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0:
                        break;

                    case 1:
                        // As in every creator, Status 1 drops only the entry named by sTable; a
                        // failure here skips the rest of the method.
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaar, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // CreateIndexesKaar receives the chosen connection and the dictionary clause, so
                // its indexes follow the same Status handling as the table. Any exception it
                // throws is caught below and reported as -3 and false.
                CreateIndexesKaar(_conExec, sDictionaryIndex);

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                // The log text names sTable, which is "kaarsql" at this point, so each log line
                // identifies the table that failed.
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarsql

        #region CreateTableKaarxsql
        /// <summary>
        /// Creates kaarxsql from sArrayKaarX, with a unique, non-modifiable key on (arxnr,
        /// arxzeilennr).
        /// </summary>
        private bool CreateTableKaarxsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarxsql";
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
                        // The .mkd file name is always derived from sTable, so with Status 2 it is
                        // kaarxsql.mkd here.
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarX, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 0 this is "CREATE UNIQUE NOT MODIFIABLE INDEX key0 ON kaarxsql
                // (arxnr, arxzeilennr)". Rows (5, 1) and (5, 2) may coexist, but a second (5, 1)
                // is rejected.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (arxnr, arxzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarxsql

        #region CreateTableKaarprsql
        /// <summary>
        /// Creates kaarprsql from sArrayKaarPr, with key0 spanning three columns.
        /// </summary>
        private bool CreateTableKaarprsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarprsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarPr, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Uniqueness applies to the whole triple. For example, (100, 1, 0) and (100, 2, 0)
                // can both exist because arprpreisebene differs, while inserting (100, 1, 0) twice
                // fails.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (arprnr, arprpreisebene, arprfilnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarprsql

        #region CreateTableKaarlasql
        /// <summary>
        /// Creates kaarlasql from sArrayKaarLa. key0 allows one row per combination of arlanr and
        /// arlalagernr.
        /// </summary>
        private bool CreateTableKaarlasql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarlasql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarLa, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Example: rows (7, 1) and (7, 2) are allowed, because only the pair has to be
                // unique; neither column can be changed afterwards, since the index is NOT
                // MODIFIABLE.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arlanr, arlalagernr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarlasql

        #region CreateTableKaargrsql
        /// <summary>
        /// Creates kaargrsql from sArrayKaarGr with a single-column key.
        /// </summary>
        private bool CreateTableKaargrsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaargrsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarGr, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With only argrnr in key0, each argrnr value can occur at most once in the table.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (argrnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaargrsql

        #region CreateTableKaarrzsql
        /// <summary>
        /// Creates kaarrzsql from sArrayKaarRz. key0 covers arrzrezeptnr alone, so that value
        /// identifies a row.
        /// </summary>
        private bool CreateTableKaarrzsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarrzsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarRz, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Unique over one column: a second row with an existing arrzrezeptnr is rejected,
                // and NOT MODIFIABLE blocks updates to it.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arrzrezeptnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarrzsql

        #region CreateTableKaarrzzusql
        /// <summary>
        /// Creates kaarrzzusql from sArrayKaarRzzu, with a three-column key.
        /// </summary>
        private bool CreateTableKaarrzzusql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarrzzusql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarRzzu, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A row is unique per (arrzzuarnr, arrzzurezeptnr, arrzzuzeilennr). For example,
                // (1, 10, 1) and (1, 10, 2) differ only in arrzzuzeilennr and may coexist.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arrzzuarnr, arrzzurezeptnr, arrzzuzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarrzzusql

        #region CreateTableKaarscsql
        /// <summary>
        /// Creates kaarscsql from sArrayKaarSc, keyed on arsctransnr alone.
        /// </summary>
        private bool CreateTableKaarscsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarscsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarSc, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Each arsctransnr value may appear only once, and it cannot be updated once
                // written.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arsctransnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarscsql

        #region CreateTableKaarscarsql
        /// <summary>
        /// Creates kaarscarsql from sArrayKaarScar. Its key0 differs from the neighbouring creators
        /// in one keyword.
        /// </summary>
        private bool CreateTableKaarscarsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarscarsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarScar, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // This key0 is UNIQUE but not NOT MODIFIABLE. Updates may therefore change
                // arscartransnr or arscarnr, as long as the resulting pair stays unique.
                sSQL = "CREATE UNIQUE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arscartransnr, arscarnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarscarsql

        #region CreateTableKaarsczusql
        /// <summary>
        /// Creates kaarsczusql from sArrayKaarSczu, keyed on a transaction number plus a row
        /// number.
        /// </summary>
        private bool CreateTableKaarsczusql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarsczusql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarSczu, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // One row per (arsczutransnr, arsczuzeilennr) pair. For example, transaction 3 can
                // hold rows 1, 2 and 3, but not row 2 twice.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arsczutransnr, arsczuzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarsczusql

        #region CreateTableKaarmmsql
        /// <summary>
        /// Creates kaarmmsql from sArrayKaarMm, keyed on armmnr alone.
        /// </summary>
        private bool CreateTableKaarmmsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarmmsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarMm, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // A single-column unique key, so armmnr identifies exactly one row and cannot be
                // changed by an update.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (armmnr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarmmsql

        #region CreateTableKaarmmzusql
        /// <summary>
        /// Creates kaarmmzusql from sArrayKaarMmzu. key0 pairs armmzunr with a row number.
        /// </summary>
        private bool CreateTableKaarmmzusql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarmmzusql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarMmzu, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Example: (4, 1) and (4, 2) may coexist under key0, while a second (4, 1)
                // violates uniqueness.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (armmzunr, armmzuzeilennr)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }

            catch (Exception xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarmmzusql

        #region CreateTableKaarprbzsql
        /// <summary>
        /// Creates kaarprbzsql from sArrayKaarPrBz. Of the creators that build key0 inline, it is
        /// the only one whose key0 is not declared UNIQUE.
        /// </summary>
        private bool CreateTableKaarprbzsql(int Status, bool Online)
        {
            _conExec = Online ? ((bDB_extern_AR) ? _conEX : _con) : _conOFF;

            cmd.Connection = _conExec;
            cmd.Parameters.Clear();

            sTable = "kaarprbzsql";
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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaarPrBz, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Without UNIQUE, several rows may share the same (arprbzfilnr, arprbzprebene)
                // pair. NOT MODIFIABLE still prevents updates from changing those two columns.
                sSQL = "CREATE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable +
                       " (arprbzfilnr, arprbzprebene)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }

            catch (Pervasive.Data.SqlClient.PsqlException xcp)
            {
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                // The exception is not rethrown. The caller only learns the outcome from the false
                // return and _errorNumber -3, and the details are in the log.
                return false;
            }

            catch (Exception xcp)
            {
                // Same handling as the PsqlException branch. Because sTable was set before the try
                // block, the log line names kaarprbzsql even when the failure happened before any
                // SQL ran.
                log.Logfiles_write(clsKalog.enumTabellen.KaSQL, "Fehler bei Erstellen von Tabelle " + sTable + ": " + xcp.Message, clsKalog.enumLogModus.NichtOefnenErstellen);
                _errorNumber = -3;
                return false;
            }
        }
        #endregion CreateTableKaarprbzsql

        #endregion CreateTable




    }

	#endregion clsSqlHandler
}
