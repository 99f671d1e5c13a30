using System;
using System.Collections.Generic;
using System.Data;
using Pervasive.Data.SqlClient;
using kalog;

namespace DorraVo
{
    /// <summary>
    /// Prüfung vor der DB1501-Umstellung (CheckTablesAndFiles): öffnet die Datenbank, an der der
    /// clsSqlHandler arbeitet, auf eigener Verbindung und prüft, ob die Tabellen, die die Umstellung
    /// (Bediener numerisch, Tischplan neu) umschreibt, im Dictionary stehen.
    /// Fehlt eine, ist ErrorNumber -4 und die Umstellung unterbleibt.
    /// </summary>
    public class clsCheckTables1501
    {
        // Tabellen, die BedienerNumerisch und TischplanNeu ändern
        private static readonly string[] sTabellen1501 = { "kabdsql", "kabdrasql", "kabdtisql", "kafapsql", "kaketisql", "katisql",
            "katixsql", "zenlavio", "karpsql", "karzsql", "kazesql", "katpsqltipl", "katpsqlraum", "katpsqllabel", "katpsqlbitm", "katpsqltizu" };

        private clsSqlHandler sqlHandler;
        private clsKalog log;
        private PsqlConnection con;
        private int iModusKonstruktor;
        private int _errorNumber;

        public int ErrorNumber
        {
            get { return _errorNumber; }
        }

        public clsCheckTables1501(clsSqlHandler SqlHandler, string WSNR, int Modus, string WorkingDirectory)
        {
            sqlHandler = SqlHandler;
            iModusKonstruktor = Modus;
            log = new clsKalog(WSNR, WorkingDirectory, null);
        }

        /// <summary>
        /// Modus wie clsSqlHandler.OpenDatabase; im Offline-Betrieb (Konstruktor-Modus 2) oder beim
        /// Reorganisieren (Modus 2) wird die Offline-Datenbank geprüft.
        /// </summary>
        public void OpenDatabase(int Modus)
        {
            _errorNumber = 0;
            bool bOffline = iModusKonstruktor == 2 || Modus == 2;
            try
            {
                con = new PsqlConnection(bOffline ? sqlHandler.ConnectionStringOFF : sqlHandler.ConnectionString);
                con.Open();
                List<string> sTableList = new List<string>();
                foreach (DataRow dataRow in con.GetSchema("Tables").Rows)
                    sTableList.Add(dataRow["Table_Name"].ToString().ToLower());

                foreach (string sTable in sTabellen1501)
                {
                    if (!sTableList.Contains(sTable))
                    {
                        log.Logfiles_write(clsKalog.enumTabellen.kasql, "DB1501: Tabelle " + sTable + " fehlt");
                        _errorNumber = -4;
                    }
                }
            }
            catch (PsqlException ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kasql, "DB1501: " + ex.Message);
                _errorNumber = -3;
            }
            catch (Exception ex)
            {
                log.Logfiles_write(clsKalog.enumTabellen.kasql, "DB1501: " + ex.Message);
                _errorNumber = -3;
            }
        }

        public void CloseDB_Connection()
        {
            try
            {
                if (con != null && con.State == ConnectionState.Open) con.Close();
            }
            catch { }
        }
    }
}
