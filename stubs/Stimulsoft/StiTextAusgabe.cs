// Teil des Stand-ins für Stimulsoft Reports: erzeugt die Textfassung eines Berichts.
// - Bericht mit Komponenten (übersetzter Bericht wie Reports.ProtChron, oder im Code gebaute Bänder):
//   die Bänder jeder Seite in ihrer Reihenfolge, Seitenfüße am Ende der Seite; ein Datenband einmal je
//   Zeile seiner Datenquelle (BeginRender, je Zeile Rendering, EndRender). Jedes Textfeld gibt den Text
//   aus, den seine GetValue-Ereignisse liefern (sonst Text mit {Quelle.Spalte} ersetzt); Felder mit
//   StoreToPrinted bekommen ihren Text erst nach dem EndRender des Berichts (StiText.SetText).
//   Lage: 5 Zeichen je Zentimeter; Felder, die in der oberen Hälfte eines Feldes beginnen, stehen
//   mit ihm in einer Zeile; jede Linie ist eine eigene Zeile.
// - Vorlage ohne Komponenten (geladene .mrt): jede Datenquelle und jede angemeldete Tabelle als
//   Tabelle mit Spaltenköpfen und einer Zeile je Datensatz.
// Der linke Seitenrand (Margins.Left) rückt jede Zeile ein.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Stimulsoft.Base.Drawing;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Dictionary;
using Stimulsoft.Report.Events;
using Stimulsoft.Report.Export;

namespace Stimulsoft.Report
{
    internal sealed class StiTextAusgabe
    {
        private const double ZeichenJeCm = 5;
        private const string Platzhalter = "#%#";
        private static readonly Regex AusdruckMuster = new Regex(@"\{(\w+)\.(\w+)\}");
        private static readonly Regex FormatMuster = new Regex(@"\{Format\(""([^""]*)"",\s*(\w+)\.(\w+)\)\}");

        private readonly StiReport _report;
        private readonly List<Seite> _seiten = new List<Seite>();
        private readonly List<Zelle> _zurueckgestellt = new List<Zelle>();

        private sealed class Zelle
        {
            public string Text = string.Empty;
            public double Links, Breite;
            public StiTextHorAlignment Ausrichtung;
            public StiText Feld;
            public int SeitenNr;
        }

        private sealed class Zeile
        {
            public readonly List<Zelle> Zellen = new List<Zelle>();
        }

        private sealed class Seite
        {
            public string Einzug = string.Empty;
            public readonly List<Zeile> Zeilen = new List<Zeile>();
        }

        internal StiTextAusgabe(StiReport report)
        {
            _report = report;
        }

        internal Ergebnis Erzeugen()
        {
            foreach (StiDataSource quelle in _report.DataSources) quelle.DatenLaden(_report);

            bool mitKomponenten = _report.Pages.Any(s => s.Components.Count > 0);
            _report.TotalPageCount = Math.Max(1, _report.Pages.Count);
            if (mitKomponenten)
            {
                int nr = 0;
                foreach (StiPage seite in _report.Pages)
                {
                    _report.PageNumber = ++nr;
                    SeiteAusgeben(seite, nr);
                }
            }
            else
                DatenAusgeben();

            _report.LoeseEndRender();

            foreach (Zelle z in _zurueckgestellt)
            {
                _report.PageNumber = z.SeitenNr;
                if (z.Feld.Endwert != null) z.Text = z.Feld.Endwert(z.Feld) ?? string.Empty;
                else if (z.Text.StartsWith(Platzhalter)) z.Text = z.Text.Substring(Platzhalter.Length);
                if (z.Feld.HideZeros && IstNull(z.Text)) z.Text = string.Empty;
            }
            _report.PageNumber = 1;

            return new Ergebnis(_seiten.Select(s => s.Zeilen.Select(z => s.Einzug + Setzen(z)).ToArray()).ToList());
        }

        #region Bänder

        private void SeiteAusgeben(StiPage seite, int nr)
        {
            Seite ausgabe = new Seite { Einzug = Einzug(seite) };
            _seiten.Add(ausgabe);
            List<StiComponent> reihenfolge = seite.Components.Where(k => !(k is StiPageFooterBand)).ToList();
            reihenfolge.AddRange(seite.Components.Where(k => k is StiPageFooterBand));

            foreach (StiComponent k in reihenfolge)
            {
                if (k is StiDataBand)
                    DatenbandAusgeben(ausgabe, (StiDataBand)k, nr);
                else if (k is StiContainer)
                {
                    k.LoeseBeginRender();
                    BandZeilen(ausgabe, ((StiContainer)k).Components, nr);
                    k.LoeseEndRender();
                }
                else
                    BandZeilen(ausgabe, new[] { k }, nr);
            }
        }

        private void DatenbandAusgeben(Seite ausgabe, StiDataBand band, int nr)
        {
            StiDataSource quelle = string.IsNullOrEmpty(band.DataSourceName) ? null : _report.DataSources[band.DataSourceName];
            band.LoeseBeginRender();
            if (quelle != null)
            {
                for (int i = 0; i < quelle.Daten.Rows.Count; i++)
                {
                    quelle.Position = i;
                    band.LoeseRendering();
                    BandZeilen(ausgabe, band.Components, nr);
                }
            }
            band.LoeseEndRender();
        }

        private void BandZeilen(Seite ausgabe, IEnumerable<StiComponent> komponenten, int nr)
        {
            // Eine Linie ist eine eigene Zeile; ein Feld gehört zur Zeile des ersten Feldes, wenn es in
            // dessen oberer Hälfte beginnt.
            List<List<StiComponent>> gruppen = new List<List<StiComponent>>();
            double zeilenEnde = double.MinValue;
            foreach (StiComponent k in komponenten.Where(k => !(k is StiContainer))
                .OrderBy(k => k.Top).ThenBy(k => k is StiHorizontalLinePrimitive ? 0 : 1).ThenBy(k => k.Left))
            {
                if (k is StiHorizontalLinePrimitive || gruppen.Count == 0 || k.Top >= zeilenEnde)
                {
                    gruppen.Add(new List<StiComponent>());
                    zeilenEnde = k is StiHorizontalLinePrimitive ? double.MinValue : k.Top + Math.Max(k.Height / 2, 0.05);
                }
                gruppen[gruppen.Count - 1].Add(k);
            }
            foreach (List<StiComponent> gruppe in gruppen)
            {
                Zeile zeile = new Zeile();
                bool belegt = false;
                foreach (StiComponent k in gruppe)
                {
                    Zelle zelle = new Zelle { Links = k.Left, Breite = k.Width };
                    if (k is StiText)
                    {
                        StiText feld = (StiText)k;
                        zelle.Ausrichtung = feld.HorAlignment;
                        TextWert(feld, zelle, nr);
                    }
                    else if (k is StiCheckBox)
                    {
                        StiCheckBox feld = (StiCheckBox)k;
                        bool an;
                        bool.TryParse(Ausdruck(feld.Checked == null ? null : feld.Checked.Value).Trim(), out an);
                        zelle.Text = an ? "[x]" : "[ ]";
                    }
                    else if (k is StiHorizontalLinePrimitive)
                        zelle.Text = new string('-', Math.Max(1, (int)Math.Round(k.Width * ZeichenJeCm)));
                    belegt |= zelle.Text.Length > 0 || zelle.Feld != null;
                    zeile.Zellen.Add(zelle);
                }
                if (belegt) ausgabe.Zeilen.Add(zeile);
            }
        }

        private void TextWert(StiText feld, Zelle zelle, int nr)
        {
            if (feld.HatGetValue)
            {
                StiGetValueEventArgs e = new StiGetValueEventArgs();
                feld.LoeseGetValue(e);
                zelle.Text = e.Value ?? string.Empty;
                if (e.StoreToPrinted)
                {
                    zelle.Feld = feld;
                    zelle.SeitenNr = nr;
                    _zurueckgestellt.Add(zelle);
                    return;
                }
            }
            else
                zelle.Text = Ausdruck(feld.Text);
            if (feld.HideZeros && IstNull(zelle.Text)) zelle.Text = string.Empty;
        }

        /// <summary>Ersetzt {Quelle.Spalte} und {Format("{0:…}", Quelle.Spalte)} durch den Wert der aktuellen
        /// Zeile, {Today}, {PageNumber} und {TotalPageCount} durch ihren Wert; anderes bleibt stehen.</summary>
        private string Ausdruck(string text)
        {
            // Only these fixed placeholders and the two brace patterns are filled in here.
            // Stimulsoft compiles the braces of a text as code expressions, so any other
            // expression, such as arithmetic or a method call, stays in the output here as literal
            // text.
            if (string.IsNullOrEmpty(text)) return string.Empty;
            text = text.Replace("{Today}", _report.Today.ToShortDateString()).Replace("{PageNumber}", _report.PageNumber.ToString()).Replace("{TotalPageCount}", _report.TotalPageCount.ToString());
            text = FormatMuster.Replace(text, m =>
            {
                StiDataSource quelle = _report.DataSources[m.Groups[2].Value];
                if (quelle == null || !quelle.Daten.Columns.Contains(m.Groups[3].Value)) return m.Value;
                return string.Format(CultureInfo.CurrentCulture, m.Groups[1].Value, quelle[m.Groups[3].Value]);
            });
            return AusdruckMuster.Replace(text, m =>
            {
                StiDataSource quelle = _report.DataSources[m.Groups[1].Value];
                if (quelle == null || !quelle.Daten.Columns.Contains(m.Groups[2].Value)) return m.Value;
                return Wert(quelle[m.Groups[2].Value]);
            });
        }

        /// <summary>Text einer Null (z. B. "0", "0,00", "-0.000"): mit HideZeros bleibt das Feld leer.</summary>
        private static bool IstNull(string text)
        {
            string t = text.Trim();
            return t.Any(char.IsDigit) && t.All(c => c == '0' || c == '.' || c == ',' || c == '-' || c == ' ');
        }

        #endregion

        #region Vorlage ohne Komponenten

        private void DatenAusgeben()
        {
            Seite ausgabe = new Seite { Einzug = _report.Pages.Count > 0 ? Einzug(_report.Pages[0]) : string.Empty };
            _seiten.Add(ausgabe);
            List<DataTable> ausgegeben = new List<DataTable>();
            foreach (StiDataSource quelle in _report.DataSources)
            {
                TabelleAusgeben(ausgabe, quelle.Name, quelle.Daten);
                ausgegeben.Add(quelle.Daten);
            }
            foreach (DataTable t in _report.AngemeldeteTabellen)
                if (!ausgegeben.Contains(t)) TabelleAusgeben(ausgabe, t.TableName, t);
        }

        private static void TabelleAusgeben(Seite ausgabe, string name, DataTable tabelle)
        {
            if (ausgabe.Zeilen.Count > 0) ausgabe.Zeilen.Add(FesteZeile(string.Empty));
            ausgabe.Zeilen.Add(FesteZeile("[" + name + "]"));
            int spalten = tabelle.Columns.Count;
            string[][] texte = new string[tabelle.Rows.Count + 1][];
            texte[0] = tabelle.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray();
            for (int i = 0; i < tabelle.Rows.Count; i++)
                texte[i + 1] = tabelle.Rows[i].ItemArray.Select(Wert).ToArray();
            int[] breiten = new int[spalten];
            foreach (string[] z in texte)
                for (int s = 0; s < spalten; s++) breiten[s] = Math.Max(breiten[s], z[s].Length);
            foreach (string[] z in texte)
                ausgabe.Zeilen.Add(FesteZeile(string.Join(" | ", z.Select((t, s) => t.PadRight(breiten[s]))).TrimEnd()));
            if (tabelle.Rows.Count == 0) ausgabe.Zeilen.Add(FesteZeile("(keine Zeilen)"));
        }

        private static Zeile FesteZeile(string text)
        {
            Zeile z = new Zeile();
            z.Zellen.Add(new Zelle { Text = text });
            return z;
        }

        #endregion

        private static string Einzug(StiPage seite)
        {
            double rand = seite.Margins == null ? 0 : seite.Margins.Left;
            return new string(' ', Math.Max(0, (int)Math.Round(rand * ZeichenJeCm)));
        }

        private static string Wert(object wert)
        {
            if (wert == null || wert is DBNull) return string.Empty;
            if (wert is Image) return "[Bild " + ((Image)wert).Width + "x" + ((Image)wert).Height + "]";
            if (wert is byte[]) return "[Daten " + ((byte[])wert).Length + " Bytes]";
            return Convert.ToString(wert, CultureInfo.CurrentCulture).Replace("\r\n", " / ").Replace('\n', ' ').Replace('\r', ' ');
        }

        /// <summary>Setzt die Felder einer Zeile an ihre Spalten; ein Feld, das nicht mehr passt, folgt nach einem Leerzeichen.</summary>
        private static string Setzen(Zeile zeile)
        {
            StringBuilder sb = new StringBuilder();
            foreach (Zelle z in zeile.Zellen.OrderBy(z => z.Links))
            {
                string text = z.Text.Replace("\r\n", " ").Replace('\n', ' ').Replace('\r', ' ');
                if (text.Length == 0) continue;
                int spalte = (int)Math.Round(z.Links * ZeichenJeCm);
                int breite = (int)Math.Round(z.Breite * ZeichenJeCm);
                int start = spalte;
                if (z.Ausrichtung == StiTextHorAlignment.Right) start = spalte + breite - text.Length;
                else if (z.Ausrichtung == StiTextHorAlignment.Center) start = spalte + (breite - text.Length) / 2;
                int frei = sb.Length == 0 ? 0 : sb.Length + 1;
                if (start < frei) start = frei;
                sb.Append(' ', start - sb.Length).Append(text);
            }
            return sb.ToString();
        }

        /// <summary>Die erzeugten Seiten; Text setzt sie mit den Einstellungen der Textausgabe zusammen.</summary>
        internal sealed class Ergebnis
        {
            private readonly List<string[]> _seiten;

            internal Ergebnis(List<string[]> seiten)
            {
                _seiten = seiten;
            }

            internal string Text(StiTxtExportSettings einstellungen)
            {
                StringBuilder sb = new StringBuilder();
                foreach (string[] seite in _seiten)
                {
                    IEnumerable<string> zeilen = seite;
                    if (einstellungen != null && einstellungen.KillSpaceLines) zeilen = zeilen.Where(z => z.Trim().Length > 0);
                    List<string> liste = zeilen.ToList();
                    if (einstellungen != null && einstellungen.DrawBorder)
                    {
                        int breite = liste.Count == 0 ? 0 : liste.Max(z => z.Length);
                        string rand = "+" + new string('-', breite + 2) + "+";
                        liste = liste.Select(z => "| " + z.PadRight(breite) + " |").ToList();
                        liste.Insert(0, rand);
                        liste.Add(rand);
                    }
                    foreach (string z in liste) sb.Append(z).Append(Environment.NewLine);
                    if (einstellungen != null && einstellungen.PutFeedPageCode) sb.Append('\f');
                }
                return sb.ToString();
            }
        }
    }
}
