// Teil des Stand-ins für Stimulsoft Reports: schreibt Druck und Vorschau als Textdatei in den
// Ausgabeordner und zeigt die Vorschau in einem schlichten Fenster.
// Einstellung: Umgebungsvariable STIMULSOFT_AUSGABE (Ordner); ohne sie <Arbeitsverzeichnis>/Ausgabe.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Stimulsoft.Report
{
    internal static class StiAusgabeDatei
    {
        internal const string Einstellung = "STIMULSOFT_AUSGABE";

        internal static string Ordner
        {
            get
            {
                string ordner = Environment.GetEnvironmentVariable(Einstellung);
                if (string.IsNullOrEmpty(ordner)) ordner = Path.Combine(Directory.GetCurrentDirectory(), "Ausgabe");
                return StiReport.Dateipfad(ordner);
            }
        }

        /// <summary>Schreibt &lt;Bericht&gt;_&lt;Zeitpunkt&gt;_&lt;art&gt;.txt und gibt den Dateinamen zurück.</summary>
        internal static string Schreiben(StiReport report, string art, string kopfzeile, string text)
        {
            string ordner = Ordner;
            Directory.CreateDirectory(ordner);
            string name = !string.IsNullOrEmpty(report.ReportName) ? report.ReportName
                : !string.IsNullOrEmpty(report.ReportFile) ? Path.GetFileNameWithoutExtension(StiReport.Dateipfad(report.ReportFile))
                : "Bericht";
            foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            string basis = Path.Combine(ordner, name + "_" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + "_" + art);
            string datei = basis + ".txt";
            for (int n = 2; File.Exists(datei); n++) datei = basis + "_" + n + ".txt";
            File.WriteAllText(datei, (kopfzeile == null ? string.Empty : kopfzeile + Environment.NewLine + Environment.NewLine) + text);
            return datei;
        }

        internal static void VorschauZeigen(IWin32Window besitzer, string titel, string text)
        {
            using (Form fenster = new Form())
            {
                // eine Liste mit einer Zeile je Eintrag: Monos TextBox misst eine lange Zeile ohne Umbruch Zeichen für
                // Zeichen je ab ihrem Anfang, bei Tausenden Zeichen (Bedienerliste) viele Sekunden, bevor das Fenster erscheint
                ListBox anzeige = new ListBox
                {
                    HorizontalScrollbar = true,
                    IntegralHeight = false,
                    Dock = DockStyle.Fill,
                    Font = new Font(FontFamily.GenericMonospace, 9F)
                };
                anzeige.Items.AddRange(text.Replace("\r", string.Empty).Split('\n'));
                fenster.Text = "Vorschau - " + titel;
                fenster.Size = new Size(900, 700);
                fenster.StartPosition = FormStartPosition.CenterScreen;
                fenster.Controls.Add(anzeige);
                fenster.ShowDialog(besitzer);
            }
        }
    }
}
