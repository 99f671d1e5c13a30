// Stand-in für Infragistics (Excel- und Dokument-Export des UltraGrid): beide schreiben die sichtbaren Zeilen und
// Spalten des Rasters als lesbaren Text in die angegebene Datei (Excel: durch Tabulatoren getrennt, PDF/XPS:
// in Spalten ausgerichtet). Die Formatangabe kommt aus Infragistics.Win.UltraWinGrid.DocumentExport (GridExportFileFormat).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;

namespace Infragistics.Win.UltraWinGrid
{
    internal static class ExportText
    {
        /// <summary>Kopfzeile und Werte der sichtbaren Zeilen (ohne Filterzeile) in den sichtbaren Spalten.</summary>
        internal static List<string[]> Tabelle(UltraGrid grid)
        {
            List<string[]> zeilen = new List<string[]>();
            if (grid.DisplayLayout.Bands.Count == 0) return zeilen;
            List<UltraGridColumn> spalten = new List<UltraGridColumn>();
            foreach (UltraGridColumn col in grid.DisplayLayout.Bands[0].Columns) if (!col.Hidden) spalten.Add(col);
            spalten.Sort((a, b) => Anzeigeposition(a).CompareTo(Anzeigeposition(b)));
            zeilen.Add(spalten.ConvertAll(c => c.Key).ToArray());
            foreach (UltraGridRow row in grid.SichtbareZeilen())
            {
                if (row is UltraGridFilterRow || row.HiddenResolved) continue;
                zeilen.Add(spalten.ConvertAll(c => Text(row.Cells[c.Index].Value, c.Format)).ToArray());
            }
            return zeilen;
        }

        private static int Anzeigeposition(UltraGridColumn col)
        {
            System.Windows.Forms.DataGridViewColumn dgc = col.GridSpalte;
            return dgc != null ? dgc.DisplayIndex : col.Index;
        }

        private static string Text(object wert, string format)
        {
            if (wert == null || wert == DBNull.Value) return string.Empty;
            IFormattable f = wert as IFormattable;
            string text = f != null && !string.IsNullOrEmpty(format) ? f.ToString(format, null) : wert.ToString();
            return text.Replace("\r", " ").Replace("\n", " ").Replace("\t", " ").TrimEnd();
        }

        internal static void Schreiben(string datei, string inhalt)
        {
            File.WriteAllText(datei, inhalt, new UTF8Encoding(true));
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    public class UltraGridExcelExporter : Component
    {
        public UltraGridExcelExporter() { }

        public UltraGridExcelExporter(IContainer container) { container?.Add(this); }

        /// <summary>Schreibt die sichtbaren Zeilen durch Tabulatoren getrennt in die Datei.</summary>
        public void Export(UltraGrid grid, string fileName)
        {
            // The result is a UTF-8 text file with tab-separated values. Infragistics' Excel
            // exporter writes an actual Excel workbook, with the grid's formatting and its child
            // bands.
            StringBuilder sb = new StringBuilder();
            foreach (string[] zeile in ExportText.Tabelle(grid)) sb.AppendLine(string.Join("\t", zeile));
            ExportText.Schreiben(fileName, sb.ToString());
        }
    }
}

namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    public class UltraGridDocumentExporter : Component
    {
        public UltraGridDocumentExporter() { }

        public UltraGridDocumentExporter(IContainer container) { container?.Add(this); }

        /// <summary>Schreibt die sichtbaren Zeilen in Spalten ausgerichtet als Text in die Datei.</summary>
        public void Export(UltraGrid grid, string fileName, GridExportFileFormat fileFormat)
        {
            // The fileFormat argument is ignored, and the result is always padded plain text. In
            // Infragistics the argument picks between a PDF and an XPS document.
            List<string[]> tabelle = ExportText.Tabelle(grid);
            int[] breiten = new int[tabelle.Count > 0 ? tabelle[0].Length : 0];
            foreach (string[] zeile in tabelle)
                for (int i = 0; i < zeile.Length; i++) breiten[i] = Math.Max(breiten[i], zeile[i].Length);
            StringBuilder sb = new StringBuilder();
            for (int z = 0; z < tabelle.Count; z++)
            {
                string[] zeile = tabelle[z];
                for (int i = 0; i < zeile.Length; i++) sb.Append(zeile[i].PadRight(breiten[i])).Append(i < zeile.Length - 1 ? "  " : string.Empty);
                sb.AppendLine();
                if (z == 0)
                {
                    for (int i = 0; i < breiten.Length; i++) sb.Append(new string('-', breiten[i])).Append(i < breiten.Length - 1 ? "  " : string.Empty);
                    sb.AppendLine();
                }
            }
            ExportText.Schreiben(fileName, sb.ToString());
        }
    }
}
