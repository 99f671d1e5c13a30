/*
 * Rewrites the staff codes (Bediener) in a set of tables into four-digit numbers.
 * BedienerNumerisch first gathers every distinct code from five tables into two aligned lists and
 * derives a new number for each code. It writes the old and new pairs to BdNr.txt in the working
 * directory, then drops indexes and widens the staff columns to CHAR(4). Next it adds and fills
 * the bdsqlchef flag, rewrites each column through a CASE mapping built from the pairs, converts
 * the columns to DECIMAL(4,0) and rebuilds the indexes. All SQL runs through the shared command
 * cmd on _conExec, while a progress window on its own thread shows each step. The method returns
 * false when any exception occurs, when the file cannot be written, or when an index drop fails.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Pervasive.Data.SqlClient;
using System.Data;
using kalog;
using System.IO;
using System.Threading;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        // #############################################
        // PRIVATE-Member-Methoden
        // #############################################

        /***********************************************
         * Verwendung: private void BedienerNumerisch()
         * Zweck: Umschreibung aller Bedienernummern inkl. 
         *        aller Hilfstabellen auf numerische (4-stellige)-
         *        Bedienernummern
         **********************************************/
        private bool BedienerNumerisch(bool kalk_umschreiben) // 14.1
        {
            // Every failure path ends in false. Exceptions are caught below, and the file step and
            // the index drops return early; in each case the finally block closes the progress
            // window. Statements that already ran are not undone by this method, so a failure
            // partway through leaves some tables widened or rewritten.
            try
            {
                sStatusText = "Bediener umschreiben auf numerisch";
                // The progress screen is started only when none is showing yet. As a background
                // thread it does not keep the process alive, and the finally block always stops
                // it.
                if (splash == null)
                {
                    // If the thread ends without assigning splash, the wait loop stops with splash
                    // still null. The first splash.UdpateStatusText call then throws a
                    // NullReferenceException, and the general catch turns it into false.
                    splashthread = new Thread(new ThreadStart(ShowSplashScreen));
                    splashthread.IsBackground = true;
                    splashthread.Start();
                    // splash is used below without a check, so wait until the thread has created it.
                    while (splash == null && splashthread.IsAlive)
                        Thread.Sleep(10);
                }

                // Every statement of the conversion runs on this one connection, including the
                // index helpers that receive _conExec. The readers below share cmd, so each reader
                // is closed before cmd executes its next statement.
                cmd.Connection = _conExec; // 13.2
                // The SQL below is built as literal text, so any parameters left on cmd from
                // earlier use are removed.
                cmd.Parameters.Clear();
                // CommandTimeout is in seconds. The ALTER and UPDATE statements below touch whole
                // tables in one statement each.
                cmd.CommandTimeout = 60000;

                // lNrAlt and lNrNeu are filled with the same strings in the same order. Index i in
                // both lists refers to the same staff code until the mapping loop overwrites
                // lNrNeu[i].
                List<string> lNrAlt = new List<string>();
                List<string> lNrNeu = new List<string>();
                // Digit strings for a character-by-character check that a code is purely numeric.
                List<string> lZiffernTest = new List<string>();

                // Only these ten characters count as digits. A code such as "1A" fails the check
                // because its second character is not in the list.
                lZiffernTest.Add("0");
                lZiffernTest.Add("1");
                lZiffernTest.Add("2");
                lZiffernTest.Add("3");
                lZiffernTest.Add("4");
                lZiffernTest.Add("5");
                lZiffernTest.Add("6");
                lZiffernTest.Add("7");
                lZiffernTest.Add("8");
                lZiffernTest.Add("9");

                // Kartei Bediener
                sSQL = "SELECT DISTINCT RTRIM(bdsqlkurz), RTRIM(bdsqlcommis), RTRIM(bdsqlkurzschank) FROM kabdsql ORDER BY bdsqlkurz";
                // Only five tables are read for codes. Values in kabdrasql, kabdtisql, kaketisql,
                // katisql, katixsql, kazesql and kalksql are rewritten later only when the same
                // code also appears in one of these five tables; otherwise they keep their old
                // text. RTRIM makes "7 " and "7" the same code.
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // Each of the three columns is checked on its own, so a code used only as
                    // commis or only at the bar counter is still collected. A new code is added to
                    // both lists at the same index.
                    for (int i = 0; i <= 2; i++)
                    {
                        // Contains is a linear search over all codes gathered so far, so a code
                        // that occurs in several columns or tables is added only once.
                        if (!lNrAlt.Contains(_dr.GetString(i)))
                        {
                            lNrAlt.Add(_dr.GetString(i));
                            lNrNeu.Add(_dr.GetString(i));
                        }
                    }
                }
                // The reader must be closed before cmd.ExecuteReader is called again with the next
                // SELECT.
                _dr.Close();

                // Kartei Auto-Belegung
                sSQL = "SELECT DISTINCT RTRIM(fapautobd), RTRIM(fapsckreditbedkurz) FROM kafapsql";
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    for (int i = 0; i <= 1; i++) // 14.0 - 2 Bedienernummern in einem Beleg
                    {
                        if (!lNrAlt.Contains(_dr.GetString(i)))
                        {
                            lNrAlt.Add(_dr.GetString(i));
                            lNrNeu.Add(_dr.GetString(i));
                        }
                    }
                }
                _dr.Close();

                // Kartei Prinzentafel Ereignisse
                sSQL = "SELECT DISTINCT RTRIM(prke), RTRIM(prke2), RTRIM(prloeke) FROM zenlavio";
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // The loop bound must match the number of columns in the SELECT, here three,
                    // or GetString is called with an index out of range.
                    for (int i = 0; i <= 2; i++)
                    {
                        if (!lNrAlt.Contains(_dr.GetString(i)))
                        {
                            lNrAlt.Add(_dr.GetString(i));
                            lNrNeu.Add(_dr.GetString(i));
                        }
                    }
                }
                _dr.Close();

                // Kartei Rechnungen Prinzentafel
                sSQL = "SELECT DISTINCT RTRIM(rpbd), RTRIM(rpbd2), RTRIM(rploebd) FROM karpsql";
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    for (int i = 0; i <= 2; i++)
                    {
                        if (!lNrAlt.Contains(_dr.GetString(i)))
                        {
                            lNrAlt.Add(_dr.GetString(i));
                            lNrNeu.Add(_dr.GetString(i));
                        }
                    }
                }
                _dr.Close();

                // Kartei Zusatzinfo-Ja-Nein
                sSQL = "SELECT DISTINCT RTRIM(rzbd), RTRIM(rzbd2) FROM karzsql";
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // karzsql contributes two columns, so the bound is 1.
                    for (int i = 0; i <= 1; i++)
                    {
                        if (!lNrAlt.Contains(_dr.GetString(i)))
                        {
                            lNrAlt.Add(_dr.GetString(i));
                            lNrNeu.Add(_dr.GetString(i));
                        }
                    }
                }
                // lNrAlt now holds every distinct trimmed code from the five tables, including the
                // blank code if any of these columns contains it.
                _dr.Close();
    
                // Both lists hold identical contents here, so sorting both keeps index i aligned.
                // Ordinal order puts "" first, then digit codes, then letter codes.
                lNrAlt.Sort(); // Liste der bestehenden Bediener vorbereiten
                // After sorting, "07" comes before "7". When "7" is mapped, the entry for "07" has
                // therefore already kept its value 7.
                lNrNeu.Sort(); // Liste der neuen Bediener vorbereiten

                // Die Bedienernummern sind 2-Stellig
                for (int i = 0; i < lNrAlt.Count; i++)
                {

                    // Trace for the codes "", "0", "00", "07", "10", "12", "7" and "AB": blank
                    // becomes 0, "0" becomes 10 and "00" becomes 100. "07" and "12" keep their
                    // values. "10" becomes 9999 because old "0" now takes 10. "7" goes to
                    // BedienerNeueNr because "07" exists, and "AB" goes there as a non-numeric
                    // code. "00" needs its own rule because the two-digit rule would give it 0,
                    // the same number as blank.
                    if (lNrAlt[i].Trim() == string.Empty)
                        lNrNeu[i] = "0";
                    else if (lNrAlt[i] == "0")
                        lNrNeu[i] = "10";
                    else if (lNrAlt[i] == "00")
                        lNrNeu[i] = "100";
                    else if (lNrAlt[i] == "10")
                        lNrNeu[i] = "9999";
                    else if (lNrAlt[i].Length == 2 && lZiffernTest.Contains(lNrAlt[i].Substring(0, 1)) && lZiffernTest.Contains(lNrAlt[i].Substring(1, 1)))
                        lNrNeu[i] = lNrAlt[i];
                    else
                    {
                        // Reached for codes that are not exactly two digits, such as "7", "A" or
                        // "1A".
                        if (lNrAlt[i].Length == 1 && lZiffernTest.Contains(lNrAlt[i]))
                        {
                            // Example: when both "7" and "07" exist, "07" keeps 7 through the
                            // two-digit rule, so "7" must get a different number.
                            if (lNrAlt.Contains("0" + lNrAlt[i]))
                                lNrNeu[i] = BedienerNeueNr(lNrNeu, i);
                            else
                                lNrNeu[i] = lNrAlt[i];
                        }
                        else
                        {
                            // BedienerNeueNr receives lNrNeu and i, and its result replaces
                            // lNrNeu[i]. Because the loop runs in sorted order, entries before i
                            // already hold their final numbers and entries after i still hold old
                            // codes.
                            lNrNeu[i] = BedienerNeueNr(lNrNeu, i);
                        }
                    }
                }

                //  Umschreibungstabelle erstellen
                try
                {
                    // false means the file is overwritten, not appended. Codepage 1252 keeps one
                    // byte per character for the old codes.
                    System.IO.StreamWriter u = new System.IO.StreamWriter(sWorkingDirectory + "\\PSQL\\BdNr.txt", false, System.Text.Encoding.GetEncoding(1252));
                    // Every collected code gets a line, changed or not, so the file lists the
                    // complete mapping in sorted order.
                    for (int i = 0; i < lNrAlt.Count; i++)
                    {
                        // Line format is old code padded right to two characters, a semicolon,
                        // then the new number zero-padded to four. For example, "0" becomes "0
                        // ;0010" and blank becomes "  ;0000".
                        u.WriteLine(lNrAlt[i].PadRight(2, ' ') + ";" + lNrNeu[i].PadLeft(4, '0'));
                    }
                    // Close writes the buffered text to BdNr.txt. An exception earlier in the loop
                    // skips this call and goes to the catch.
                    u.Close();
                }
                catch (Exception ex)
                {
                    // The file is written before any index or schema change, so returning false
                    // here leaves the database as it was. The finally block still closes the
                    // progress window.
                    log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Fehler beim Erstellen von " + sWorkingDirectory + "\\PSQL\\BdNr.txt: \n" + ex.Message, clsKalog.enumLogModus.Protokoll);
                    return false;
                }

                // Folgende Indices werden zum Umschreiben entfernt
                splash.UdpateStatusText("Entferne Indices");
                // Indexes are dropped on eight of the altered tables. A false result stops the
                // method at once, and tables whose indexes were already dropped stay without them.
                if (!DeleteIndexes("kabdsql", _conExec, "")) return false;
                if (!DeleteIndexes("kabdrasql", _conExec, "")) return false;
                if (!DeleteIndexes("kabdtisql", _conExec, "")) return false;
                if (!DeleteIndexes("katisql", _conExec, "")) return false;
                if (!DeleteIndexes("katixsql", _conExec, "")) return false;
                if (!DeleteIndexes("kaketisql", _conExec, "")) return false;
                if (!DeleteIndexes("zenlavio", _conExec, "")) return false;
                if (!DeleteIndexes("kazesql", _conExec, "")) return false;

                // 4-stellige Bedienernummern werden vorbereitet durch anpassung der Tabellenschema-Definition
                sSQL = "ALTER TABLE kabdsql" +
                  " (MODIFY bdsqlkurz CHAR (4) DEFAULT '' NOT NULL," +
                  " MODIFY bdsqlcommis CHAR (4) DEFAULT ''," +
                  " MODIFY bdsqlkurzschank CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                // Widening to CHAR(4) must come before the UPDATE statements, because new values
                // such as "9999" or "100" need more than two characters. If this or any later
                // ExecuteNonQuery throws, control goes to the catch blocks and the changes already
                // made stay in place.
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle kabdsql, Felder bdsqlkurz, bdsqlcommis, bdsqlkurzschank CHAR (4)", clsKalog.enumLogModus.Protokoll);

                sSQL = "ALTER TABLE kabdrasql" +
                  " (MODIFY bdrasqlkurz CHAR (4) DEFAULT '' NOT NULL)";
        
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kabdrasql, Feld bdrasqlkurz CHAR (4)", clsKalog.enumLogModus.Protokoll);

                sSQL = "ALTER TABLE kabdtisql" +
                  " (MODIFY bdtisqlkurz CHAR (4) DEFAULT '' NOT NULL)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kabdtisql, Feld bdtisqlkurz CHAR (4)", clsKalog.enumLogModus.Protokoll);

                // fapsckreditbedkurz is widened too and mapped through the code table below.
                // A blank value is set to 0.
                sSQL = "ALTER TABLE kafapsql" +
                  " (MODIFY fapautobd CHAR (4) DEFAULT ''," +
                  " MODIFY fapsckreditbedkurz CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kafapsql, Feld fapautobd CHAR (4)", clsKalog.enumLogModus.Protokoll);
    
                sSQL = "ALTER TABLE kaketisql" +
                  " (MODIFY ketisqlke CHAR (4) DEFAULT '' NOT NULL," +
                  " MODIFY ketisqleroeffvonke CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle kaketisql, Felder ketisqlke, ketisqleroeffvonke CHAR (4)", clsKalog.enumLogModus.Protokoll);
    
                sSQL = "ALTER TABLE katisql" + 
                  " (MODIFY tibdkurz CHAR (4) DEFAULT '' NOT NULL," +
                  " MODIFY tiabdkurz CHAR (4) DEFAULT '' NOT NULL," +
                  " MODIFY tibd CHAR (4) DEFAULT ''," +
                  " MODIFY tibd2 CHAR (4) DEFAULT '')";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle katisql, Felder tibdkurz, tiabdkurz, tibd, tibd2 CHAR (4)", clsKalog.enumLogModus.Protokoll);
    
                sSQL = "ALTER TABLE katixsql" +
                  " (MODIFY tixbdkurz CHAR (4) DEFAULT '' NOT NULL)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle katixsql, Feld tixbdkurz CHAR (4)", clsKalog.enumLogModus.Protokoll);

                // kalksql is handled only when kalk_umschreiben is set. The same flag guards its
                // widening, its value rewrite and its DECIMAL conversion, and all three must stay
                // in step.
                if (kalk_umschreiben) // 14.1
                {
                    sSQL = "ALTER TABLE kalksql" +
                      " (MODIFY lkbediener CHAR (4) DEFAULT '')";

                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                    log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kalksql, Feld lkbediener CHAR (4)", clsKalog.enumLogModus.Protokoll);
                }

                sSQL = "ALTER TABLE zenlavio" +
                  " (MODIFY prloeke CHAR (4) DEFAULT '' NOT NULL," +
                  " MODIFY prke CHAR (4) DEFAULT ''," +
                  " MODIFY prke2 CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle zenlavio, Felder prloeke, prke, prke2 CHAR (4)", clsKalog.enumLogModus.Protokoll);

                sSQL = "ALTER TABLE karpsql" +
                  " (MODIFY rpbd CHAR (4) DEFAULT ''," +
                  " MODIFY rpbd2 CHAR (4) DEFAULT ''," +
                  " MODIFY rploebd CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle karpsql, Felder rpbd, rpbd2, rploebd CHAR (4)", clsKalog.enumLogModus.Protokoll);
    
                sSQL = "ALTER TABLE karzsql" +
                  " (MODIFY rzbd CHAR (4) DEFAULT '', MODIFY rzbd2 CHAR (4) DEFAULT '')";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder angepasst: Tabelle karzsql, Felder rzbd, rzbd2 CHAR (4)", clsKalog.enumLogModus.Protokoll);

                sSQL = "ALTER TABLE kazesql" +
                  " (MODIFY zebdcommiskurz CHAR (4) DEFAULT '' NOT NULL)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kazesql, Feld zebdcommiskurz CHAR (4)", clsKalog.enumLogModus.Protokoll);

                // Tabellenschema muss erweitert werden um Chef-Kennzeichnung
                splash.UdpateStatusText("Anpassung Tabellenschema: kabdsql");
                // DEFAULT 0 gives every existing row a bdsqlchef value of 0 before the flag is set
                // below.
                sSQL = "ALTER TABLE kabdsql ADD bdsqlchef DECIMAL(1, 0) DEFAULT 0";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld hinzugefügt: Tabelle kabdsql, Feld bdsqlchef", clsKalog.enumLogModus.Protokoll);

                // Places the new column at physical position 35 of the record layout.
                sSQL = "ALTER TABLE kabdsql PSQL_MOVE bdsqlchef to PSQL_PHYSICAL 35";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld verschoben: Tabelle kabdsql, Feld bdsqlchef Position 35", clsKalog.enumLogModus.Protokoll);

                // This must run before the kabdsql UPDATE below. After that update, bdsqlkurz
                // holds mapped numbers and no code would match 'X%' any more. For example, "XA"
                // first gets bdsqlchef 1 and is then replaced by its new number.
                sSQL = "UPDATE kabdsql SET bdsqlchef = 1 WHERE bdsqlkurz LIKE 'X%'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kabdsql, Feld bdsqlchef = 1 WHERE bdsqlkurz LIKE 'X%'", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung-Kartei Bediener
                string whenlist = string.Empty;
                string whenlist2 = string.Empty;
                // Only pairs whose new value differs from the old one become WHEN arms, and single
                // quotes are doubled for the SQL literals. For example, old "0" with new "10" adds
                // WHEN '0' THEN '10'. An unchanged "12" adds nothing and is kept by the ELSE arm.
                for (int i = 0; i < lNrAlt.Count; i++)
                    if (lNrAlt[i] != lNrNeu[i])
                        whenlist = whenlist + "WHEN '" + lNrAlt[i].Replace("'", "''") + "' THEN '" + lNrNeu[i].Replace("'", "''") + "' ";

                // whenlist2 always contains at least one WHEN arm, even when no code changes. It
                // also maps the code 'ZZ' to 0 in the tables that use it: kaketisql, katisql and
                // katixsql.
                whenlist2 = "WHEN 'ZZ' THEN '0' " + whenlist; // Test fehlgeschlagen als einzelnes Statement

                splash.UdpateStatusText("Update kabdsql (Bediener numerisch 4-stellig)");
                // Each column is mapped by a single CASE over its old value. A new number is
                // therefore never fed back through the mapping. For example, old "0" becomes "10"
                // and is not then turned into "9999".
                sSQL = "UPDATE kabdsql SET bdsqlkurz = CASE bdsqlkurz " + whenlist +
                  "ELSE bdsqlkurz END, bdsqlcommis = CASE bdsqlcommis " + whenlist +
                  "ELSE bdsqlcommis END, bdsqlkurzschank = CASE bdsqlkurzschank " + whenlist +
                  "ELSE bdsqlkurzschank END";
                // One statement rewrites all rows of kabdsql. A code that is not in the mapping
                // keeps its value through the ELSE arm.
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle kabdsql, Felder bdsqlkurz, bdsqlcommis, bdsqlkurzschank", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Hilfstabelle Bediener-Restaurant
                splash.UdpateStatusText("Update kabdrasql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE kabdrasql SET bdrasqlkurz = CASE bdrasqlkurz " + whenlist +
                  "ELSE bdrasqlkurz END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kabdrasql, Feld bdrasqlkurz", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Hilfstabelle Bediener-Tischgruppe
                splash.UdpateStatusText("Update kabdtisql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE kabdtisql SET bdtisqlkurz = CASE bdtisqlkurz " + whenlist +
                  "ELSE bdtisqlkurz END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kabdtisql, Feld bdtisqlkurz", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Kartei Auto-Belegung // 14.0
                splash.UdpateStatusText("Update kafapsql (Bediener numerisch 4-stellig)");
                // fapsckreditbedkurz is looked up in the mapping. A blank value is set to
                // 0, so the DECIMAL conversion below gets a numeric value. Any other unmapped
                // content is left as it is.
                sSQL = "UPDATE kafapsql SET fapautobd = CASE fapautobd " + whenlist + "ELSE fapautobd END," +
                  " fapsckreditbedkurz = CASE fapsckreditbedkurz " + whenlist + "WHEN '' THEN '0' ELSE fapsckreditbedkurz END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kafapsql, Feld fapautobd", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Tischhistorie
                splash.UdpateStatusText("Update kaketisql (Bediener numerisch 4-stellig)");
                // These three tables use whenlist2, so 'ZZ' also becomes 0 here.
                sSQL = "UPDATE kaketisql SET ketisqlke = CASE ketisqlke " + whenlist2 + "ELSE ketisqlke END, ketisqleroeffvonke = CASE ketisqleroeffvonke " + whenlist2 + "ELSE ketisqleroeffvonke END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle kaketisql, Felder ketisqlke, ketisqleroeffvonke", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Tischgruppen
                splash.UdpateStatusText("Update katisql (Bediener numerisch 4-stellig)");
                // Each of the four CASE expressions repeats the whole of whenlist2, so the length
                // of this statement grows with four times the number of changed codes.
                sSQL = "UPDATE katisql SET tibdkurz = CASE tibdkurz " + whenlist2 + "ELSE tibdkurz END, " +
                  "tiabdkurz = CASE tiabdkurz " + whenlist2 + "ELSE tiabdkurz END, " +
                  "tibd = CASE tibd " + whenlist2 + "ELSE tibd END, " +
                  "tibd2 = CASE tibd2 " + whenlist2 + "ELSE tibd2 END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle katisql, Felder tibdkurz, tiabdkurz, tibd, tibd2", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung TischgruppeInfotexte
                splash.UdpateStatusText("Update katixsql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE katixsql SET tixbdkurz = CASE tixbdkurz " + whenlist2 + "ELSE tixbdkurz END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle katixsql, Feld tixbdkurz", clsKalog.enumLogModus.Protokoll);

                if (kalk_umschreiben) // 14.1
                {
                    // Aktualisierung Kalkulation/Bedienernummern
                    splash.UdpateStatusText("Update kalksql (Bediener numerisch 4-stellig)");
                    sSQL = "UPDATE kalksql SET lkbediener = CASE lkbediener " + whenlist +
                      "ELSE lkbediener END";
                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                    log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kalksql, Feld lkbediener", clsKalog.enumLogModus.Protokoll);
                }

                // Aktualisierung Prinzentafel Ereignisse
                splash.UdpateStatusText("Update zenlavio (Bediener numerisch 4-stellig)");
                // zenlavio, karpsql and karzsql are among the five source tables. Every code in
                // these columns therefore has an entry in the collected lists.
                sSQL = "UPDATE zenlavio SET prloeke = CASE prloeke " + whenlist +
                  "ELSE prloeke END, prke = CASE prke " + whenlist +
                  "ELSE prke END, prke2 = CASE prke2 " + whenlist +
                  "ELSE prke2 END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle zenlavio, Felder prloeke, prke, prke2", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Rechnungskopf Prinzentafel
                splash.UdpateStatusText("Update karpsql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE karpsql SET rpbd = CASE rpbd " + whenlist +
                  "ELSE rpbd END, rpbd2 = CASE rpbd2 " + whenlist +
                  "ELSE rpbd2 END, rploebd = CASE rploebd " + whenlist +
                  "ELSE rploebd END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle karpsql, Felder rpbd, rpbd2, rploebd", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Zusatzinfo-Ja-Nein - KAKB
                splash.UdpateStatusText("Update karzsql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE karzsql SET rzbd = CASE rzbd " + whenlist +
                  "ELSE rzbd END, rzbd2 = CASE rzbd2 " + whenlist +
                  "ELSE rzbd2 END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfelder upgedatet: Tabelle karzsql, Felder rzbd, rzbd2", clsKalog.enumLogModus.Protokoll);

                // Aktualisierung Ble/ Commissionesto zwischenspeicher - KAZE
                splash.UdpateStatusText("Update kazesql (Bediener numerisch 4-stellig)");
                sSQL = "UPDATE kazesql SET zebdcommiskurz = CASE zebdcommiskurz " + whenlist +
                  "ELSE zebdcommiskurz END";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld upgedatet: Tabelle kazesql, Feld zebdcommiskurz", clsKalog.enumLogModus.Protokoll);

                // 4-stellige Bedienernummern werden eingetragen durch anpassung der Tabellenschema-Definition
                splash.UdpateStatusText("Anpassung Tabellenschema: kabdsql");
                // The DECIMAL change comes after all updates, so the strings they wrote, such as
                // '10' or '9999', become the numbers 10 and 9999. An unchanged two-digit code such
                // as '07' becomes 7.
                sSQL = "ALTER TABLE kabdsql" +
                  " (MODIFY bdsqlkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL," +
                  " MODIFY bdsqlcommis DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY bdsqlkurzschank DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kabdsql, Feld bdsqlkurz, bdsqlcommis, bdsqlkurzschank", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: kabdrasql");
                sSQL = "ALTER TABLE kabdrasql" +
                  " (MODIFY bdrasqlkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kabdrasql, Feld kabdrasql", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: kabdtisql");
                sSQL = "ALTER TABLE kabdtisql" +
                  " (MODIFY bdtisqlkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kabdtisql, Feld bdtisqlkurz", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: kafapsql");
                sSQL = "ALTER TABLE kafapsql" +
                  " (MODIFY fapautobd DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY fapsckreditbedkurz DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kafapsql, Feld fapautobd", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: kaketisql");
                sSQL = "ALTER TABLE kaketisql" +
                  " (MODIFY ketisqlke DECIMAL (4, 0) DEFAULT 0 NOT NULL," +
                  " MODIFY ketisqleroeffvonke DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kaketisql, Feld ketisqlke, ketisqleroeffvonke", clsKalog.enumLogModus.Protokoll);
    
                splash.UdpateStatusText("Anpassung Tabellenschema: katisql");
                sSQL = "ALTER TABLE katisql" + 
                  " (MODIFY tibdkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL," +
                  " MODIFY tiabdkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL," +
                  " MODIFY tibd DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY tibd2 DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle katisql, Feld tibdkurz, tiabdkurz, tibd, tibd2", clsKalog.enumLogModus.Protokoll);
    
                splash.UdpateStatusText("Anpassung Tabellenschema: katixsql");
                sSQL = "ALTER TABLE katixsql" +
                  " (MODIFY tixbdkurz DECIMAL (4, 0) DEFAULT 0 NOT NULL)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle katixsql, Feld tixbdkurz", clsKalog.enumLogModus.Protokoll);

                if (kalk_umschreiben) // 14.1
                {
                    splash.UdpateStatusText("Anpassung Tabellenschema: kalksql");
                    sSQL = "ALTER TABLE kalksql" +
                      " (MODIFY lkbediener DECIMAL (4, 0) DEFAULT 0)";

                    cmd.CommandText = sSQL;
                    cmd.ExecuteNonQuery();
                    log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kalksql, Feld lkbediener", clsKalog.enumLogModus.Protokoll);
                }

                splash.UdpateStatusText("Anpassung Tabellenschema: zenlavio");
                sSQL = "ALTER TABLE zenlavio" +
                  " (MODIFY prloeke DECIMAL (4, 0) DEFAULT 0 NOT NULL," +
                  " MODIFY prke DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY prke2 DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle zenlavio, Feld prloeke, prke, prke2", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: karpsql");
                sSQL = "ALTER TABLE karpsql" +
                  " (MODIFY rpbd DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY rpbd2 DECIMAL (4, 0) DEFAULT 0," +
                  " MODIFY rploebd DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle karpsql, Feld rpbd, rpbd2, rploebd", clsKalog.enumLogModus.Protokoll);
    
                splash.UdpateStatusText("Anpassung Tabellenschema: karzsql");
                sSQL = "ALTER TABLE karzsql" +
                  " (MODIFY rzbd DECIMAL (4, 0) DEFAULT 0, MODIFY rzbd2 DECIMAL (4, 0) DEFAULT 0)";
    
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle karzsql, Feld rzbd, rzbd2", clsKalog.enumLogModus.Protokoll);

                splash.UdpateStatusText("Anpassung Tabellenschema: kazesql");
                sSQL = "ALTER TABLE kazesql" +
                  " (MODIFY zebdcommiskurz DECIMAL (4, 0) DEFAULT 0 NOT NULL)";

                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, "Tabellenfeld angepasst: Tabelle kazesql, Feld zebdcommiskurz", clsKalog.enumLogModus.Protokoll);

                // Indices wieder erstellen
                splash.UdpateStatusText("Erstelle Index kabdsql");
                // Indexes are rebuilt only after every column has its DECIMAL type, so the new
                // indexes cover the numeric columns. Each helper gets _conExec and the same empty
                // string that DeleteIndexes received.
                CreateIndexesKabd(_conExec, ""); // 13.2
                splash.UdpateStatusText("Erstelle Index kabdrasql");
                CreateIndexesKabdRa(_conExec, ""); // 13.2
                splash.UdpateStatusText("Erstelle Index kabdtisql");
                CreateIndexesKabdTi(_conExec, ""); // 13.2
                splash.UdpateStatusText("Erstelle Index katisql");
                CreateIndexesKati(_conExec, ""); // 13.2
                splash.UdpateStatusText("Erstelle Index katixsql");
                CreateIndexesKatiX(_conExec, ""); // 13.2
                splash.UdpateStatusText("Erstelle Index kaketisql");
                CreateIndexesKaketi(_conExec, ""); // 13.2
                // No index call for zenlavio is made here, although its indexes were dropped above.
                // Only bCreateIndexKapr is set.
                bCreateIndexKapr = true;
                splash.UdpateStatusText("Erstelle Index kazesql");
                CreateIndexesKaze(_conExec, ""); // 13.2
                
                // Reached only when every step succeeded. The return values of the CreateIndexes
                // calls are not checked.
                return true;
            }
            catch (PsqlException ex)
            {
                // StopSplashScreen also runs again in finally, so it is called twice on this path.
                StopSplashScreen();
                // The log gets only the exception message. sSQL still holds the last statement
                // that was built when the exception occurred.
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, ex.Message, clsKalog.enumLogModus.Protokoll);
                return false;
            }
            catch (Exception ex)
            {
                // This catches any other failure, including the NullReferenceException raised when
                // splash was never created.
                StopSplashScreen();
                log.Logfiles_write(clsKalog.enumTabellen.PSQLStrukturanpassung, ex.Message, clsKalog.enumLogModus.Protokoll);
                return false;
            }
            finally
            {
                // Runs on every exit, including the early returns after the file step and the
                // index drops, so the progress thread is told to stop in all cases.
                StopSplashScreen();
            }
        }
    }
}
