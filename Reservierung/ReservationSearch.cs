/*
 * Builds a parameterized SELECT on the karessql table from constructor arguments and returns it as
 * a PsqlCommand. The constructor that takes RSearchSqlCommand writes the SELECT … WHERE prefix.
 * The other constructors chain to it and then call the GetParam helpers. Each helper appends one
 * "column operator ?" condition to the shared StringBuilder and returns a matching parameter, and
 * AddAndOr supplies the connector between conditions. GetSearchCommand then pairs the finished
 * text with the collected parameter array on the caller's connection.
 */
using System;
using System.Text;
using Pervasive.Data.SqlClient;

namespace Reservierung
{
    internal class ReservationSearch
    {
        Guid _ID;
        DateTime _DateFrom;
        DateTime _DateTo;
        DateTime _TimeFrom;
        DateTime _TimeTo;
        Int64 _Table;
        Int64 _RoomNumber;
        string _GuestID;
        string _status;

        /// <summary>
        /// Accumulates the SQL text. The constructors and GetParam helpers only append to it, so
        /// the text grows in the order of their calls.
        /// </summary>
        StringBuilder sb;
        RSerachParameters eParam = RSerachParameters.None;
        /// <summary>
        /// Holds the parameters in the same order as the ? markers appended to sb. It stays null
        /// when the parameterless or command-only constructor is used.
        /// </summary>
        PsqlParameter[] psqlparams = null;

        public ReservationSearch()
        {
            sb = new StringBuilder();
            eParam = RSerachParameters.None;
        }

        /// <summary>
        /// Grid selects a fixed column list with display aliases such as StatusBez AS Status, and
        /// All selects every column. Both end in "WHERE " so the first condition can be appended
        /// directly.
        /// </summary>
        public ReservationSearch(RSearchSqlCommand opt)
        {
            sb = new StringBuilder();
            eParam = RSerachParameters.None;
            switch (opt)
            {
                case RSearchSqlCommand.All:
                    sb.Append("SELECT * FROM karessql WHERE ");
                    break;

                case RSearchSqlCommand.Grid:
                    sb.Append("SELECT ID, StatusBez AS Status, DateFrom AS Datum, TimeFrom AS Beginn, TimeTo AS Ende, TableNr AS Tisch, Vorname, Name, Telefon, Personen FROM karessql WHERE ");
                    break;
            }
        }

        /// <summary>
        /// Produces a single condition and one parameter; for example, GrGl gives "… WHERE DateFrom
        /// &gt;= ?".
        /// </summary>
        public ReservationSearch(DateTime datefrom, RSearchOptions opt, RSearchAndOrNone lc, RSearchSqlCommand cmdOpt) : this(cmdOpt)
        {
            psqlparams = new PsqlParameter[1];

            _DateFrom = datefrom;
            psqlparams[0] = GetParamDateFrom(opt);
        }

        /// <summary>
        /// Worked example: Grid with opt GrGl, opt1 KlGl and lc AND gives "… WHERE DateFrom &gt;= ?
        /// AND DateTo &lt;= ?", with parameters [DateFrom, DateTo] in that order.
        /// </summary>
        public ReservationSearch(DateTime datefrom, RSearchOptions opt, DateTime dateto, RSearchOptions opt1, RSearchAndOrNone lc, RSearchSqlCommand cmdOpt) : this(cmdOpt)
        {
            _DateTo = dateto;
            _DateFrom = datefrom;
            psqlparams = new PsqlParameter[2];
            eParam = RSerachParameters.DateFromTo;

            // These three calls must stay in this order because each appends to sb. Swapping them
            // would place the connector before the first condition or misalign the ? markers with
            // the array slots.
            psqlparams[0] = GetParamDateFrom(opt);
            sb.Append(AddAndOr(lc));
            psqlparams[1] = GetParamDateTo(opt1);
        }

        /// <summary>
        /// Extends the two-date search with a third Status condition joined by lc1. This gives
        /// three parameters, ordered DateFrom, DateTo, Status.
        /// </summary>
        public ReservationSearch(DateTime datefrom, RSearchOptions opt, DateTime dateto, RSearchOptions opt1, RSearchAndOrNone lc, string status, RSearchOptions opt2, RSearchAndOrNone lc1, RSearchSqlCommand cmdOpt) : this(cmdOpt)
        {
            _DateTo = dateto;
            _DateFrom = datefrom;
            _status = status;
            psqlparams = new PsqlParameter[3];
            eParam = RSerachParameters.DateFromTo;

            psqlparams[0] = GetParamDateFrom(opt);
            sb.Append(AddAndOr(lc));
            psqlparams[1] = GetParamDateTo(opt1);
            sb.Append(AddAndOr(lc1));
            psqlparams[2] = GetParamStatus(opt2);
        }

        /// <summary>
        /// Although dateto is stored, the text receives only the DateFrom and TableNr conditions,
        /// joined by lc1. The array holds those two parameters.
        /// </summary>
        public ReservationSearch(DateTime datefrom, RSearchOptions opt, DateTime dateto, RSearchOptions opt1, RSearchAndOrNone lc, Int64 tablenr, RSearchOptions opt2, RSearchAndOrNone lc1, RSearchSqlCommand cmdOpt) : this(cmdOpt)
        {
            _DateTo = dateto;
            _DateFrom = datefrom;
            _Table = tablenr;
            psqlparams = new PsqlParameter[2];
            eParam = RSerachParameters.DateFromTo;

            psqlparams[0] = GetParamDateFrom(opt);
            sb.Append(AddAndOr(lc1));
            psqlparams[1] = GetParamTableNumber(opt2);
        }

        /// <summary>
        /// Each GetParam helper both appends its condition text to sb and returns the parameter, so
        /// it must be called in the order its ? marker should appear. Using .Date drops the time of
        /// day, so a value at 18:30 is compared as midnight of that day.
        /// </summary>
        PsqlParameter GetParamDateFrom(RSearchOptions opt)
        {
            PsqlParameter param = new PsqlParameter(":DateFrom", PsqlDbType.Date);
            param.Value = _DateFrom.Date;
            sb.Append("DateFrom");
            sb.Append(GetOperator(opt));
            sb.Append("?");
            return param;
        }

        PsqlParameter GetParamDateTo(RSearchOptions opt)
        {
            PsqlParameter param = new PsqlParameter(":DateTo", PsqlDbType.Date);
            param.Value = _DateTo.Date;
            sb.Append("DateTo");
            sb.Append(GetOperator(opt));
            sb.Append("?");
            return param;
        }

        PsqlParameter GetParamTableNumber(RSearchOptions opt)
        {
            PsqlParameter param = new PsqlParameter(":TableNr", PsqlDbType.Numeric);
            param.Value = _Table;
            sb.Append("TableNr");
            sb.Append(GetOperator(opt));
            sb.Append("?");
            return param;
        }

        PsqlParameter GetParamStatus(RSearchOptions opt)
        {
            // Status is sent as a one-character Char parameter holding _status.
            PsqlParameter param = new PsqlParameter(":Status", PsqlDbType.Char, 1);
            param.Value = _status;
            sb.Append("Status");
            sb.Append(GetOperator(opt));
            sb.Append("?");
            return param;
        }

        PsqlParameter[] GetPsqlParameters()
        {
            return psqlparams;
        }

        /// <summary>
        /// Return the search Command
        /// </summary>
        /// <param name="con">open Psql Connection</param>
        /// <returns>returns a PsqlCommand with Parameters</returns>
        public PsqlCommand GetSearchCommand(PsqlConnection con)
        {
            PsqlCommand cmd = new PsqlCommand();
            cmd.CommandText = sb.ToString();
            cmd.Connection = con;
            cmd.Parameters.AddRange(GetPsqlParameters());

            return cmd;
        }

        /// <summary>
        /// None and XOR fall through to the default and produce AND, so only OR changes the
        /// connector.
        /// </summary>
        string AddAndOr(RSearchAndOrNone lc)
        {
            switch (lc)
            {
                case RSearchAndOrNone.AND:
                    return " AND ";

                case RSearchAndOrNone.OR:
                    return " OR ";

                default:
                    return " AND ";
            }
        }

        /// <summary>
        /// Maps the comparison option to an SQL operator padded with spaces. Nothing and any
        /// unlisted value give an empty string, which leaves the column name directly before the ?
        /// marker.
        /// </summary>
        string GetOperator(RSearchOptions opt)
        {
            switch (opt)
            {
                case RSearchOptions.Gl:
                    return " = ";

                case RSearchOptions.Gr:
                    return " > ";

                case RSearchOptions.GrGl:
                    return " >= ";

                case RSearchOptions.Kl:
                    return " < ";

                case RSearchOptions.KlGl:
                    return " <= ";

                case RSearchOptions.Nothing:
                    return string.Empty;

                default:
                    return string.Empty;
            }
        }
    }

    internal enum RSearchAndOrNone
    {
        None,
        AND,
        OR,
        XOR
    }

    internal enum RSearchOptions
    {
        Gr,
        Kl,
        GrGl,
        KlGl,
        Gl,
        Nothing
    }

    internal enum RSearchSqlCommand
    {
        All,
        Grid
    }

    internal enum RSerachParameters
    {
        None,
        DateFrom,
        DateFromTo,
        Tabelnr
    }
}
