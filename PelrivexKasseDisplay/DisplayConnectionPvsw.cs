/*
 * Keeps a single static Pervasive PSQL connection for the whole process. GetSqlConnectionPVSW
 * creates it on first use from the static server and DSN fields, opens it when its state is
 * Closed, and returns the same instance to every caller.
 */
using System.Data;
using Pervasive.Data.SqlClient;

namespace Pelrivex.Kasse.Display
{
    public class DisplayConnectionPvsw
    {
        public static string sDatabase = "MIKET";
        public static string sServer = "MSERVER";
        public static string sDBUserID = "sa";
        public static string sDBPassword = "<db-password>";

        /// <summary>serverconnection</summary>
        public static PsqlConnection conn;


        /// <summary>
        /// The connection string contains only the DSN and the server name. The user and password
        /// fields are not part of it.
        /// </summary>
        static string setConnectionStringPVSW()
        {
            return "ServerDSN=" + sDatabase + ";ServerName=" + sServer;
        }


        /// <summary>Holen eine Verbindung zum Datenbankdatei</summary>
        public static PsqlConnection GetSqlConnectionPVSW()
        {

            {
                if (conn == null)
                {
                    conn = new PsqlConnection();
                    conn.ConnectionString = setConnectionStringPVSW();
                }

                // Only the Closed state triggers Open, so a connection in any other state is
                // returned as it is.
                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                return conn;
            }
        }

    }
}
