/*
 * Reads and updates the receipt display tables (BONDISPLAY and its archive) and several settings
 * and article tables in a Pervasive PSQL database. The constructor opens one connection, which
 * every method shares. Before each query, most methods reopen that connection if it is closed.
 * Most receipt queries filter by the workstation code Variablen.Kennzeichen and by two status
 * codes kept in the status and status2 fields. The private GetDataTable… helpers create a new
 * adapter and DataSet, add the parameters in the order of the query's question marks, fill the
 * table and, after a PsqlException, log it and often replace the connection. The public methods
 * turn the rows into BonDisplayData lists, single records, strings, ListView lines or booleans.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using System.Data;
using Pervasive.Data.SqlClient;
using Pelrivex.Kasse.Display;
using System.Windows.Forms;

namespace Pelrivex.Kasse.Display
{
    /// <summary>
    /// One instance holds one connection and one adapter/DataSet pair, and every query overwrites
    /// them. Calls on the same instance therefore depend on running one after another.
    /// </summary>
    public class GetDisplayBonsPvsw
    {
        /// <summary>
        /// Public and shared by all methods. Several helpers replace it with a fresh connection
        /// after a PsqlException, so a reference taken earlier can point to the old connection.
        /// </summary>
        public PsqlConnection conn;
        /// <summary>
        /// Recreated by every query method. A DataTable a helper returns is a table inside the ds
        /// current at that moment.
        /// </summary>
        private PsqlDataAdapter da;
        /// <summary>
        /// Holds the tables filled by the latest query. GetDataTableKellner(string) clears it,
        /// which also empties a table an earlier call returned from it.
        /// </summary>
        private DataSet ds;

        /// <summary>
        /// Bound to the first STATUS placeholder by GetDataTable and GetDataTableKumArtikel. Nearly
        /// every listing method sets it to "O" right before querying, so its value comes from the
        /// last method called.
        /// </summary>
        private string status;
        //Hilfsvariableezur anzeige von Storno Bons die eigentlich alle noch von eine offener Bon stammen auf denen aber storno
        //verbucht wurde. Die muessen auch angezeigt in der BONDISPLAY werden aber sie haben ja nicht den gleichen Status wie der offene bon sonden
        //sind als fertig gekennzeichnet -> Status F
        private string status2;

        /// <summary>
        /// Gets the connection from DisplayConnectionPvsw and opens it if needed. A database error
        /// here is not caught and reaches whoever creates the object.
        /// </summary>
        public GetDisplayBonsPvsw()
        {
            //Die verbindung zur DB herstellen
            conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
            // The connection may arrive already open. Opening an open connection would throw,
            // hence the state check.
            if (conn.State == ConnectionState.Closed)
                conn.Open();
            //erstmal gehen wir von einen noch offenen Bon aus
            status = "O";
            // status2 feeds the second STATUS placeholder, so queries of the form (STATUS = ? OR
            // STATUS = ?) find open and finished lines together.
            this.status2 = "F";
        }

        /// <summary>
        /// Chains to the parameterless constructor, which opens the connection and sets status to
        /// "O" and status2 to "F".
        /// </summary>
        public GetDisplayBonsPvsw(string status)
            : this()
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            status = "O";
        }

        /// <summary>
        /// Gruppiert die Warte Zeit der offenen Bons nach Artikelbezeichung und berechnet den hoechsten Wert
        /// </summary>
        /// <returns></returns>
        public DataTable GetDataTableForReport()
        {
            // Reads the archive, not the live table, and groups only by Artikelbez. For each
            // description the largest FertigZeitMin is returned as WarteZeit: two archive rows of
            // one item with 4 and 9 minutes give 9. There is no try block, so database errors
            // reach the caller.
            string sqlstring = string.Empty;

            // The only placeholder is knz, so the maximum is taken over the archive rows of the
            // current workstation code only, with any status.
            sqlstring = @"Select Artikelbez, MAX(FertigZeitMin) as WarteZeit from BONDISPLAYARCHIV WHERE knz = ? group by artikelbez";

            string tableName = "BonDisplayArchiv";

            this.da = new PsqlDataAdapter();
            this.ds = new DataSet();

            if (conn.State == ConnectionState.Closed)
                conn.Open();

            this.da.SelectCommand = new PsqlCommand(sqlstring, conn);
            // Variablen.Kennzeichen is bound as a three-character value. The same binding is used
            // by every knz placeholder in this class.
            this.da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;

            ds.Clear();
            // Fill creates the table under tableName, and the return reads it back under the same
            // name. Both strings must stay identical.
            this.da.Fill(ds, tableName);

            // The returned table belongs to the shared ds. A later call to
            // GetDataTableKellner(string) clears it.
            return ds.Tables[tableName];
        }


        /// <summary>
        /// Prüft ob bon in BONDISPLAY vorhanden ist
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public bool BonsVorhanden(BonDisplayData data, bool difftables)
        {
            try
            {
                // Returns true when at least one row with the current status, the workstation code
                // and the given bon (or table) exists. The first column of the first row is
                // enough.
                string sqlstring = string.Empty;

                sqlstring = @"Select bon from BONDISPLAY WHERE STATUS = ? and knz = ? and bon = ?";

                // With difftables the test is by table number instead of bon number. The
                // placeholder count stays at three.
                if (difftables)
                    sqlstring = @"Select bon from BONDISPLAY WHERE STATUS = ? and knz = ? and tisch = ?";

                string tableName = "BonDisplay";

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                PsqlCommand command = new PsqlCommand(sqlstring, conn);
                // Parameters are added in the order of the question marks: status, knz, then bon
                // or tisch. Reordering either side mixes up the values.
                command.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                command.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                // In table mode data.Tisch is bound as an integer under the name :bon. In bon mode
                // BonNr is bound as a decimal.
                if (difftables)
                    command.Parameters.Add(":bon", PsqlDbType.PsqlInteger).Value = data.Tisch;
                else
                    command.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;

                // ExecuteScalar returns null when the query finds no row. That is the only case
                // that leads to false.
                object obj = command.ExecuteScalar();

                if (obj == null)
                    return false;

                return true;
            }
            catch (Exception)
            {
                // Any exception also reports true, so callers treat a failed lookup the same as an
                // existing bon.
                return true;
            }
        }

        /// <summary>
        /// Gibt die offenen Bons zurück (Dies werden alle Bons angezeigt)
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBons(bool storno, bool showBeilagen, bool newBons)
        {
            // sortString only affects datumvon. With newBons the newest bons come first, and every
            // later sort key stays ascending.
            string sortString = "ASC";
            // In either case the two status placeholders are bound to O and F. Open lines and
            // lines already marked finished, such as storno lines of an open bon, are listed
            // together.
            if (storno)
            {
                //erstmal gehen wir von einen noch offenen Bon aus
                this.status = "O";
                this.status2 = "F";
            }
            else
            {
                //erstmal gehen wir von einen noch offenen Bon aus
                this.status = "O";
                this.status2 = "F";
            }

            // Only the time order flips. vipsortkz, BonReihe, bon, nummer and BeilReihe keep their
            // ascending order inside equal times.
            if (newBons)
            {
                sortString = "DESC";
            }

            List<BonDisplayData> retList = new List<BonDisplayData>();

            string sqlstring = string.Empty;
            // showBeilagen decides whether side-dish rows (Beilage = 'J') are included. When they
            // are, BeilReihe keeps each side dish after its main line.
            if (showBeilagen)
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? order by  datumvon " + sortString + " ,vipsortkz, BonReihe, bon, nummer, BeilReihe ASC";
            else
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and Beilage <> 'J' order by datumvon " + sortString + ", vipsortkz, BonReihe, bon, nummer, Beilreihe ASC";

            // Storno mode replaces the query with the same one restricted to menge < 0, so only
            // cancelled quantities are listed. The same showBeilagen choice applies.
            if (storno)
            {
                if (showBeilagen)
                    sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and menge < 0 order by  datumvon " + sortString + " ,vipsortkz, BonReihe, bon, nummer, BeilReihe ASC";
                else
                    sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and Beilage <> 'J' and menge < 0 order by datumvon " + sortString + ",vipsortkz, BonReihe, bon, nummer, Beilreihe ASC";

            }

            string tableName = "BonDisplay";

            // GetDataTable binds status, status2 and knz to the three placeholders. It returns
            // null after a PsqlException, which leaves the list empty here.
            DataTable dataTable = this.GetDataTable(sqlstring, tableName);
            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Each row becomes one BonDisplayData. The SQL order is kept because rows are
                    // appended in sequence.
                    retList.Add(new BonDisplayData(row));
                }

                return retList;
            }

            return retList;
        }

        /// <summary>
        /// Gibt die Bons aus dem Archiv zurück
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBonsArchiv()
        {
            try
            {
                //sortierung defaultmaessig nach boenn -> erstmal gehen wir von einen noch offenen Bon aus
                string sortString = "ASC";
                // Reads the archive with status O or F and the workstation code, without side
                // dishes. The newest datumvon comes first, and within one time the higher bon
                // numbers come first.
                this.status = "O";
                this.status2 = "F";
                sortString = "DESC";

                List<BonDisplayData> retList = new List<BonDisplayData>();

                //Bons immer absteigend sortieren
                string sqlstring = string.Empty;
                // The archive query is built inline instead of going through GetDataTable because
                // it reads BONDISPLAYARCHIV. Its three placeholders are bound below in the same
                // status, status2, knz order.
                sqlstring = @"SELECT * from BONDISPLAYARCHIV WHERE (STATUS = ? OR STATUS = ?) and knz = ? and Beilage <> 'J' order by datumvon " + sortString + ", bon DESC, nummer, Beilreihe ASC";

                string tableName = "BonDisplayArchiv";

                this.da = new PsqlDataAdapter();
                this.ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                DateTime today = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);

                // The adapter gets a new command on the shared connection. Its parameters follow
                // the order of the question marks in sqlstring.
                this.da.SelectCommand = new PsqlCommand(sqlstring, conn);
                this.da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                this.da.SelectCommand.Parameters.Add(":status2", PsqlDbType.PsqlChar, 1).Value = this.status2;
                this.da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;

                // The DataSet was just created, so Fill starts from an empty table named
                // BonDisplayArchiv.
                ds.Clear();
                this.da.Fill(ds, tableName);

                DataTable dataTable = ds.Tables[tableName];
                if (dataTable != null)
                {
                    foreach (DataRow row in dataTable.Rows)
                    {
                        retList.Add(new BonDisplayData(row));
                    }

                    return retList;
                }

                return retList;
            }
            catch (Exception ex)
            {
                string error = ex.Message;

                // Any exception yields an empty list, so callers cannot tell an empty archive from
                // a failed read.
                return new List<BonDisplayData>();
            }
        }


        /// <summary>
        /// Gibt die offenen Bons sortiert nach Tischgruppe (vipsortkz) und Bonsorte (sortkz) und dann der Reihe nach (tisch) zurück
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBonsTableSorted(bool diffTables)
        {
            // Fixes the status pair to O and F and the time order to ascending. Only the grouping
            // order below depends on diffTables.
            string sortString = "ASC";
            this.status = "O";
            this.status2 = "F";

            List<BonDisplayData> retList = new List<BonDisplayData>();

            string sqlstring = string.Empty;

            // With diffTables the rows are sorted by time first, then grouped by vipsortkz
            // descending and table. Otherwise they are grouped by vipsortkz descending and bon
            // before time. Both variants leave out transferred rows (umbukz 'U') and rows whose
            // visible is not 1.
            if (diffTables)
            {
                //Alle Bons die bereits umgebucht wurden müssen da unterm sicher abweichend
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and umbukz != 'U' and visible = 1 order by datumvon " + sortString + ", vipsortkz DESC, Tisch, sortkz, Bon, BonReihe, umbukz, BeilReihe";
            }
            else
            {
                //Alle Bons die bereits umgebucht wurden müssen da unterm sicher abweichend
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and umbukz != 'U' and visible = 1 order by vipsortkz DESC, Bon, sortkz, datumvon " + sortString + ", Tisch, BonReihe, umbukz, BeilReihe";
            }

            string tableName = "BonDisplay";

            // Only the three standard placeholders appear in both queries, so the plain
            // GetDataTable overload fits.
            DataTable dataTable = this.GetDataTable(sqlstring, tableName);
            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    retList.Add(new BonDisplayData(row));
                }

                return retList;
            }

            // Returns null, not an empty list, when GetDataTable failed, so callers must check for
            // null.
            return null;
        }

        /// <summary>
        /// Gibt die offenen Bons sortiert nach Tischgruppe (vipsortkz) und Bonsorte (sortkz) und dann der Reihe nach (tisch) zurück, aber nur den Datensatz mit 
        /// dem kleinsten Datum. Hintergrund ist die Sortierung im WarterenControl nach Datum auf- und absteigend.
        /// </summary>
        /// <returns></returns>
        public BonDisplayData GetOpenBonsTableSortedMinDate(bool diffTables)
        {
            // Same query choice as GetOpenBonsTableSorted(bool), but only one record is built from
            // the result.
            string sortString = "ASC";
            this.status = "O";
            this.status2 = "F";

            List<BonDisplayData> retList = new List<BonDisplayData>();

            string sqlstring = string.Empty;

            // This query has no visible = 1 condition, so a hidden row can be the one returned.
            if (diffTables)
            {
                //Alle Bons die bereits umgebucht wurden müssen da unterm sicher abweichend
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and umbukz != 'U' order by datumvon " + sortString + ", vipsortkz DESC, Tisch, sortkz, Bon, BonReihe, umbukz, BeilReihe";
            }
            else
            {
                //Alle Bons die bereits umgebucht wurden müssen da unterm sicher abweichend
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and umbukz != 'U' order by vipsortkz DESC, Bon, sortkz, datumvon " + sortString + ", Tisch, BonReihe, umbukz, BeilReihe";
            }

            string tableName = "BonDisplay";

            DataTable dataTable = this.GetDataTable(sqlstring, tableName);
            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Returns on the first row, i.e. the head of the chosen order. With diffTables
                    // that is the earliest datumvon. Otherwise it is the first row of the highest
                    // vipsortkz group with the lowest bon.
                    return new BonDisplayData(row);

                }

                // Null both for an empty result and, at the end, for a failed query.
                return null;
            }

            return null;
        }

        /// <summary>
        /// Gibt die offenen Bons sortiert nach Datum, Tischgruppe (vipsortkz) und Bonsorte (sortkz) und dann der Reihe nach (tisch) zurück
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBonsTableSorted(bool diffTables, bool diffArtikel, string arnr)
        {
            // Same status pair and ascending time as the other sorted variants. This overload can
            // also restrict the result to one article.
            string sortString = "ASC";
            this.status = "O";
            this.status2 = "F";

            List<BonDisplayData> retList = new List<BonDisplayData>();

            string sqlstring = string.Empty;

            // diffArtikel takes precedence over diffTables. With it, only rows of article arnr are
            // returned, in the time-first order, and diffTables is ignored.
            if (diffArtikel)
            {
                //Alle Artikel die bereits umgebucht wurden müssen da unterm sicher abweichend
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and visible = 1 and umbukz != 'U' and artikelnr = ? order by datumvon " + sortString + ", vipsortkz DESC, Tisch, sortkz, Bon, BonReihe, umbukz, BeilReihe";
            }
            else
            {
                if (diffTables)
                {
                    //Alle Artikel die bereits umgebucht wurden müssen da unterm sicher abweichend
                    sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and visible = 1 and umbukz != 'U' order by datumvon " + sortString + ", vipsortkz DESC, Tisch, sortkz, Bon, BonReihe, umbukz, BeilReihe";
                }
                else
                {
                    //Alle Artikel die bereits umgebucht wurden müssen da unterm sicher abweichend
                    sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and visible = 1 and umbukz != 'U' order by vipsortkz DESC, Bon, sortkz, datumvon " + sortString + ", Tisch, BonReihe, umbukz, BeilReihe";
                }
            }

            string tableName = "BonDisplay";

            // Only the article query has a fourth placeholder, so the same flag chooses the
            // matching GetDataTable overload. That overload binds a null arnr as an empty string.
            DataTable dataTable = diffArtikel ? this.GetDataTable(sqlstring, tableName, arnr) : this.GetDataTable(sqlstring, tableName);
            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    retList.Add(new BonDisplayData(row));
                }

                return retList;
            }

            // Null when GetDataTable failed, like the other sorted variants.
            return null;
        }
        /// <summary>
        /// Gibt die offenen Umbuchungs-Bons sortiert nach Datum und Bonsorte (sortkz) und dann der Reihe nach (tisch) zurück
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBonsTableSortedUmbu(bool stornobon)
        {
            // Lists transferred lines. They carry umbukz 'U' and bon 0 because they have no
            // display bon yet.
            string sortString = "ASC";
            this.status = "O";
            this.status2 = "F";

            List<BonDisplayData> retList = new List<BonDisplayData>();

            string sqlstring = string.Empty;

            // stornobon picks the negative transfer lines without a visible filter. Otherwise the
            // positive, visible ones are listed, and their order starts with Bon, which is 0 for
            // all of them, so sortkz and time decide.
            if (stornobon)
            {
                //Stornos mit Umbu = U, Bon = 0 und Menge < 0
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and umbukz = 'U' and menge < 0 and bon = 0 order by datumvon " + sortString + ",sortkz, Tisch,  Bon, BonReihe, BeilReihe";
            }
            else
            {
                //Umbus ohne Stornos -> umbukz = 'U', menge > 0 und bon = 0
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and knz = ? and visible = 1 and umbukz = 'U' and menge > 0 and bon = 0 order by Bon, sortkz, datumvon " + sortString + ", Tisch, BonReihe, BeilReihe";
            }

            string tableName = "BonDisplay";

            // GetDataTable returns null after a PsqlException.
            DataTable dataTable = this.GetDataTable(sqlstring, tableName);
            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    retList.Add(new BonDisplayData(row));
                }

                return retList;
            }

            // Here a failure gives an empty list, unlike the sorted variants, which return null.
            return new List<BonDisplayData>();
        }



        /// <summary>
        /// Bestimmten BonData datensatz anhand seiner ID ermitteln
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public BonDisplayData GetBonFromID(string ID)
        {
            // Looks up one row by exact ID and the workstation code, with any status. There is no
            // try block, so database errors propagate.
            string sqlstring = string.Empty;

            sqlstring = @"Select * from BONDISPLAY WHERE ID = ? and knz = ?";

            string tableName = "BonDisplay";
            da = new PsqlDataAdapter();
            ds = new DataSet();

            if (conn.State == ConnectionState.Closed)
                conn.Open();

            da.SelectCommand = new PsqlCommand(sqlstring, conn);
            // The ID is bound as varchar(50), the same type GetOpenBeilBonsID uses for BeilageID.
            da.SelectCommand.Parameters.Add(":id", PsqlDbType.PsqlVarChar, 50).Value = ID;
            da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;

            ds.Clear();
            da.Fill(ds, tableName);

            DataTable tabel = ds.Tables[tableName];

            BonDisplayData data = null;

            // Only the first row is used. An unknown ID leaves data null.
            if (tabel.Rows.Count > 0)
            {
                data = new BonDisplayData(tabel.Rows[0]);
            }

            // Null means no row with this ID exists for the current workstation.
            return data;
        }

        /// <summary>
        /// Offene Umbuchungs-Datensätze zu einem BonData datensatz ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonfromBondataUmbu(BonDisplayData data, bool findplusbon)
        {
            try
            {
                // Finds open, positive lines that match data in article description, number,
                // workstation and sort code.
                string sqlstring = string.Empty;

                // With findplusbon the match is by quantity instead of table. A storno line of -2
                // looks for an open transfer line with menge 2, umbukz 'U' and bon 0. Without it,
                // any open positive row of the same article on the same table matches.
                if (findplusbon)
                {
                    sqlstring = @"Select * from BONDISPLAY WHERE Artikelbez = ? and Artikelnr = ? and menge = ? and knz = ? and sortkz = ? and umbukz = 'U' and bon = 0  and Status = 'O' and menge > 0";
                }
                else
                {
                    sqlstring = @"Select * from BONDISPLAY WHERE Artikelbez = ? and Artikelnr = ? and tisch = ? and knz = ? and sortkz = ? and Status = 'O' and menge > 0";
                }

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                da.SelectCommand.Parameters.Add(":arbez", PsqlDbType.PsqlVarChar, 50).Value = data.ArBez;
                da.SelectCommand.Parameters.Add(":Artikelnr", PsqlDbType.PsqlChar, 10).Value = data.Arnr;
                // menge and Tisch share the third placeholder position, so exactly one of them is
                // added. The order of the remaining parameters is the same in both variants.
                if (findplusbon) //Bei Stornos gibts am Anfang wenn kein Bon aus Display vorliegt kein Tisch und kein Bon -> Beim Storno Minus, bei normalen Umbus Plus -> deshalb auch die Menge nicht mit uebergeben
                    da.SelectCommand.Parameters.Add(":menge", PsqlDbType.PsqlInteger).Value = data.Menge * -1;
                else
                    da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                // knz and Sortkz fill the last two positions in both queries.
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = data.Sortkz;

                ds.Clear();
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                List<BonDisplayData> retlist = new List<BonDisplayData>();

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                // Exceptions give an empty list and are not logged, so an empty result can also
                // mean a failed query.
                return new List<BonDisplayData>();
            }
        }

        /// <summary>
        /// Kommentarartikel zu einem BonData datensatz ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonfromBondataKommentarArtikel(BonDisplayData data)
        {
            try
            {
                // Article numbers are cast to bigint and limited to 9901 through 9999, the range
                // the summary calls comment articles. The lines must sit on the same table, bon
                // and sort code as data, and any status or quantity counts.
                string sqlstring = string.Empty;

                //Nur Kommentarartikel ohne Umbukz = 9 menge = 0.1 -> bekommen auch schon bondispl
                sqlstring = @"Select * from BONDISPLAY WHERE cast(Artikelnr as bigint) >= 9901 and cast(Artikelnr as bigint) <= 9999 and tisch = ? and knz = ? and bon = ? and sortkz = ? ";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                // Bound in placeholder order: tisch as integer, knz, bon as decimal, sort code as
                // one character.
                da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                da.SelectCommand.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
                da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = data.Sortkz;

                ds.Clear();
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                List<BonDisplayData> retlist = new List<BonDisplayData>();

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                // Any exception returns an empty list.
                return new List<BonDisplayData>();
            }
        }

        /// <summary>
        /// Kommentarartikel zu einem BonData datensatz mit abweichender Bonsorte ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <param name="sortierkz"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonfromBondataKommentarArtikel(BonDisplayData data, int sortierkz)
        {
            try
            {
                // Same query as the overload above, but the sort code comes from the caller.
                // Comment lines filed under another Bonsorte of the same bon can be found this
                // way.
                string sqlstring = string.Empty;

                //Nur Kommentarartikel ohne Umbukz = 9 menge = 0.1 -> bekommen auch schon bondispl
                sqlstring = @"Select * from BONDISPLAY WHERE cast(Artikelnr as bigint) >= 9901 and cast(Artikelnr as bigint) <= 9999 and tisch = ? and knz = ? and bon = ? and sortkz = ? ";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                da.SelectCommand.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
                // The int sortierkz is bound to the one-character sort code parameter in place of
                // data.Sortkz.
                da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = sortierkz;

                ds.Clear();
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                List<BonDisplayData> retlist = new List<BonDisplayData>();

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                return new List<BonDisplayData>();
            }
        }

        /// <summary>
        /// Die zu einem Kommentarartikel gehörenden Artikel ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonfromBondataKommentarZugehoerigeArtikel(BonDisplayData data)
        {
            try
            {
                // Uses the complementary range: everything below 9901 or above 9999 on the same
                // table, bon and sort code, with positive quantity and not a side dish. These are
                // the ordinary items that a comment line belongs to.
                string sqlstring = string.Empty;

                //Kommentar Artikel hast du ja schon direkt gesehen aber die anderen einheiten schon abgerechnet werden muessen
                sqlstring = @"Select * from BONDISPLAY WHERE tisch = ? and knz = ? and bon = ? and sortkz = ? and menge > 0 and (cast(Artikelnr as bigint) < 9901 or cast(Artikelnr as bigint) > 9999) and beilage <> 'J'";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                // Parameter order is the same as in GetBonfromBondataKommentarArtikel: tisch, knz,
                // bon, sort code.
                da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                da.SelectCommand.Parameters.Add(":bon", PsqlDbType.PsqlDecimal).Value = data.BonNr;
                da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = data.Sortkz;

                ds.Clear();
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                List<BonDisplayData> retlist = new List<BonDisplayData>();

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                // Any exception returns an empty list.
                return new List<BonDisplayData>();
            }
        }


        /// <summary>
        /// Ersten BonData datensatz anhand seiner Bonnummer ermitteln
        /// </summary>
        /// <param name="bonnr"></param>
        /// <returns></returns>
        public BonDisplayData GetBonNummerUmbuBons(decimal bonnr)
        {
            try
            {
                // The only filter is the bon number, with no workstation code or status. The first
                // row found is returned, or null when there is none.
                string sqlstring = string.Empty;

                sqlstring = @"Select * from BONDISPLAY WHERE bon = ?";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                da.SelectCommand.Parameters.Add(":bonnr", PsqlDbType.PsqlDecimal).Value = bonnr;
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                List<BonDisplayData> retlist = new List<BonDisplayData>();

                if (tabel.Rows.Count > 0)
                {
                    // Only the first row is turned into a record, whatever order the database
                    // returns.
                    return new BonDisplayData(tabel.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                // Exceptions are reduced to null, the same value as for no match.
                return null;
            }
        }

        /// <summary>
        /// BonData datensätze zwischen Bonnummer und Bonnummer + 1 ermitteln
        /// </summary>
        /// <param name="bonnr"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonNummerUmbuBons(decimal bonnr, bool optional)
        {
            // Both bounds are exclusive. bonnr 12 gives rows with 12 < bon < 13, such as 12.5, but
            // not 12 or 13. The optional flag only selects this overload, and no workstation or
            // status filter applies.
            List<BonDisplayData> retlist = new List<BonDisplayData>();

            try
            {
                string sqlstring = string.Empty;

                // Upper bound of the window. It is one whole number above the requested bon,
                // whatever its fraction.
                decimal rangebonnr = bonnr + 1;

                sqlstring = @"Select * from BONDISPLAY WHERE bon > ? AND bon < ?";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                // The two parameters are added lower bound first, matching the order of the two
                // placeholders.
                da.SelectCommand.Parameters.Add(":bonnr", PsqlDbType.PsqlDecimal).Value = bonnr;
                da.SelectCommand.Parameters.Add(":bonnr", PsqlDbType.PsqlDecimal).Value = rangebonnr;
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                // retlist is declared before the try, so an exception returns whatever rows were
                // collected up to that point, usually none.
                return retlist;
            }
        }

       
        /// <summary>
        /// Alle BonData datensätze anhand ihrer Bonnummer ermitteln
        /// </summary>
        /// <param name="bonnr"></param>
        /// <returns></returns>
        public List<BonDisplayData> GetBonNummerUmbuBonsList(decimal bonnr)
        {
            // Returns every row with exactly this bon number, across all workstations and
            // statuses.
            List<BonDisplayData> retlist = new List<BonDisplayData>();

            try
            {
                string sqlstring = string.Empty;

                sqlstring = @"Select * from BONDISPLAY WHERE bon = ?";

                string tableName = "BonDisplay";

                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sqlstring, conn);
                da.SelectCommand.Parameters.Add(":bonnr", PsqlDbType.PsqlDecimal).Value = bonnr;
                // No other parameters are bound, so the query must keep its single placeholder.
                da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                if (tabel.Rows.Count > 0)
                {
                    foreach (DataRow row in tabel.Rows)
                    {
                        retlist.Add(new BonDisplayData(row));
                    }
                }

                // An empty list means either no row or, through the catch, a failed read.
                return retlist;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                return retlist;
            }
        }

        /// <summary>
        /// Offenen BonData datensatz anhand der Daten eines anderen ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public BonDisplayData GetBonfromBondata(BonDisplayData data)
        {
            // Matches seven fields of data plus open status and positive quantity. The first match
            // wins: two identical open lines of the same article, table, waiter and price give
            // whichever the database returns first.
            BonDisplayData retdata = null;

            try
            {
                string sqlstring = string.Empty;

                sqlstring = @"Select * from BONDISPLAY WHERE Artikelbez = ? and Artikelnr = ? and tisch = ? and knz = ? and kellner = ? and preis = ? and sortkz = ? and Status = 'O' and menge > 0";

                string tableName = "BonDisplay";

                this.da = new PsqlDataAdapter();
                this.ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                this.da.SelectCommand = new PsqlCommand(sqlstring, conn);
                this.da.SelectCommand.Parameters.Add(":arbez", PsqlDbType.PsqlVarChar, 50).Value = data.ArBez;
                this.da.SelectCommand.Parameters.Add(":Artikelnr", PsqlDbType.PsqlChar, 10).Value = data.Arnr;
                this.da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                this.da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                this.da.SelectCommand.Parameters.Add(":Kellner", PsqlDbType.PsqlChar, 10).Value = data.KellnerKurz;
                // The price is bound as numeric and must match exactly. A price that differs only
                // in rounding finds nothing.
                this.da.SelectCommand.Parameters.Add(":Preis", PsqlDbType.PsqlNumeric).Value = data.Preis;
                this.da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = data.Sortkz;

                ds.Clear();
                this.da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                if (tabel.Rows.Count > 0)
                {
                    retdata = new BonDisplayData(tabel.Rows[0]);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are swallowed, and retdata stays null.
                string err = ex.Message;
            }

            // Null covers both no match and a failed query.
            return retdata;
        }



        /// <summary>
        /// BonData datensatz mit bestimmtem Status anhand der Daten eines anderen ermitteln
        /// </summary>
        /// <param name="data"></param>
        /// <param name="status"></param>
        /// <returns></returns>
        public BonDisplayData GetBonfromBondata(BonDisplayData data, string status)
        {
            // Same seven-field match as GetBonfromBondata(data), but the status comes from the
            // caller instead of the fixed 'O'.
            BonDisplayData retdata = null;

            try
            {
                string sqlstring = string.Empty;

                sqlstring = @"Select * from BONDISPLAY WHERE Artikelbez = ? and Artikelnr = ? and tisch = ? and knz = ? and kellner = ? and preis = ? and sortkz = ? and Status = ? and menge > 0";

                string tableName = "BonDisplay";

                this.da = new PsqlDataAdapter();
                this.ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                this.da.SelectCommand = new PsqlCommand(sqlstring, conn);
                this.da.SelectCommand.Parameters.Add(":arbez", PsqlDbType.PsqlVarChar, 50).Value = data.ArBez;
                this.da.SelectCommand.Parameters.Add(":Artikelnr", PsqlDbType.PsqlChar, 10).Value = data.Arnr;
                this.da.SelectCommand.Parameters.Add(":Tisch", PsqlDbType.PsqlInteger).Value = data.Tisch;
                this.da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                this.da.SelectCommand.Parameters.Add(":Kellner", PsqlDbType.PsqlChar, 10).Value = data.KellnerKurz;
                this.da.SelectCommand.Parameters.Add(":Preis", PsqlDbType.PsqlNumeric).Value = data.Preis;
                this.da.SelectCommand.Parameters.Add(":Sortkz", PsqlDbType.PsqlChar, 1).Value = data.Sortkz;
                // The status is the last placeholder in the query, so it is added last.
                this.da.SelectCommand.Parameters.Add(":Status", PsqlDbType.PsqlChar, 1).Value = status;

                ds.Clear();
                this.da.Fill(ds, tableName);

                DataTable tabel = ds.Tables[tableName];

                if (tabel.Rows.Count > 0)
                {
                    retdata = new BonDisplayData(tabel.Rows[0]);
                }
            }
            catch (Exception ex)
            {
                string err = ex.Message;
            }

            return retdata;
        }

        /// <summary>
        /// Gibt die offenen Bons kumuliert nach Artikelbezeichung und Artikelnummer zurück (Dies werden alle Bons angezeigt)
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayArtikelKumuliert> GetOpenBonsArtikelKumuliert()
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            // GetDataTableKumArtikel binds only status and knz, so status2 plays no part here. bon
            // > 0 leaves out transfer rows with bon 0. Negative storno quantities reduce the sum:
            // +3 and -1 give Summe 2.
            List<BonDisplayArtikelKumuliert> retList = new List<BonDisplayArtikelKumuliert>();

            string sqlstring = string.Empty;

            // Rows are grouped by number and description and ordered by article number. An article
            // with two descriptions yields two entries.
            sqlstring = @"SELECT SUM(menge) AS Summe, artikelbez, artikelnr FROM BonDisplay WHERE Status = ? AND knz = ? AND Beilage <> 'J' AND bon > 0 and menge <> 0 and visible = 1 GROUP BY artikelnr, artikelbez ORDER BY artikelnr ASC";

            string tableName = "BonDisplay";

            try
            {
                // GetDataTableKumArtikel returns null after a PsqlException. The foreach then
                // throws, the catch logs it, and the empty list is returned.
                DataTable dataTable = this.GetDataTableKumArtikel(sqlstring, tableName);

                foreach (DataRow row in dataTable.Rows)
                {
                    retList.Add(new BonDisplayArtikelKumuliert(row));
                }
            }
            catch (Exception e)
            {
                clslog.WriteLogFile("Fehler: GetOpenBonsArtikelKumuliert " + e.Message + " Stack: " + e.StackTrace);
            }

            return retList;
        }

        /// <summary>
        /// Gibt die offenen Bons eines Artikels kumuliert nach Artikelbezeichung und Artikelnummer zurück
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayArtikelKumuliert> GetOpenBonsArtikelKumuliert(BonDisplayData data)
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            // Same cumulative query, restricted to the article number of data. It gives one row
            // per description of that number.
            List<BonDisplayArtikelKumuliert> retList = new List<BonDisplayArtikelKumuliert>();

            string sqlstring = string.Empty;

            // artikelnr is the third placeholder, after status and knz, which is how the data
            // overload of GetDataTableKumArtikel adds it.
            sqlstring = @"SELECT SUM(menge) AS Summe, artikelbez, artikelnr FROM BonDisplay WHERE Status = ? AND knz = ? AND Beilage <> 'J' AND bon > 0 and menge <> 0 and visible = 1 and artikelnr = ? GROUP BY artikelnr, artikelbez";

            string tableName = "BonDisplay";

            try
            {
                // A null result ends in the catch below, giving an empty list.
                DataTable dataTable = this.GetDataTableKumArtikel(sqlstring, tableName, data);

                foreach (DataRow row in dataTable.Rows)
                {
                    retList.Add(new BonDisplayArtikelKumuliert(row));
                }
            }
            catch (Exception e)
            {
                clslog.WriteLogFile("Fehler: GetOpenBonsArtikelKumuliert " + e.Message + " Stack: " + e.StackTrace);
            }

            return retList;
        }

        /// <summary>
        /// Gibt Artikel
        /// </summary>
        /// <returns></returns>
        public DataTable GetArtikel(bool isEkVk, bool isOtherAr, bool betriebpruefen, int betriebsnummer, bool betriebsverwaltung)
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            string sqlstring = string.Empty;

            // Starts as an empty table. It is replaced by the helper's result, which is null after
            // a PsqlException.
            DataTable retTableArtikel = new DataTable();

            // joinString is only used by the kaarbxsql variants, and those run only when
            // betriebpruefen is false. There it is therefore a LEFT JOIN, which keeps articles
            // that have no per-business row.
            string joinString = " LEFT JOIN ";

            if (betriebpruefen)
                joinString = " INNER JOIN ";

            // The article queries are built only when IsVersion1601 is set. Otherwise sqlstring is
            // still empty when it reaches the helper.
            if (Variablen.IsVersion1601)
            {
                // When isEkVk is false, every variant adds areinkauf = 0.
                if (isEkVk)
                {
                    // isOtherAr or betriebsverwaltung switches to the per-business variants keyed
                    // by betriebsnummer.
                    if (isOtherAr || betriebsverwaltung)
                    {
                        // With betriebpruefen, only articles listed in kaarxsql with
                        // arxexporttofil equal to betriebsnummer are returned. Their lock and
                        // remaining quantity still come from kaarsql.
                        if (betriebpruefen)
                        {
                            //Joinen bringt hier 0,06 sec nachteil. Deshalb auchnoch kaarsql abfragen aber nur wenn
                            //in auf auf jeden Fall die Artikel wieder freischalten will
                            sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arsperrebistagesab as Tagessperre, arrestmengeverwenden, arrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql INNER JOIN " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarxsql ON arnr = arxnr WHERE arxexporttofil = " + betriebsnummer.ToString() + " AND arinaktiv = 0 and arbez != '.' order by arnr";
                        }
                        else
                        {
                            //Joinen bringt hier 0,06 sec nachteil. Deshalb auchnoch kaarsql abfragen aber nur wenn
                            //in auf auf jeden Fall die Artikel wieder freischalten will
                            sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arbxsperrebistagesab as Tagessperre, arbxrestmengeverw, arbxrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql" + joinString + "kaarbxsql on arnr = arbxnr AND arbxbenr = " + betriebsnummer.ToString() + " AND arbxzeilennr = 1 WHERE arinaktiv = 0 AND arbez != '.' order by arnr";
                        }
                    }
                    else
                    {
                        // The plain variant reads kaarsql only. Like all variants it drops
                        // inactive articles (arinaktiv not 0) and articles whose description is a
                        // single dot.
                        sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arsperrebistagesab as Tagessperre, arrestmengeverwenden, arrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql WHERE arinaktiv = 0 AND arbez != '.'  order by arnr";
                    }
                }
                else
                {
                    // Same split as the isEkVk branch above, each query extended by areinkauf = 0.
                    if (isOtherAr || betriebsverwaltung)
                    {
                        if (betriebpruefen)
                        {
                            sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arsperrebistagesab as Tagessperre, arrestmengeverwenden, arrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql INNER JOIN " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarxsql ON arnr = arxnr WHERE arxexporttofil = " + betriebsnummer.ToString() + " AND areinkauf = 0 AND arinaktiv = 0 AND arbez != '.' order by arnr";
                        }
                        else
                        {
                            // Besides kaarsql, only kaarbxsql rows with arbxbenr = betriebsnummer
                            // and arbxzeilennr = 1 are joined, and these conditions sit in the ON
                            // clause, so articles without such a row keep null columns. The fourth
                            // column is not aliased and is named arbxrestmengeverw here but
                            // arrestmengeverwenden in the kaarsql variants. Readers must use its
                            // index or both names.
                            sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arbxsperrebistagesab as Tagessperre, arbxrestmengeverw, arbxrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql" + joinString + "kaarbxsql on arnr = arbxnr AND arbxbenr = " + betriebsnummer.ToString() + " AND arbxzeilennr = 1 WHERE areinkauf = 0 AND arinaktiv = 0 AND arbez != '.' order by arnr";
                        }
                        
                    }
                    else
                        sqlstring = @"SELECT arnr as Nummer, arbez as Bezeichnung, arsperrebistagesab as Tagessperre, arrestmengeverwenden, arrestmenge as Restmenge FROM " + Variablen.SqlHandler.help.DB_NameEX_AR + "kaarsql where areinkauf = 0 AND arinaktiv = 0 AND arbez != '.' order by arnr";
                }
            }

            string tableName = "kaarsql";

            try
            {
                // The article SQL carries its values as text and has no placeholders, so the
                // helper that binds no parameters is used.
                retTableArtikel = this.GetDataTableOhneParameter(sqlstring, tableName);
            }
            catch (Exception e)
            {
                clslog.WriteLogFile("Fehler: GetOpenBonsArtikelKumuliert " + e.Message + " Stack: " + e.StackTrace);
            }

            return retTableArtikel;
        }

        /// <summary>
        /// Sets an article's day-lock flag either in kaarsql or, per business, in kaarbxsql. It
        /// returns true when the statement changed at least one row.
        /// </summary>
        public bool UpdateArtikelTWGesperrt(bool gesperrt, int arnr, bool useAnotherAr, int betriebsnummer, bool betriebsverwaltung)
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            string sqlstring = string.Empty;

            // gesperrt is written as 1, otherwise 0, into the lock column.
            int sperreErmitteln = 0;

            if (gesperrt)
            {
                sperreErmitteln = 1;
            }

            // The per-business path first looks up the pair (arnr, betriebsnummer). With arnr 120,
            // betriebsnummer 3 and no row, it inserts (120, 3, 1, 1) when locking. If a row
            // exists, only the lock column is updated.
            if (useAnotherAr)
            {
                sqlstring = @"SELECT arbxnr from kaarbxsql WHERE arbxnr = " + arnr.ToString() + " AND arbxbenr = "+ betriebsnummer.ToString() +"";

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                // This lookup runs outside the try, so its database errors reach the caller
                // instead of returning false.
                PsqlCommand command = new PsqlCommand(sqlstring, conn);
                object obj = command.ExecuteScalar();

                if (obj == null)
                {
                    // A new kaarbxsql row always gets arbxzeilennr 1, the same line number
                    // GetArtikel joins on.
                    sqlstring = @"INSERT INTO kaarbxsql (arbxnr, arbxbenr, arbxzeilennr, arbxsperrebistagesab) VALUES (" + arnr.ToString() + ", " + betriebsnummer.ToString() + ", 1, " + sperreErmitteln.ToString() + ")";
                }
                else
                    sqlstring = @"UPDATE kaarbxsql SET arbxsperrebistagesab = " + sperreErmitteln.ToString() + " WHERE arbxnr = " + arnr.ToString() + " AND arbxbenr = " + betriebsnummer.ToString() + "";
            }
            else
                sqlstring = @"UPDATE kaarsql SET arsperrebistagesab = " + sperreErmitteln.ToString() + " WHERE arnr = " + arnr.ToString() + "";

            try
            {
                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                PsqlCommand command = new PsqlCommand(sqlstring, conn);
                // ExecuteNonQuery returns the affected row count. An UPDATE for an arnr that is
                // not in kaarsql gives 0 and therefore false.
                int row = command.ExecuteNonQuery();

                if (row > 0)
                {
                    return true;
                }

                // False means nothing was written. The catch below also gives false, after
                // logging.
                return false;
            }
            catch (Exception e)
            {
                clslog.WriteLogFile("Fehler: UpdateArtikel " + e.Message + " Stack: " + e.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Writes an article's remaining quantity together with its on/off flag, into kaarsql or,
        /// per business, into kaarbxsql. It returns true when at least one row changed.
        /// </summary>
        public bool UpdateArtikelRestmenge(int Restmenge, int arnr, bool useRestmenge, bool useOtherFile, int betriebsnummer, bool betriebsverwaltung)
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            string sqlstring = string.Empty;

            // Two variables differ only in case: Restmenge is the quantity written, and restmenge
            // is the 0/1 flag derived from useRestmenge.
            int restmenge = 0;

            if (useRestmenge)
                restmenge = 1;

            // Same insert-or-update pattern as the lock flag. With arnr 120, betriebsnummer 3,
            // Restmenge 15, useRestmenge true and no row, it inserts (120, 3, 1, 15, 1).
            if (useOtherFile)
            {
                sqlstring = @"SELECT arbxnr from kaarbxsql WHERE arbxnr = " + arnr.ToString() + " AND arbxbenr = " + betriebsnummer.ToString() + "";

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                // The existence check runs before the try, so its errors propagate.
                PsqlCommand command = new PsqlCommand(sqlstring, conn);
                object obj = command.ExecuteScalar();

                if (obj == null)
                {
                    sqlstring = @"INSERT INTO kaarbxsql (arbxnr, arbxbenr, arbxzeilennr, arbxrestmenge, arbxrestmengeverw) VALUES (" + arnr.ToString() + ", " + betriebsnummer.ToString() + ", 1, " + Restmenge.ToString() + ", " + restmenge.ToString() + ")";
                }
                else
                    sqlstring = @"UPDATE kaarbxsql SET arbxrestmenge = " + Restmenge + ", arbxrestmengeverw = " + restmenge + " WHERE arbxnr = " + arnr.ToString() + " AND arbxbenr = " + betriebsnummer.ToString() + "";
            }
            else
                sqlstring = @"UPDATE kaarsql SET arrestmenge = " + Restmenge + ", arrestmengeverwenden = " + restmenge + " WHERE arnr = " + arnr.ToString() + "";

            try
            {
                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                PsqlCommand command = new PsqlCommand(sqlstring, conn);
                // The statement text was built above with the values inlined. Only the row count
                // decides the result.
                int row = command.ExecuteNonQuery();

                if (row > 0)
                {
                    return true;
                }

                return false;
            }
            catch (Exception e)
            {
                clslog.WriteLogFile("Fehler: UpdateArtikel " + e.Message + " Stack: " + e.StackTrace);

                return false;
            }
        }

        /// <summary>
        /// Prüft ob das Modul famodulmb aktiv ist
        /// </summary>
        /// <returns></returns>
        public bool GetFaAllgEinstellungen()
        {
            // Reads the settings row of kafasql keyed 'FA'. It returns true only if famodulmb
            // prints as "1", and only the first row is examined.
            string sqlstring = string.Empty;

            sqlstring = @"SELECT famodulmb FROM kafasql WHERE fakey = 'FA'";

            string tableName = "kafasql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                // If the helper returned null, the foreach throws and the catch returns false.
                foreach (DataRow row in retTable.Rows)
                {
                    if (row["famodulmb"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

                // No settings row gives false, the same as a disabled module.
                return false;
            }
            catch
            {
                return false;
            }
        }


        /// <summary>
        /// Prüft ob faekvk gesetzt ist
        /// </summary>
        /// <returns></returns>
        public bool GetFaAllgEinstellungenEkVk()
        {
            // Same pattern as GetFaAllgEinstellungen for the faekvk column. It is true only for
            // the text "1".
            string sqlstring = string.Empty;

            sqlstring = @"SELECT faekvk FROM kafasql WHERE fakey = 'FA'";

            string tableName = "kafasql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    if (row["faekvk"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Prüft ob die Artikel über die Betriebsverwaltung geprüft werden
        /// </summary>
        /// <returns></returns>
        public bool GetFaAllgEinstellungenBetriebsverwaltungArtikelPruefen()
        {
            // The first rule wins: famodulfilialverw "2" with fabetriebsart "1" gives false even
            // when fabetriebsverwaltung is "1". With famodulfilialverw "0", fabetriebsverwaltung
            // "1" and faartouchprobetrieb "1" the result is true. Only the first row counts.
            string sqlstring = string.Empty;

            sqlstring = @"SELECT famodulfilialverw, fabetriebsverwaltung, fabetriebsart, fafilverwexportarwg, faartouchprobetrieb, fabetriebsverwarbx FROM kafasql WHERE fakey = 'FA'";

            string tableName = "kafasql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    // Both fields are compared as text, so only the exact strings "1" or "2"
                    // trigger the exclusion.
                    if ((row["famodulfilialverw"].ToString() == "1" || row["famodulfilialverw"].ToString() == "2") && (row["fabetriebsart"].ToString() == "1" || row["fabetriebsart"].ToString() == "2"))
                        return false;
                    else if (row["fabetriebsverwaltung"].ToString() == "1" && row["faartouchprobetrieb"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

                return false;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                return false;
            }
        }

        public bool GetFaAllgEinstellungenBetriebsverwaltungArtikelBx()
        {
            // True only when fabetriebsverwaltung and fabetriebsverwarbx both print as "1". The
            // other selected columns are not read.
            string sqlstring = string.Empty;

            sqlstring = @"SELECT famodulfilialverw, fabetriebsverwaltung, fabetriebsart, fafilverwexportarwg, faartouchprobetrieb, fabetriebsverwarbx FROM kafasql WHERE fakey = 'FA'";

            string tableName = "kafasql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    if (row["fabetriebsverwaltung"].ToString() == "1" && row["fabetriebsverwarbx"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

                return false;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Prüft ob die Betriebsverwaltung aktiv ist
        /// </summary>
        /// <returns></returns>
        public bool GetFaAllgEinstellungenBetriebsverwaltungParameter()
        {
            // True only when fabetriebsverwaltung prints as "1". The remaining columns are
            // selected but not examined.
            string sqlstring = string.Empty;

            sqlstring = @"SELECT famodulfilialverw, fabetriebsverwaltung, fabetriebsart, fafilverwexportarwg FROM kafasql WHERE fakey = 'FA'";

            string tableName = "kafasql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    if (row["fabetriebsverwaltung"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

                return false;
            }
            catch (Exception ex)
            {
                string err = ex.Message;
                return false;
            }
        }


		/// <summary>
		/// kafapsql -> faptgbezaufreport
		/// </summary>
		/// <returns></returns>
		public bool GetFaAllgEinstellungenTischruppenbez()
		{
			try
			{
				// Reads this workstation's row in kafapsql, found through DB_NameEX_FAP and the
				// workstation code parsed as an integer ("007" becomes 7). It returns true only if
				// faptgbezaufreport prints as "1".
				string sqlstring = string.Empty;

                // The parse runs inside the try, so a non-numeric Kennzeichen ends in the logged
                // catch and false.
                sqlstring = @"SELECT faptgbezaufreport FROM " + Variablen.SqlHandler.help.DB_NameEX_FAP + @"kafapsql WHERE fapwsnr = " + int.Parse(Variablen.Kennzeichen) +"";

				string tableName = "kafapsql";

                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    if (row["faptgbezaufreport"].ToString() == "1")
                    {
                        return true;
                    }

                    return false;
                }

				return false;
			}
			catch (System.Exception ex)
			{
				// This method logs through ClsWriteLog with its own name as the second argument,
				// unlike the clslog calls elsewhere.
				ClsWriteLog.WriteLogFile("GetFaAllgEinstellungenTischruppenbez: " + ex.Message + " Stack: " + ex.StackTrace, "GetFaAllgEinstellungenTischgruppenbez");
				return false;
			}
		}

        /// <summary>
        /// Gibt die Betriebsnummer des Arbeitsplatzes zurück
        /// </summary>
        /// <returns></returns>
        public int GetFaProWsEinstellungenBetriebsnummer()
        {
            // Returns the business number stored for this workstation in kafapsql, or 0.
            string sqlstring = string.Empty;

            // Here the parse runs outside the try, so a non-numeric Kennzeichen throws a
            // FormatException out of the method instead of returning 0.
            sqlstring = @"SELECT fapbenr FROM " + Variablen.SqlHandler.help.DB_NameEX_FAP + @"kafapsql WHERE fapwsnr = " + int.Parse(Variablen.Kennzeichen) + "";

            string tableName = "kafapsql";

            try
            {
                DataTable retTable = this.GetDataTableOhneParameter(sqlstring, tableName);

                foreach (DataRow row in retTable.Rows)
                {
                    // Only the first row is read. A null or non-numeric fapbenr fails int.Parse
                    // and the catch returns 0.
                    return int.Parse(row["fapbenr"].ToString());
                }

                return 0;
            }
            catch
            {
                // 0 also covers a missing workstation row, so callers cannot tell it apart from
                // business 0.
                return 0;
            }
        }

        /// <summary>
        /// Menü Bon auslesen
        /// </summary>
        /// <returns></returns>
        public List<ListViewItem> GetMenueBonsKumuliert(bool beilagenanzeigen)
        {
            //erstmal gehen wir von einen noch offenen Bon aus
            this.status = "O";

            // Builds the ListView lines of the menu bon in four steps. It reads the katisql lines
            // with tibdkurz '98', attaches side dishes to their main article, merges identical
            // articles with identical side dishes, then groups by tibonsort and article number and
            // emits header, separator, article and side-dish rows.
            List<ListViewItem> retList = new List<ListViewItem>();

            string sqlstring = string.Empty;


            List<ListViewItem> retItemlist = new List<ListViewItem>();
            // Holds the merged entries in first-seen order. Each entry is one article with one
            // specific side-dish combination.
            List<BonDisplayMenueBon> kabuefl = new List<BonDisplayMenueBon>();
            // One entry per main row, keyed by a running number from 1. Repeated articles on
            // different bons therefore stay separate until the merge step.
            Dictionary<int, BonDisplayMenueBon> tikatis = new Dictionary<int, BonDisplayMenueBon>();
            // The outer key is tibonsort and the inner key is the article number. Both iterate in
            // ascending numeric order because they are SortedDictionary instances.
            SortedDictionary<int, SortedDictionary<int, List<BonDisplayMenueBon>>> sortiert = new SortedDictionary<int, SortedDictionary<int, List<BonDisplayMenueBon>>>();
            SortedDictionary<int, List<BonDisplayMenueBon>> listsortiert = new SortedDictionary<int, List<BonDisplayMenueBon>>();
            // Maps a group number to its display name, taken from the articles 9900 to 9999.
            Dictionary<int, string> tgbez = new Dictionary<int, string>();

            // The query has no ORDER BY. Attaching side dishes relies on each side-dish row
            // following its main article in the returned order.
            sqlstring = @"SELECT timenge, titinr, tiarnr, tiarbez, tipos, tibeilhauptartikel, tibonsort, tipreis  FROM katisql WHERE tibdkurz = '98'";

            string tableName = "katisql";
            string tableName2 = "kaarsql";

            //Alle Warengruppen holen
            string selStringWgrp = "Select arnr, arbez from kaarsql where arnr >= 9900 and arnr <= 9999 order by arnr";

            try
            {
                // If either read fails, the helper returns null, the loops below throw, and the
                // catch returns the still-empty list.
                DataTable retTabletis = this.GetDataTableOhneParameter(sqlstring, tableName);
                // Loads article numbers 9900 through 9999 with their descriptions, which serve as
                // group names.
                DataTable retTableart = this.GetDataTableOhneParameter(selStringWgrp, tableName2);

                //Nummern der Tischgruppen zu Bez Speichern -> ersten jeweils 9900 abziehen
                foreach (DataRow row in retTableart.Rows)
                {
                    // arnr 9903 is stored under key 3 with its arbez. A duplicate key would make
                    // Add throw and end in the catch.
                    int itisnr = int.Parse(row["arnr"].ToString());

                    tgbez.Add(itisnr - 9900, row["arbez"].ToString());
                }

                int itisnrtike = 0;
                int inr = 0;

                //Ersten alle Haupt-Artikel in neue Liste Packen
                foreach (DataRow row in retTabletis.Rows)
                {
                    string tiarbez = row["tiarbez"].ToString();
                    // A value above 0 marks a side-dish row that belongs to a preceding main
                    // article.
                    int tibeilhauptartikel = int.Parse(row["tibeilhauptartikel"].ToString());
                    BonDisplayMenueBon newMenBon;

                    //darf nicht nur > 0 sein da Getränke Artikel ja Beilagen beide anhaben und auch zählen
                    if (tibeilhauptartikel > 0)
                    {
                        //um die Beilagen des Bons tragen zu können da deren position auch im Menübon angezeigt werden soll
                        if (beilagenanzeigen)
                        {
                            //wenn es eine beilage ist mit den beilagen des Artikels hinzufügen
                            newMenBon = tikatis[itisnrtike];
                            // Attaches the row to the most recently created main entry. A side
                            // dish before any main row looks up key 0 and throws
                            // KeyNotFoundException. When beilagenanzeigen is false, side-dish rows
                            // are skipped, so every entry compares as having none.
                            newMenBon.Listbeil.Add(row);
                        }
                    }
                    else
                    {
                        //inr is wichtig damit auch wenn gleicher artikel mehrmals auf Bons ist das jeder bon ein eintrag in der tikatis
                        //liste bekommt
                        inr++;

                        //klasse zum rummspeichern von den funna Bons erstellen
                        newMenBon = new BonDisplayMenueBon();
                        // Datarow keeps a reference to the katisql row. The merge step writes
                        // summed quantities back into that row, and the output reads them from
                        // there.
                        newMenBon.Datarow = row;
                        // Parsed with the current culture, the same culture the row value is
                        // printed in.
                        newMenBon.Menge = double.Parse(row["timenge"].ToString());

                        tikatis.Add(inr, newMenBon);

                        itisnrtike = inr;
                    }
                }

                //alle artikel die die gleichen haupt und beil artikel haben und in selber Tisch im bondisplay stehen werden zusammengerückt und im newmenbon die Menge addiert
                foreach (var item in tikatis)
                {
                    // Becomes true once this entry has been folded into an existing one. It then
                    // must not be appended again.
                    bool menorder = false;

                    foreach (var newitem in kabuefl)
                    {
                        //wenn beilagenanschahl gleich prüfen
                        if (newitem.Datarow["tiarnr"].ToString() == item.Value.Datarow["tiarnr"].ToString())
                        {
                            // Two rows of article 100 with timenge 1 and no side dishes become one
                            // entry with Menge 2, and the stored row's timenge is set to 2.
                            if (newitem.Listbeil.Count == 0 && item.Value.Listbeil.Count == 0)
                            {
                                //wenn beil nix dann einfach alle artikel zusammenrücken
                                newitem.Menge = newitem.Menge + double.Parse(item.Value.Datarow["timenge"].ToString());
                                newitem.Datarow["timenge"] = newitem.Menge;
                                menorder = true;
                            }
                            else
                            {
                                // Entries with different side-dish counts never merge. With equal
                                // counts, each position must match in tiarnr and timenge text, in
                                // the same order.
                                if (newitem.Listbeil.Count == item.Value.Listbeil.Count)
                                {
                                    //wenn beil vorhanden prüfen ob die beweils auch die gleichen sind
                                    bool beilok = false;

                                    // beilok ends true only if every position matched. The break
                                    // stops at the first mismatch.
                                    for (int i = 0; i < newitem.Listbeil.Count; i++)
                                    {
                                        if (newitem.Listbeil[i]["tiarnr"].ToString() == item.Value.Listbeil[i]["tiarnr"].ToString() && newitem.Listbeil[i]["timenge"].ToString() == item.Value.Listbeil[i]["timenge"].ToString())
                                        {
                                            beilok = true;
                                        }
                                        else
                                        {
                                            beilok = false;
                                            break;
                                        }
                                    }

                                    //wenn die beilagen gleich waren dann auch den eintrag in die liste zusammenrücken
                                    if (beilok)
                                    {
                                        // The main quantity is summed first. Then each side-dish
                                        // quantity is summed into the kept entry, e.g. side dish 1
                                        // + 1 written back as 2.
                                        newitem.Menge = newitem.Menge + double.Parse(item.Value.Datarow["timenge"].ToString());
                                        newitem.Datarow["timenge"] = newitem.Menge;
                                        menorder = true;

                                        //bei Beilagen zusammenrückung dürfen die keinen Total-Wert haben.... Erstmal noch drinlassen der unterschied sollte eigentlich sein das getränkeartikel gleich erkannt werden müssen
                                        //wenn beide seiten erstmal Getraenkeartikel sein return aber gedacht war beide Artikel haben beilagenanzahl 0 und sind gleich haben deshalb den return drinne
                                        for (int i = 0; i < newitem.Listbeil.Count; i++)
                                        {
                                            // The comparison is repeated before summing, so only
                                            // positions that still match get their quantity added.
                                            if (newitem.Listbeil[i]["tiarnr"].ToString() == item.Value.Listbeil[i]["tiarnr"].ToString() && newitem.Listbeil[i]["timenge"].ToString() == item.Value.Listbeil[i]["timenge"].ToString())
                                            {
                                                double menge = double.Parse(newitem.Listbeil[i]["timenge"].ToString()) + double.Parse(item.Value.Listbeil[i]["timenge"].ToString());
                                                newitem.Listbeil[i]["timenge"] = menge;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Unmatched entries are appended. For equal article numbers this keeps the
                    // order in which they first appeared.
                    if (!menorder)
                    {
                        //wenn nicht in liste vorhanden dann neuen eintrag
                        kabuefl.Add(item.Value);
                    }
                }

                //Liste jetzt nach Warengruppe sortieren  Erst wenn alles zusammengerückt ist in neue List packen
                foreach (BonDisplayMenueBon bonmen in kabuefl)
                {
                    // tibonsort is the outer key and tiarnr the inner key. Entries with the same
                    // pair share one list, so different side-dish combinations of one article stay
                    // together.
                    int itischgruppe = int.Parse(bonmen.Datarow["tibonsort"].ToString());
                    int iArtikelnr = int.Parse(bonmen.Datarow["tiarnr"].ToString());

                    // Nested lookup: a missing inner dictionary or list is created with the entry
                    // as its first element.
                    if (sortiert.ContainsKey(itischgruppe))
                    {
                        if (sortiert[itischgruppe].ContainsKey(int.Parse(bonmen.Datarow["tiarnr"].ToString())))
                        {
                            sortiert[itischgruppe][iArtikelnr].Add(bonmen);
                        }
                        else
                        {
                            List<BonDisplayMenueBon> newlist = new List<BonDisplayMenueBon>();
                            newlist.Add(bonmen);
                            sortiert[itischgruppe].Add(iArtikelnr, newlist);
                        }
                    }
                    else
                    {
                        List<BonDisplayMenueBon> newlist = new List<BonDisplayMenueBon>();
                        newlist.Add(bonmen);

                        SortedDictionary<int, List<BonDisplayMenueBon>> sortneu = new SortedDictionary<int, List<BonDisplayMenueBon>>();
                        sortneu.Add(iArtikelnr, newlist);

                        sortiert.Add(itischgruppe, sortneu);
                    }
                }

                //Liste mit ins Kassengeuescht schicken
                foreach (var item in sortiert)
                {
                    // Output per group. first ensures the header is written only once.
                    string tgbezstr = string.Empty;
                    bool first = false;

                    //tischgruppen bez ermitteln
                    if (tgbez.ContainsKey(item.Key))
                    {
                        // The tibonsort value is looked up among the 9900-based names, so group 3
                        // gets the name of article 9903. Groups without a name get no header.
                        tgbezstr = tgbez[item.Key];
                    }

                    // Holds the article number of the group's first row and is set only together
                    // with the header.
                    int bonsortsummen = 0;

                    foreach (var itemwg in item.Value)
                    {
                        foreach (BonDisplayMenueBon bonmen in itemwg.Value)
                        {
                            int bonsrot = int.Parse(bonmen.Datarow["tiarnr"].ToString());

                            if (!string.IsNullOrEmpty(tgbezstr) && !first)
                            {
                                //1. Zeile wird nur einmal angehängt
                                ListViewItem listitem = new ListViewItem("");
                                listitem.BackColor = Color.LightGreen;
                                listitem.SubItems.Add(tgbezstr);

                                retItemlist.Add(listitem);

                                first = true;
                                bonsortsummen = bonsrot;
                            }

                            // A separator precedes every article whose number differs from that
                            // first one: articles 100, 100, 200, 300 under a named group get
                            // separators before 200 and 300. Without a header the value stays 0,
                            // so every article numbered other than 0 gets one.
                            if (bonsortsummen != bonsrot)
                            {
                                ListViewItem listitemabsatz = new ListViewItem("");
                                listitemabsatz.SubItems.Add("-------------------------------------------");

                                retItemlist.Add(listitemabsatz);
                            }

                            double value = double.Parse(bonmen.Datarow["timenge"].ToString());

                            string Format;

                            // "0.##" drops trailing zeros and keeps at most two decimals: 2.0
                            // shows as 2 and 2.5 as 2.5, with the current culture's decimal sign.
                            Format = string.Format("{0:0.##}", value);

                            // The item's Tag, set next, carries the merged BonDisplayMenueBon, so
                            // the caller can get the entry back from the clicked line.
                            ListViewItem newme = new ListViewItem(Format);

                            //Artikel mit Tag der ID in Liste einhängen
                            newme.Tag = bonmen;
                            newme.SubItems.Add(bonmen.Datarow["tiarbez"].ToString());

                            retItemlist.Add(newme);

                            //jetzt noch die Beilagen
                            foreach (DataRow bweil in bonmen.Listbeil)
                            {
                                // Side-dish quantities come from the same rows the merge step
                                // updated.
                                double valueweil = double.Parse(bweil["timenge"].ToString());

                                string strwil = string.Empty;

                                // A quantity of 1 or less shows an empty first column. 2 or more
                                // shows the number.
                                if (valueweil > 1)
                                    strwil = string.Format("{0:0.##}", valueweil);

                                ListViewItem beilohne = new ListViewItem(strwil);
                                beilohne.SubItems.Add(bweil["tiarbez"].ToString());

                                retItemlist.Add(beilohne);
                            }
                        }
                    }

                    // An empty line follows each group.
                    first = false;

                    // Appended after every group, including the last one.
                    ListViewItem listitemabsaetze = new ListViewItem("");
                    retItemlist.Add(listitemabsaetze);
                }
            }
            catch (Exception e)
            {
                // On an exception the lines built so far are returned, so a late failure yields a
                // truncated list.
                clslog.WriteLogFile("Fehler: GetOpenBonsArtikelKumuliert " + e.Message + " Stack: " + e.StackTrace);
            }

            return retItemlist;
        }


        /// <summary>
        /// Gibt die offenen Bons zurück (Unterschied -> es wird eine Tisch übergeben
        /// </summary>
        /// <returns></returns>
        public List<BonDisplayData> GetOpenBonsProTable(int itable, bool showBeilagen, bool newBons)
        {
            // Lists open and finished lines of one table. Here BonReihe sorts before datumVon,
            // unlike GetOpenBons.
            string sqlstring = string.Empty;

            string sortstring = "ASC";
            if (newBons)
                sortstring = "DESC";

            List<BonDisplayData> retList = new List<BonDisplayData>();

            if (showBeilagen)
            {
                // Without side dishes BeilReihe is left out of the ORDER BY because no side-dish
                // rows remain.
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and tisch = ? and knz = ? order by BonReihe, datumVon " + sortstring + ", bon, nummer, BeilReihe ASC";
            }
            else
            {
                sqlstring = @"Select * from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) and tisch = ? and knz = ? and Beilage <> 'J' order by BonReihe, datumVon " + sortstring + " ,bon ,nummer ASC";
            }

            string tableName = "BonDisplay";
            // This overload binds status, status2, tisch and knz in placeholder order. It returns
            // an empty DataTable on PsqlException, so the loop below needs no null check.
            DataTable dataTable = this.GetDataTable(sqlstring, tableName, itable);

            foreach (DataRow row in dataTable.Rows)
            {
                retList.Add(new BonDisplayData(row));
            }

            return retList;
        }

        public List<BonDisplayData> GetOpenBeilBonsID(BonDisplayData data)
        {
            // Returns the open side-dish rows whose BeilageID equals data.ID, without a
            // workstation filter. It fills a standalone DataTable, and there is no try block.
            string sqlstring = string.Empty;

            List<BonDisplayData> retList = new List<BonDisplayData>();

            sqlstring = @"Select * from BONDISPLAY WHERE BeilageID = ? and Status = 'O'";

            this.da = new PsqlDataAdapter();
            DataTable dataTable = new DataTable();

            if (conn.State == ConnectionState.Closed)
                conn.Open();

            this.da.SelectCommand = new PsqlCommand(sqlstring, conn);
            this.da.SelectCommand.Parameters.Add(":BeilageID", PsqlDbType.PsqlVarChar, 50).Value = data.ID;

            // Filling a DataTable directly leaves the shared ds untouched.
            this.da.Fill(dataTable);

            foreach (DataRow row in dataTable.Rows)
            {
                retList.Add(new BonDisplayData(row));
            }

            return retList;

        }

        /// <summary>
        /// Gibt die Tische deren Bons bearbeitet werden 'must zurück bzw welche noch offen sind (Sortierung 1 ist noch offen 2 ist bearbeitet)
        /// </summary>
        /// <returns></returns>
        public List<int> GetTablesWithOpenBons()
        {
            // Distinct table numbers of open or finished lines for this workstation.
            List<int> retList = new List<int>();

            string sqlstring = string.Empty;

            sqlstring = @"Select distinct tisch from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) AND knz = ?";

            string tableName = "BonDisplay";

            DataTable dataTable = this.GetDataTable(sqlstring, tableName);

            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Each table number is parsed from its text. The list follows the database's
                    // order because the query has no ORDER BY.
                    retList.Add(int.Parse(row[0].ToString()));
                }

                return retList;
            }

            return retList;
        }


        /// <summary>
        /// Gibt die Bons (unterschied --> wenn bool true dann mit tischen) deren Bons bearbeitet werden 'must zurück bzw welche noch offen sind (Sortierung 1 ist noch offen 2 ist bearbeitet)
        /// </summary>
        /// <returns></returns>
        public List<decimal> GetOpenBons(bool diffTables)
        {
            // Distinct bon numbers, or with diffTables distinct table numbers, both returned as
            // decimals.
            List<decimal> retList = new List<decimal>();

            string sqlstring = string.Empty;

            //erstmal nur die Bon nehmen
            sqlstring = @"Select distinct bon from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) AND knz = ?";

            // Both queries keep three placeholders, so the same GetDataTable call serves both.
            if (diffTables)
                sqlstring = @"Select distinct tisch from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) AND knz = ?";

            string tableName = "BonDisplay";

            DataTable dataTable = this.GetDataTable(sqlstring, tableName);

            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Parsed from text with the current culture, the same culture ToString used.
                    retList.Add(decimal.Parse(row[0].ToString()));
                }

                return retList;
            }

            return retList;
        }


        /// <summary>
        /// Gibt die Nummern der offenen Bons zurück
        /// </summary>
        /// <returns></returns>
        public List<string> GetOpenBonsWithInfo()
        {
            // Selects distinct bon/table pairs ordered by bon but returns only the bon. A bon that
            // appears on two tables appears twice.
            List<string> retList = new List<string>();

            string sqlstring = string.Empty;

            //erstmal nur die Bon nehmen
            sqlstring = @"Select distinct bon, tisch from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) AND knz = ? order by bon";

            string tableName = "BonDisplay";

            DataTable dataTable = this.GetDataTable(sqlstring, tableName);

            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Only column 0, the bon number, is used.
                    retList.Add(row[0].ToString());
                }

                return retList;
            }

            return retList;
        }

        /// <summary>
        /// Gibt die offenen Artikel mit Menge, Nummer und Bezeichnung zurück
        /// </summary>
        /// <returns></returns>
        public List<string> GetOpenArtikelWithInfo()
        {
            // Sums quantities per article number and description over open and finished lines of
            // this workstation. It keeps only positive sums in the form "Menge Artikelnr
            // Artikelbez", e.g. "3 120 Suppe" when the sum prints as 3.
            List<string> retList = new List<string>();

            string sqlstring = string.Empty;

            sqlstring = @"Select distinct Artikelnr, Artikelbez, Sum(Menge) as Menge from BONDISPLAY WHERE (STATUS = ? OR STATUS = ?) AND knz = ? group by Artikelnr, Artikelbez";

            string tableName = "BonDisplay";

            DataTable dataTable = this.GetDataTable(sqlstring, tableName);

            if (dataTable != null)
            {
                foreach (DataRow row in dataTable.Rows)
                {
                    // Articles whose storno lines cancel the total to 0, or below, are left out.
                    if (double.Parse(row[2].ToString()) > 0)
                    {
                        retList.Add(row[2].ToString() + " " + row[0].ToString() + " " + row[1].ToString());
                    }
                }

                return retList;
            }

            return retList;
        }

        /// <summary>
        /// Kellner aus der Bon_display holen
        /// </summary>
        /// <returns></returns>
        public DataTable GetKellner()
        {
            // Distinct waiter short codes and names present in BONDISPLAY for this workstation.
            DataTable retTable = new DataTable();

            try
            {
                string sqlstring = string.Empty;

                sqlstring = @"Select distinct Kellner, Kellnername from BONDISPLAY WHERE knz = ?";

                string tableName = "BonDisplay";
                
                // The helper catches PsqlException itself and returns null, so retTable can come
                // back null rather than empty.
                retTable = this.GetDataTableKellner(sqlstring, tableName);
            }
            catch (PsqlException ex)
            {
				ClsWriteLog.WriteLogFile(ex.Message, "GetKellner");
            }

            return retTable;

        }

		public bool IsVersion1502()
		{
			try
			{
				// Checks whether kabdsql has a field named bdsqlchef. Any error counts as false.
				DataTable retTable = new DataTable();

				try
				{
					// X$File and X$Field are the PSQL data dictionary tables. The query lists the
					// fields of kabdsql with xe$DataType below 200, ordered by offset.
					string sqlstring = "select X$Field.* from X$Field, X$File where xe$File = xf$id and xf$name = 'kabdsql' and xe$DataType < 200 order by xe$offset";

					retTable = this.GetDataTableKellner(sqlstring);

					foreach (DataRow row in retTable.Rows)
					{
						// Compares the third column trimmed and lower-cased, so the field name
						// matches regardless of case or padding.
						if (row[2].ToString().Trim().ToLower() == "bdsqlchef")
							return true;

					}
					return false;
				}
				catch (Exception e)
				{
					string err = e.Message;
					// A null table from the helper throws inside the loop and lands here as false.
					return false;
				}
			}
			catch (Exception)
			{
				return false;
			}
		}


        /// <summary>
        /// Kellner aus der  kabdsql holen
        /// </summary>
        /// <returns></returns>
        public DataTable GetKellnerKadbsql()
        {
            // Waiters with bdsqlabgerechnet = 0, as short code and name.
            DataTable retTable = new DataTable();

            try
            {
                string sqlstring = string.Empty;

                sqlstring = @"Select bdsqlkurz as Kurzbez, bdsqlname as Name from kabdsql where bdsqlabgerechnet = 0";

				// With IsVersion1601 the table is read through the DB_NameEX_BD prefix and a Chef
				// column is added. Callers reading Chef need that version.
				if (Variablen.IsVersion1601)
                    sqlstring = @"Select bdsqlkurz as Kurzbez, bdsqlname as Name, bdsqlchef as Chef from " + Variablen.SqlHandler.help.DB_NameEX_BD + @"kabdsql where bdsqlabgerechnet = 0";

                retTable = this.GetDataTableKellner(sqlstring);
            }
            catch (PsqlException ex)
            {
				ClsWriteLog.WriteLogFile(ex.Message, "GetKellnerKadbsql");
            }

            return retTable;

        }

        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTable(string sSQL, string sTable)
        {
            // Binds exactly status, status2 and knz in that order. Every query passed here must
            // have those three placeholders and no others.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                // Both status values come from the fields, so the caller sets them before calling.
                da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                da.SelectCommand.Parameters.Add(":status2", PsqlDbType.PsqlChar, 1).Value = this.status2;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message + " " + ex.StackTrace, "GetDataTable");
                // After a PsqlException the connection is swapped for a new one from
                // DisplayConnectionPvsw and null is returned. The next call opens it if it is
                // closed. Other exception types are not caught here.
                conn = null;
                conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
                return null;
            }
        }

        /// <summary>
        /// DataTable holen, zusätzlich mit Artikelnummer als Parameter
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <param name="artikelnr"></param>
        /// <returns></returns>
        private DataTable GetDataTable(string sSQL, string sTable, string artikelnr)
        {
            // Same as the three-parameter GetDataTable, plus article number as fourth placeholder
            // after knz.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                da.SelectCommand.Parameters.Add(":status2", PsqlDbType.PsqlChar, 1).Value = this.status2;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                // A null article number is bound as an empty string.
                da.SelectCommand.Parameters.Add(":artikelnr", PsqlDbType.PsqlChar, 10).Value = artikelnr ?? string.Empty;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message + " " + ex.StackTrace, "GetDataTable");
                conn = null;
                conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
                return null;
            }
        }

        /// <summary>
        /// Datatable holen ohne parameter denn Unterschied Parameter und verglichen wird in der Funktion!!!!
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTableOhneParameter(string sSQL, string sTable)
        {
            // Binds nothing, so the SQL must contain no placeholders. Callers inline their values
            // into the text.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message + " " + ex.StackTrace, "GetDataTablekatisql");
                conn = null;
                conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
                return null;
            }
        }

        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTableKellner(string sSQL, string sTable)
        {
            // Binds only knz. It does not replace the connection on error, it just logs and
            // returns null.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "GetDataTableKellner");
                return null;
            }
        }


        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <returns></returns>
        private DataTable GetDataTableKellner(string sSQL)
        {
            // Fills its own DataTable with no parameters, so the SQL must contain no placeholders.
            try
            {
                da = new PsqlDataAdapter();
                DataTable dt = new DataTable();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                // Clearing the shared DataSet empties the table most recently returned from it,
                // such as one from GetDataTableForReport or GetArtikel, if a caller still holds
                // it.
                if (ds != null)
                    ds.Clear();

                da.Fill(dt);
                return dt;
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "GetDataTableKellnerKabdsql");
                return null;
            }
        }

        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTable(string sSQL, string sTable, int table)
        {
            // Binds status, status2, tisch and knz in that order, matching GetOpenBonsProTable's
            // query.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                da.SelectCommand.Parameters.Add(":status2", PsqlDbType.PsqlChar, 1).Value = this.status2;
                da.SelectCommand.Parameters.Add(":tisch", PsqlDbType.PsqlInteger).Value = table;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message + " " + ex.StackTrace, "GetDataTable");
                conn = null;
                conn = DisplayConnectionPvsw.GetSqlConnectionPVSW();
                // Returns an empty table, not null, after replacing the connection, so callers can
                // loop without checking.
                return new DataTable();
            }
        }

        //Alle Parameter sind vorhanden von dem angemeldeten Kellner
        internal int GetMaxBonReihenFolge(string status)
        {
            // Gets the highest BonReihe for the given status and this workstation.
            PsqlCommand cmd = new PsqlCommand();

            string sqlString = "Select MAX(BonReihe) From BonDisplay WHERE Status = ? AND knz = ?";

            //Parameter hinzufügen
            cmd.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = status;
            cmd.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;

            //DB öffnen wenn DB geschlossen ist
            if (!(this.conn.State == ConnectionState.Open))
                conn.Open();

            //Parameter setzen
            cmd.Connection = this.conn;
            // After the scalar read the connection is closed. Other methods reopen it through
            // their state checks.
            cmd.CommandText = sqlString;

            //aktuellen letzten bonbereihenfolge ermitteln
            object obj = cmd.ExecuteScalar();

            //DB schließen
            conn.Close();

            // MAX over no rows gives DBNull, which becomes 0. An existing maximum of 7 is returned
            // as 7.
            if (obj == (System.DBNull.Value))
                //wenn null dann 0 wird dann zu 1
                return 0;
            else
            {
                return System.Convert.ToInt32(obj);
            }
        }


        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTableKumArtikel(string sSQL, string sTable)
        {
            // Binds status and knz only. status2 is not used, and on error null is returned
            // without replacing the connection.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "GetDataTable");
                return null;
            }
        }

        /// <summary>
        /// DataTable holen
        /// </summary>
        /// <param name="sSQL"></param>
        /// <param name="sTable"></param>
        /// <returns></returns>
        private DataTable GetDataTableKumArtikel(string sSQL, string sTable, BonDisplayData data)
        {
            // Like the two-parameter version, plus data.Arnr as the third placeholder after status
            // and knz.
            try
            {
                da = new PsqlDataAdapter();
                ds = new DataSet();

                if (conn.State == ConnectionState.Closed)
                    conn.Open();

                da.SelectCommand = new PsqlCommand(sSQL, conn);
                da.SelectCommand.Parameters.Add(":status", PsqlDbType.PsqlChar, 1).Value = this.status;
                da.SelectCommand.Parameters.Add(":knz", PsqlDbType.PsqlChar, 3).Value = Variablen.Kennzeichen;
                da.SelectCommand.Parameters.Add(":artikelnr", PsqlDbType.PsqlChar, 10).Value = data.Arnr;
                ds.Clear();
                da.Fill(ds, sTable);
                return ds.Tables[sTable];
            }
            catch (PsqlException ex)
            {
                ClsWriteLog.WriteLogFile(ex.Message, "GetDataTable");
                return null;
            }
        }
    }
}
