using System;
using System.Collections.Generic;
using System.Data;
using BtLib;
using Exception = System.Exception;

namespace BtrvAccessIxvaza
{
    /// <summary>
    /// Abfragen des Tischplans (ObraNix): Räume, Tische, Texte, Bilder, zusammengelegte Tische
    /// (katpsql*), eingecheckte Zimmer (kazisql), Gäste (kagasql), belegte Tische (kaketisql) und
    /// Bonzeilen (zenlavio/kaprbosql), über BtLib gelesen und als DataTable zurückgegeben. Der
    /// Parameter "alle" heißt: alle Sätze der Tabelle statt nur die des Raums bzw. der Nummer.
    /// </summary>
    public class BtrvAccessIxvaza
    {
        /// <summary>Ab dieser Satzzahl baut der Tischplan keine Knöpfe je Satz mehr auf (isTooManyRecors).</summary>
        public const int MaxSaetze = 500;

        private Ddf m_BtrvDatabase = null;
        private Dictionary<string, Record> m_Saetze = new Dictionary<string, Record>(StringComparer.OrdinalIgnoreCase);
        // die zuletzt ausgegebene Tabelle je Abfrage (Tabelle, Filter, Folge); SettingBackDateTime liest sie neu
        private Dictionary<string, DataTable> m_Ausgegeben = new Dictionary<string, DataTable>();

        public BtrvAccessIxvaza(string dataPath)
        {
            m_BtrvDatabase = new Ddf(dataPath);
        }

        private Record Satz(string tableName)
        {
            Record rec;
            if (!m_Saetze.TryGetValue(tableName, out rec))
            {
                rec = m_BtrvDatabase.GetRecord(tableName);
                rec.IndexNumber = 0;
                rec.Open();
                m_Saetze[tableName] = rec;
            }
            return rec;
        }

        /// <summary>Die Sätze der Tabelle, die filter erfüllen (DataView-Ausdruck, leer = alle), in der Folge sort.</summary>
        private DataTable Abfragen(string tableName, string filter, string sort)
        {
            DataTable dt = Satz(tableName).GetDataSet().Tables[tableName];
            return new DataView(dt, filter, sort, DataViewRowState.CurrentRows).ToTable(tableName);
        }

        /// <summary>Wie Abfragen; die Tabelle geht an den Tischplan und wird von SettingBackDateTime nachgeführt.</summary>
        private DataTable Lesen(string tableName, string filter, string sort)
        {
            DataTable dt = Abfragen(tableName, filter, sort);
            m_Ausgegeben[tableName + "\u0001" + filter + "\u0001" + sort] = dt;
            return dt;
        }

        private static string Zahl(double wert)
        {
            return clsHelp.GetDoubleString(wert);
        }

        /// <summary>Löscht den ersten Satz, dessen Feld den Wert hat; false, wenn keiner da ist.</summary>
        private bool Loeschen(string tableName, string feld, string wert)
        {
            Record rec = Satz(tableName);
            for (short res = rec.Read(Operation.GetFirst); res == 0; res = rec.Read(Operation.GetNext))
                if (string.Equals(Convert.ToString(rec[feld]).Trim(), wert.Trim(), StringComparison.Ordinal))
                    return rec.Delete() == 0;
            return false;
        }

        private bool Vorhanden(string tableName, string filter)
        {
            return Abfragen(tableName, filter, string.Empty).Rows.Count > 0;
        }

        #region Tischplan (katpsql*)

        public DataTable GetTischplanDaten(int raum, bool alle)
        {
            return Lesen("katpsqltipl", alle ? string.Empty : "Raum = " + raum, "ID");
        }

        public DataTable GetTischplanDatenAllg(int raum, bool alle)
        {
            return GetTischplanDaten(raum, alle);
        }

        public DataTable GetTischplanRaum(int raum, bool alle)
        {
            return Lesen("katpsqlraum", alle ? string.Empty : "RaumNummer = " + raum, "RaumIndex");
        }

        public DataTable GetTischplanLabel(int raum, bool alle)
        {
            return Lesen("katpsqllabel", alle ? string.Empty : "Raum = " + raum, "ID");
        }

        public DataTable GetTischplanBitmap(int raum, bool alle)
        {
            return Lesen("katpsqlbitm", alle ? string.Empty : "Raum = " + raum, "ID");
        }

        /// <summary>Zusammengelegte Tische.</summary>
        public DataTable GetTischplanTiZu(int raum, bool alle)
        {
            return Lesen("katpsqltizu", alle ? string.Empty : "Raum = " + raum, "ID");
        }

        public bool CheckButtonTag(string buttonTag)
        {
            return Vorhanden("katpsqltipl", "ButtonTag = '" + buttonTag.Replace("'", "''") + "'");
        }

        /// <summary>Ist die ID schon an einen Tisch vergeben (in allen Räumen, die ID ist der Schlüssel)?</summary>
        public bool CheckButtonID(int id, bool alle)
        {
            return Vorhanden("katpsqltipl", "ID = " + id);
        }

        public bool DeleteTischplanDaten(string buttonTag)
        {
            return Loeschen("katpsqltipl", "ButtonTag", buttonTag);
        }

        public bool DeleteTischplanLabel(string labelTag)
        {
            return Loeschen("katpsqllabel", "LabelTag", labelTag);
        }

        public bool DeleteTischplanBitmap(string buttonTag)
        {
            return Loeschen("katpsqlbitm", "ButtonTag", buttonTag);
        }

        /// <summary>
        /// Nach dem Schreiben: die ausgegebenen Tabellen bekommen wieder den Stand der Datenbank (der
        /// Tischplan liest danach aus denselben Tabellen).
        /// </summary>
        public void SettingBackDateTime()
        {
            foreach (KeyValuePair<string, DataTable> e in m_Ausgegeben)
            {
                string[] abfrage = e.Key.Split('\u0001');
                DataTable neu = Abfragen(abfrage[0], abfrage[1], abfrage[2]);
                e.Value.Rows.Clear();
                foreach (DataRow r in neu.Rows) e.Value.ImportRow(r);
            }
        }

        #endregion

        #region Zimmer, Gäste, belegte Tische

        /// <summary>Eingecheckte Zimmer.</summary>
        public DataTable GetTischplanKazi(int zimmer, bool alle)
        {
            return Lesen("kazisql", alle ? string.Empty : "zizinr = " + zimmer, "zizinr");
        }

        public DataTable GetTischplanKaziSearchRoom(long zimmer, bool alle)
        {
            return GetTischplanKazi((int)zimmer, alle);
        }

        /// <summary>Alle Gäste der Kartei.</summary>
        public DataTable GetTischplanKagaDataTable()
        {
            return Lesen("kagasql", string.Empty, "gasqlkurz");
        }

        /// <summary>Gäste mit Tisch (Stammgäste); nicht alle: die Gäste des Tisches tinr.</summary>
        public DataTable GetTischplanKaga(long tinr, bool alle)
        {
            return Lesen("kagasql", alle ? "gasqltinrka > 0" : "gasqltinrka = " + tinr, "gasqlnachname");
        }

        /// <summary>Wie GetTischplanKaga; nurStammgaeste: nur Gäste mit Stammgast-Kennzeichen.</summary>
        public DataTable GetTischplanKaga(long tinr, bool alle, bool nurStammgaeste)
        {
            DataTable dt = GetTischplanKaga(tinr, alle);
            return nurStammgaeste ? new DataView(dt, "gasqlstammga <> 0", "gasqlnachname", DataViewRowState.CurrentRows).ToTable("kagasql") : dt;
        }

        /// <summary>Zu viele Sätze für den grafischen Aufbau? "GA" Gäste, "ZI" Zimmer.</summary>
        public bool isTooManyRecors(string bereich)
        {
            string tableName = bereich == "ZI" ? "kazisql" : "kagasql";
            return Abfragen(tableName, string.Empty, string.Empty).Rows.Count > MaxSaetze;
        }

        /// <summary>
        /// Belegte Tische aller Bediener (welche davon als eigene gelten, entscheidet der Tischplan);
        /// nicht alle: der Tisch tinr mit seinen Teiltischen (tinr bis tinr,99).
        /// </summary>
        public DataTable GetTischplanTiKe(int tinr, bool alle, string bediener)
        {
            return Lesen("kaketisql", alle ? string.Empty : "ketisqltinr >= " + tinr + " AND ketisqltinr <= " + Zahl(tinr + 0.99), "ketisqltinr");
        }

        /// <summary>Ist der Tisch tinr vom Bediener belegt (Schlüssel ketisqlke, ketisqltinr)?</summary>
        public bool CheckTischplanKeTiRetr(double tinr, string bediener, int zimmerKz)
        {
            Record rec = Satz("kaketisql");
            rec["ketisqlke"] = bediener;
            rec["ketisqltinr"] = tinr;
            return rec.Read(Operation.GetEqual) == 0;
        }

        /// <summary>
        /// Prüft einen Tischnamen: -1 ein belegter Tisch trägt ihn schon (nurEigene: einer des
        /// Bedieners), -2 ein Gast heißt so, 0 Fehler; sonst die erste freie Tischnummer ab
        /// nextFreeTableNumber.
        /// </summary>
        public int CheckTiKeNameTablenr(int nextFreeTableNumber, string bediener, string name, bool nurEigene)
        {
            try
            {
                string n = "'" + name.Trim().Replace("'", "''") + "'";
                if (Vorhanden("kaketisql", "TRIM(ketisqlname) = " + n + (nurEigene ? " AND TRIM(ketisqlke) = '" + bediener.Trim().Replace("'", "''") + "'" : string.Empty)))
                    return -1;
                if (Vorhanden("kagasql", "TRIM(gasqlkurz) = " + n))
                    return -2;
                DataTable belegt = Abfragen("kaketisql", string.Empty, string.Empty);
                int tinr = nextFreeTableNumber;
                while (belegt.Select("ketisqltinr >= " + tinr + " AND ketisqltinr < " + (tinr + 1)).Length > 0) tinr++;
                return tinr;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        #endregion

        #region Protokoll

        /// <summary>
        /// Die letzten zehn Bonzeilen des Bedieners am Tag datum (Kopf zenlavio mit prdatum, prke und
        /// prsatzart, Zeilen kaprbosql über die GUID), die jüngste zuletzt.
        /// </summary>
        public DataTable GetKaprBoLetzte10(string datum, string bediener, int satzart)
        {
            DataTable dt = new DataTable("kaprbosql");
            dt.Columns.Add("prboBONR", typeof(decimal));
            dt.Columns.Add("prboMenge", typeof(decimal));
            dt.Columns.Add("prbobez", typeof(string));
            dt.Columns.Add("prboPREIS1", typeof(decimal));
            try
            {
                DataTable kopf = Abfragen("zenlavio", "prdatum = " + Convert.ToInt64(datum) + " AND prke = " + Convert.ToInt64(bediener) + " AND prsatzart = " + satzart, "prsort");
                DataTable zeilen = Abfragen("kaprbosql", string.Empty, string.Empty);
                foreach (DataRow k in kopf.Rows)
                    foreach (DataRow z in zeilen.Select("prboguid = '" + Convert.ToString(k["prguid"]).Replace("'", "''") + "'"))
                        dt.Rows.Add(z["prbobonr"], z["prbomenge"], z["prbobez"], z["prbopreis1"]);
                while (dt.Rows.Count > 10) dt.Rows.RemoveAt(0);
            }
            catch (Exception)
            {
                // wie cKaarsql: ein Fehler (kein Bediener, keine Tabelle) gibt eine leere Tabelle
                dt.Rows.Clear();
            }
            return dt;
        }

        #endregion
    }

    /// <summary>Abfragen von ButtonDataset_erstellen (Raum, Abfrage) für die Zimmerliste.</summary>
    public enum ButtonPos
    {
        RechnungstraegerNr = 0,
        Menuetasten = 13,
        Gastlieste = 15
    }
}
