// Stand-in für Stimulsoft.Report.Dictionary (Stimulsoft Reports): das Datenwörterbuch eines
// Berichts mit seinen Datenquellen. Eine Tabellenquelle (StiDataTableSource) holt ihre Zeilen aus den
// mit StiReport.RegData angemeldeten Tabellen, eine CSV-Quelle (StiCsvSource) liest ihre Datei:
// erste Zeile = Spaltennamen, Trennzeichen ';' (in der Vorlage als Separator änderbar), Felder in
// Anführungszeichen dürfen Trennzeichen und Zeilenumbrüche enthalten.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;

namespace Stimulsoft.Report.Dictionary
{
    public class StiDictionary
    {
        public StiReport Report { get; internal set; }
        public StiDataSourcesCollection DataSources { get; }

        internal StiDictionary(StiReport report)
        {
            Report = report;
            DataSources = new StiDataSourcesCollection(this);
        }

        /// <summary>Ersetzt die Datenquellen durch die der Wörterbuchdatei (.dct, Format siehe StiVorlage).</summary>
        public void Load(string path)
        {
            StiVorlage.WoerterbuchLaden(this, path);
        }
    }

    public class StiDataSourcesCollection : IEnumerable<StiDataSource>
    {
        private readonly List<StiDataSource> _liste = new List<StiDataSource>();
        private readonly StiDictionary _woerterbuch;

        internal StiDataSourcesCollection(StiDictionary woerterbuch)
        {
            _woerterbuch = woerterbuch;
        }

        public StiDataSource this[int index] { get { return _liste[index]; } }

        /// <summary>Datenquelle nach Name oder Alias; null, wenn keine passt.</summary>
        public StiDataSource this[string name]
        {
            get
            {
                return _liste.Find(q => string.Equals(q.Name, name, StringComparison.OrdinalIgnoreCase))
                    ?? _liste.Find(q => string.Equals(q.Alias, name, StringComparison.OrdinalIgnoreCase));
            }
        }

        public void Add(StiDataSource quelle)
        {
            quelle.Dictionary = _woerterbuch;
            _liste.Add(quelle);
        }

        internal void Clear() { _liste.Clear(); }

        public IEnumerator<StiDataSource> GetEnumerator() { return _liste.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public abstract class StiDataSource
    {
        private DataTable _daten;

        public string Name { get; set; }
        public string Alias { get; set; }
        public StiDataColumnsCollection Columns { get; } = new StiDataColumnsCollection();
        public StiDictionary Dictionary { get; internal set; }

        /// <summary>Die Zeilen der letzten Ausgabe (leer vor der ersten).</summary>
        public DataRowCollection Rows { get { return Daten.Rows; } }

        /// <summary>Wert der Spalte in der Zeile, die gerade ausgegeben wird.</summary>
        public object this[string column]
        {
            get
            {
                if (Position < 0 || Position >= Daten.Rows.Count) return null;
                object wert = Daten.Rows[Position][column];
                return wert is DBNull ? null : wert;
            }
        }

        internal DataTable Daten
        {
            get { return _daten ?? (_daten = new DataTable(Name)); }
            set { _daten = value; }
        }

        internal bool HatDaten { get { return _daten != null; } }

        internal int Position { get; set; } = -1;

        /// <summary>Holt die Zeilen für eine Ausgabe.</summary>
        internal abstract void DatenLaden(StiReport report);
    }

    public class StiDataTableSource : StiDataSource
    {
        internal string NameInSource { get; set; }

        public StiDataTableSource(string nameInSource, string name)
        {
            NameInSource = nameInSource;
            Name = name;
            Alias = name;
        }

        internal StiDataTableSource() : this(null, null)
        {
        }

        internal override void DatenLaden(StiReport report)
        {
            Daten = report.AngemeldeteTabelle(NameInSource, Name, Alias);
            Position = -1;
        }
    }

    public class StiCsvSource : StiDataSource
    {
        public string Path { get; set; } = string.Empty;
        public int CodePage { get; set; }
        internal string Separator { get; set; } = ";";

        internal override void DatenLaden(StiReport report)
        {
            string datei = StiReport.Dateipfad(Path);
            if (string.IsNullOrEmpty(Path) || !File.Exists(datei))
                throw new FileNotFoundException("CSV-Datei nicht vorhanden: " + Path, Path);
            Encoding kodierung = CodePage > 0 ? Encoding.GetEncoding(CodePage) : Encoding.Default;
            List<List<string>> zeilen = CsvLesen(File.ReadAllText(datei, kodierung), string.IsNullOrEmpty(Separator) ? ';' : Separator[0]);

            DataTable tabelle = new DataTable(Name);
            if (zeilen.Count > 0)
            {
                foreach (string spalte in zeilen[0])
                {
                    string sName = spalte;
                    for (int n = 2; tabelle.Columns.Contains(sName); n++) sName = spalte + n;
                    tabelle.Columns.Add(sName, typeof(string));
                }
                for (int i = 1; i < zeilen.Count; i++)
                {
                    DataRow zeile = tabelle.NewRow();
                    for (int s = 0; s < tabelle.Columns.Count && s < zeilen[i].Count; s++) zeile[s] = zeilen[i][s];
                    tabelle.Rows.Add(zeile);
                }
            }
            Daten = tabelle;
            Position = -1;
        }

        private static List<List<string>> CsvLesen(string text, char trenner)
        {
            List<List<string>> zeilen = new List<List<string>>();
            List<string> zeile = new List<string>();
            StringBuilder feld = new StringBuilder();
            bool inAnfuehrung = false, zeileBegonnen = false;
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[i];
                if (inAnfuehrung)
                {
                    if (c == '"' && i + 1 < text.Length && text[i + 1] == '"') { feld.Append('"'); i++; }
                    else if (c == '"') inAnfuehrung = false;
                    else feld.Append(c);
                    continue;
                }
                if (c == '"' && feld.Length == 0) { inAnfuehrung = true; zeileBegonnen = true; }
                else if (c == trenner) { zeile.Add(feld.ToString()); feld.Clear(); zeileBegonnen = true; }
                else if (c == '\r' || c == '\n')
                {
                    if (c == '\r' && i + 1 < text.Length && text[i + 1] == '\n') i++;
                    if (zeileBegonnen || feld.Length > 0) { zeile.Add(feld.ToString()); zeilen.Add(zeile); }
                    zeile = new List<string>(); feld.Clear(); zeileBegonnen = false;
                }
                else { feld.Append(c); zeileBegonnen = true; }
            }
            if (zeileBegonnen || feld.Length > 0) { zeile.Add(feld.ToString()); zeilen.Add(zeile); }
            return zeilen;
        }
    }

    public class StiDataColumn
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        public Type Type { get; set; }

        public StiDataColumn(string name, string alias, Type type)
        {
            Name = name; Alias = alias; Type = type;
        }

        /// <summary>
        /// In this stub nameInSource is dropped and stored nowhere. In Stimulsoft the column keeps
        /// it as NameInSource.
        /// </summary>
        public StiDataColumn(string name, string nameInSource, string alias, Type type) : this(name, alias, type)
        {
        }
    }

    /// <summary>Berechnete Spalte: ihr Wert kommt aus dem Code des Berichts, nicht aus den Daten.</summary>
    public class StiCalcDataColumn : StiDataColumn
    {
        public StiCalcDataColumn(string name, string alias, Type type) : base(name, alias, type)
        {
        }
    }

    public class StiDataColumnsCollection : IEnumerable<StiDataColumn>
    {
        private readonly List<StiDataColumn> _liste = new List<StiDataColumn>();

        public void Add(StiDataColumn spalte) { _liste.Add(spalte); }

        public void Add(string name, string alias, Type type) { _liste.Add(new StiDataColumn(name, alias, type)); }

        public void AddRange(StiDataColumn[] spalten) { _liste.AddRange(spalten); }

        public void Clear() { _liste.Clear(); }

        public IEnumerator<StiDataColumn> GetEnumerator() { return _liste.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _liste.GetEnumerator(); }
    }

    /// <summary>Summe über die ausgegebenen Zeilen (Init setzt zurück, CalcItem zählt dazu).</summary>
    public class StiSumDecimalFunctionService
    {
        private decimal _summe;

        public void Init() { _summe = 0; }

        public void CalcItem(object value)
        {
            if (value != null && !(value is DBNull)) _summe += Convert.ToDecimal(value);
        }

        public object GetValue() { return _summe; }
    }
}
