/*
 * Creates a series of Pervasive PSQL tables, one method per table, by building DDL text in shared
 * fields and running it through the shared command cmd. Each method follows the same order: choose
 * a connection, point cmd at it, clear parameters, optionally drop the table, run CREATE TABLE,
 * then add indexes. Status selects the mode: 1 drops the table first, 2 registers the table and
 * its indexes in the dictionary, and 0 or any other value just creates. CREATE TABLE gets its
 * column list from Get_SQL_stringForCreateTable. Any exception is logged, _errorNumber is set to
 * -3 and the method returns false.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Text;
using Pervasive.Data.SqlClient;
using kalog;

namespace DorraVo
{
	public partial class clsSqlHandler
	{
		#region CreateTableKatgsql
		/// <summary>
		/// Builds katgsql and a unique key on tgnr. Returns true only when CREATE TABLE and the
		/// index statement both succeed. With Status 1 the table is dropped from the dictionary and
		/// then created again without a dictionary clause.
		/// </summary>
		private bool CreateTableKatgsql(int Status, bool Online)
		{
			// _conExec is a field and keeps this connection after the method returns.
			// CreateTableKazisql and CreateTableKazi2sql choose _con themselves when bDB_extern_ZI
			// is not set.
			_conExec = Online ? _con : _conOFF;
			// cmd is shared by every method here, so it must be pointed at the chosen connection
			// before the first ExecuteNonQuery. Otherwise it would still run against whatever
			// connection the previous call left on it.
			cmd.Connection = _conExec;
			// Cleaning
			cmd.Parameters.Clear();

			// sTable is set before the try block so the log text in the catch blocks names this
			// table even when the DROP is the statement that fails.
			sTable = "katgsql";

			// Both fragments are fields and keep the values of the previous call. Without this
			// reset, a Status 0 call after a Status 2 call would still create the table and index
			// IN DICTIONARY.
			sDictionaryTable = string.Empty;
			sDictionaryIndex = string.Empty;

			try
			{
				// Only 0, 1 and 2 have cases. Any other Status matches none of them, leaves both
				// fragments empty, and creates the table like Status 0.
				switch (Status)
				{
					case 0:
						break;

					case 1:
						// If this DROP throws, control jumps straight to the catch blocks, so
						// CREATE TABLE never runs and the method returns false. After a successful
						// drop the fragments stay empty, so the new table is created without IN
						// DICTIONARY.
						sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
						cmd.CommandText = sSQL;
						cmd.ExecuteNonQuery();
						break;

					case 2:
						// Example for Status 2: the CREATE line becomes "CREATE TABLE katgsql IN
						// DICTIONARY USING 'katgsql.mkd' (", and the index line becomes "CREATE
						// UNIQUE NOT MODIFIABLE INDEX key0 IN DICTIONARY ON katgsql (tgnr)".
						sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
						sDictionaryIndex = "IN DICTIONARY ";
						break;
				}

				// Example for Status 0: both fragments are empty, so this yields "CREATE TABLE
				// katgsql (", with two spaces before the parenthesis. The rest of the statement is
				// appended from Get_SQL_stringForCreateTable.
				sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

				// The second argument is an empty string here. The katpsql tables below pass a
				// column name such as "id" or "raumindex" instead.
				sSQL += Get_SQL_stringForCreateTable(sArrayKatg, string.Empty);

				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// key0 is UNIQUE, so inserting a second row with the same tgnr fails. The index is
				// built only after CREATE TABLE succeeded. If this statement throws, the new table
				// stays in place, yet the method returns false.
				sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (tgnr)";
				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// Success
				return true;

			}
			catch (PsqlException e)
			{
				// Both catch blocks write the same text. Every method in this file logs under the
				// katgsql entry of clsKalog.enumTabellen, whatever table it creates, and the
				// message tells the tables apart only through sTable.
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
			}
			catch (Exception ex)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
			}

			// Error
			_errorNumber = -3;
			// _errorNumber is set only on this failure path. A successful call leaves it
			// unchanged, so after a true return it may still hold -3 from an earlier failure.
			return false;
		}
		#endregion

		#region  CreateTableKatgtisql
		/// <summary>
		/// Same sequence as CreateTableKatgsql, using the sArrayKatgti column set and a composite
		/// unique key. Because it writes the same shared fields, a call overwrites sTable, sSQL and
		/// _conExec left by any earlier call.
		/// </summary>
		private bool CreateTableKatgtisql(int Status, bool Online)
		{
			_conExec = Online ? _con : _conOFF;
			cmd.Connection = _conExec;
			// Cleaning
			cmd.Parameters.Clear();

			sTable = "katgtisql";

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

				// Columns come from sArrayKatgti. The key column is still passed as an empty
				// string, so the key is defined only by the index below.
				sSQL += Get_SQL_stringForCreateTable(sArrayKatgti, string.Empty);

				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// Uniqueness applies to the pair: rows (1, 1) and (1, 2) for (tgtinr,
				// tgtizeilennr) are both accepted, while a second (1, 1) is rejected.
				sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (tgtinr, tgtizeilennr)";
				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// Success
				return true;

			}
			catch (PsqlException e)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
			}
			catch (Exception ex)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
			}

			// Error
			_errorNumber = -3;
			return false;
		}
		#endregion

		#region CreateTableKatisql
		/// <summary>
		/// Builds katisql. Unlike katgsql, its indexes are not written inline but delegated to
		/// CreateIndexesKati once the table exists.
		/// </summary>
		private bool CreateTableKatisql(int Status, bool Online)
		{
			_conExec = Online ? _con : _conOFF;
			cmd.Connection = _conExec;
			// Cleaning
			cmd.Parameters.Clear();

			sTable = "katisql";

			sDictionaryTable = string.Empty;
			sDictionaryIndex = string.Empty;

			try
			{
				switch (Status)
				{
					case 0: // nothing - testmode only - wird nicht ausgewertet
						break;

					case 1: // drop - testmode only - wird nicht ausgewertet
						sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
						cmd.CommandText = sSQL;
						cmd.ExecuteNonQuery();
						break;

					case 2: // create - end_import - wird nicht ausgewertet
						sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
						sDictionaryIndex = "IN DICTIONARY ";
						break;
				}

				sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

				sSQL += Get_SQL_stringForCreateTable(sArrayKati, string.Empty);

				cmd.CommandText = sSQL;
				// After this CREATE, CreateIndexesKati gets the same connection and
				// sDictionaryIndex, so its indexes follow the same Status mode as the table.
				// Anything it throws lands in the catch blocks below and makes the method return
				// false, with the table left in place.
				cmd.ExecuteNonQuery();

				// Indexe
				CreateIndexesKati(_conExec, sDictionaryIndex);

				// Success
				return true;

			}
			catch (PsqlException e)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
			}
			catch (Exception ex)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
			}

			// Error
			_errorNumber = -3;
			return false;
		}
		#endregion

		#region CreateTableKatixsql
		/// <summary>
		/// Builds katixsql from sArrayKatix. Like CreateTableKatisql, it leaves its indexes to a
		/// helper instead of issuing CREATE INDEX here.
		/// </summary>
		private bool CreateTableKatixsql(int Status, bool Online)
        {
			_conExec = Online ? _con : _conOFF;
			cmd.Connection = _conExec;
			// Cleaning
			cmd.Parameters.Clear();

			sTable = "katixsql";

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

				sSQL += Get_SQL_stringForCreateTable(sArrayKatix, string.Empty);

				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// CreateIndexesKatiX runs on _conExec with the same dictionary fragment. It is
				// reached only if CREATE TABLE did not throw.
				CreateIndexesKatiX(_conExec, sDictionaryIndex);

				// Success
				return true;

			}
			catch (PsqlException e)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
			}
			catch (Exception ex)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
			}

			// Error
			_errorNumber = -3;
			return false;
		}
        #endregion

        #region CreateTableKazasql
        /// <summary>
        /// Builds kazasql with a single unique key on zakurz. Status handling and the failure
        /// result are the same as in the methods above.
        /// </summary>
        private bool CreateTableKazasql(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "kazasql";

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

                sSQL += Get_SQL_stringForCreateTable(sArrayKaza, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // With Status 2 this reads "CREATE UNIQUE NOT MODIFIABLE INDEX key0 IN DICTIONARY
                // ON kazasql (zakurz)". With Status 0 the IN DICTIONARY part is absent.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (zakurz)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKazatisql
        /// <summary>
        /// Builds kazatisql with a composite unique key on (zatikurz, zatizeilennr). This mirrors
        /// CreateTableKatgtisql with a different column set.
        /// </summary>
        private bool CreateTableKazatisql(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "kazatisql";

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

                sSQL += Get_SQL_stringForCreateTable(sArrayKazati, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Several rows may share zatikurz as long as zatizeilennr differs. Only a repeated
                // pair is refused.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (zatikurz, zatizeilennr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

		#region CreateTableKazasqlFilter
		/// <summary>
		/// Builds kazasqlfilter from sArrayFilter. No CREATE INDEX statement follows, so after a
		/// successful CREATE TABLE it returns true, and the table has only what
		/// Get_SQL_stringForCreateTable defines.
		/// </summary>
		private bool CreateTableKazasqlFilter(int Status, bool Online)
		{
			_conExec = Online ? _con : _conOFF;
			cmd.Connection = _conExec;
			// Cleaning
			cmd.Parameters.Clear();

			sTable = "kazasqlfilter";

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

				// The empty key argument together with the missing index step means this method
				// adds no key of its own to the table.
				sSQL += Get_SQL_stringForCreateTable(sArrayFilter, string.Empty);

				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();

				// Success
				return true;

			}
			catch (PsqlException e)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
			}
			catch (Exception ex)
			{
				log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
			}

			// Error
			_errorNumber = -3;
			return false;
		}
		#endregion

        #region CreateTableKaztsql
        /// <summary>
        /// Builds kaztsql with one unique key and two non-unique keys. The three index statements
        /// run in order, and any one of them failing stops the rest.
        /// </summary>
        private bool CreateTableKaztsql(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "kaztsql";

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

                sSQL += Get_SQL_stringForCreateTable(sArrayKazt, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key0 makes ztganr unique. If key1 or key2 below then fails, key0 and the table
                // remain, and the method returns false.
                sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (ztganr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // key1 and key2 lack UNIQUE, so many rows may share the same ztzinr or zttinr.
                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (ztzinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "CREATE INDEX key2 " + sDictionaryIndex + "ON " + sTable + " (zttinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKatpsqltipl
        /// <summary>
        /// Builds katpsqltipl without any CREATE INDEX step. Its key is named through the second
        /// argument of Get_SQL_stringForCreateTable instead.
        /// </summary>
        private bool CreateTableKatpsqltipl(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "katpsqltipl";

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

                // "id" is handed to Get_SQL_stringForCreateTable as the key column. This table
                // therefore gets no separate key0 index statement.
                sSQL += Get_SQL_stringForCreateTable(sArrayKatpsqltipl, "id");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKatpsqlraum
        /// <summary>
        /// Builds katpsqlraum the same way as katpsqltipl, with the column set sArrayKatpsqlraum.
        /// </summary>
        private bool CreateTableKatpsqlraum(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "katpsqlraum";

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

                // Here the key column passed on is "raumindex" rather than "id".
                sSQL += Get_SQL_stringForCreateTable(sArrayKatpsqlraum, "raumindex");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKatpsqllabel
        /// <summary>
        /// Builds katpsqllabel from sArrayKatpsqllabel. It also passes "id" as the key and runs no
        /// separate index statement.
        /// </summary>
        private bool CreateTableKatpsqllabel(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "katpsqllabel";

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

                sSQL += Get_SQL_stringForCreateTable(sArrayKatpsqllabel, "id");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKatpsqlbitm
        /// <summary>
        /// Builds katpsqlbitm, following the same pattern as CreateTableKatpsqllabel with its own
        /// column array.
        /// </summary>
        private bool CreateTableKatpsqlbitm(int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "katpsqlbitm";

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

                // The key column is "id", as in the other katpsql tables apart from katpsqlraum.
                sSQL += Get_SQL_stringForCreateTable(sArrayKatpsqlbitm, "id");

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKatpsqlObraNix
        /// <summary>
        /// Erstellt eine Tabelle des Tischplans ObraNix, katpsqltizu oder katpsqlzizu, wie
        /// katpsqltipl: Tabelle, ihre Spalten und ihr Primärschlüssel.
        /// </summary>
        private bool CreateTableKatpsqlObraNix(string Tabelle, string[,] Spalten, string Schluessel, int Status, bool Online)
        {
            _conExec = Online ? _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            // Tabelle is used unchanged in the DROP, in CREATE TABLE and in the '.mkd' file name.
            // For example, "katpsqltizu" with Status 2 gives "CREATE TABLE katpsqltizu IN
            // DICTIONARY USING 'katpsqltizu.mkd' (".
            sTable = Tabelle;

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

                // Spalten and Schluessel go straight to Get_SQL_stringForCreateTable. Column
                // layout and key therefore depend entirely on the caller, and no index statement
                // follows.
                sSQL += Get_SQL_stringForCreateTable(Spalten, Schluessel);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKazisql
        /// <summary>
        /// Creates kazisql on _conEX, _con, or _conOFF. It gets a
        /// non-unique, unchangeable key0 on zizinr and a plain key1 on zitinr.
        /// </summary>
        private bool CreateTableKazisql(int Status, bool Online)
        {
            // When Online is true this uses _conEX only if bDB_extern_ZI is set. Otherwise
            // it uses _con, the online database.
            _conExec = Online ? bDB_extern_ZI == true ? _conEX : _con : _conOFF;
            // Once _conExec has been chosen by the nested conditional, cmd follows it. When Online
            // is false, _conOFF is used regardless of bDB_extern_ZI.
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "kazisql";

            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: // nothing - testmode only - wird nicht ausgewertet
                        break;

                    case 1: // drop - testmode only - wird nicht ausgewertet
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    case 2: // create - end_import - wird nicht ausgewertet
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

                // kazisql and kazi2sql both take their columns from sArrayKazi, so the two tables
                // get the same column layout.
                sSQL += Get_SQL_stringForCreateTable(sArrayKazi, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "CREATE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (zizinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

				// key1 runs only after key0 succeeded. If it fails, the table and key0 stay, and
				// the method reports false.
				sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (zitinr)";
				cmd.CommandText = sSQL;
				cmd.ExecuteNonQuery();
                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion

        #region CreateTableKazi2sql
        /// <summary>
        /// Identical to CreateTableKazisql except for the table name kazi2sql. The connection
        /// choice, columns and both indexes are the same.
        /// </summary>
        private bool CreateTableKazi2sql(int Status, bool Online)
        {
            // Same selection as in CreateTableKazisql: online without bDB_extern_ZI uses
            // _con.
            _conExec = Online ? bDB_extern_ZI == true ? _conEX : _con : _conOFF;
            cmd.Connection = _conExec;
            // Cleaning
            cmd.Parameters.Clear();

            sTable = "kazi2sql";

            sDictionaryTable = string.Empty;
            sDictionaryIndex = string.Empty;

            try
            {
                switch (Status)
                {
                    case 0: // nothing - testmode only - wird nicht ausgewertet
                        break;

                    case 1: // drop - testmode only - wird nicht ausgewertet
                        sSQL = "DROP TABLE " + sTable + " IN DICTIONARY";
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        break;

                    case 2: // create - end_import - wird nicht ausgewertet
                        sDictionaryTable = "IN DICTIONARY USING '" + sTable + ".mkd' ";
                        sDictionaryIndex = "IN DICTIONARY ";
                        break;
                }

                sSQL = "CREATE TABLE " + sTable + " " + sDictionaryTable + "(";

                // This reuses sArrayKazi, the array passed by CreateTableKazisql, rather than a
                // separate column array.
                sSQL += Get_SQL_stringForCreateTable(sArrayKazi, string.Empty);

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // As in kazisql, key0 has no UNIQUE, so duplicate zizinr values are accepted. In
                // Status 2 it is registered IN DICTIONARY alongside the table.
                sSQL = "CREATE NOT MODIFIABLE INDEX key0 " + sDictionaryIndex + "ON " + sTable + " (zizinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "CREATE INDEX key1 " + sDictionaryIndex + "ON " + sTable + " (zitinr)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // Success
                return true;

            }
            catch (PsqlException e)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + e.Message);
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.katgsql, "Fehler bei Erstellen von Tabelle " + sTable + ": " + ex.Message);
            }

            // Error
            _errorNumber = -3;
            return false;
        }
        #endregion
	}
}
