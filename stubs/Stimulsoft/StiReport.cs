// Stand-in für Stimulsoft.Report.StiReport (Stimulsoft Reports). Kein Berichtsgenerator: Render
// erzeugt eine schlichte Textfassung des Berichts (StiTextAusgabe), Print und Show schreiben sie als
// Datei in den Ausgabeordner (Einstellung: Umgebungsvariable STIMULSOFT_AUSGABE, Vorgabe
// <Arbeitsverzeichnis>/Ausgabe), Show öffnet sie zusätzlich in einem Vorschaufenster,
// ExportDocument schreibt sie in die angegebene Datei. Load/Save lesen und schreiben Vorlagen im
// Format von StiVorlage.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Stimulsoft.Base.Drawing;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Dictionary;
using Stimulsoft.Report.Engine;
using Stimulsoft.Report.Export;
using Stimulsoft.Report.Print;

namespace Stimulsoft.Report
{
    public enum StiReportUnitType { Centimeters }

    public enum StiReportLanguageType { CSharp }

    public enum StiExportFormat { Text, Pdf }

    public static class StiConfig
    {
        /// <summary>Liest die Sprachdatei; eine fehlende oder fehlerhafte Datei wirft eine Ausnahme.</summary>
        public static void LoadLocalization(string file)
        {
            // In this stub the file is only parsed as XML, so a missing or malformed file throws,
            // and the document is then thrown away. Stimulsoft applies the localized strings it
            // loads.
            new System.Xml.XmlDocument().Load(StiReport.Dateipfad(file));
        }
    }

    public abstract class StiBaseStyle
    {
        public string Name { get; set; }
        public string Description { get; set; }
    }

    public class StiStyle : StiBaseStyle
    {
        public StiBorder Border { get; set; }
        public StiBrush Brush { get; set; }
        public Font Font { get; set; }
        public Image Image { get; set; }
        public StiBrush TextBrush { get; set; }
    }

    public class StiStylesCollection
    {
        private readonly List<StiBaseStyle> _liste = new List<StiBaseStyle>();

        public void AddRange(StiBaseStyle[] stile) { _liste.AddRange(stile); }

        public void Clear() { _liste.Clear(); }
    }

    public class StiReport
    {
        private readonly Dictionary<string, DataTable> _angemeldet = new Dictionary<string, DataTable>(StringComparer.OrdinalIgnoreCase);
        private StiTextAusgabe.Ergebnis _ergebnis;

        public StiReport()
        {
            Dictionary = new StiDictionary(this);
            Pages = new StiPagesCollection(this);
            Styles = new StiStylesCollection();
            PrinterSettings = new StiPrinterSettings();
        }

        #region Eigenschaften

        public StiDictionary Dictionary { get; }
        public StiDataSourcesCollection DataSources { get { return Dictionary.DataSources; } }
        public StiPagesCollection Pages { get; }
        public StiStylesCollection Styles { get; }
        public StiPrinterSettings PrinterSettings { get; set; }

        /// <summary>Der ausgegebene Bericht mit den Daten der letzten Ausgabe (hier der Bericht selbst).</summary>
        public StiReport CompiledReport { get { return this; } }

        public bool NeedsCompiling { get; set; }
        public StiEngineVersion EngineVersion { get; set; }
        public int PreviewSettings { get; set; }
        public string[] ReferencedAssemblies { get; set; }
        public string ReportAlias { get; set; }
        public DateTime ReportChanged { get; set; }
        public DateTime ReportCreated { get; set; }
        public string ReportFile { get; set; }
        public string ReportGuid { get; set; }
        public string ReportName { get; set; }
        public StiReportUnitType ReportUnit { get; set; }
        public string ReportVersion { get; set; }
        public StiReportLanguageType ScriptLanguage { get; set; }
        /// <summary>Eingebettete Vorlage (im Format von StiVorlage, mit Bändern); setzen lädt sie in den Bericht.</summary>
        public string ReportSource { get { return _reportSource; } set { _reportSource = value; StiVorlage.QuelleLaden(this, value); } }
        private string _reportSource;
        public bool UseProgressInThread { get; set; }
        public object[] AggregateFunctions { get; set; }

        /// <summary>Seite, die gerade ausgegeben wird, und Zahl der Seiten (eine je Berichtsseite).</summary>
        public int PageNumber { get; internal set; } = 1;
        public int TotalPageCount { get; internal set; } = 1;

        public DateTime Today { get { return DateTime.Today; } }

        public event EventHandler EndRender;

        internal void LoeseEndRender() { EndRender?.Invoke(this, EventArgs.Empty); }

        #endregion

        #region Vorlage und Daten

        /// <summary>Lädt eine Vorlage; eine fehlende Datei wirft FileNotFoundException.</summary>
        public void Load(string path)
        {
            StiVorlage.Laden(this, path);
            _ergebnis = null;
        }

        public void Save(string path)
        {
            StiVorlage.Speichern(this, path);
        }

        /// <summary>Meldet eine Tabelle unter ihrem Namen (und DataSet.Tabelle) für die Datenquellen an.</summary>
        public void RegData(DataTable table)
        {
            _angemeldet[table.TableName] = table;
            if (table.DataSet != null && !string.IsNullOrEmpty(table.DataSet.DataSetName))
                _angemeldet[table.DataSet.DataSetName + "." + table.TableName] = table;
        }

        public void RegData(DataSet dataSet)
        {
            foreach (DataTable t in dataSet.Tables) RegData(t);
        }

        internal IEnumerable<DataTable> AngemeldeteTabellen
        {
            get
            {
                List<DataTable> liste = new List<DataTable>();
                foreach (DataTable t in _angemeldet.Values) if (!liste.Contains(t)) liste.Add(t);
                return liste;
            }
        }

        /// <summary>Die angemeldete Tabelle zum ersten passenden Namen, sonst eine leere.</summary>
        internal DataTable AngemeldeteTabelle(params string[] namen)
        {
            DataTable t;
            foreach (string n in namen)
            {
                if (string.IsNullOrEmpty(n)) continue;
                if (_angemeldet.TryGetValue(n, out t)) return t;
                if (n.Contains(".") && _angemeldet.TryGetValue(n.Substring(n.LastIndexOf('.') + 1), out t)) return t;
            }
            return new DataTable(namen.Length > 1 ? namen[1] : null);
        }

        #endregion

        #region Ausgabe

        /// <summary>
        /// In this stub showProgress is ignored and no pages are rendered. The call only builds the
        /// text result that Print, Show and ExportDocument reuse. Stimulsoft renders the report
        /// into pages.
        /// </summary>
        public void Render(bool showProgress)
        {
            _ergebnis = new StiTextAusgabe(this).Erzeugen();
        }

        public void ResetRenderedState()
        {
            _ergebnis = null;
        }

        private StiTextAusgabe.Ergebnis Ergebnis
        {
            get
            {
                if (_ergebnis == null) Render(false);
                return _ergebnis;
            }
        }

        public void Print()
        {
            // PrinterSettings.ShowDialog is passed on, but the overload below never shows a
            // dialog. Stimulsoft can ask for a printer first.
            Print(PrinterSettings.ShowDialog, null);
        }

        /// <summary>Schreibt die Textfassung als Druckdatei in den Ausgabeordner.</summary>
        public void Print(bool showPrintDialog, System.Drawing.Printing.PrinterSettings printerSettings)
        {
            string drucker = printerSettings != null ? printerSettings.PrinterName : PrinterSettings.PrinterName;
            int kopien = printerSettings != null ? printerSettings.Copies : 1;
            // In this stub nothing reaches a printer. The printer name and copy count go only into
            // the header line of the written file, and the text is written once whatever the copy
            // count. Stimulsoft prints to the chosen printer.
            StiAusgabeDatei.Schreiben(this, "Druck", "Drucker: " + (string.IsNullOrEmpty(drucker) ? "(Standarddrucker)" : drucker) + ", Kopien: " + kopien, Ergebnis.Text(null));
        }

        /// <summary>Schreibt die Textfassung als Vorschaudatei in den Ausgabeordner und zeigt sie im Vorschaufenster.</summary>
        public void Show()
        {
            Show(null);
        }

        public void Show(IWin32Window owner)
        {
            // In this stub there is no report viewer. The same text that goes to the preview file
            // is shown as plain lines in a list window. Stimulsoft opens its viewer.
            string text = Ergebnis.Text(null);
            string datei = StiAusgabeDatei.Schreiben(this, "Vorschau", null, text);
            StiAusgabeDatei.VorschauZeigen(owner, Path.GetFileName(datei), text);
        }

        public void ExportDocument(StiExportFormat format, string file)
        {
            // In this stub the format argument is ignored, so Pdf gives the same plain text as
            // Text. Stimulsoft writes a PDF file for Pdf.
            File.WriteAllText(Dateipfad(file), Ergebnis.Text(null));
        }

        public void ExportDocument(StiExportFormat format, string file, StiTxtExportSettings settings)
        {
            File.WriteAllText(Dateipfad(file), Ergebnis.Text(settings));
        }

        #endregion

        #region Hilfen der übersetzten Berichte

        public string ToString(object sender, object value, bool allowExcelCheck)
        {
            return value == null || value is DBNull ? string.Empty : Convert.ToString(value);
        }

        public object CheckExcelValue(object sender, object value)
        {
            return value;
        }

        public string Format(string format, params object[] args)
        {
            return string.Format(format, args);
        }

        public object IIF(bool condition, object trueValue, object falseValue)
        {
            return condition ? trueValue : falseValue;
        }

        /// <summary>Wandelt einen Wert in den Typ; ohne Wert (null, DBNull) mit convertNulls den leeren Wert des Typs.</summary>
        public static object ChangeType(object value, Type conversionType, bool convertNulls)
        {
            if (value == null || value is DBNull)
            {
                if (!convertNulls) return null;
                if (conversionType == typeof(string)) return string.Empty;
                return conversionType.IsValueType ? Activator.CreateInstance(conversionType) : null;
            }
            if (conversionType.IsInstanceOfType(value)) return value;
            if (value is string && ((string)value).Trim().Length == 0 && conversionType.IsValueType && convertNulls)
                return Activator.CreateInstance(conversionType);
            return Convert.ChangeType(value, conversionType);
        }

        #endregion

        /// <summary>Pfad, wie der Aufrufer ihn gibt (auch mit '\'), für dieses System.</summary>
        internal static string Dateipfad(string pfad)
        {
            if (pfad == null || Path.DirectorySeparatorChar == '\\') return pfad;
            return pfad.Replace('\\', Path.DirectorySeparatorChar);
        }
    }
}
