// Teil des Stand-ins für Stimulsoft Reports: Vorlagen (.mrt) und Wörterbücher (.dct) als schlichtes
// XML. Der Stand-in liest und schreibt nur dieses Format:
//   <StiReport Name="Bon">
//     <Dictionary>
//       <DataSource Name="BonRg" Type="Csv" Path="" CodePage="1252" Separator=";">
//         <Column Name="Bonnummer" Type="System.String" />
//       </DataSource>
//       <DataSource Name="kabdsql" Type="DataTable" NameInSource="kabdsql" />
//     </Dictionary>
//     <Page Name="Page1" MarginLeft="0.3" MarginRight="0" MarginTop="0" MarginBottom="0" />
//   </StiReport>
// Eine .dct-Datei ist ein einzelnes <Dictionary>-Element. Fehlt die Datei, wirft Load eine
// FileNotFoundException; eine Datei in anderem Format eine FormatException.
// Eine im Code eingebettete Vorlage (StiReport.ReportSource) hat dasselbe Format; ihre Seiten
// enthalten Bänder mit Feldern (Maße in Zentimetern, Text mit {Quelle.Spalte}):
//     <Band Type="ReportTitle|Header|Data|PageFooter" Name="DataBand" Top="2" Height="0.5" DataSourceName="kabdsql">
//       <Text Name="Titel" Left="0" Top="0" Width="5" Height="0.5" Text="Bediener" HorAlignment="Right" />
//       <Line Name="Linie1" Left="0" Top="0.6" Width="19" />
//     </Band>
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Dictionary;

namespace Stimulsoft.Report
{
    internal static class StiVorlage
    {
        internal static void Laden(StiReport report, string pfad)
        {
            XElement wurzel = Lesen(pfad, "StiReport");
            report.Pages.Clear();
            report.DataSources.Clear();
            report.ReportFile = pfad;
            report.ReportName = (string)wurzel.Attribute("Name") ?? Path.GetFileNameWithoutExtension(StiReport.Dateipfad(pfad));
            XElement woerterbuch = wurzel.Element("Dictionary");
            if (woerterbuch != null) QuellenLesen(report.Dictionary, woerterbuch);
            foreach (XElement s in wurzel.Elements("Page"))
            {
                report.Pages.Add(new StiPage
                {
                    Name = (string)s.Attribute("Name"),
                    Margins = new StiMargins(Zahl(s, "MarginLeft"), Zahl(s, "MarginRight"), Zahl(s, "MarginTop"), Zahl(s, "MarginBottom"))
                });
            }
            if (report.Pages.Count == 0) report.Pages.Add(new StiPage { Name = "Page1" });
        }

        internal static void WoerterbuchLaden(StiDictionary woerterbuch, string pfad)
        {
            XElement wurzel = Lesen(pfad, "Dictionary");
            woerterbuch.DataSources.Clear();
            QuellenLesen(woerterbuch, wurzel);
        }

        internal static void Speichern(StiReport report, string pfad)
        {
            XElement woerterbuch = new XElement("Dictionary");
            foreach (StiDataSource q in report.DataSources)
            {
                XElement quelle = new XElement("DataSource", new XAttribute("Name", q.Name ?? string.Empty));
                if (!string.IsNullOrEmpty(q.Alias) && q.Alias != q.Name) quelle.Add(new XAttribute("Alias", q.Alias));
                StiCsvSource csv = q as StiCsvSource;
                if (csv != null)
                    quelle.Add(new XAttribute("Type", "Csv"), new XAttribute("Path", csv.Path ?? string.Empty),
                        new XAttribute("CodePage", csv.CodePage), new XAttribute("Separator", csv.Separator ?? ";"));
                else
                {
                    quelle.Add(new XAttribute("Type", "DataTable"));
                    string nameInSource = ((StiDataTableSource)q).NameInSource;
                    if (!string.IsNullOrEmpty(nameInSource)) quelle.Add(new XAttribute("NameInSource", nameInSource));
                }
                foreach (StiDataColumn c in q.Columns)
                {
                    XElement spalte = new XElement("Column", new XAttribute("Name", c.Name ?? string.Empty));
                    if (!string.IsNullOrEmpty(c.Alias) && c.Alias != c.Name) spalte.Add(new XAttribute("Alias", c.Alias));
                    spalte.Add(new XAttribute("Type", (c.Type ?? typeof(string)).FullName));
                    quelle.Add(spalte);
                }
                woerterbuch.Add(quelle);
            }
            XElement wurzel = new XElement("StiReport", new XAttribute("Name", report.ReportName ?? string.Empty), woerterbuch);
            foreach (StiPage s in report.Pages)
            {
                StiMargins r = s.Margins ?? new StiMargins(0, 0, 0, 0);
                wurzel.Add(new XElement("Page", new XAttribute("Name", s.Name ?? string.Empty),
                    new XAttribute("MarginLeft", r.Left.ToString(CultureInfo.InvariantCulture)),
                    new XAttribute("MarginRight", r.Right.ToString(CultureInfo.InvariantCulture)),
                    new XAttribute("MarginTop", r.Top.ToString(CultureInfo.InvariantCulture)),
                    new XAttribute("MarginBottom", r.Bottom.ToString(CultureInfo.InvariantCulture))));
            }
            new XDocument(wurzel).Save(StiReport.Dateipfad(pfad));
        }

        private static XElement Lesen(string pfad, string wurzelname)
        {
            string datei = StiReport.Dateipfad(pfad);
            if (string.IsNullOrEmpty(datei) || !File.Exists(datei))
                throw new FileNotFoundException("Datei nicht vorhanden: " + pfad, pfad);
            XElement wurzel;
            try
            {
                wurzel = XDocument.Load(datei).Root;
            }
            catch (System.Xml.XmlException ex)
            {
                throw new FormatException("Keine gültige Datei (" + wurzelname + "): " + pfad, ex);
            }
            // Stimulsoft can load the templates it serializes itself, but this stub accepts only
            // the plain element layout described above, so such a file fails here with a
            // FormatException.
            if (wurzel == null || wurzel.Name.LocalName != wurzelname)
                throw new FormatException("Keine gültige Datei (" + wurzelname + "): " + pfad);
            return wurzel;
        }

        private static void QuellenLesen(StiDictionary woerterbuch, XElement element)
        {
            foreach (XElement q in element.Elements("DataSource"))
            {
                StiDataSource quelle;
                string name = (string)q.Attribute("Name");
                if (string.Equals((string)q.Attribute("Type"), "Csv", StringComparison.OrdinalIgnoreCase))
                    quelle = new StiCsvSource
                    {
                        Path = (string)q.Attribute("Path") ?? string.Empty,
                        CodePage = (int?)q.Attribute("CodePage") ?? 0,
                        Separator = (string)q.Attribute("Separator") ?? ";"
                    };
                else
                    quelle = new StiDataTableSource((string)q.Attribute("NameInSource"), name);
                quelle.Name = name;
                quelle.Alias = (string)q.Attribute("Alias") ?? name;
                foreach (XElement c in q.Elements("Column"))
                {
                    string spalte = (string)c.Attribute("Name");
                    Type typ = Type.GetType((string)c.Attribute("Type") ?? "System.String") ?? typeof(string);
                    quelle.Columns.Add(spalte, (string)c.Attribute("Alias") ?? spalte, typ);
                }
                woerterbuch.DataSources.Add(quelle);
            }
        }

        private static double Zahl(XElement e, string attribut)
        {
            string wert = (string)e.Attribute(attribut);
            return string.IsNullOrEmpty(wert) ? 0 : double.Parse(wert, CultureInfo.InvariantCulture);
        }

        /// <summary>Lädt eine eingebettete Vorlage (ReportSource) mit ihren Bändern und Feldern.</summary>
        internal static void QuelleLaden(StiReport report, string quelle)
        {
            if (string.IsNullOrEmpty(quelle)) return;
            XElement wurzel = XElement.Parse(quelle);
            report.Pages.Clear();
            report.DataSources.Clear();
            report.ReportName = (string)wurzel.Attribute("Name") ?? report.ReportName;
            XElement woerterbuch = wurzel.Element("Dictionary");
            if (woerterbuch != null) QuellenLesen(report.Dictionary, woerterbuch);
            foreach (XElement s in wurzel.Elements("Page"))
            {
                StiPage seite = new StiPage
                {
                    Name = (string)s.Attribute("Name"),
                    Margins = new StiMargins(Zahl(s, "MarginLeft"), Zahl(s, "MarginRight"), Zahl(s, "MarginTop"), Zahl(s, "MarginBottom"))
                };
                foreach (XElement b in s.Elements("Band"))
                {
                    StiBand band;
                    switch ((string)b.Attribute("Type"))
                    {
                        case "ReportTitle": band = new StiReportTitleBand(); break;
                        case "Header": band = new StiHeaderBand(); break;
                        case "Data": band = new StiDataBand { DataSourceName = (string)b.Attribute("DataSourceName") }; break;
                        case "PageFooter": band = new StiPageFooterBand(); break;
                        default: throw new FormatException("Unbekanntes Band: " + (string)b.Attribute("Type"));
                    }
                    band.Name = (string)b.Attribute("Name");
                    band.Top = Zahl(b, "Top");
                    band.Height = Zahl(b, "Height");
                    band.Page = seite;
                    foreach (XElement k in b.Elements())
                    {
                        StiComponent feld;
                        if (k.Name.LocalName == "Line") feld = new StiHorizontalLinePrimitive();
                        else
                        {
                            StiText text = new StiText { Text = (string)k.Attribute("Text") ?? string.Empty };
                            string ausrichtung = (string)k.Attribute("HorAlignment");
                            if (ausrichtung != null) text.HorAlignment = (Stimulsoft.Base.Drawing.StiTextHorAlignment)Enum.Parse(typeof(Stimulsoft.Base.Drawing.StiTextHorAlignment), ausrichtung);
                            feld = text;
                        }
                        feld.Name = (string)k.Attribute("Name");
                        feld.Left = Zahl(k, "Left");
                        feld.Top = Zahl(k, "Top");
                        feld.Width = Zahl(k, "Width");
                        feld.Height = Zahl(k, "Height");
                        feld.Page = seite;
                        band.Components.Add(feld);
                    }
                    seite.Components.Add(band);
                }
                report.Pages.Add(seite);
            }
        }
    }
}
