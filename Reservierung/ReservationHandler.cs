/*
 * Models a reservation record and converts it between database rows and Pervasive SQL parameters.
 * ReservationData is filled in one of three ways: with defaults, from a PsqlDataReader by fixed
 * column positions, or from typed values whose ResArt and ResStatus enums become one-letter codes.
 * The getter methods then produce parameter arrays for insert and update, and a single ID
 * parameter, each in a fixed order that the SQL text using them has to follow. ResTables and
 * ResRooms are plain property holders, and ReservationEventArgs carries either one reservation or
 * a whole DataTable, with the other left null.
 */
using System;
using System.Text;
using Pervasive.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

namespace Reservierung
{
    /// <summary>
    /// Datenblatt einer Reservierung
    /// </summary>
    public partial class ReservationData
    {
        /// <summary>
        /// Identity of the reservation: a new random Guid in the default and typed constructors,
        /// parsed from column 0 when read, and always written to the database in its string form.
        /// </summary>
        private Guid _ID;
        private String _art;

        private DateTime _DateFrom;
        private DateTime _DateTo;

        private DateTime _TimeFrom;
        private DateTime _TimeTo;

        /// <summary>
        /// Both start at 0; the reader and typed constructors overwrite them, and the default
        /// constructor sets 0 again.
        /// </summary>
        private Int64 _Table = 0;
        private Int64 _RoomNumber = 0;

        private String _GuestID = "";

        /// <summary>
        /// One-letter status code (A, N, V, E, U); _statusBez holds the matching German label,
        /// which ToString shows and which is stored as a column of its own.
        /// </summary>
        private String _status;
        private String _statusBez;

        private String _titel;
        private String _anrede;
        private String _name;
        private String _vorname;
        private String _telefon;
        private String _email;

        private Int64 _kinder;
        private Int64 _klkinder;
        private Int64 _personen;

        /// <summary>
        /// Two separate notes, a general one and a service one; both are passed to the database as
        /// NChar parameters of size 200.
        /// </summary>
        private String _notiz;
        private String _notizservice;

        private bool _raucher;

        /// <summary>
        /// Builds a one-line summary from the status label, the short start and end times, first
        /// and last name, and the note. For example, status "Aktiv" from 18:00 to 20:00 gives
        /// "Aktiv Beginn: 18:00 Ende: 20:00 Gast:" followed by the names; the time format follows
        /// the current culture.
        /// </summary>
        public override string ToString()
        {
            return _statusBez+" Beginn: "+_TimeFrom.ToShortTimeString() + " Ende: " + _TimeTo.ToShortTimeString() +" Gast:"+_vorname+" "+_name+ " Bemerkung: "+_notiz;
        }

        public String Art
        {
            get { return _art; }
            set { _art = value; }
        }
        public DateTime DateFrom
        {
            get { return _DateFrom; }
            set { _DateFrom = value; }
        }
        public DateTime DateTo
        {
            get { return _DateTo; }
            set { _DateTo = value; }
        }
        public DateTime TimeFrom
        {
            get { return _TimeFrom; }
            set { _TimeFrom = value; }
        }
        public DateTime TimeTo
        {
            get { return _TimeTo; }
            set { _TimeTo = value; }
        }
        public Int64 Table
        {
            get { return _Table; }
            set { _Table = value; }
        }
        public Int64 RoomNumber
        {
            get { return _RoomNumber; }
            set { _RoomNumber = value; }
        }
        /// <summary>
        /// Reads and writes the same field as GuestID further down, so both properties always
        /// return the same value.
        /// </summary>
        public String GuestID1
        {
            get { return _GuestID; }
            set { _GuestID = value; }
        }
        public String Status
        {
            get { return _status; }
            // Setting the code also refreshes the label. A code outside the five cases, or an
            // empty string, leaves the previous label in place, so setting "X" after "A" still
            // shows "Aktiv".
            set { _status = value;
            switch (_status)
            {
                case "A": _statusBez = "Aktiv"; break;
                case "N": _statusBez = "Angekommen"; break;
                case "V": _statusBez = "Verspätet"; break;
                case "E": _statusBez = "Erledigt"; break;
                case "U": _statusBez = "Überfällig"; break;
            }
            }
        }
        public String Titel
        {
            get { return _titel; }
            set { _titel = value; }
        }
        public String Anrede
        {
            get { return _anrede; }
            set { _anrede = value; }
        }
        public String Name
        {
            get { return _name; }
            set { _name = value; }
        }
        public String Vorname
        {
            get { return _vorname; }
            set { _vorname = value; }
        }
        public String Telefon
        {
            get { return _telefon; }
            set { _telefon = value; }
        }
        public String Email
        {
            get { return _email; }
            set { _email = value; }
        }
        public Int64 Kinder
        {
            get { return _kinder; }
            set { _kinder = value; }
        }
        public Int64 Kleinkinder
        {
            get { return _klkinder; }
            set { _klkinder = value; }
        }
        public Int64 PersonenAnzahl
        {
            get { return _personen; }
            set { _personen = value; }
        }
        public String Notiz
        {
            get { return _notiz; }
            set { _notiz = value; }
        }
        public String Notizservice
        {
            get { return _notizservice; }
            set { _notizservice = value; }
        }
        public bool Raucher
        {
            get { return _raucher; }
            set { _raucher = value; }
        }

        /// <summary>
        /// Creates an empty reservation with a new ID, all strings empty, all counts 0, and all
        /// dates and times set to the current moment; status and label are both empty, so ToString
        /// starts with a blank label.
        /// </summary>
        public ReservationData()
        {
            _ID = Guid.NewGuid();
            _art = "";
            _DateFrom = DateTime.Now;
            _DateTo = DateTime.Now;
            _TimeFrom = DateTime.Now;
            _TimeTo = DateTime.Now;
            _Table = 0;
            _RoomNumber = 0;
            _personen = 0;
            _GuestID = "";
            _status = "";
            _statusBez = "";
            _titel = "";
            _anrede = "";
            _name = "";
            _vorname = "";
            _telefon = "";
            _email = "";
            _kinder = 0;
            _klkinder = 0;
            _notiz = "";
            _notizservice = "";
            _raucher = false;
        }
        /// <summary>
        /// Reads one row by column position rather than by name, so the columns must come in
        /// exactly this order, 0 to 22. No column is checked for DBNull, and a column 0 that is not
        /// a Guid string makes the Guid constructor throw. Status and label are taken straight from
        /// columns 2 and 22 without going through the Status setter.
        /// </summary>
        public ReservationData(PsqlDataReader rd)
        {
            _ID = new Guid(rd.GetString(0));
            _art = rd.GetString(1);
            _status =rd.GetString(2);
            _DateFrom = rd.GetDateTime(3);
            _DateTo =rd.GetDateTime(4);
            _TimeFrom =rd.GetDateTime(5);
            _TimeTo = rd.GetDateTime(6);
            _Table = rd.GetInt64(7);
            _RoomNumber = rd.GetInt64(8);
            _GuestID = rd.GetString(9);
            _titel = rd.GetString(10);
            _anrede = rd.GetString(11);
            _name = rd.GetString(12);
            _vorname = rd.GetString(13);
            _telefon = rd.GetString(14);
            _email = rd.GetString(15);
            _personen = rd.GetInt64(16);
            _kinder = rd.GetInt64(17);
            _klkinder = rd.GetInt64(18);
            _notiz = rd.GetString(19);
            _notizservice = rd.GetString(20);
            _raucher = rd.GetBoolean(21);
            // Only result sets with more than 23 columns carry the extra flag at position 23;
            // shorter ones leave Hotelgast untouched.
            _statusBez = rd.GetString(22);
            // Die Tabelle des Back office (DorraVo.clsSqlHandler) hat danach hotelgast und hotelganr
            if (rd.FieldCount > 23) Hotelgast = rd.GetBoolean(23);
        }
        /// <summary>
        /// Builds a new reservation from typed values with a fresh ID; table and room arrive as int
        /// and are widened to Int64.
        /// </summary>
        public ReservationData(DateTime datef,DateTime datet,DateTime timef,DateTime timet,int table,
            int room,String guestid,ResArt art,ResStatus status,
            String titel,String anrede,String name,String vorname,String telefon,String email,
            Int64 personen,Int64 kinder,Int64 klkinder,String notiz,String notizservice,bool raucher)
        {
            // Anfrage becomes "A" and every other value "R"; this "A" is the type code and is
            // unrelated to the status code "A".
            switch (art)
            {
                case ResArt.Anfrage: _art = "A"; break;
                case ResArt.Reservierung: _art = "R"; break;
                default: _art = "R"; break;
            }
            // Sets code and label together, using the same pairs as the Status setter; any other
            // enum value falls back to Aktiv.
            switch (status)
            {
                case ResStatus.Aktiv: _status = "A"; _statusBez = "Aktiv"; break;
                case ResStatus.Erledigt: _status = "E"; _statusBez = "Erledigt"; break;
                case ResStatus.Ueberfallig: _status = "U"; _statusBez = "Überfällig"; break;
                case ResStatus.Verspaetet: _status = "V"; _statusBez = "Verspätet"; break;
                case ResStatus.Angekommen: _status = "N"; _statusBez = "Angekommen"; break;
                default: _status = "A"; _statusBez = "Aktiv"; break;
            }
            _ID = Guid.NewGuid();
            _DateFrom = datef;
            _DateTo = datet;
            _TimeFrom = timef;
            _TimeTo = timet;
            _Table = table;
            _RoomNumber = room;
            _GuestID = guestid;
            _titel = titel;
            _anrede = anrede;
            _name = name;
            _vorname = vorname;
            _telefon = telefon;
            _email = email;
            _personen = personen;
            _kinder = kinder;
            _klkinder = klkinder;
            _notiz = notiz;
            _notizservice = notizservice;
            _raucher = raucher;

        }

        /// <summary>
        /// Returns 23 parameters with the ID first, followed by the data values in the same order
        /// in which the reader constructor reads them, and the label last. The statement that uses
        /// them must list its placeholders in this order.
        /// </summary>
        public PsqlParameter[] GetInsertSqlParameters()
        {
            PsqlParameter[] p = new PsqlParameter[23];
            // The Guid goes in as its string form, which the reader constructor parses back when
            // the row is read again.
            p[0] = new PsqlParameter(":ID", PsqlDbType.NChar, 50); p[0].Value = _ID.ToString();
            p[1] = new PsqlParameter(":ART", PsqlDbType.Char, 1); p[1].Value = _art;
            p[2] = new PsqlParameter(":Status", PsqlDbType.Char, 1); p[2].Value = _status;
            p[3] = new PsqlParameter(":DateFrom", PsqlDbType.Date); p[3].Value = _DateFrom;
            // Only the date part of the end date is passed, while the time parameters below
            // receive full DateTime values typed as Time.
            p[4] = new PsqlParameter(":DateTo", PsqlDbType.Date); p[4].Value = _DateTo.Date;
            p[5] = new PsqlParameter(":TimeFrom", PsqlDbType.Time); p[5].Value = _TimeFrom;
            p[6] = new PsqlParameter(":TimeTo", PsqlDbType.Time); p[6].Value = _TimeTo;
            p[7] = new PsqlParameter(":TableNr", PsqlDbType.Integer); p[7].Value = _Table;
            p[8] = new PsqlParameter(":RoomNumber", PsqlDbType.Integer); p[8].Value = _RoomNumber;
            p[9] = new PsqlParameter(":GuestID", PsqlDbType.NChar, 8); p[9].Value = _GuestID;
            p[10] = new PsqlParameter(":Titel", PsqlDbType.NChar, 25); p[10].Value = _titel;
            p[11] = new PsqlParameter(":Anrede", PsqlDbType.NChar, 25); p[11].Value = _anrede;
            p[12] = new PsqlParameter(":Name", PsqlDbType.NChar, 30); p[12].Value = _name;
            p[13] = new PsqlParameter(":Vorname", PsqlDbType.NChar, 30); p[13].Value = _vorname;
            p[14] = new PsqlParameter(":Telefon", PsqlDbType.NChar, 25); p[14].Value = _telefon;
            p[15] = new PsqlParameter(":Email", PsqlDbType.NChar, 30); p[15].Value = _email;
            p[16] = new PsqlParameter(":Personen", PsqlDbType.Integer); p[16].Value = _personen;
            p[17] = new PsqlParameter(":Kinder", PsqlDbType.Integer); p[17].Value = _kinder;
            p[18] = new PsqlParameter(":KlKinder", PsqlDbType.Integer); p[18].Value = _klkinder;
            p[19] = new PsqlParameter(":Notiz", PsqlDbType.NChar, 200); p[19].Value = _notiz;
            p[20] = new PsqlParameter(":Notizs", PsqlDbType.NChar, 200); p[20].Value = _notizservice;
            p[21] = new PsqlParameter(":Name", PsqlDbType.Bit); p[21].Value = _raucher;
            p[22] = new PsqlParameter(":StatusBez", PsqlDbType.NChar,20); p[22].Value = _statusBez;
            return p;
        }
        /// <summary>
        /// Holds the same 23 values as the insert array, but with the ID moved to the last
        /// position, so every data parameter sits one index lower than in the insert array. The
        /// statement's placeholders must follow this order, with the ID after all data values.
        /// </summary>
        public PsqlParameter[] GetUpdateSqlParameters()
        {
            PsqlParameter[] p = new PsqlParameter[23];
            p[0] = new PsqlParameter(":ART", PsqlDbType.Char, 1); p[0].Value = _art;
            p[1] = new PsqlParameter(":Status", PsqlDbType.Char, 1); p[1].Value = _status;
            p[2] = new PsqlParameter(":DateFrom", PsqlDbType.Date); p[2].Value = _DateFrom;
            p[3] = new PsqlParameter(":DateTo", PsqlDbType.Date); p[3].Value = _DateTo.Date;
            p[4] = new PsqlParameter(":TimeFrom", PsqlDbType.Time); p[4].Value = _TimeFrom;
            p[5] = new PsqlParameter(":TimeTo", PsqlDbType.Time); p[5].Value = _TimeTo;
            p[6] = new PsqlParameter(":TableNr", PsqlDbType.Integer); p[6].Value = _Table;
            p[7] = new PsqlParameter(":RoomNumber", PsqlDbType.Integer); p[7].Value = _RoomNumber;
            p[8] = new PsqlParameter(":GuestID", PsqlDbType.NChar, 8); p[8].Value = _GuestID;
            p[9] = new PsqlParameter(":Titel", PsqlDbType.NChar, 25); p[9].Value = _titel;
            p[10] = new PsqlParameter(":Anrede", PsqlDbType.NChar, 25); p[10].Value = _anrede;
            p[11] = new PsqlParameter(":Name", PsqlDbType.NChar, 30); p[11].Value = _name;
            p[12] = new PsqlParameter(":Vorname", PsqlDbType.NChar, 30); p[12].Value = _vorname;
            p[13] = new PsqlParameter(":Telefon", PsqlDbType.NChar, 25); p[13].Value = _telefon;
            p[14] = new PsqlParameter(":Email", PsqlDbType.NChar, 30); p[14].Value = _email;
            p[15] = new PsqlParameter(":Personen", PsqlDbType.Integer); p[15].Value = _personen;
            p[16] = new PsqlParameter(":Kinder", PsqlDbType.Integer); p[16].Value = _kinder;
            p[17] = new PsqlParameter(":KlKinder", PsqlDbType.Integer); p[17].Value = _klkinder;
            p[18] = new PsqlParameter(":Notiz", PsqlDbType.NChar, 200); p[18].Value = _notiz;
            p[19] = new PsqlParameter(":Notizs", PsqlDbType.NChar, 200); p[19].Value = _notizservice;
            p[20] = new PsqlParameter(":Name", PsqlDbType.Bit); p[20].Value = _raucher;
            p[21] = new PsqlParameter(":StatusBez", PsqlDbType.NChar, 20); p[21].Value = _statusBez;
            p[22] = new PsqlParameter(":ID", PsqlDbType.NChar, 50); p[22].Value = _ID.ToString();
            return p; 
        }
        /// <summary>
        /// Single ID parameter, named, typed and sized as in the two arrays, for statements that
        /// need only the reservation's key.
        /// </summary>
        public PsqlParameter GetIDSqlParameter()
        {
            PsqlParameter p = new PsqlParameter(":ID", PsqlDbType.NChar, 50); p.Value = _ID.ToString();
            return p;
        }
        /// <summary>
        /// Second accessor for _GuestID, identical to GuestID1.
        /// </summary>
        public String GuestID
        {
            get { return _GuestID; }
            set { _GuestID = value; }
        }

    }
    /// <summary>
    /// Liste der Tische
    /// </summary>
    public class ResTables
    {
        /// <summary>
        /// Table number, the room it belongs to, its Personen count and smoker flag, held as plain
        /// values without checks.
        /// </summary>
        private Int64 _tablenr;

        private Int64 _roomnr;
        private Int64 _personen;

        private bool _raucher;

        public Int64 Tablenr
        {
            get { return _tablenr; }
            set { _tablenr = value; }
        }
        public Int64 Roomnr
        {
            get { return _roomnr; }
            set { _roomnr = value; }
        }
        public Int64 Personen
        {
            get { return _personen; }
            set { _personen = value; }
        }
        public bool Raucher
        {
            get { return _raucher; }
            set { _raucher = value; }
        }
    }
    /// <summary>
    /// Liste der Räume
    /// </summary>
    public class ResRooms
    {
        /// <summary>
        /// Room number, its label and smoker flag, held without checks.
        /// </summary>
        private Int64 _roomNumber;
        private String _roomBez;
        private bool _raucher;

        public Int64 RoomNumber
        {
            get { return _roomNumber; }
            set { _roomNumber = value; }
        }
        public String RoomBez
        {
            get { return _roomBez; }
            set { _roomBez = value; }
        }
        public bool Raucher
        {
            get { return _raucher; }
            set { _raucher = value; }
        }
    }
    /// <summary>
    /// Struktur des Eventsarguments
    /// </summary>
    public class ReservationEventArgs
    {
        /// <summary>
        /// Reservation carried when the event concerns a single record; its property is internal,
        /// so only code in the same assembly can read it.
        /// </summary>
        private ReservationData _rData;
        internal ReservationData RData
        {
            get { return _rData; }
            set { _rData = value; }
        }
        private DataTable _dtRes;
        public DataTable DtRes
        {
            get { return _dtRes; }
            set { _dtRes = value; }
        }

        /// <summary>
        /// Single-reservation form; DtRes is null, so handlers have to check which of the two is
        /// set.
        /// </summary>
        public ReservationEventArgs(ReservationData rd)
        {
            _rData = rd;
            _dtRes = null;
        }
        /// <summary>
        /// Table form; RData is null here.
        /// </summary>
        public ReservationEventArgs(DataTable dt)
        {
            _dtRes = dt;
            _rData = null;
        }
    }
}
