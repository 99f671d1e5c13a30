/*
 * Turns time-clock entries into work periods per operator and adds a total per operator.
 * SQL_Zeilen returns the entries sorted by operator, date and sort field. Zeilen_aufbereiten walks
 * them in that order, using a small running state: the current operator, their name, the open
 * start time and the hours so far. It pairs each start with the next end and hands the closing
 * rows to Bediener_abschliessen. Zeitpunkt builds the times from the numeric date and time fields.
 */
using System;
using System.Data;
using System.Globalization;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRZESQL
{
    /// <summary>
    /// Arbeitszeitauswertung: die Zeiterfassung der Bediener (kazesql) als Arbeitszeiten, je
    /// Bediener ein Beginn (zestatus 0) mit dem folgenden Ende (zestatus 1), und die Stunden dazu.
    /// </summary>
    public class formKAPRZESQL : Masken.Gemeinsam.formAuswertung
    {
        public formKAPRZESQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, true)
        {
        }

        protected override string Berichtsname { get { return "Arbeitszeitauswertung"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswArbeitszeitauswertung; } }

        /// <summary>Die Buchungen der Zeiterfassung je Bediener in ihrer Reihenfolge.</summary>
        protected override string SQL_Zeilen()
        {
            return "SELECT zebdcommiskurz, RTRIM(zebdcommisname) AS zebdcommisname, zecomputerdatum, zeuhrz, zestatus"
                + " FROM kazesql WHERE zecomputerdatum BETWEEN ? AND ?"
                + " ORDER BY zebdcommiskurz, zecomputerdatum, zesort";
        }

        /// <summary>
        /// Paart je Bediener jeden Beginn mit dem nächsten Ende. Ein Beginn ohne Ende (noch
        /// angemeldet) oder ein Ende ohne Beginn im Zeitraum steht mit leerer Gegenzeit und ohne
        /// Stunden da; je Bediener folgt eine Summenzeile.
        /// </summary>
        protected override DataTable Zeilen_aufbereiten(DataTable tbl, DateTime von, DateTime bis)
        {
            // A new table with its own columns replaces the query result; the table name is kept.
            DataTable tblZeiten = new DataTable(tbl.TableName);
            tblZeiten.Columns.Add("BedNr", typeof(int));
            tblZeiten.Columns.Add("Name", typeof(string));
            tblZeiten.Columns.Add("Beginn", typeof(string));
            tblZeiten.Columns.Add("Ende", typeof(string));
            tblZeiten.Columns.Add("Stunden", typeof(decimal));

            // The start value -1 means no operator has been read yet, so the first row with a
            // non-negative number opens a group.
            int iBedNr = -1;
            string sName = string.Empty;
            decimal dSumme = 0;
            DateTime? dtBeginn = null;

            foreach (DataRow dr in tbl.Rows)
            {
                int iNr = Convert.ToInt32(dr["zebdcommiskurz"]);
                // Grouping works by change of number, so it depends on the ORDER BY keeping each
                // operator's rows together.
                if (iNr != iBedNr)
                {
                    if (iBedNr >= 0) Bediener_abschliessen(tblZeiten, iBedNr, sName, dtBeginn, dSumme);
                    iBedNr = iNr;
                    sName = dr["zebdcommisname"].ToString();
                    dSumme = 0;
                    dtBeginn = null;
                }

                DateTime dtZeit = Zeitpunkt(dr["zecomputerdatum"], dr["zeuhrz"]);
                if (Convert.ToInt32(dr["zestatus"]) == 0)
                {
                    // A second start with no end between them shows the earlier start as an open
                    // row without hours.
                    if (dtBeginn != null) tblZeiten.Rows.Add(iBedNr, sName, Text_Zeit(dtBeginn), string.Empty, DBNull.Value);
                    dtBeginn = dtZeit;
                }
                else
                {
                    if (dtBeginn == null)
                        tblZeiten.Rows.Add(iBedNr, sName, string.Empty, Text_Zeit(dtZeit), DBNull.Value);
                    else
                    {
                        // Hours are the difference rounded to two decimals: a start at 08:00 and
                        // an end at 12:15 give 4.25, and 20 minutes give 0.33.
                        decimal dStunden = Math.Round((decimal)(dtZeit - dtBeginn.Value).TotalHours, 2);
                        tblZeiten.Rows.Add(iBedNr, sName, Text_Zeit(dtBeginn), Text_Zeit(dtZeit), dStunden);
                        dSumme += dStunden;
                        dtBeginn = null;
                    }
                }
            }
            // Closes the last operator; an empty result produces no rows at all.
            if (iBedNr >= 0) Bediener_abschliessen(tblZeiten, iBedNr, sName, dtBeginn, dSumme);

            return tblZeiten;
        }

        private static void Bediener_abschliessen(DataTable tblZeiten, int iBedNr, string sName, DateTime? dtBeginn, decimal dSumme)
        {
            // A start still open at the end of the group appears as an open row. The total row
            // then sums only the hours of paired rows.
            if (dtBeginn != null) tblZeiten.Rows.Add(iBedNr, sName, Text_Zeit(dtBeginn), string.Empty, DBNull.Value);
            tblZeiten.Rows.Add(iBedNr, "Summe " + sName, string.Empty, string.Empty, dSumme);
        }

        /// <summary>Datum yyMMdd und Uhrzeit HHmmssff (Hundertstel zuletzt), ohne Vornullen gespeichert.</summary>
        private static DateTime Zeitpunkt(object Datum, object Uhrzeit)
        {
            // The time is padded to eight digits before it is split: 7301500 becomes 07301500,
            // which is read as 07:30:15. The last two digits, the hundredths, are ignored. Padding
            // the date to six digits restores the leading zero of a single-digit year.
            string sUhrzeit = Convert.ToInt64(Uhrzeit).ToString().PadLeft(8, '0');
            return DateTime.ParseExact(Convert.ToInt64(Datum).ToString().PadLeft(6, '0'), "yyMMdd", CultureInfo.InvariantCulture)
                .AddHours(int.Parse(sUhrzeit.Substring(0, 2)))
                .AddMinutes(int.Parse(sUhrzeit.Substring(2, 2)))
                .AddSeconds(int.Parse(sUhrzeit.Substring(4, 2)));
        }

        private static string Text_Zeit(DateTime? dt)
        {
            // Every caller passes a value that is not null.
            return dt.Value.ToString("dd.MM.yyyy HH:mm");
        }
    }
}
