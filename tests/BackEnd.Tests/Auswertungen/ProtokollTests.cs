/*
 * Each test seeds booking rows through Protokolldaten and queues form handlers on a
 * Maskenbedienung. It then calls ShowAuswProtokoll, and the queued handlers run in order on the
 * forms that call shows, setting fields and clicking output. Afterwards the test reads every
 * output text from the output folder, oldest first. It checks the article lines in order and the
 * single sum line. Every test first asserts that bedienung.Notbremse stayed false, then checks the
 * outputs.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Xunit;
using ZENLAVIO;

namespace BackEnd.Tests.Auswertungen
{
    // Protokollauswertung ZENLAVIO (clsSqlHandler.ShowAuswProtokoll): die Buchungszeilen des Zeitraums in
    // zeitlicher Reihenfolge mit Mengen- und Bruttosumme, über den Bericht Reports.ProtChron.
    public class ProtokollTests
    {
        // Die Artikelzeilen einer Ausgabe (Bezeichnungen), in ihrer Reihenfolge
        private static string[] Artikel(string ausgabe, params string[] bezeichnungen)
        {
            // Keeps only the lines that contain one of the given names, mapped to the first name
            // that matches, so the result shows which listed articles appear and in what order.
            // For example, a print line holding "Cola 0,3" with the names ("Cola 0,3",
            // "Schnitzel", "Bier") yields "Cola 0,3". A line holding two names counts once, under
            // the name listed first.
            return ausgabe.Split(new[] { Environment.NewLine }, StringSplitOptions.None)
                .Select(z => bezeichnungen.FirstOrDefault(z.Contains)).Where(b => b != null).ToArray();
        }

        private static string Summen(string ausgabe)
        {
            // Single throws if no line or more than one line contains "Summen:", so every checked
            // output must have exactly one sum line.
            return ausgabe.Split(new[] { Environment.NewLine }, StringSplitOptions.None).Single(z => z.Contains("Summen:"));
        }

        private static void Drucken(Form f)
        {
            // Selects printer output, then clicks at once inside the current handler, unlike
            // Protokolldaten.Klick, which defers the click. The callers rely on this to run more
            // steps on the same form afterwards.
            Maskenbedienung.Feld<RadioButton>(f, "rbAusgabeDrucker").Checked = true;
            Maskenbedienung.Feld<Button>(f, "btnAusgabe").PerformClick();
        }

        [Fact]
        public void Maske_zeigt_und_druckt_die_Buchungen_in_zeitlicher_Folge_mit_Summen()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Cola is inserted after Schnitzel but at an earlier time (11:30 before 12:15), so
                // the expected order Cola, Schnitzel shows the rows are sorted by time, not by
                // insertion.
                p.Buchung(260105, 1215, 5, 815, "Schnitzel", 1m, 12.90m);
                p.Buchung(260105, 1130, 6, 4711, "Cola 0,3", 2m, 3.40m);
                // A deleted row (loe: 1) and a training row (uebung: 1) must appear in neither
                // output; "Bier" in the name list below would catch either one.
                p.Buchung(260105, 1300, 5, 900, "Bier geloescht", 1m, 4.00m, loe: 1);
                p.Buchung(260105, 1310, 5, 901, "Bier Uebung", 1m, 4.00m, uebung: 1);
                bool vorschau = false;

                // First the mask clicks output with its default setting, and the preview whose
                // title starts with "Vorschau - ProtChron" is noted and closed. Then the mask is
                // handled again, switching to printer output and closing.
                bedienung.Bei<formZENLAVIO>(f => Protokolldaten.Klick(f, "btnAusgabe"))
                    .Bei(f => f.Text.StartsWith("Vorschau - ProtChron"), f => { vorschau = true; f.Close(); })
                    .Bei<formZENLAVIO>(f => { Drucken(f); f.Close(); });
                // The queued handlers run while this call shows the mask; the assertions below see
                // only what they produced.
                p.Db.SqlHandler.ShowAuswProtokoll(true, true, 9);

                Assert.False(bedienung.Notbremse);
                Assert.True(vorschau);
                // Two outputs are expected: the preview first, then the print.
                string[] ausgaben = p.Ausgaben();
                Assert.Equal(2, ausgaben.Length);
                // The test expects the default period to be the whole day of the firm's cash date
                // 260105.
                Assert.Contains("Zeitraum: 05.01.2026 00:00 - 05.01.2026 23:59", ausgaben[1]);
                foreach (string a in ausgaben)
                {
                    Assert.Equal(new[] { "Cola 0,3", "Schnitzel" }, Artikel(a, "Cola 0,3", "Schnitzel", "Bier"));
                    // Quantity 1 + 2 = 3 and gross 12.90 + 2 × 3.40 = 19.70; both Bier rows are
                    // left out of the sums.
                    Assert.Contains("3,000", Summen(a));
                    Assert.Contains("19.700", Summen(a));
                }
            }
        }

        [Fact]
        public void Zeitraum_mit_Uhrzeit_an_jedem_Tag_oder_nur_am_Anfangs_und_Enddatum()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Bookings run from the 4th to the 7th at 07:00, 12:00 and 22:00, so the date
                // limits and the time window each exclude some rows.
                p.Buchung(260104, 1200, 5, 1, "A 04. 12:00", 1m, 1m);
                p.Buchung(260105, 700, 5, 2, "B 05. 07:00", 1m, 1m);
                p.Buchung(260105, 2200, 5, 3, "C 05. 22:00", 1m, 1m);
                p.Buchung(260106, 700, 5, 4, "D 06. 07:00", 1m, 1m);
                p.Buchung(260106, 2200, 5, 5, "E 06. 22:00", 1m, 1m);
                p.Buchung(260107, 1200, 5, 6, "F 07. 12:00", 1m, 1m);

                bedienung.Bei<formZENLAVIO>(f =>
                {
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtDatumVon").DateTime = new DateTime(2026, 1, 5);
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtDatumBis").DateTime = new DateTime(2026, 1, 6);
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtZeitVon").DateTime = new DateTime(2026, 1, 5, 6, 0, 0);
                    Maskenbedienung.Feld<UltraDateTimeEditor>(f, "udtZeitBis").DateTime = new DateTime(2026, 1, 6, 21, 0, 0);
                    // The first print uses the 06:00–21:00 window on every day of 5–6 January,
                    // which keeps only B and D. C and E at 22:00 fall outside the window, and A
                    // and F fall outside the dates.
                    Drucken(f);
                    Maskenbedienung.Feld<UltraCheckEditor>(f, "ucbUhrzeitAnfangEndeDatum").Checked = true;
                    // With the checkbox set, the times bound only the whole span from 05.01 06:00
                    // to 06.01 21:00. C (05.01 22:00) now counts, but E (06.01 22:00) does not.
                    Drucken(f);
                    f.Close();
                });
                p.Db.SqlHandler.ShowAuswProtokoll(true, true, 9);

                Assert.False(bedienung.Notbremse);
                string[] ausgaben = p.Ausgaben();
                string[] alle = { "A 04.", "B 05.", "C 05.", "D 06.", "E 06.", "F 07." };
                Assert.Equal(new[] { "B 05.", "D 06." }, Artikel(ausgaben[0], alle));
                Assert.Equal(new[] { "B 05.", "C 05.", "D 06." }, Artikel(ausgaben[1], alle));
            }
        }

        [Fact]
        public void Bedienerfilter_mit_Liste_und_Bereich_leer_ohne_Buchungen_falsches_Format_gemeldet()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Operators 5 to 9 each book one item at price 2, at 10:05 to 10:09, with the
                // article number equal to the operator number.
                for (int bediener = 5; bediener <= 9; bediener++)
                    p.Buchung(260105, 1000 + bediener, bediener, bediener, "Bediener " + bediener, 1m, 2m);

                bedienung.Bei<formZENLAVIO>(f =>
                {
                    // "5,7-8" mixes a list and a range, selecting operators 5, 7 and 8; their sum
                    // is 3 × 2 = 6.
                    Maskenbedienung.Feld<TextBox>(f, "tbBediener").Text = "5,7-8";
                    Drucken(f);
                    // Operator 3 has no bookings, yet a print is still expected, just without
                    // article lines.
                    Maskenbedienung.Feld<TextBox>(f, "tbBediener").Text = "3";
                    Drucken(f);
                    // The malformed range is clicked deferred, so the format error box it raises
                    // can be answered by the Meldung step.
                    Maskenbedienung.Feld<TextBox>(f, "tbBediener").Text = "5-7-9";
                    Protokolldaten.Klick(f, "btnAusgabe");
                })
                .Meldung("Die Eingabezeichenfolge hat das falsche Format!")
                .Bei<formZENLAVIO>(f => f.Close());
                p.Db.SqlHandler.ShowAuswProtokoll(true, true, 9);

                Assert.False(bedienung.Notbremse);
                string[] ausgaben = p.Ausgaben();
                string[] alle = { "Bediener 5", "Bediener 6", "Bediener 7", "Bediener 8", "Bediener 9" };
                // Only two outputs: the malformed filter prints nothing.
                Assert.Equal(2, ausgaben.Length);
                Assert.Equal(new[] { "Bediener 5", "Bediener 7", "Bediener 8" }, Artikel(ausgaben[0], alle));
                Assert.Contains("6.000", Summen(ausgaben[0]));
                Assert.Empty(Artikel(ausgaben[1], alle));
            }
        }

        [Fact]
        public void Minusbons_nur_negative_Mengen_kompakte_Auswahl_abgewiesen()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                p.Buchung(260105, 1130, 5, 4711, "Cola 0,3", 2m, 3.40m);
                // The storno row has quantity -1, so minus receipts keep only it, with gross -1 ×
                // 3.40 = -3.40.
                p.Buchung(260105, 1140, 5, 4711, "Cola Storno", -1m, 3.40m);

                bedienung.Bei<formZENLAVIO>(f =>
                {
                    Maskenbedienung.Feld<RadioButton>(f, "rb2Minusbons").Checked = true;
                    Drucken(f);
                    // Choosing the compact article layout while minus receipts are selected is
                    // expected to be refused with "Ausgabe nur chronologisch", producing no
                    // output.
                    Maskenbedienung.Feld<RadioButton>(f, "rb5kompArtikel").Checked = true;
                    Protokolldaten.Klick(f, "btnAusgabe");
                })
                .Meldung("Ausgabe nur chronologisch")
                .Bei<formZENLAVIO>(f => f.Close());
                p.Db.SqlHandler.ShowAuswProtokoll(true, true, 9);

                Assert.False(bedienung.Notbremse);
                string druck = Assert.Single(p.Ausgaben());
                Assert.Equal(new[] { "Cola Storno" }, Artikel(druck, "Cola 0,3", "Cola Storno"));
                Assert.Contains("-3.400", Summen(druck));
            }
        }

        [Fact]
        public void Gespeicherter_Filter_wird_als_Protokollkette_nach_der_Bedienerabrechnung_gedruckt()
        {
            using (Protokolldaten p = new Protokolldaten())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                p.Buchung(260105, 1130, 5, 4711, "Cola 0,3", 2m, 3.40m);
                p.Buchung(260105, 1140, 5, 4711, "Cola Storno", -1m, 3.40m);
                p.Buchung(260105, 1150, 6, 900, "Bier Storno", -1m, 4.00m);

                bedienung.Bei<formZENLAVIO>(f =>
                {
                    Maskenbedienung.Feld<RadioButton>(f, "rb2Minusbons").Checked = true;
                    // The filter dialog is opened deferred, so the handler returns first and the
                    // next handler can act on formZENLAVIOfilter.
                    f.BeginInvoke(() => Maskenbedienung.Feld<ToolStripMenuItem>(f, "filtereinstellungenToolStripMenuItem").PerformClick());
                })
                .Bei<formZENLAVIOfilter>(f =>
                {
                    Maskenbedienung.Feld<TextBox>(f, "tbFiltername").Text = "Stornos";
                    Maskenbedienung.Feld<Button>(f, "btnSpeichern").PerformClick();
                    f.Close();
                })
                .Bei<formZENLAVIO>(f => f.Close());
                p.Db.SqlHandler.ShowAuswProtokoll(true, true, 9);
                // Linking the saved filter to operator 5 happens only after the mask has saved it.
                p.Sql("UPDATE kabdsql SET bdsqlprotkette = '/1/' WHERE bdsqlkurz = '5'");

                // The operator statement for operator 5 on 260105 is expected to print first and
                // then the linked protocol.
                p.Db.SqlHandler.ShowAuswBedienerabrechnung(true, 9, 0, "260105", "260105", 5, true, 1, 1);

                Assert.False(bedienung.Notbremse);
                string[] ausgaben = p.Ausgaben();
                Assert.Equal(2, ausgaben.Length);
                // The Umsatz row matches operator 5's net quantity 2 − 1 = 1 and net amount 6.80 −
                // 3.40 = 3.40.
                Assert.Equal(new[] { "2|1.000|3.400" }, Protokolldaten.Tabelle(ausgaben[0], "Umsatz"));
                // The chained protocol shows only operator 5's negative row. Operator 6's storno
                // and the positive Cola row are excluded.
                Assert.Equal(new[] { "Cola Storno" }, Artikel(ausgaben[1], "Cola 0,3", "Cola Storno", "Bier Storno"));
            }
        }
    }
}
