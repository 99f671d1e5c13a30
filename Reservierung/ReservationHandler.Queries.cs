/*
 * Reads and writes reservations (karessql), tables (katpsqltipl), rooms (katpsqlraum), customer
 * cards (kagasql) and one settings row (karessqlsettings) over a single Pervasive PSQL connection.
 * The constructor opens that connection, and every method then builds a new PsqlCommand in the
 * shared pCmd field and runs it on the connection. Date-based searches get their command from
 * ReservationSearch.GetSearchCommand, which returns it already bound to pCon. Most methods catch
 * PsqlException and report failure by returning false, an empty collection or a fallback value
 * instead of throwing. Writes raise ReservationInserted or ReservationDeleted after the statement
 * runs, and some DataTable queries pass their filled table out through ReservationDataReceived.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;

using Pervasive.Data.SqlClient;

namespace Reservierung
{
    public partial class ReservationHandler
    {
        /// <summary>
        /// InsertReservation and UpdateReservation both raise this event with the ReservationData
        /// that was written. Handlers run synchronously before the method returns true.
        /// </summary>
        public event ReservationHandlerEventHandler ReservationInserted;
        /// <summary>
        /// DeleteReservation raises this after the DELETE runs, whether or not a row matched,
        /// because the affected count is not checked.
        /// </summary>
        public event ReservationHandlerEventHandler ReservationDeleted;
        /// <summary>
        /// GetDataReservationDataTable and CheckReservationDataReader raise this with a DataTable
        /// payload. Subscribers get the result rows this way, not from the bool those methods
        /// return.
        /// </summary>
        public event ReservationHandlerEventHandler ReservationDataReceived;

        /// <summary>
        /// Every method shares this field and replaces it with a new command on each call, so after
        /// a call it holds the last statement run.
        /// </summary>
        private PsqlCommand pCmd = null;
        /// <summary>
        /// The single connection used by all commands. Only the two schema methods reopen it when
        /// it is closed.
        /// </summary>
        private PsqlConnection pCon = null;
        /// <summary>
        /// Holds the adapter of the most recent fill into dtR. GetKarteiKunden uses a local adapter
        /// of the same name instead.
        /// </summary>
        private PsqlDataAdapter pDa = null;
        /// <summary>
        /// Holds the table from the latest fill by GetDataReservationDataTable,
        /// CheckReservationDataReader or the DataTable overloads of GetExistingReservations, and
        /// each of those calls replaces it.
        /// </summary>
        private DataTable dtR = null;

        /// <summary>
        /// The connection string sets ServerDSN to the database and ServerName to the server. If
        /// Open throws, the error is dropped, the handler is still built, and pCon stays a closed
        /// connection object.
        /// </summary>
        public ReservationHandler(string server, string database)
        {
            try
            {
                pCon = new PsqlConnection();
                pCon.ConnectionString = "ServerDSN=" + database + ";ServerName=" + server;
                pCon.Open();
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Writes the current local time into Aktualisierung of the settings row with ID 1, the
        /// same row that GetAktualisierungsDatum reads. A PsqlException is swallowed, so the caller
        /// cannot tell whether the stamp changed.
        /// </summary>
        public void UpdateSettings()
        {
            // Aktualisiert den Aktualisierungszeitpunkt
            string CommandText = "UPDATE karessqlsettings SET Aktualisierung = ? WHERE ID = ?";

            try
            {
                pCmd = new PsqlCommand(CommandText, pCon);
                PsqlParameter _paraAktual = new PsqlParameter(":Aktualiseriung", PsqlDbType.PsqlTime);
                _paraAktual.Value = System.DateTime.Now;
                PsqlParameter _paraID = new PsqlParameter(":ID", PsqlDbType.PsqlInteger);
                _paraID.Value = 1;
                // The two ? markers are filled in the order the parameters are added, so the time
                // value must be added before the ID.
                pCmd.Parameters.Add(_paraAktual);
                pCmd.Parameters.Add(_paraID);
                pCmd.ExecuteNonQuery();
            }
            catch (PsqlException)
            {
            }
        }
        /// <summary>
        /// Returns the stamp stored in row ID 1. If that row is missing, the loop never runs and
        /// the current time comes back, which is the same fallback used on a PsqlException.
        /// </summary>
        public DateTime GetAktualisierungsDatum()
        {
            DateTime dApdateStamp = System.DateTime.Now;
            try
            {
                string CommandText = "SELECT Aktualisierung from karessqlsettings WHERE ID = 1";
                PsqlDataReader pDR = null;
                pCmd = new PsqlCommand(CommandText, pCon);
                pDR = pCmd.ExecuteReader();
                // If several rows had ID 1, the last one read would win.
                while (pDR.Read())
                {
                    // auslesen und zurückliefern.
                    dApdateStamp = pDR.GetDateTime(0);
                }
                pDR.Close();
                return dApdateStamp;
            }
            catch (PsqlException)
            {
                return System.DateTime.Now;
            }
        }
        /// <summary>
        /// The statement inserts all 23 columns, including ID, so the caller's ReservationData must
        /// already carry its ID. GetInsertSqlParameters must return exactly 23 parameters in the
        /// listed column order, because the ? markers bind by position. The method returns true
        /// even if no row was written and false only on a PsqlException, in which case no event is
        /// raised.
        /// </summary>
        public bool InsertReservation(ReservationData rData)
        {
            try
            {
                string CommandText = "INSERT INTO karessql (ID,ART,Status,DateFrom,DateTo,TimeFrom,TimeTo,TableNr,Roomnumber,GuestID,Titel,Anrede,Name,Vorname,Telefon,Email,Personen,Kinder,KlKinder,Notiz,Notizs,Raucher,StatusBez) "
                                   + "VALUES ( ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";

                pCmd = new PsqlCommand(CommandText, pCon);
                pCmd.Parameters.AddRange(rData.GetInsertSqlParameters());
                int count = pCmd.ExecuteNonQuery();

                // Event auslösen
                if (ReservationInserted != null)
                    ReservationInserted(new ReservationEventArgs(rData));

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Deletes by ID alone, using the single parameter from GetIDSqlParameter. The rest of
        /// rData is only passed on to the ReservationDeleted handlers.
        /// </summary>
        public bool DeleteReservation(ReservationData rData)
        {
            string CommandText = "DELETE karessql WHERE ID = ?";

            try
            {
                pCmd = new PsqlCommand(CommandText, pCon);
                pCmd.Parameters.Add(rData.GetIDSqlParameter());
                int count = pCmd.ExecuteNonQuery();

                // Event auslösen
                if (ReservationDeleted != null)
                    ReservationDeleted(new ReservationEventArgs(rData));

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Sets 22 columns and matches on ID in the last marker. GetUpdateSqlParameters must
        /// therefore list the 22 values first and the ID last, which is the reverse of the insert,
        /// where ID comes first. Subscribers are notified through ReservationInserted.
        /// </summary>
        public bool UpdateReservation(ReservationData rData)
        {
            try
            {
                string CommandText = "UPDATE karessql SET ART = ?,Status = ?,DateFrom = ?,DateTo = ?,TimeFrom = ?,TimeTo = ?,TableNr = ?,Roomnumber = ?,GuestID = ?,Titel = ?,Anrede = ?,Name = ?,Vorname = ?,Telefon = ?,Email = ?,Personen = ?,Kinder = ?,KlKinder = ?,Notiz = ?,Notizs = ?,Raucher = ?,StatusBez = ? WHERE ID = ?";

                pCmd = new PsqlCommand(CommandText, pCon);
                pCmd.Parameters.AddRange(rData.GetUpdateSqlParameters());
                int count = pCmd.ExecuteNonQuery();

                // Event auslösen
                if(ReservationInserted != null)
                    ReservationInserted(new ReservationEventArgs(rData));

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Reads the connection's "Tables" schema collection. When a table named karessql (in any
        /// letter case) is listed, it calls GetTableSchemaReservierung. It returns the full table
        /// list, and any exception, including a failed reopen, yields an empty DataTable.
        /// </summary>
        public DataTable GetDatabaseSchema()
        {
            DataTable dtOpenSchema = null;

            try
            {
                // Reopens the connection if the constructor's Open failed or the connection has
                // since closed.
                if (pCon.State == ConnectionState.Closed) pCon.Open();

                PsqlDataReader pDR = null;
                PsqlCommand pCmd1 = new PsqlCommand("Select * from karessql", pCon);

                dtOpenSchema = pCon.GetSchema("Tables");

                foreach (DataRow dr in dtOpenSchema.Rows)
                {
                    string tblName = dr["Table_Name"].ToString();
                    if (tblName.ToLower() == "karessql")
                    {
                        GetTableSchemaReservierung();
                    }
                }

                return dtOpenSchema;
            }
            catch (Exception)
            {
                return new DataTable();
            }
        }
        /// <summary>
        /// CommandBehavior.SchemaOnly returns column metadata without reading rows, and
        /// GetSchemaTable gives one row per karessql column with its ColumnName and DataType. Any
        /// exception is swallowed.
        /// </summary>
        private void GetTableSchemaReservierung()
        {
            DataTable dtSchema = null;

            try
            {
                if (pCon.State == ConnectionState.Closed) pCon.Open();

                PsqlDataReader pDR = null;
                PsqlCommand pCmd1 = new PsqlCommand("Select * from karessql", pCon);

                pDR = pCmd1.ExecuteReader(CommandBehavior.SchemaOnly);

                dtSchema = pDR.GetSchemaTable();

                foreach (DataRow drow in dtSchema.Rows)
                {
                    string colName = drow["ColumnName"].ToString();
                    string DBType = drow["DataType"].ToString();
                }

                pDR.Close();
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Returns true when SELECT * FROM karessql could be read to its last row, and false on a
        /// PsqlException.
        /// </summary>
        public bool GetDataReservationDataReader()
        {
            try
            {
                string CommandText = "SELECT * FROM karessql";
                PsqlDataReader pDR = null;

                pCmd = new PsqlCommand(CommandText, pCon);

                pDR = pCmd.ExecuteReader();

                while (pDR.Read())
                {

                }

                pDR.Close();
                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Loads today's reservations into dtR with the Grid command variant and hands that table
        /// to ReservationDataReceived subscribers. The return value only tells whether the fill
        /// succeeded.
        /// </summary>
        public bool GetDataReservationDataTable()
        {
            try
            {
                // Both date bounds are DateTime.Now, joined by AND with the further criterion
                // built from 1L and RSearchOptions.Gl.
                pCmd = new ReservationSearch(System.DateTime.Now, RSearchOptions.GrGl, System.DateTime.Now, RSearchOptions.KlGl, RSearchAndOrNone.AND, 1L, RSearchOptions.Gl, RSearchAndOrNone.AND, RSearchSqlCommand.Grid).GetSearchCommand(pCon);

                dtR = new DataTable();
                pDa = new PsqlDataAdapter(pCmd);

                pDa.SelectCommand = pCmd;

                pDa.Fill(dtR);

                // Event auslösen
                if (ReservationDataReceived != null)
                    ReservationDataReceived(new ReservationEventArgs(dtR));

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }

        }
        /// <summary>
        /// Builds the table query from optional filters: personen &gt; 0 adds a minimum seat count,
        /// room &gt; 0 adds a room match, and any raucher other than "A" adds a smoking match. With
        /// sorted equal to "P", rows are ordered by seats within each room, and any other value
        /// orders them by table number. Returns an empty list on a PsqlException.
        /// </summary>
        public List<ResTables> GetExistingTables(long room, string raucher, long personen, string sorted)
        {
            StringBuilder CommandText = new StringBuilder();
            bool adroom = false;
            bool addraucher = false;
            bool addpers = false;
            bool raucherbol = false;
            try
            {
                // Rauchertest
                if (raucher == "A")
                {
                    addraucher = false;
                }
                else
                {
                    addraucher = true;
                    // Only "R" sets the flag to true. "N", and any other value except "A"
                    // (including null), leaves it false, so the query filters for non-smoking
                    // rooms.
                    if (raucher == "R") raucherbol = true;
                    if (raucher == "N") raucherbol = false;
                }
                List<ResTables> lstRT = new List<ResTables>();
                string sAlt = "Select katpsqltipl.Tischnummer, katpsqltipl.Personen, katpsqlraum.Raumnummer, katpsqlraum.Raumbezeichnung, katpsqlraum.Raucher from katpsqltipl left outer join katpsqlraum on katpsqltipl.Raum = "
                          + "katpsqlraum.Raumnummer where katpsqltipl.tischnummer > 0 order by katpsqlraum.Raumnummer, katpsqltipl.tischnummer";

                // Example: room 3, raucher "R", personen 4 and sorted "T" give WHERE Tischnummer >
                // 0 AND Personen >= ? AND Raumnummer = ? AND Raucher = ? ORDER BY Raumnummer,
                // Tischnummer, bound to 4, 3 and true.
                CommandText.Append("Select katpsqltipl.Tischnummer, katpsqltipl.Personen, katpsqlraum.Raumnummer, katpsqlraum.Raumbezeichnung, katpsqlraum.Raucher from katpsqltipl left outer join ");
                CommandText.Append("katpsqlraum on katpsqltipl.Raum = katpsqlraum.Raumnummer ");
                CommandText.Append("WHERE ");
                // This fixed first condition lets every optional filter below start with AND.
                CommandText.Append("katpsqltipl.Tischnummer > 0 ");
                if (personen > 0)
                {
                    addpers = true;
                    CommandText.Append("AND katpsqltipl.Personen >= ? ");
                }
                // The room and smoking filters test columns of the outer-joined room table. Tables
                // with no matching room have NULL there, so they are left out whenever either
                // filter is active.
                if (room > 0)
                {
                    adroom = true;
                    CommandText.Append("AND katpsqlraum.Raumnummer = ? ");
                }
                if (addraucher)
                {
                    CommandText.Append("AND katpsqlraum.Raucher = ? ");
                }

                if (sorted == "P")
                {
                    CommandText.Append("ORDER BY katpsqlraum.Raumnummer, katpsqltipl.Personen");
                }
                else
                {
                    CommandText.Append("ORDER BY katpsqlraum.Raumnummer, katpsqltipl.Tischnummer");
                }
                PsqlDataReader pDR = null;
                pCmd = new PsqlCommand(CommandText.ToString(), pCon);
                // Parameters are added in the same order their clauses were appended above,
                // because ? markers bind by position. Reordering one block without the other would
                // bind the values to the wrong conditions.
                if (addpers)
                {
                    PsqlParameter pPers = new PsqlParameter(":Personen", PsqlDbType.PsqlInteger);
                    pPers.Value = personen;
                    pCmd.Parameters.Add(pPers);
                }
                if (adroom)
                {
                    PsqlParameter pRoom = new PsqlParameter(":Raumnummer", PsqlDbType.PsqlInteger);
                    pRoom.Value = room;
                    pCmd.Parameters.Add(pRoom);
                }
                if (addraucher)
                {
                    PsqlParameter pRaucher = new PsqlParameter(":Raucher", PsqlDbType.PsqlBoolean);
                    pRaucher.Value = raucherbol;
                    pCmd.Parameters.Add(pRaucher);
                }
                pDR = pCmd.ExecuteReader();

                while (pDR.Read())
                {
                    ResTables rt = new ResTables();
                    rt.Tablenr = pDR.GetInt64(0);
                    rt.Personen = pDR.GetInt64(1);
                    // Room number and smoking flag come from the outer join and are NULL for
                    // tables without a room, so they map to 0 and false.
                    rt.Roomnr = pDR.IsDBNull(2) ? 0 : pDR.GetInt32(2);
                    rt.Raucher = !pDR.IsDBNull(4) && pDR.GetBoolean(4);
                    lstRT.Add(rt);
                }
                pDR.Close();
                return lstRT;
            }
            catch (PsqlException)
            {
                return new List<ResTables>();
            }
        }
        /// <summary>
        /// Reads all rooms, ordered by number, into a list. An empty list comes back both for an
        /// empty room table and on a PsqlException.
        /// </summary>
        public List<ResRooms> GetExistingRooms()
        {
            try
            {
                List<ResRooms> lstRR = new List<ResRooms>();
                string CommandText = "SELECT Raumnummer, RaumBezeichnung, Raucher FROM katpsqlraum ORDER BY Raumnummer";

                PsqlDataReader pDR = null;
                pCmd = new PsqlCommand(CommandText, pCon);
                pDR = pCmd.ExecuteReader();

                while (pDR.Read())
                {
                    ResRooms rr = new ResRooms();
                    rr.RoomNumber = pDR.GetInt64(0);
                    rr.RoomBez = pDR.GetString(1);
                    rr.Raucher = pDR.GetBoolean(2);
                    lstRR.Add(rr);
                }

                pDR.Close();
                return lstRR;
            }
            catch (PsqlException)
            {
                return new List<ResRooms>();
            }
        }
        /// <summary>
        /// Runs the same query as GetExistingRooms but keys the rooms by RoomNumber, boxed as a
        /// long. A lookup must use a long key, because an int key of equal value does not match. A
        /// duplicate room number makes Hashtable.Add throw ArgumentException, which the
        /// PsqlException handler does not catch.
        /// </summary>
        public Hashtable GetExistingRoomsHash()
        {
            try
            {
                Hashtable htRR = new Hashtable();
                string CommandText = "SELECT Raumnummer, RaumBezeichnung, Raucher FROM katpsqlraum ORDER BY Raumnummer";

                PsqlDataReader pDR = null;
                pCmd = new PsqlCommand(CommandText, pCon);
                pDR = pCmd.ExecuteReader();

                while (pDR.Read())
                {
                    ResRooms rr = new ResRooms();
                    rr.RoomNumber = pDR.GetInt64(0);
                    rr.RoomBez = pDR.GetString(1);
                    rr.Raucher = pDR.GetBoolean(2);
                    htRR.Add(rr.RoomNumber, rr);
                }

                pDR.Close();
                return htRR;
            }
            catch (PsqlException)
            {
                return new Hashtable();
            }
        }
        /// <summary>
        /// Searches with dtDateFrom as both bounds under GrGl and KlGl, joined by AND, using the
        /// All command variant. Each row is turned into a ReservationData through its reader
        /// constructor and stored in a Hashtable keyed by table.
        /// </summary>
        public Hashtable GetExistingReservations(DateTime dtDateFrom)
        {
            PsqlDataReader pDR = null;
            Hashtable htRes = null;

            try
            {
                pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);
                pDR = pCmd.ExecuteReader();
                htRes = new Hashtable();

                while (pDR.Read())
                {
                    ReservationData rd = new ReservationData(pDR);
                    // If a second booking for the same table is read, it replaces the one read
                    // before it.
                    htRes[rd.Table] = rd;
                }

                pDR.Close();
                return htRes;
            }
            catch (PsqlException)
            {
                // htRes is still null if ExecuteReader threw, and holds the rows read so far if a
                // later Read failed. Callers therefore get either null or a partial table here.
                if (pDR != null) if (pDR.IsClosed == false) pDR.Close();
                return htRes;
            }
        }
        /// <summary>
        /// Works like the one-date overload, with an extra status criterion compared under Gl and
        /// joined by AND.
        /// </summary>
        public Hashtable GetExistingReservations(DateTime dtDateFrom, string status)
        {
            PsqlDataReader pDR = null;
            Hashtable htRes = null;

            try
            {
                pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, status, RSearchOptions.Gl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);
                pDR = pCmd.ExecuteReader();
                htRes = new Hashtable();

                while (pDR.Read())
                {
                    ReservationData rd = new ReservationData(pDR);
                    // As in the overload above, a second booking for the same table replaces the
                    // one read before it.
                    htRes[rd.Table] = rd;
                }

                pDR.Close();
                return htRes;
            }
            catch (PsqlException)
            {
                if (pDR != null) if (pDR.IsClosed == false) pDR.Close();
                // The same null-or-partial result as the overload above applies here.
                return htRes;
            }
        }
        /// <summary>
        /// Fills dtR as a table named "karessql" for the single day dtDateFrom, with useGrid
        /// choosing between the Grid and All command variants. On a PsqlException it returns a new
        /// empty DataTable, not dtR.
        /// </summary>
        public DataTable GetExistingReservations(DateTime dtDateFrom, bool useGrid)
        {
            PsqlDataReader pDR = null;
  
            try
            {
                if (useGrid)
                    pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.Grid).GetSearchCommand(pCon);
                else
                    pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);

                dtR = new DataTable("karessql");
                pDa = new PsqlDataAdapter(pCmd);

                pDa.SelectCommand = pCmd;

                pDa.Fill(dtR);

                return dtR;
            }
            catch (PsqlException)
            {
                return new DataTable();
            }
        }
        /// <summary>
        /// Works like the overload above, but with dtDateTo as the upper bound, so several days are
        /// searched in one query.
        /// </summary>
        public DataTable GetExistingReservations(DateTime dtDateFrom, DateTime dtDateTo, bool useGrid)
        {
            PsqlDataReader pDR = null;

            try
            {
                if (useGrid)
                    pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateTo, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.Grid).GetSearchCommand(pCon);
                else
                    pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateTo, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);

                dtR = new DataTable("karessql");
                pDa = new PsqlDataAdapter(pCmd);

                pDa.SelectCommand = pCmd;

                pDa.Fill(dtR);

                return dtR;
            }
            catch (PsqlException)
            {
                return new DataTable();
            }
        }
        /// <summary>
        /// Shows the reservations of one table on one day in a frmResInfo dialog. It returns false
        /// without querying if tablenr is not a whole number or is 0, though a negative number
        /// still passes. It also returns false if no rows match, and true after the dialog closes.
        /// </summary>
        public bool GetResFromTableNr(DateTime dtDateFrom, string tablenr)
        {
            PsqlDataReader pDR = null;
            TiReservationHandler.frmResInfo frmResInfo;

            long tablenu = 0;
            if (!long.TryParse(tablenr, out tablenu)) return false;
            if (tablenu == 0) return false;

            try
            {
                pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, tablenu, RSearchOptions.Gl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);
                pDR = pCmd.ExecuteReader();
                // The form is created only when rows exist, so no empty dialog appears. Because
                // the else branch returns, frmResInfo is always assigned before the loop.
                if (pDR.HasRows)
                {
                    frmResInfo = new TiReservationHandler.frmResInfo(tablenu, dtDateFrom);
                }
                else
                {
                    pDR.Close();
                    return false;
                }

                while (pDR.Read())
                {
                    ReservationData rd = new ReservationData(pDR);
                    // SetText is called once for each matching reservation, with that
                    // reservation's ToString text.
                    frmResInfo.SetText(rd.ToString());
                }
                // ShowDialog blocks until the user closes the form, and the reader stays open on
                // pCon for that whole time.
                frmResInfo.ShowDialog();
                pDR.Close();
                return true;
            }
            catch (PsqlException)
            {
                if (pDR != null) if (pDR.IsClosed == false) pDR.Close();
                return false;
            }
        }
        //
        // Diese Prozedur prüft vor dem Einfügen einer Reservierung, ob der Tisch an diesem Tag bereits frei ist.
        //
        public bool CheckReservationDataReader(DateTime Date, DateTime uhrv, DateTime uhrb, long table)
        {
            // The outcome reaches callers through ReservationDataReceived, not through the bool.
            // True only means the query ran, and an empty table in the event means no booking
            // conflicts.
            try
            {
                // Overlap test. Against an existing booking from 18:00 to 20:00, a new booking
                // from 17:00 to 18:00 makes the first branch true and is excluded. A new booking
                // from 20:00 to 22:00 makes the second branch true and is also excluded. A new
                // booking from 19:00 to 21:00 satisfies neither branch and is returned as a
                // conflict. Bookings that only touch at their ends therefore do not clash.
                string CommandText = "SELECT * FROM karessql WHERE TableNr = ? AND DateFrom = ? AND NOT ((? < TimeFrom AND ? <= TimeFrom) OR (? >= TimeTo AND ? > TimeTo))";
                PsqlDataReader pDR = null;

                pCmd = new PsqlCommand(CommandText, pCon);

                // The six parameters follow the six ? markers in order: table, date, start, end,
                // start, end. The repeated names :TimeFrom and :TimeTo do not matter, because
                // binding is positional.
                PsqlParameter _paraTN = new PsqlParameter(":TableNr", PsqlDbType.PsqlInteger);
                _paraTN.Value = table;
                pCmd.Parameters.Add(_paraTN);

                PsqlParameter _paraRESD = new PsqlParameter(":DateFrom", PsqlDbType.PsqlDate);
                // Date.Date drops the time part, so only the day is compared with DateFrom.
                _paraRESD.Value = Date.Date;
                pCmd.Parameters.Add(_paraRESD);

                PsqlParameter _paraRESV = new PsqlParameter(":TimeFrom", PsqlDbType.PsqlTime);
                _paraRESV.Value = uhrv;
                pCmd.Parameters.Add(_paraRESV);

                PsqlParameter _paraRESB = new PsqlParameter(":TimeFrom", PsqlDbType.PsqlTime);
                _paraRESB.Value = uhrb;
                pCmd.Parameters.Add(_paraRESB);

                PsqlParameter _paraRESTBV = new PsqlParameter(":TimeTo", PsqlDbType.PsqlTime);
                _paraRESTBV.Value = uhrv;
                pCmd.Parameters.Add(_paraRESTBV);

                PsqlParameter _paraRESTBB = new PsqlParameter(":TimeTo", PsqlDbType.PsqlTime);
                _paraRESTBB.Value = uhrb;
                pCmd.Parameters.Add(_paraRESTBB);

                dtR = new DataTable();
                pDa = new PsqlDataAdapter(pCmd);

                pDa.SelectCommand = pCmd;

                pDa.Fill(dtR);

                // Event auslösen
                if (ReservationDataReceived != null)
                    ReservationDataReceived(new ReservationEventArgs(dtR));

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }

        /// <summary>
        /// Returns every row of kagasql as a DataTable. The command and adapter are created before
        /// the try, so only failures inside Fill fall back to an empty table.
        /// </summary>
        public DataTable GetKarteiKunden()
        {
            string CommandText = "Select * from kagasql";

            pCmd = new PsqlCommand(CommandText, pCon);
            PsqlDataAdapter pDa = new PsqlDataAdapter(pCmd);

            DataTable dtKArteiKunden = new DataTable();

            try
            {
                pDa.Fill(dtKArteiKunden);
                return dtKArteiKunden;
            }
            catch (PsqlException)
            {
                return new DataTable();
            }
        }
        /// <summary>
        /// Looks up one customer by gasqlkurz, bound as an 8-character PsqlChar. With no match, it
        /// returns an empty clsKundendaten whose GaKurz is unset. With several matches, the last
        /// row's values win.
        /// </summary>
        public clsKundendaten GetKundenDaten(string gakurz)
        {
            clsKundendaten cdaten = new clsKundendaten();

            string CommandText = "Select gasqlanrede, gasqltitel, gasqlvorname, gasqlnachname, gasqltel, gasqlemail, gasqlbem FROM kagasql WHERE gasqlkurz = ?";

            pCmd = new PsqlCommand(CommandText, pCon);

            PsqlDataAdapter pa = new PsqlDataAdapter(pCmd);
            PsqlParameter _paraGAK = new PsqlParameter("gasqlkurz", PsqlDbType.PsqlChar, 8);
            _paraGAK.Value = gakurz;
            pCmd.Parameters.Add(_paraGAK);
            try
            {
                using (PsqlDataReader pdr = pCmd.ExecuteReader())
                {
                    while (pdr.Read())
                    {
                        cdaten.GaAnrede = pdr.GetString(0);
                        cdaten.GaTitel = pdr.GetString(1);
                        cdaten.GaVorname = pdr.GetString(2);
                        cdaten.GaNachname = pdr.GetString(3);
                        cdaten.GaTelefon = pdr.GetString(4);
                        cdaten.GaEmail = pdr.GetString(5);
                        cdaten.GaBemerkung = pdr.GetString(6);
                        // GaKurz is set from the argument, not read from the row, and only when a
                        // row was found.
                        cdaten.GaKurz = gakurz;
                    }
                    pdr.Close();
                }
                return cdaten;
            }
            catch (PsqlException)
            {
                return new clsKundendaten();
            }
        }
        // Für initiale Pflege von katpsqltipl
        // Erster Aufruf:
        //     Tischnummer = INTEGER(Bezeichnung)
        #region 
        public bool UpdateTischplanDatenToResti()
        {
            // Runs two separate statements with no transaction. The first sets every Tischnummer
            // from Bezeichnung cast to BIGINT, and the second sets Personen to 1 on every row. If
            // the first throws, the second never runs. If the second throws, the first stays
            // applied and the method returns false.
            try
            {
                string CommandText = "Update katpsqltipl Set tischnummer = CAST(Bezeichnung as BIGINT)";

                pCmd = new PsqlCommand(CommandText, pCon);

                int count = pCmd.ExecuteNonQuery();

                CommandText = "UPDATE katpsqltipl SET Personen = 1";
                pCmd = new PsqlCommand(CommandText, pCon);

                count = pCmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Inserts into karestisql, not katpsqltipl, with Personen fixed at 0. The three values are
        /// added in the column order of the statement.
        /// </summary>
        public bool InsertIntoResTi(long tischnummer, long raum)
        {
            try
            {
                string CommandText = "INSERT INTO karestisql (Tischnummer, Personen, Raum) VALUES (?,?,?)";

                pCmd = new PsqlCommand(CommandText, pCon);

                PsqlParameter _paraID = new PsqlParameter(":Tischnummer", PsqlDbType.PsqlInteger);
                _paraID.Value = tischnummer;
                PsqlParameter _paraPERS = new PsqlParameter(":Personen", PsqlDbType.PsqlInteger);
                _paraPERS.Value = 0;
                PsqlParameter _paraRAUM = new PsqlParameter(":Raum", PsqlDbType.PsqlInteger);
                _paraRAUM.Value = raum;
                pCmd.Parameters.Add(_paraID);
                pCmd.Parameters.Add(_paraPERS);
                pCmd.Parameters.Add(_paraRAUM);

                int count = pCmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException)
            {
                return false;
            }
        }
        /// <summary>
        /// Sets the seat count of every katpsqltipl row with that Tischnummer. Errors are
        /// swallowed, and a number that matches no row changes nothing without any signal.
        /// </summary>
        public void UpdateTischplanPersonen(long tischnummer, long personen)
        {
            string CommandText = "Update katpsqltipl Set Personen = ? WHERE Tischnummer = ?";

            try
            {
                pCmd = new PsqlCommand(CommandText, pCon);
                PsqlParameter _paraPERS = new PsqlParameter(":Personen", PsqlDbType.PsqlInteger);
                _paraPERS.Value = personen;
                PsqlParameter _paraID = new PsqlParameter(":Tischnummer", PsqlDbType.PsqlInteger);
                _paraID.Value = tischnummer;
                pCmd.Parameters.Add(_paraPERS);
                pCmd.Parameters.Add(_paraID);
                pCmd.ExecuteNonQuery();
            }
            catch (PsqlException)
            {
            }
        }
        /// <summary>
        /// Sets the smoking flag that GetExistingTables filters on. The room number is bound as
        /// PsqlSmallInt, and errors are swallowed.
        /// </summary>
        public void UpdateRaumRaucher(int room, bool raucher)
        {
            string CommandText = "Update katpsqlraum Set Raucher = ? WHERE RaumNummer = ?";

            try
            {
                pCmd = new PsqlCommand(CommandText, pCon);
                PsqlParameter _paraPERS = new PsqlParameter(":Raucher", PsqlDbType.PsqlBoolean);
                _paraPERS.Value = raucher;
                PsqlParameter _paraID = new PsqlParameter(":Raumnummer", PsqlDbType.PsqlSmallInt);
                _paraID.Value = room;
                pCmd.Parameters.Add(_paraPERS);
                pCmd.Parameters.Add(_paraID);
                pCmd.ExecuteNonQuery();
            }
            catch (PsqlException)
            {
            }
        }   
        #endregion 
    }
}
